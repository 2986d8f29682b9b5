' Builds a fixed-width text file of service invoices for one company branch and emission range: a
' header record, then type-1, type-2 and type-3 records for each invoice, then a trailer.
' GerarArquivo is the only public entry. It runs the filter query to get the launch codes, calls
' the three detail builders for each code in turn, passing the code's 1-based position, and ends
' with the trailer built from the whole code list. Each builder runs its own SQL through the
' shared repository instance and formats fields by padding, with amounts turned into digit strings
' with implied decimals. Every SQL builder reads the filter object given to the constructor.
Imports nMivorio.Configuracoes
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.DBO
Imports System.Text

''' <summary>
''' Selection criteria set by the caller. Both dates bound the emission range inclusively, series
''' and document numbers filter only when greater than zero, and CaminhoArquivo is the folder that
''' receives the output file.
''' </summary>
Public Class FiltrosGerarNFSe
    Public DataInicial As Date
    Public DataFinal As Date
    Public CodigoEmpresa As Integer
    Public CodigoFilial As Integer
    Public DocumentoInicial As Integer
    Public DocumentoFinal As Integer
    Public SerieNotaFiscal As Integer
    Public CaminhoArquivo As String
End Class

''' <summary>
''' Receives the single aggregated row of RetornarSqlDetalheNotaFiscal, where the quantity, discount
''' and tax fields are sums over all service lines of one invoice.
''' </summary>
Public Class NotaFiscal
    Public CodigoLancamento As Integer
    Public DataEmissao As Date
    Public CodigoAtividadeEconomica As String
    Public CodigoSerie As Integer
    Public CPFCNPJCliente As String
    Public DescricaoRazaoSocialCliente As String
    Public CEPCliente As String
    Public EnderecoCliente As String
    Public BairroCliente As String
    Public CidadeCliente As String
    Public TelefoneCliente As String
    Public UF As String
    Public EnderecoNumeroCliente As Integer?
    Public EnderecoComplementoCliente As String
    Public DescricaoEnderecoCobranca As String
    Public EmailTomador As String
    Public DanfePDF As String
    Public ValorServicos As Decimal
    Public ValorDesconto As Decimal
    Public CodigoItem As Integer
    Public NumeroDocumento As Integer
    Public DescricaoServico As String
    Public NumeroQuantidadeServico As Integer
    Public ValorUnitario As Decimal
    Public ValorTotal_Item As Decimal
    Public InscricaoEstadual As String
    Public ValorTotal As Decimal
    Public ValorCofins As Decimal
    Public ValorPisRetido As Decimal
    Public ValorIrrfRetido As Decimal
    Public ValorInssRetido As Decimal
    Public ValorCsllRetido As Decimal
    Public DescricaoObservacao As String
    Public NumeroUltimaNota As Integer
    Public RetencaoTotalNF As Decimal
    Public RetencaoISS As Decimal
    Public RetencaoINSS As Decimal
    Public RetencaoIRRF As Decimal
    Public RetencaoPis As Decimal
    Public RetencaoCofins As Decimal
    Public RetencaoCSLL As Decimal
    Public TotalIss_Retido As Decimal
    Public TotalInss_Retido As Decimal
    Public TotalIrrf As Decimal
    Public TotalCsll As Decimal
    Public TotalPis As Decimal
    Public TotalCofins As Decimal
    Public TotalImpostos As Decimal
    Public AliquotaISS As Decimal
    Public TributacaoISSQN As Integer
    Public CodigoOperacaoFiscalBenecicio As Integer?
    Public ValorIssRetido As Decimal?
    Public InscricaoMunicipalCliente As String
End Class

Public Class ExportacaoNFSEFrancoDaRocha
    ''' <summary>
    ''' Filters shared by every SQL builder and by GerarArquivo for the output folder; set once in
    ''' the constructor and not changed afterwards.
    ''' </summary>
    Private _dadosNotas As FiltrosGerarNFSe
    Public Sub New(dadosNotas As FiltrosGerarNFSe)
        _dadosNotas = dadosNotas
    End Sub

    ''' <summary>
    ''' Builds the header record: type 0, a document-kind flag, the cleaned tax id, the municipal
    ''' registration left-padded to 8, the constant 02 and 124 spaces of filler.
    ''' </summary>
    Private Function GerarHeader() As String
        Dim Header As Header = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Header)(RetornarSqlHeader())
        Dim stHeader As New StringBuilder()
        ' Punctuation is stripped after padding. A formatted CNPJ such as 12.345.678/0001-90 keeps
        ' its 14 digits, while a formatted CPF 123.456.789-01 is already 14 characters long, so it
        ' is not padded and shrinks to 11.
        Dim codCPFCNPJ As String = Header.CPFCNPJ.PadRight(14, "0").Replace("/", "").Replace(".", "").Replace("-", "")
        stHeader.Append("0")
        ' The flag is 1 when the cleaned value has exactly 14 characters and 2 otherwise, so the
        ' examples above give 1 for the CNPJ and 2 for the CPF.
        stHeader.Append(If(codCPFCNPJ.Length = 14, "1", "2"))
        stHeader.Append(codCPFCNPJ)
        ' PadLeft never truncates, so a registration longer than 8 characters widens the record
        ' and shifts every later field.
        stHeader.Append(Header.InscricaoMunicipal.PadLeft(8, "0"))
        stHeader.Append("02")
        stHeader.Append("".PadLeft(124, " "))
        Return stHeader.ToString()
    End Function

    ''' <summary>
    ''' Turns an amount into 14 digits with two implied decimals. N2 rounds to two places and adds
    ''' group separators, and removing both comma and dot makes the result the same in any culture:
    ''' 1234.5 formats as 1,234.50 or 1.234,50, and both become 00000000123450. A negative value
    ''' keeps its minus sign.
    ''' </summary>
    Private Function SubstituirDecimal(valor As Decimal) As String
        Return valor.ToString("N2").Replace(",", "").Replace(".", "").PadLeft(14, "0")
    End Function

    ''' <summary>
    ''' Builds the type-1 record for one invoice from its aggregated detail row. codigoItem is the
    ''' invoice's 1-based position in the file and ties this record to the type-2 and type-3 records
    ''' that follow it.
    ''' </summary>
    Private Function GerarDetalheNotaFiscal(codigoLancamento As Integer, codigoItem As Integer) As String
        Dim DadosNotaFiscal = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of NotaFiscal)(RetornarSqlDetalheNotaFiscal(codigoLancamento))
        Dim stNota As New StringBuilder()
        ' Used only for the J/F person-type flag near the end of the record; the tax id written in
        ' the body is cleaned separately below.
        Dim codCPFCNPJ As String = DadosNotaFiscal.CPFCNPJCliente.PadRight(14, "0").Replace("/", "").Replace(".", "").Replace("-", "")
        ' The ISS taxation code chooses the S/N withholding flag. Codes outside both lists give an
        ' empty string, so that field then contributes no character.
        Dim Retencao As Object = ValidarRetencaoCFPS(DadosNotaFiscal.TributacaoISSQN)
        stNota.Append("1")
        stNota.Append(codigoItem.ToString.PadRight(8, "0"))
        stNota.Append("00000000")
        stNota.Append("1")
        stNota.Append(DadosNotaFiscal.DataEmissao.ToString("ddMMyyyy"))
        ' The service list code loses its dots and is left-padded to 6, so 7.02 becomes 000702.
        stNota.Append(DadosNotaFiscal.CodigoAtividadeEconomica.ToString.Replace(".", "").PadLeft(6, "0"))
        stNota.Append(DadosNotaFiscal.TributacaoISSQN.ToString.PadRight(3, "0"))
        stNota.Append(DadosNotaFiscal.CodigoSerie.ToString.PadRight(2, "0"))
        ' The client tax id is stripped of punctuation and left-padded to 14, so 123.456.789-01
        ' becomes 00012345678901.
        stNota.Append(Replace(DadosNotaFiscal.CPFCNPJCliente.ToString, "/", "").Replace(".", "").Replace("-", "").PadLeft(14, "0"))
        ' Text fields are right-padded with spaces to fixed widths. A longer value is written in
        ' full and shifts the rest of the record.
        stNota.Append(DadosNotaFiscal.DescricaoRazaoSocialCliente.ToString.PadRight(100, " "))
        stNota.Append(Replace(DadosNotaFiscal.CEPCliente.ToString, "-", "").PadRight(8, " "))
        stNota.Append(DadosNotaFiscal.EnderecoCliente.ToString.PadRight(100, " "))
        stNota.Append(DadosNotaFiscal.BairroCliente.ToString.PadRight(50, " "))
        stNota.Append(DadosNotaFiscal.CidadeCliente.ToString.PadRight(60, " "))
        stNota.Append(DadosNotaFiscal.UF.ToString.PadRight(2, " "))
        ' The billing address is the only text field tested for Nothing, and a Nothing there
        ' becomes 100 spaces. Nothing in any other text field raises NullReferenceException at its
        ' ToString call.
        stNota.Append(If(Not IsNothing(DadosNotaFiscal.DescricaoEnderecoCobranca), DadosNotaFiscal.DescricaoEnderecoCobranca.ToString.PadRight(100, " "), "".PadRight(100, " ")))
        stNota.Append(DadosNotaFiscal.EmailTomador.ToString.PadRight(80, " "))
        ' CBool accepts True/False or a numeric string, where non-zero gives S. Any other text
        ' throws InvalidCastException.
        stNota.Append(If(CBool(DadosNotaFiscal.DanfePDF.ToString), "S", "N"))
        stNota.Append(Retencao.ToString)
        ' Same conversion as SubstituirDecimal, written inline: 14 digits with two implied
        ' decimals.
        stNota.Append(Replace(DadosNotaFiscal.ValorServicos.ToString("N2"), ",", "").Replace(".", "").PadLeft(14, "0"))
        stNota.Append(SubstituirDecimal(DadosNotaFiscal.ValorDesconto))
        stNota.Append(Replace(DadosNotaFiscal.TotalImpostos.ToString("N2"), ",", "").Replace(".", "").PadLeft(14, "0"))
        ' The rate keeps the scale it was read with and only the comma is removed, so under a
        ' comma-decimal culture 2,00 becomes 00200.
        stNota.Append(DadosNotaFiscal.AliquotaISS.ToString.Replace(",", "").PadLeft(5, "0"))
        stNota.Append(SubstituirDecimal(DadosNotaFiscal.ValorTotal))
        stNota.Append(SubstituirDecimal(DadosNotaFiscal.ValorCofins))
        stNota.Append(SubstituirDecimal(DadosNotaFiscal.ValorPisRetido))
        stNota.Append(SubstituirDecimal(DadosNotaFiscal.ValorIrrfRetido))
        stNota.Append(SubstituirDecimal(DadosNotaFiscal.ValorInssRetido))
        stNota.Append(SubstituirDecimal(DadosNotaFiscal.ValorCsllRetido))

        ' The last note number is left-padded to 8 digits, so 57 becomes 00000057.
        stNota.Append(DadosNotaFiscal.NumeroUltimaNota.ToString.PadLeft(8, "0"))
        stNota.Append("F")
        stNota.Append(DadosNotaFiscal.DescricaoObservacao.ToString.PadRight(255, " "))
        stNota.Append(DadosNotaFiscal.DataEmissao.ToString("ddMMyyyy"))
        ' J when the tax id cleaned at the top of the method has 14 characters, otherwise F.
        stNota.Append(If(codCPFCNPJ.Length = 14, "J", "F"))
        stNota.Append(DadosNotaFiscal.InscricaoEstadual.ToString.Replace(".", "").PadRight(20, " "))
        ' A fixed filler of 132 spaces closes the record.
        stNota.Append("".PadLeft(132, " "))

        Return stNota.ToString()
    End Function

    ''' <summary>
    ''' Builds one type-2 record per service line, each tagged with the invoice position. Records
    ''' are joined by line breaks with none after the last, so the caller's WriteLine ends the
    ''' block; an invoice with no lines gives an empty string.
    ''' </summary>
    Private Function GerarDetalheItemNotaFiscal(codigoLancamento As Integer, codigoItem As Integer) As String
        Dim Itens As List(Of ItemNotaFiscal) = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of ItemNotaFiscal)(RetornarSqlDetalheItemNotaFiscal(codigoLancamento))
        Dim stNota As New StringBuilder()

        For Each item As ItemNotaFiscal In Itens
            stNota.Append("2")
            stNota.Append(codigoItem.ToString.PadRight(8, "0"))
            stNota.Append(item.CodigoItem.ToString.PadRight(8, "0"))
            stNota.Append(Replace(item.NumeroQuantidade.ToString("N4"), ",", "").PadLeft(14, "0"))
            stNota.Append(Replace(item.CodigoUnidade.ToString(), ",", "").PadRight(2, " "))
            ' The unit value carries four implied decimals: 12.5 formats as 12.5000 and becomes
            ' 125000 before padding to 14 digits.
            stNota.Append(Replace(item.ValorUnitario.ToString("N4"), ",", "").Replace(".", "").PadLeft(14, "0"))
            stNota.Append(Replace(item.ValorTotal.ToString("N2"), ",", "").Replace(".", "").PadLeft(14, "0"))
            stNota.Append(item.DescricaoServico.ToString.PadRight(255, " "))
            stNota.Append("".PadRight(172, " "))
            ' Last() is compared by reference, so the separator is left out only after the final
            ' element itself.
            stNota.Append(If(Itens.Last() Is item, "", Environment.NewLine))
        Next

        Return stNota.ToString()
    End Function

    ''' <summary>
    ''' Builds one type-3 record per installment: invoice position, installment number padded to 2
    ''' digits, due date as ddMMyyyy and amount with two implied decimals. It returns an empty
    ''' string when there are no installments, and GerarArquivo relies on that to skip the write.
    ''' </summary>
    Private Function GerarDetalheParcelaNotaFiscal(codigoLancamento As Integer, codigoItem As Integer) As String
        Dim Parcelas As List(Of ParcelaNotaFiscal) = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of ParcelaNotaFiscal)(RetornarSqlDetalheParcelaNotaFiscal(codigoLancamento))
        Dim stNota As New StringBuilder()

        For Each parcela As ParcelaNotaFiscal In Parcelas
            stNota.Append("3")
            stNota.Append(codigoItem.ToString.PadRight(8, "0"))
            stNota.Append(parcela.NumeroParcela.ToString.PadLeft(2, "0"))
            stNota.Append(parcela.DataVencimento.ToString("ddMMyyyy"))
            stNota.Append(Replace(parcela.ValorParcela.ToString("N2"), ",", "").Replace(".", "").PadLeft(14, "0"))
            stNota.Append(If(Parcelas.Last() Is parcela, "", Environment.NewLine))
        Next

        Return stNota.ToString()
    End Function

    ''' <summary>
    ''' Builds the type-9 trailer: the count of exported invoices, then service value, other
    ''' deductions and tax totals summed over those invoices, then 53 spaces.
    ''' </summary>
    Private Function GerarTrailer(notas As List(Of Integer)) As String
        Dim Trailer As Trailer = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Trailer)(RetornarSqlTrailler(notas))
        Dim stTrailer As New StringBuilder()
        stTrailer.Append("9")
        stTrailer.Append(notas.Count.ToString().PadRight(5, "0"))
        stTrailer.Append(SubstituirDecimal(Trailer.ValorServicos))
        stTrailer.Append(SubstituirDecimal(Trailer.ValorOutrasDeducoes))
        stTrailer.Append(SubstituirDecimal(Trailer.TotalImpostos))
        stTrailer.Append("".PadRight(53, " "))
        Return stTrailer.ToString()
    End Function

    ''' <summary>
    ''' Selects the branch's municipal registration and tax id through the entity table, filtered by
    ''' the company and branch in the filters.
    ''' </summary>
    Private Function RetornarSqlHeader() As String
        Dim SQL As New StringBuilder
        SQL.AppendLine("SELECT TBL_EMPRESAS_FILIAIS.CD_FILIAL as CodigoFilial, ")
        SQL.AppendLine("       NR_INSCMUNICIPAL as InscricaoMunicipal,")
        SQL.AppendLine("       NR_CPFCNPJ as CPFCNPJ")
        SQL.AppendLine("FROM TBL_EMPRESAS_FILIAIS")
        SQL.AppendLine("INNER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE = TBL_EMPRESAS_FILIAIS.CD_ENTIDADE")
        SQL.AppendLine(String.Format("WHERE CD_EMPRESA = {0} AND TBL_EMPRESAS_FILIAIS.CD_FILIAL = {1}", _dadosNotas.CodigoEmpresa, _dadosNotas.CodigoFilial))
        Return SQL.ToString()
    End Function

    ''' <summary>
    ''' Returns one row per invoice, with client and invoice columns grouped and the joined
    ''' service-line values summed. Because the joins are inner joins, an invoice lacking a matching
    ''' city, service line, series or CME row yields no row.
    ''' </summary>
    Private Function RetornarSqlDetalheNotaFiscal(codigoLancamento As Integer) As String
        Dim SQL As New StringBuilder
        SQL.AppendLine("SELECT TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO as CodigoLancamento,")
        SQL.AppendLine("       DT_EMISSAO as DataEmissao,")
        SQL.AppendLine("       DS_CODIGO_LISTA AS CodigoAtividadeEconomica,")
        SQL.AppendLine("	   NR_SERIE_DANFE AS CodigoSerie,")
        SQL.AppendLine("	   TBL_ENTIDADES.NR_CPFCNPJ AS CPFCNPJCliente,")
        SQL.AppendLine("	   DS_ENTIDADE AS DescricaoRazaoSocialCliente,")
        SQL.AppendLine("	   TBL_ENTIDADES.NR_CEP AS CEPCliente,")
        SQL.AppendLine("	   TBL_ENTIDADES.DS_ENDERECO AS EnderecoCliente,")
        SQL.AppendLine("	   TBL_ENTIDADES.DS_BAIRRO AS BairroCliente,")
        SQL.AppendLine("	   TBL_ENDERECO_CIDADES.DS_CIDADE AS CidadeCliente,")
        SQL.AppendLine("	   DS_UF as UF,")
        SQL.AppendLine("	   DS_ENDERECO_COBRANCA AS DescricaoEnderecoCobranca,")
        SQL.AppendLine("	   DS_EMAIL AS EmailTomador,")
        SQL.AppendLine("	   X_ENVIAR_DANFE_PDF AS DanfePDF,")
        SQL.AppendLine("	   TBL_NOTAS_FATURAMENTO.VL_SERVICOS as ValorServicos,")
        SQL.AppendLine("	   SUM(VL_DESCONTO) as ValorDesconto,	  ")
        SQL.AppendLine("	   NR_DOCUMENTO as NumeroDocumento,")
        SQL.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.NR_QUANTIDADE) AS NumeroQuantidadeServico,")
        SQL.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_UNITARIO) as ValorUnitario,")
        SQL.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_TOTAL) as ValorTotalItem,")
        SQL.AppendLine("	   NR_IE as InscricaoEstadual,")
        SQL.AppendLine("	   TBL_NOTAS_FATURAMENTO.VL_TOTAL as ValorTotal,")
        SQL.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_COFINS) as ValorCofins,")
        SQL.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_PIS_RETIDO) as ValorPisRetido,")
        SQL.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_IRRF_RETIDO) as ValorIrrfRetido,")
        SQL.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_INSS_RETIDO) as ValorInssRetido,")
        SQL.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_CSLL_RETIDO) as ValorCsllRetido,")
        SQL.AppendLine("	   TBL_NOTAS_FATURAMENTO.DS_OBS as DescricaoObservacao,")
        SQL.AppendLine("	   NR_ULTIMA_NOTA as NumeroUltimaNota,	  ")
        SQL.AppendLine("	   SUM(VL_ISS_RETIDO) as TotalIssRetido,")
        SQL.AppendLine("       SUM(VL_INSS_RETIDO) as TotalInssRetido,")
        SQL.AppendLine("       SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_IRRF) as TotalIrrf,")
        SQL.AppendLine("       SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_CSLL) as TotalCsll,")
        SQL.AppendLine("       SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_PIS) as TotalPis,")
        SQL.AppendLine("       SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_COFINS) as TotalCofins,")
        SQL.AppendLine("       SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.Vl_ISS) as TotalImpostos,")
        SQL.AppendLine("       TBL_NOTAS_FATURAMENTO_SERVICOS.AL_ISS as AliquotaISS,")
        SQL.AppendLine("       TBL_CME.NR_TRIBUTACAO_ISSQN as TributacaoISSQN")
        SQL.AppendLine("FROM TBL_NOTAS_FATURAMENTO")
        SQL.AppendLine("INNER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE =TBL_NOTAS_FATURAMENTO.CD_CLIENTE ")
        SQL.AppendLine("INNER JOIN TBL_ENDERECO_CIDADES ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE")
        SQL.AppendLine("INNER JOIN TBL_NOTAS_FATURAMENTO_SERVICOS ON TBL_NOTAS_FATURAMENTO_SERVICOS.CD_LANCAMENTO = TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO ")
        SQL.AppendLine("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS ON TBL_NOTAS_FATURAMENTO.CD_SERIE_NF =  TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.CD_SERIE")
        SQL.AppendLine("INNER JOIN TBL_CME ON TBL_CME.CD_CME = TBL_NOTAS_FATURAMENTO_SERVICOS.CD_CME")
        SQL.AppendLine(String.Format("WHERE TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = {0}", codigoLancamento))
        ' Every non-aggregated column in the SELECT must appear here, or the database rejects the
        ' query.
        SQL.AppendLine("GROUP BY ")
        SQL.AppendLine("       TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO,")
        SQL.AppendLine("	   DT_EMISSAO,")
        SQL.AppendLine("	   TBL_NOTAS_FATURAMENTO.VL_SERVICOS,")
        SQL.AppendLine("       DS_CODIGO_LISTA,")
        SQL.AppendLine("	   NR_SERIE_DANFE,")
        SQL.AppendLine("	   TBL_ENTIDADES.NR_CPFCNPJ,")
        SQL.AppendLine("	   DS_ENTIDADE,")
        SQL.AppendLine("	   TBL_ENTIDADES.NR_CEP,")
        SQL.AppendLine("	   TBL_ENTIDADES.DS_ENDERECO,")
        SQL.AppendLine("	   TBL_ENTIDADES.DS_BAIRRO,")
        SQL.AppendLine("	   TBL_ENDERECO_CIDADES.DS_CIDADE,")
        SQL.AppendLine("	   DS_UF, ")
        SQL.AppendLine("	   DS_ENDERECO_COBRANCA,")
        SQL.AppendLine("	   DS_EMAIL,")
        SQL.AppendLine("	   X_ENVIAR_DANFE_PDF,")
        SQL.AppendLine("	   NR_DOCUMENTO,	   ")
        SQL.AppendLine("	   NR_IE,")
        SQL.AppendLine("	   NR_ULTIMA_NOTA,")
        SQL.AppendLine("	   TBL_NOTAS_FATURAMENTO.VL_TOTAL,")
        SQL.AppendLine("	   TBL_NOTAS_FATURAMENTO.DS_OBS,")
        SQL.AppendLine("	   TBL_NOTAS_FATURAMENTO_SERVICOS.AL_ISS,")
        SQL.AppendLine("	   TBL_CME.NR_TRIBUTACAO_ISSQN")
        Return SQL.ToString()
    End Function

    ''' <summary>
    ''' Lists every service line of the invoice; the LEFT JOIN keeps lines whose service code has no
    ''' material row.
    ''' </summary>
    Private Function RetornarSqlDetalheItemNotaFiscal(codigoLancamento As Integer) As String
        Dim SQL As New StringBuilder
        SQL.AppendLine("SELECT CD_ITEM,")
        SQL.AppendLine("	    NR_QUANTIDADE as NumeroQuantidade,")
        SQL.AppendLine("	    VL_UNITARIO as ValorUnitario,")
        SQL.AppendLine("	    VL_TOTAL as ValorTotal,")
        SQL.AppendLine("	    X_SERVICO as Servico, ")
        SQL.AppendLine("	    CD_UNIDADE as CodigoUnidade,")
        SQL.AppendLine("	    CD_ITEM as CodigoItem,")
        SQL.AppendLine("	    DS_SERVICO as DescricaoServico")
        SQL.AppendLine("FROM TBL_NOTAS_FATURAMENTO_SERVICOS ")
        SQL.AppendLine("LEFT JOIN TBL_MATERIAIS ON  TBL_MATERIAIS.CD_MATERIAL = TBL_NOTAS_FATURAMENTO_SERVICOS.CD_SERVICO  ")
        SQL.AppendLine(String.Format("WHERE CD_LANCAMENTO = {0}", codigoLancamento))
        Return SQL.ToString()
    End Function

    ''' <summary>
    ''' Lists the invoice's installments without ORDER BY, so the records follow the order the
    ''' database returns.
    ''' </summary>
    Private Function RetornarSqlDetalheParcelaNotaFiscal(codigoLancamento As Integer) As String
        Dim SQL As New StringBuilder
        SQL.AppendLine("SELECT CD_LANCAMENTO,")
        SQL.AppendLine("       NR_PARCELA as NumeroParcela,")
        SQL.AppendLine("	    DT_VENCIMENTO as DataVencimento,")
        SQL.AppendLine("	    VL_PARCELA as ValorParcela")
        SQL.AppendLine("FROM TBL_NOTAS_FATURAMENTO_PARCELAS")
        SQL.AppendLine(String.Format("WHERE CD_LANCAMENTO = {0}", codigoLancamento))
        Return SQL.ToString()
    End Function

    ''' <summary>
    ''' Sums service, discount, deduction and tax values for the exported invoices. The launch codes
    ''' are placed inline as an IN list, and an empty list becomes IN (NULL), which keeps the SQL
    ''' valid and matches no row.
    ''' </summary>
    Private Function RetornarSqlTrailler(notas As List(Of Integer)) As String
        Dim SQL As New StringBuilder
        SQL.AppendLine("SELECT SUM(TBL_NOTAS_FATURAMENTO.NR_QUANTIDADE) as NumeroQuantidade,")
        SQL.AppendLine("	    SUM(VL_SERVICOS) as ValorServicos,")
        SQL.AppendLine("	    SUM(VL_DESCONTO) as ValorDesconto,")
        SQL.AppendLine("	    SUM(VL_OUTRAS_DEDUCOES) as ValorOutrasDeducoes,")
        SQL.AppendLine("	    (SUM(VL_ISS_RETIDO+VL_INSS_RETIDO+TBL_NOTAS_FATURAMENTO_SERVICOS.VL_IRRF+TBL_NOTAS_FATURAMENTO_SERVICOS.VL_CSLL+TBL_NOTAS_FATURAMENTO_SERVICOS.VL_PIS+TBL_NOTAS_FATURAMENTO_SERVICOS.VL_COFINS)) AS Total_Impostos")
        SQL.AppendLine("FROM TBL_NOTAS_FATURAMENTO")
        SQL.AppendLine("LEFT JOIN TBL_NOTAS_FATURAMENTO_SERVICOS ON TBL_NOTAS_FATURAMENTO_SERVICOS.CD_LANCAMENTO = TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO")
        SQL.AppendLine(String.Format("WHERE TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO in ({0}) ", If(notas.Count > 0, String.Join(",", notas), "NULL")))
        Return SQL.ToString()
    End Function

    ''' <summary>
    ''' Builds the query for the launch codes to export. It declares no return type, so it returns
    ''' Object and GerarArquivo applies CStr.
    ''' </summary>
    Private Function RetornarSqlFiltrosGerarNFSe()
        Dim SQL As New StringBuilder(412)

        SQL.AppendLine("SELECT CD_LANCAMENTO ")
        SQL.AppendLine("FROM TBL_NOTAS_FATURAMENTO")
        SQL.AppendLine("INNER JOIN TBL_EMPRESAS_FILIAIS ON TBL_EMPRESAS_FILIAIS.CD_FILIAL = TBL_NOTAS_FATURAMENTO.CD_FILIAL")
        SQL.AppendLine("INNER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE = TBL_EMPRESAS_FILIAIS.CD_ENTIDADE")
        ' Dates use the sortable s pattern yyyy-MM-ddTHH:mm:ss, and both bounds are inclusive.
        SQL.AppendLine(String.Format("WHERE DT_EMISSAO >= '{0}' and ", _dadosNotas.DataInicial.ToString("s")))
        SQL.AppendLine(String.Format("      DT_EMISSAO <= '{0}' and", _dadosNotas.DataFinal.ToString("s")))

        ' Optional filters apply only when greater than zero. Each one ends with and, because the
        ' company and branch conditions always close the WHERE clause.
        If _dadosNotas.SerieNotaFiscal > 0 Then
            SQL.AppendLine(String.Format("	  CD_SERIE = {0} and", _dadosNotas.SerieNotaFiscal))
        End If
        If _dadosNotas.DocumentoInicial > 0 Then
            SQL.AppendLine(String.Format("	  NR_DOCUMENTO >= {0} and", _dadosNotas.DocumentoInicial))
        End If
        If _dadosNotas.DocumentoFinal > 0 Then
            SQL.AppendLine(String.Format("	  NR_DOCUMENTO <= {0} and", _dadosNotas.DocumentoFinal))
        End If

        SQL.AppendLine(String.Format("	  TBL_NOTAS_FATURAMENTO.CD_EMPRESA = {0} and", _dadosNotas.CodigoEmpresa))
        SQL.AppendLine(String.Format("	  TBL_NOTAS_FATURAMENTO.CD_FILIAL = {0} ", _dadosNotas.CodigoFilial))

        Return SQL.ToString()
    End Function

    ''' <summary>
    ''' Maps the ISS taxation code to N for 511, 521, 611, 621, 711 and 911, to S for 512, 522, 612,
    ''' 622, 722 and 912, and to an empty string otherwise. No return type is declared, so the
    ''' result is an Object.
    ''' </summary>
    Private Function ValidarRetencaoCFPS(codigoCFPS As Integer)
        Dim resto As String = ""
        Select Case codigoCFPS
            Case 511, 521, 611, 621, 711, 911
                resto = "N"
        End Select

        Select Case codigoCFPS
            Case 512, 522, 612, 622, 722, 912
                resto = "S"
        End Select
        Return resto.ToString
    End Function

    ''' <summary>
    ''' Writes the records in a fixed order: the header, then each launch code's type-1, type-2 and
    ''' optional type-3 records, then the trailer. The trailer's count and totals therefore cover
    ''' exactly the codes written.
    ''' </summary>
    Public Sub GerarArquivo()
        ' Overwrites any existing file of this fixed name in the chosen folder, using the system
        ' default encoding.
        Dim arquivo As New IO.StreamWriter(_dadosNotas.CaminhoArquivo & "\NotasNFSeFrancoDaRocha.txt", False, System.Text.Encoding.Default)
        Dim notasArray As List(Of Integer) = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Integer)(CStr(RetornarSqlFiltrosGerarNFSe()))

        arquivo.WriteLine(GerarHeader())

        ' i + 1 is the 1-based position passed to all three builders, which links an invoice's
        ' records together.
        For i = 0 To notasArray.Count - 1

            arquivo.WriteLine(GerarDetalheNotaFiscal(notasArray(i), i + 1))
            arquivo.WriteLine(GerarDetalheItemNotaFiscal(notasArray(i), i + 1))

            Dim parcelas As String = GerarDetalheParcelaNotaFiscal(notasArray(i), i + 1)
            ' Installments are optional, and an empty block is skipped so no blank line is
            ' written.
            If parcelas <> "" Then
                arquivo.WriteLine(parcelas)
            End If
        Next
        arquivo.WriteLine(GerarTrailer(notasArray))
        arquivo.Close()
        ' Reports the written path on the export form's tree view.
        My.Forms.frm_Exportar_RPS.TreeView.Nodes.Add("Arquivo Gerado: " & _dadosNotas.CaminhoArquivo & "\NotasNFSeFrancoDaRocha.txt")

    End Sub

End Class

' Builds ISimp movement data. Two query builders group the invoice view and the entries view by
' document, product and party. The resulting RegistroMovimentacao records are either inserted into
' TMP_ISIMP for the totals or written as fixed-width lines to the export file. Both paths use the
' same helpers for the operation code and the two quantities, so the table and the file agree on
' those values. The line writer needs form state: objArquivoTexto open, contador at the next line
' number and txt_DtInicial holding a parseable date.
Imports System.Text
Imports Mivorio.Empresarial.Entities.Exportacoes.ISimp.Enumeradores
Imports Mivorio.Empresarial.Entities.Exportacoes.ISimp

Partial Public Class frm_Exportar_Outros
    Inherits Form

#Region "Rotinas Privadas"

    ''' <summary>
    ''' Returns the unit price per litre as an unsigned digit string with four implied decimals.
    ''' With a positive dosage it divides the item's unit price by the dosage, giving 0 when the
    ''' price is not positive. Otherwise it formats the unit price itself. With a comma decimal
    ''' separator, price 10 and dosage 4 give 2.5, then "002,5000", then "0025000".
    ''' </summary>
    Private Function ValidarNumeroDosagemProduto(ByVal valorDosagem As Decimal, ByVal valorUnitarioItemLancamento As Decimal) As String
        If (valorDosagem > 0) Then
            Dim valorLitro As Decimal = Nothing

            If (Not IsDBNull(valorUnitarioItemLancamento) AndAlso valorUnitarioItemLancamento > 0) Then
                valorLitro = CDec(CDbl(valorUnitarioItemLancamento) / CDbl(valorDosagem))
            End If

            ' Removing the comma leaves seven digits below 1000; larger values simply produce more
            ' digits.
            Return Format(Replace(Format(CType(valorLitro, Double), "000.0000"), ",", ""), "")
        Else
            Return Format(Replace(Format(CType(valorUnitarioItemLancamento, Double), "000.0000"), ",", ""), "")
        End If
    End Function

    ''' <summary>
    ''' Groups the invoice view so each document, product and party combination becomes one row.
    ''' Quantities, totals and the conversion factor are summed, while mass and unit price are
    ''' averaged. This grouping keeps CD_MATERIAL and uses NR_SERIE_DANFE for the series.
    ''' </summary>
    Private Function RetornarPesquisaIsimpRegistroMovimentacaoNotasFaturamento(filtro As String) As String
        Dim SQL As New StringBuilder

        SQL.AppendLine("SELECT SUM(NR_QUANTIDADE) AS NR_QUANTIDADE ,")
        SQL.AppendLine("       SUM(VL_CONVERSAO_UNIDADE_ISIMP) AS VL_CONVERSAO_UNIDADE_ISIMP ,")
        SQL.AppendLine("       NR_REGISTRO_ANP_FILIAL ,")
        SQL.AppendLine("       NR_INSTALACAO_ENTIDADE ,")
        SQL.AppendLine("       NR_DOCUMENTO ,")
        SQL.AppendLine("       NR_OPERACAO_ANP ,")
        SQL.AppendLine("       NR_OPERACAO_ANP_NAO_REGULADO ,")
        SQL.AppendLine("       NR_INSTALACAO_FILIAL ,")
        SQL.AppendLine("       CD_MATERIAL_ANP ,")
        SQL.AppendLine("       CD_MATERIAL ,")
        SQL.AppendLine("       AVG(NR_MASSA_ANP) AS NR_MASSA_ANP ,")
        SQL.AppendLine("       NR_CPFCNPJ_ENTIDADE ,")
        SQL.AppendLine("       CD_RAIS_ANP ,")
        SQL.AppendLine("       NR_CNAE ,")
        SQL.AppendLine("       NR_SERIE_DANFE ,")
        SQL.AppendLine("       DT_EMISSAO ,")
        SQL.AppendLine("       NR_UNIDADE_ANP ,")
        SQL.AppendLine("       SUM(VL_TOTAL) AS VL_TOTAL ,")
        SQL.AppendLine("       NR_CHAVE_NFE ,")
        SQL.AppendLine("       SUM((NR_QUANTIDADE * VL_CONVERSAO_UNIDADE_ISIMP)) AS TOTALQUANTIDADE ,")
        SQL.AppendLine("       AVG(VL_UNITARIO) AS VL_UNITARIO ,")
        SQL.AppendLine("       CD_FRETE")
        SQL.AppendLine("FROM DBO.SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_NOTAS_FATURAMENTO")
        ' The caller's filter text is inserted as is, inside parentheses, so it must be a complete
        ' SQL condition on the view's columns.
        SQL.AppendLine(String.Format("WHERE ({0})", filtro))
        SQL.AppendLine("GROUP BY NR_REGISTRO_ANP_FILIAL , NR_INSTALACAO_ENTIDADE , NR_DOCUMENTO ,")
        SQL.AppendLine("         NR_OPERACAO_ANP , NR_OPERACAO_ANP_NAO_REGULADO , NR_INSTALACAO_FILIAL ,")
        SQL.AppendLine("         CD_MATERIAL_ANP , CD_MATERIAL , NR_CPFCNPJ_ENTIDADE , CD_RAIS_ANP ,")
        SQL.AppendLine("         NR_CNAE , NR_SERIE_DANFE , DT_EMISSAO , NR_UNIDADE_ANP ,")
        SQL.AppendLine("         NR_CHAVE_NFE , CD_FRETE")
        SQL.AppendLine("ORDER BY CD_MATERIAL_ANP")

        Return SQL.ToString
    End Function
    ''' <summary>
    ''' Same aggregation as the invoice query, but over the entries view. It groups by DS_SERIE
    ''' instead of the DANFE series and does not group by CD_MATERIAL. Fragments are joined with
    ''' Append, not AppendLine, so each one must end with a space to keep the tokens apart.
    ''' </summary>
    Private Function RetornarPesquisaIsimpRegistroMovimentacaoEntradas(filtro As String) As String
        Dim SQL As New StringBuilder

        SQL.Append("SELECT SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, ")
        SQL.Append("       SUM(VL_CONVERSAO_UNIDADE_ISIMP) AS VL_CONVERSAO_UNIDADE_ISIMP, ")
        SQL.Append("       NR_REGISTRO_ANP_FILIAL, ")
        SQL.Append("       NR_INSTALACAO_ENTIDADE, ")
        SQL.Append("       NR_DOCUMENTO, ")
        SQL.Append("       NR_OPERACAO_ANP, ")
        SQL.Append("       NR_OPERACAO_ANP_NAO_REGULADO, ")
        SQL.Append("       NR_INSTALACAO_FILIAL, ")
        SQL.Append("       CD_MATERIAL_ANP, ")
        SQL.Append("       AVG(NR_MASSA_ANP) AS NR_MASSA_ANP, ")
        SQL.Append("       NR_CPFCNPJ_ENTIDADE, ")
        SQL.Append("       CD_RAIS_ANP, ")
        SQL.Append("       NR_CNAE, ")
        SQL.Append("       DS_SERIE, ")
        SQL.Append("       DT_EMISSAO, ")
        SQL.Append("       NR_UNIDADE_ANP, ")
        SQL.Append("       SUM(VL_TOTAL) AS VL_TOTAL, ")
        SQL.Append("       NR_CHAVE_NFE, ")
        SQL.Append("       SUM((NR_QUANTIDADE * VL_CONVERSAO_UNIDADE_ISIMP)) AS TOTALQUANTIDADE, ")
        SQL.Append("       CD_FRETE, ")
        SQL.Append("       AVG(VL_UNITARIO) AS VL_UNITARIO ")
        SQL.Append("FROM SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_ENTRADAS ")

        ' The filter is inserted without parentheses, so it must be a complete condition; nothing
        ' but GROUP BY follows it.
        SQL.Append(String.Format("WHERE {0} ", filtro))

        SQL.Append("GROUP BY NR_REGISTRO_ANP_FILIAL, NR_INSTALACAO_ENTIDADE, NR_DOCUMENTO, ")
        SQL.Append("         NR_OPERACAO_ANP, NR_OPERACAO_ANP_NAO_REGULADO, NR_INSTALACAO_FILIAL, ")
        SQL.Append("         CD_MATERIAL_ANP, NR_CPFCNPJ_ENTIDADE, CD_RAIS_ANP, NR_CNAE, ")
        SQL.Append("         DS_SERIE, DT_EMISSAO, NR_UNIDADE_ANP, NR_CHAVE_NFE, ")
        SQL.Append("         CD_FRETE ")
        SQL.Append("ORDER BY CD_MATERIAL_ANP ")

        Return SQL.ToString
    End Function

    Private Sub InserirMovimentacaoTmpTotalizadores(ByVal registrosMovimentacoes As IEnumerable(Of Mivorio.Empresarial.Entities.Exportacoes.ISimp.RegistroMovimentacao), ByVal Operacao As OperacaoMovimentacao)
        ' ToList runs the sequence once and calls the single-record overload for each record; an
        ' empty sequence inserts nothing.
        Call registrosMovimentacoes.ToList.ForEach(Sub(client As Mivorio.Empresarial.Entities.Exportacoes.ISimp.RegistroMovimentacao) Call Me.InserirMovimentacaoTmpTotalizadores(client, Operacao))
    End Sub

    ''' <summary>
    ''' One production-order movement in TMP_ISIMP, for the subtotals, totals and closing stock:
    ''' entries under class 1021002, exits under class 1022015, with the quantities of its line.
    ''' </summary>
    Private Sub InserirMovimentacaoTmpTotalizadores(ByVal registro As RegistroMovimentacao, ByVal Operacao As OperacaoMovimentacao)
        ' The direction picks three columns: the class (1021002 or 1022015), CD_OPERACAO (5 or 6)
        ' and X_ENTRADA (1 or 0).
        Dim entrada As Boolean = (Operacao = OperacaoMovimentacao.Entrada)
        ' The values bind to the ten ? placeholders in column order. The registration and
        ' installation are sent as zero-padded text, and the quantity strings from the helpers are
        ' converted back to Double.
        Call New Mivorio.Empresarial.Repositorio.RepositorioBase().ExecutarComando("INSERT INTO DBO.TMP_ISIMP(CD_USUARIO, NR_REGISTRO_ANP, NR_INSTALACAO_ANP, NR_OPERACAO_ANP, NR_CLASSE, CD_MATERIAL_ANP, NR_QUANTIDADE, NR_QUANTIDADE_ANP, CD_OPERACAO, X_ENTRADA) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                                                                   CInt(Codigo_Usuario), Format(CDbl(registro.NR_REGISTRO_ANP_FILIAL), "0000000000"), Format(CDbl(registro.NR_INSTALACAO_FILIAL), "0000000"), ObterOperacaoAnp(registro),
                                                                                   If(entrada, 1021002, 1022015), CInt(registro.CD_MATERIAL_ANP), CDbl(ObterQuantidadeMovimentada(registro)), CDbl(ObterQuantidadeAnp(registro)), If(entrada, 5, 6), If(entrada, 1, 0))
    End Sub

    ''' <summary>The line of a production-order entry, laid out as the other entries' lines.</summary>
    Private Sub InserirMovimentacaoTmpOutrasEntradasOrdemProducao(ByVal registro As RegistroMovimentacao, ByVal Operacao As OperacaoMovimentacao)
        ' Operacao reaches the writer only to decide whether the cost field carries a price.
        Call EscreverMovimentacaoOrdemProducao(registro, Operacao)
    End Sub

    ''' <summary>The line of a production-order exit, laid out as the other exits' lines.</summary>
    Private Sub InserirMovimentacaoTmpOutrasSaidasOrdemProducao(ByVal registro As RegistroMovimentacao, ByVal Operacao As OperacaoMovimentacao)
        Call EscreverMovimentacaoOrdemProducao(registro, Operacao)
    End Sub

    ' Gerar_Arquivo_ISimp's file and line counter, which the production-order lines continue.
    Private objArquivoTexto As System.IO.StreamWriter
    ''' <summary>
    ''' The writer prints contador as the ten-digit sequence and adds 1 after each line, so it must
    ''' already hold the next number.
    ''' </summary>
    Private contador As Long

    ''' <summary>
    ''' Without an entity installation the party is not regulated, so the non-regulated operation
    ''' code is used. Either code is padded to seven digits, for example 1011001 stays "1011001".
    ''' </summary>
    Private Function ObterOperacaoAnp(ByVal registro As RegistroMovimentacao) As String
        Return Format(CDbl(If(registro.NR_INSTALACAO_ENTIDADE Is Nothing, registro.NR_OPERACAO_ANP_NAO_REGULADO, registro.NR_OPERACAO_ANP)), "0000000")
    End Function

    ''' <summary>
    ''' Multiplies the quantity by the ISimp conversion factor, treating a factor of 0 or less as 1.
    ''' It is formatted as a 15-digit integer, for example 2.5 × 1000 = 2500 gives
    ''' "000000000002500".
    ''' </summary>
    Private Function ObterQuantidadeMovimentada(ByVal registro As RegistroMovimentacao) As String
        Return Format(CDbl(registro.NR_QUANTIDADE * If(registro.VL_CONVERSAO_UNIDADE_ISIMP > 0, registro.VL_CONVERSAO_UNIDADE_ISIMP, 1)), "000000000000000")
    End Function

    ''' <summary>
    ''' Like the moved quantity, but also multiplied by the ANP mass when it is positive. For
    ''' example, 10 × 0.84 × 1 = 8.4 gives "000000000000008", since the format drops the fraction.
    ''' </summary>
    Private Function ObterQuantidadeAnp(ByVal registro As RegistroMovimentacao) As String
        Return Format(CDbl(registro.NR_QUANTIDADE * If(registro.NR_MASSA_ANP > 0, registro.NR_MASSA_ANP, 1) * If(registro.VL_CONVERSAO_UNIDADE_ISIMP > 0, registro.VL_CONVERSAO_UNIDADE_ISIMP, 1)), "000000000000000")
    End Function

    ''' <summary>
    ''' Writes one fixed-width line field by field. Each field's width comes from its format, so
    ''' changing a format shifts every field after it.
    ''' </summary>
    Private Sub EscreverMovimentacaoOrdemProducao(ByVal registro As RegistroMovimentacao, ByVal Operacao As OperacaoMovimentacao)
        With registro
            objArquivoTexto.Write(Format(contador, "0000000000"))                                       'Contador Sequencial
            objArquivoTexto.Write(Format(CDbl(.NR_REGISTRO_ANP_FILIAL), "0000000000"))                  'código de registro da instituição
            ' The reference month and year come from the form's start date, not from the record.
            objArquivoTexto.Write(Format(Month(CDate(txt_DtInicial.Text)), "00") & Year(CDate(txt_DtInicial.Text)))  'MES E ANO DE REFERENCIA
            objArquivoTexto.Write(ObterOperacaoAnp(registro))                                           'Codigo da Operação
            objArquivoTexto.Write(Format(CDbl(.NR_INSTALACAO_FILIAL), "0000000"))                       'Instalação da Filial
            ' A missing entity installation is written as seven zeros.
            objArquivoTexto.Write(Format(CDbl(If(.NR_INSTALACAO_ENTIDADE, "0")), "0000000"))            'Instalação da Entidade
            objArquivoTexto.Write(Format(CDbl(.CD_MATERIAL_ANP), "000000000"))                          'código de produto ANP
            objArquivoTexto.Write(ObterQuantidadeMovimentada(registro))                                 'Quantidade de produto movimentada
            objArquivoTexto.Write(ObterQuantidadeAnp(registro))                                         'quantidade de produto no padrão ANP
            objArquivoTexto.Write("1")                                                                  'Indicador do Tipo de entrada (CLASSE 1 = 1)
            objArquivoTexto.Write("0000000")                                                            'Zeros nao Significativos
            ' This compares the record's regular operation code itself, even when ObterOperacaoAnp
            ' used the non-regulated one. The 26 zeros match the 14 + 7 + 5 width of the three
            ' fields in the other branch.
            If .NR_OPERACAO_ANP = "1011001" Then
                objArquivoTexto.Write("00000000000000000000000000")                                     'Codigo CNPJ, RAIS e CNAE
            Else
                ' The CNPJ/CPF is written only when there is no entity installation. Dots, slashes
                ' and hyphens are stripped before it is padded to 14 digits.
                objArquivoTexto.Write(If(.NR_INSTALACAO_ENTIDADE IsNot Nothing, "00000000000000", Format(CDbl(Replace(Replace(Replace(.NR_CPFCNPJ_ENTIDADE, ".", ""), "/", ""), "-", "")), "00000000000000")))  'código CNPJ
                objArquivoTexto.Write(Format(CDbl(If(.CD_RAIS_ANP, "0")), "0000000"))                   'código rais/ANP
                objArquivoTexto.Write(Format(CDbl(Replace(Replace(Replace(If(.NR_CNAE, "0"), ".", ""), "/", ""), "-", "")), "00000"))  'código CNAE
            End If
            objArquivoTexto.Write("1554")                                                               'informação ANP ou insumo
            objArquivoTexto.Write("0000000000")                                                         'Registro Simp
            objArquivoTexto.Write("0000000000")                                                         'Empresa Produtora
            ' A non-blank NF-e key or a missing document blanks the nine-digit number-and-series
            ' field. A missing key counts as blank because Trim turns Nothing into an empty
            ' string.
            If Trim(.NR_CHAVE_NFE) <> "" OrElse .NR_DOCUMENTO Is Nothing Then
                objArquivoTexto.Write("000000000")                                                      'Nr. Nota Fiscal e Serie
            Else
                objArquivoTexto.Write(Format(CDbl(.NR_DOCUMENTO), "0000000"))                           'Nr. Nota Fiscal
                ' A numeric series becomes two digits. Any other series keeps its first two
                ' characters, left-aligned and space-padded to two.
                objArquivoTexto.Write(If(IsNumeric(.DS_SERIE), Format(CDbl(.DS_SERIE), "00"), String.Format("{0,-2}", Mid(.DS_SERIE, 1, 2))))  'Nr. Serie NF-e
            End If
            objArquivoTexto.Write(Format(CDate(.DT_EMISSAO), "ddMMyyyy"))                               'Data de Emissão
            objArquivoTexto.Write("0000000")                                                            'Origem, Refinaria e Batelada
            ' A missing freight code counts as 0, which maps to 10.
            objArquivoTexto.Write(Format(ObterCodigoFrete(If(.CD_FRETE, 0)), "00"))                     'Frete Contratado
            ' Entries carry the unit price of the listed ANP products, as the other entries do;
            ' exits carry none, as the other exits.
            Dim precoUnitario As Decimal = 0
            ' Passing 1 makes the helper return "0000000001" for listed products, so this is only
            ' a membership test. The price is divided by the conversion factor, with 0 treated as
            ' 1.
            If ObterValorEncontradoCaracteristica(.CD_MATERIAL_ANP, 1) <> "0000000000" Then precoUnitario = .VL_UNITARIO / If(.VL_CONVERSAO_UNIDADE_ISIMP = 0, 1, .VL_CONVERSAO_UNIDADE_ISIMP)
            ' With a comma separator, 4.5 becomes "4,50000", then "450000", then "0000450000";
            ' exits always write ten zeros.
            objArquivoTexto.Write(If(Operacao = OperacaoMovimentacao.Entrada, FormatNumber(precoUnitario, 5).Replace(",", "").PadLeft(10, "0"c), "0000000000"))  'Custo do Produto (Media)
            objArquivoTexto.Write("000000000")                                                          'Media Densidade na Refinaria
            ' The average mass keeps three implied decimals once the comma is removed.
            objArquivoTexto.Write(Replace(Format(CDbl(.NR_MASSA_ANP), "0000.000"), ",", ""))            'Media Massa Sistema Nacional
            objArquivoTexto.Write("00")                                                                 'Indicador MTR-CIOT
            ' The NF-e key closes the line with no padding, so the line's length depends on the
            ' key.
            objArquivoTexto.Write(.NR_CHAVE_NFE)
            objArquivoTexto.WriteLine()
        End With
        contador += 1
    End Sub

    ''' <summary>
    ''' Returns the unit value rounded into ten digits when the ANP code exactly matches one of the
    ''' listed product codes; otherwise it returns ten zeros.
    ''' </summary>
    Private Function ObterValorEncontradoCaracteristica(ByVal CodigoAnpIsimp As String, ByVal ValorUnitarioItem As Decimal) As String
        Dim codigosProdutosCaracteristica As String() = {"530102001", "530101002", "530202003", "530202004", "530202002", "530202001", "530101001", "530201004", "530201001",
                                                         "530201002", "530201003", "530101020", "530101018", "530203009", "530203006", "530203007", "530203008", "530205004",
                                                         "530205005", "530205003", "530205001", "530205002", "530101003", "530101019", "530203005", "530203003", "530203004",
                                                         "530203001", "530203002", "530103001", "530104001", "110209006", "550101005"}

        If (codigosProdutosCaracteristica.Contains(CodigoAnpIsimp)) Then
            Return Format(ValorUnitarioItem, "0000000000")
        End If

        Return "0000000000"
    End Function

    ''' <summary>
    ''' Maps freight codes 0–4 and 9 to 10–14 and 19; any other code returns 0, which the writer
    ''' prints as "00".
    ''' </summary>
    Private Function ObterCodigoFrete(ByVal codigoFrete As Integer) As Integer
        If (codigoFrete = 0) Then
            Return 10
        ElseIf (codigoFrete = 1) Then
            Return 11
        ElseIf (codigoFrete = 2) Then
            Return 12
        ElseIf (codigoFrete = 3) Then
            Return 13
        ElseIf (codigoFrete = 4) Then
            Return 14
        ElseIf (codigoFrete = 9) Then
            Return 19
        End If

        Return 0
    End Function

#End Region

End Class

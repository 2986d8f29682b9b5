' Builds a fixed-width text file of service invoices for one company branch and date range: one
' "10" header line, one "20" line per selected invoice and one "90" trailer line. GerarArquivo
' drives the whole run. It fetches the invoice keys with the filter query, then asks the header,
' detail and trailer builders for their lines in that order and writes them through one
' StreamWriter. Every builder reads the filters held in _dadosNotas. Each detail line is assembled
' from a main grouped query plus thirteen further scalar queries keyed by the invoice's
' CD_LANCAMENTO. Numbers are left-padded with zeros and text padded with spaces, so each field's
' position depends on every earlier value fitting its width.
Imports System.IO
Imports Mivorio.Empresarial.DBO
Imports jalneMex.frm_Exportar_RPS
Imports System.Text

''' <summary>
''' Holds its inputs from construction; GerarArquivo is the only public method and needs no other
''' setup call before it.
''' </summary>
Public Class ExportacaoNfseRioDeJaneiro
    ''' <summary>
    ''' Filters and output settings read by every query builder: company, branch, dates, series,
    ''' document range and target folder.
    ''' </summary>
    Dim _dadosNotas As FiltrosGerarNFSe
    ''' <summary>
    ''' Situation code of the RPS; it only affects the municipal tax code field of each detail line,
    ''' where the values "3" and "4" are tested.
    ''' </summary>
    Dim _codigoSituacaoRps As String

    ''' <summary>
    ''' Only stores the inputs; no query runs until GerarArquivo.
    ''' </summary>
    Sub New(dadosNotas As FiltrosGerarNFSe, codigoSituacaoRps As String)
        _dadosNotas = dadosNotas
        _codigoSituacaoRps = codigoSituacaoRps
    End Sub

    ''' <summary>
    ''' Header layout is "10", the fixed "003", the document type digit, the 14-digit CPF/CNPJ, the
    ''' 15-digit municipal registration and the filter's start and end dates, giving 2+3+1+14+15+8+8
    ''' = 51 characters when every value fits.
    ''' </summary>
    Private Function GerarHeader() As String
        Dim objHeader As Header = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Header)(RetornarSqlHeader())
        Dim textoHeader As StringBuilder = New StringBuilder

        ' Padding runs before punctuation is stripped, so the type test sees the stripped length:
        ' a formatted CNPJ such as 12.345.678/0001-90 keeps 18 characters through PadLeft and
        ' strips to 14 digits (type 2), while a formatted CPF such as 123.456.789-01 strips to 11
        ' (type 1) and is zero-padded back to 14 when written.
        Dim cpfCnpjNumerico As String = objHeader.CPFCNPJ.ToString.PadLeft(14, "0").Replace("/", "").Replace(".", "").Replace("-", "")

        textoHeader.Append("10")
        textoHeader.Append("003")
        textoHeader.Append(If(cpfCnpjNumerico.Length = 14, 2, 1)) '(1= CPF / 2 = CNPJ)
        textoHeader.Append(cpfCnpjNumerico.PadLeft(14, "0")) 'cpf ou cnpj
        ' The municipal registration is written as stored and zero-padded to 15; its punctuation
        ' is not removed here.
        textoHeader.Append(objHeader.InscricaoMunicipal.PadLeft(15, "0"))
        textoHeader.Append(_dadosNotas.DataInicial.ToString("yyyyMMdd"))
        textoHeader.Append(_dadosNotas.DataFinal.ToString("yyyyMMdd"))

        Return textoHeader.ToString()
    End Function

    ''' <summary>
    ''' The count is taken from the same list that produced the detail lines, so it always equals
    ''' the number of "20" records written. The sums come from one query over that list; an empty
    ''' list is queried as "IN (NULL)", which selects no invoice, so its count and sums are zero.
    ''' </summary>
    Private Function GerarTrailer(notas As List(Of Integer)) As String
        ' Only ValorServicos, ValorOutrasDeducoes and ValorDesconto of the returned row are
        ' written to the trailer.
        Dim trailer As Trailer = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Trailer)(RetornarSqlTrailler(notas))
        Dim textoTrailer As StringBuilder = New StringBuilder

        textoTrailer.Append("90")
        ' Count of invoices, zero-padded to 8: 37 invoices give 00000037.
        textoTrailer.Append(notas.Count.ToString.PadLeft(8, "0"))
        ' Amounts pass through SubstituirDecimal, so they carry two implied decimals: 1234.50
        ' becomes 000000000123450.
        textoTrailer.Append(SubstituirDecimal(trailer.ValorServicos).PadLeft(15, "0"))
        textoTrailer.Append(SubstituirDecimal(trailer.ValorOutrasDeducoes).PadLeft(15, "0"))
        textoTrailer.Append(SubstituirDecimal(trailer.ValorDesconto).PadLeft(15, "0"))
        ' The last 15-character field is always zeros, giving a trailer of 2+8+4×15 = 70
        ' characters.
        textoTrailer.Append("".PadLeft(15, "0"))

        Return textoTrailer.ToString()
    End Function

    ''' <summary>
    ''' Builds one detail line for the invoice key. Fields are appended strictly in layout order, so
    ''' inserting, removing or resizing any Append shifts every later field. PadLeft and PadRight
    ''' only lengthen, so a value longer than its width widens the line instead of being cut.
    ''' </summary>
    Private Function GerarDetalhesTipo20(codigoLancamento As Integer) As String
        Dim objDetalhe As NotaFiscal = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of NotaFiscal)(RetornarSqlDetalheNotaFiscal(codigoLancamento))
        Dim textoDetalheTipo20 As StringBuilder = New StringBuilder

        ' Uses the same pad-then-strip rule as the header: the taker's type digit depends on the
        ' length left after removing '/', '.' and '-'.
        Dim cnpjCliente As String = objDetalhe.CPFCNPJCliente.PadLeft(14, "0").Replace("/", "").Replace(".", "").Replace("-", "")
        ' Read from the branch's NFS-e configuration again for every invoice, although it depends
        ' only on the branch.
        Dim regimeTributacao = ObterDadosConfiguracaoNfse(Of Integer)(_dadosNotas.CodigoFilial, "NR_REGIME_TRIBUTACAO ")
        textoDetalheTipo20.Append("20")
        textoDetalheTipo20.Append("0")                                                                                          '(Constante)
        textoDetalheTipo20.Append(objDetalhe.CodigoSerie.ToString.PadLeft(5, "0"))                                              '(N.o.Serie da Nota Fiscal)
        textoDetalheTipo20.Append(objDetalhe.NumeroDocumento.ToString.PadLeft(15, "0"))                                         '(N.o.Documento da Nota Fiscal)
        textoDetalheTipo20.Append(objDetalhe.DataEmissao.ToString("yyyyMMdd"))                                                  '(Data da Nota Fiscal no formato AAAAMMDD)
        textoDetalheTipo20.Append("1")                                                                                          '(Constante)
        textoDetalheTipo20.Append(If(cnpjCliente.Length = 14, 2, 1))                                                            '(Tipo de Documento Fiscal do TOMADOR (1 = CPF, 2 = CNPJ))
        textoDetalheTipo20.Append(cnpjCliente.PadLeft(14, "0"))                                                                 '(Numero de Documento Fiscal do TOMADOR (CPF ou CNPJ))
        ' A taker outside Rio de Janeiro, or one without municipal registration, gets 15 spaces.
        textoDetalheTipo20.Append(IIf(ValidarMunicipioRJ(objDetalhe.CodigoLancamento), If(objDetalhe.InscricaoMunicipalCliente, "").Replace(".", ""), "").ToString.PadLeft(15, " "))        '(Inscricao municipal do TOMADOR)
        ' Dots and dashes are removed before padding, so only the remaining characters count
        ' toward the 15.
        textoDetalheTipo20.Append(objDetalhe.InscricaoEstadual.ToString.Replace(".", "").Replace("-", "").PadLeft(15, " "))     '(Inscricao Estadual do TOMADOR)
        textoDetalheTipo20.Append(objDetalhe.DescricaoRazaoSocialCliente.ToString.PadRight(115, " "))                           '(Razao Social do TOMADOR)
        ' The street type is the constant Rua for every taker; the stored address goes in full
        ' into the next field.
        textoDetalheTipo20.Append("Rua")                                                                                        '(Tipo Logradouro do TOMADOR)
        ' Dots and dashes become spaces before accents and special characters are removed; the
        ' text is then space-padded to 125.
        textoDetalheTipo20.Append(Funcoes.RemoveAcentosECaracteresEspeciais(objDetalhe.EnderecoCliente.ToString.Replace(".", " ").Replace("-", " ")).PadRight(125, " "))        '(Endereco do TOMADOR)
        textoDetalheTipo20.Append(objDetalhe.EnderecoNumeroCliente.ToString.PadRight(10, " "))                                  '(Numero do TOMADOR)
        ' A null complement becomes an empty string first, so the replacements never run on
        ' Nothing.
        textoDetalheTipo20.Append(Funcoes.RemoveAcentosECaracteresEspeciais(If(objDetalhe.EnderecoComplementoCliente, "").Replace(".", " ").Replace("-", " ")).PadRight(60, " "))    '(Complemento do TOMADOR)
        textoDetalheTipo20.Append(objDetalhe.BairroCliente.ToString.PadRight(72, " "))                                          '(Bairro do TOMADOR)
        textoDetalheTipo20.Append(objDetalhe.CidadeCliente.ToString.PadRight(50, " "))                                          '(Cidade do TOMADOR)
        textoDetalheTipo20.Append(objDetalhe.UF.ToString.PadRight(2, " "))                                                      '(UF do TOMADOR)
        ' The CEP loses its dash and is right-aligned in 8 characters with spaces: 20000-000
        ' becomes 20000000.
        textoDetalheTipo20.Append(Replace(objDetalhe.CEPCliente.ToString, "-", "").PadLeft(8, " "))                             '(CEP do TOMADOR)
        ' The phone is the DDD joined to the number by the query. Spaces and dashes are stripped
        ' and zeros are added on the right up to 11: a stored 21 3333-4444 becomes 2133334444 and
        ' then 21333344440.
        textoDetalheTipo20.Append(If(objDetalhe.TelefoneCliente IsNot Nothing, objDetalhe.TelefoneCliente.Replace(" ", "").Replace("-", ""), "").ToString.PadRight(11, "0"))    '(Fone do TOMADOR)
        ' A null e-mail becomes an empty string, so the field is 80 spaces.
        textoDetalheTipo20.Append(IIf(objDetalhe.EmailTomador IsNot Nothing, objDetalhe.EmailTomador, "").ToString.PadRight(80, " "))                       '(EMail do TOMADOR)
        ' Keeps only the last two characters of the tax-treatment code, zero-padded: 1 gives 01
        ' and 103 gives 03.
        textoDetalheTipo20.Append(Strings.Right(objDetalhe.TributacaoISSQN.ToString, 2).PadLeft(2, "0"))                                                                                                    '(Forma de Tributação)
        ' City and state come from the invoice's service municipality, not the taker's address.
        ' Each is a separate query, and an invoice with no match yields an empty string that pads
        ' to blanks.
        textoDetalheTipo20.Append(ObterDadosPrestacaoServico(objDetalhe.CodigoLancamento, "CIDADE.DS_CIDADE").ToString.PadRight(50, " "))                                                           '(Cidade da Prestacao de Servico)
        textoDetalheTipo20.Append(ObterDadosPrestacaoServico(objDetalhe.CodigoLancamento, "UF.DS_UF").ToString.PadRight(2, " "))                                                                    '(UF da prestação de serviço)
        textoDetalheTipo20.Append(regimeTributacao.ToString.PadLeft(2, "0"))                                                                                                                        '(Regime de Tributacao)
        ' One digit: 1 when the company's regime lookup returns 1, otherwise 0.
        textoDetalheTipo20.Append(ObterOpcaoSimplesNacional(_dadosNotas.CodigoEmpresa).ToString.PadLeft(1, "0"))      '(Optante Simples Nacional)
        ' The configuration flag is read as Boolean and written as 1 or 0.
        textoDetalheTipo20.Append(IIf(ObterDadosConfiguracaoNfse(Of Boolean)(_dadosNotas.CodigoFilial, "X_INCENTIVO_CULTURAL "), 1, 0).ToString.PadLeft(1, "0"))                                                  '(Incentivador Cultural)
        ' Dots first become spaces and then all spaces are removed, so a list code 1.05 becomes
        ' 105, written as 105 plus one space. The cleaned value is also the fallback for the
        ' national tax code below.
        Dim tributacaoISSQN = ObterCodigoItemServicoLista(objDetalhe.CodigoLancamento).ToString.Replace(".", " ").Replace(" ", "")
        textoDetalheTipo20.Append(tributacaoISSQN.PadRight(4, " "))                                                                                                                                 '(Item de Serviço)
        ' The economic activity and NBS codes are always written as zeros.
        textoDetalheTipo20.Append("000000")                                                                                     '(Atividade Econômica Código)
        textoDetalheTipo20.Append("00000")                                                                                      '(Código NBS)
        ' Situation 3 always writes the benefit code, and situation 4 writes it only when present.
        ' A Nullable without a value prints as an empty string and pads to 000, the same as the
        ' Else branch, so 7 gives 007 and no value gives 000.
        If (_codigoSituacaoRps = "3" OrElse (_codigoSituacaoRps = "4" AndAlso objDetalhe.CodigoOperacaoFiscalBenecicio.HasValue)) Then
            textoDetalheTipo20.Append(objDetalhe.CodigoOperacaoFiscalBenecicio.ToString.PadLeft(3, "0"))
        Else
            textoDetalheTipo20.Append("000")                                                                                    '(Código Tributação Município)
        End If

        ' Read from one service row's material; Nothing when that material has no code, which
        ' selects the fallback on the next line.
        Dim codigoTributacaoServico As String = ObterDadosServico(objDetalhe.CodigoLancamento, "MATERIAL.DS_CODIGO_TRIBUTACAO_NFSE")

        ' Dots become spaces here but are not removed as in the list code; the result is
        ' right-aligned in 6 characters.
        textoDetalheTipo20.Append(IIf(codigoTributacaoServico IsNot Nothing, codigoTributacaoServico, tributacaoISSQN).ToString.Replace(".", " ").PadLeft(6, " "))                                                         '(Código Tributação Nacional)
        ' Only commas are removed from the rate text, so its digits depend on how AliquotaISS
        ' prints: a text of 5,00 gives 500 and then 00500.
        textoDetalheTipo20.Append(objDetalhe.AliquotaISS.ToString.Replace(",", "").PadLeft(5, "0"))                             '(Aliquota)
        ' Same conversion as SubstituirDecimal, written inline: 2500.00 becomes 250000 and is then
        ' zero-padded to 15.
        textoDetalheTipo20.Append(Replace(objDetalhe.ValorServicos.ToString("N2"), ",", "").Replace(".", "").PadLeft(15, "0")) '(Valor dos Servicos)
        ' False selects the summed retained ISS, INSS, IRRF, CSLL, PIS and COFINS of the invoice's
        ' services.
        textoDetalheTipo20.Append(SubstituirDecimal(ObterValorImpostos(objDetalhe.CodigoLancamento, False)).PadLeft(15, "0"))   '(Valor das Deducoes)
        textoDetalheTipo20.Append(SubstituirDecimal(objDetalhe.ValorDesconto).PadLeft(15, "0"))                                 '(Desconto Incondicionado)
        ' Taken from one service row's item discount, not summed over the invoice.
        textoDetalheTipo20.Append(SubstituirDecimal(ObterValorDescontoServicos(objDetalhe.CodigoLancamento)).PadLeft(15, "0")) '(Desconto Condicionado)
        textoDetalheTipo20.Append(SubstituirDecimal(objDetalhe.ValorCofins).PadLeft(15, "0"))                                   '(Valor Retido da COFINS)
        textoDetalheTipo20.Append(SubstituirDecimal(objDetalhe.ValorCsllRetido).PadLeft(15, "0"))                               '(Valor Retido da CSLL)
        textoDetalheTipo20.Append(SubstituirDecimal(objDetalhe.ValorInssRetido).PadLeft(15, "0"))                               '(Valor Retido do INSS)
        textoDetalheTipo20.Append(SubstituirDecimal(objDetalhe.ValorIrrfRetido).PadLeft(15, "0"))                               '(Valor Retido do IRRF)
        textoDetalheTipo20.Append(SubstituirDecimal(objDetalhe.ValorPisRetido).PadLeft(15, "0"))                                '(Valor Retido do PIS)
        ' True selects the summed other deductions for the invoice.
        textoDetalheTipo20.Append(SubstituirDecimal(ObterValorImpostos(objDetalhe.CodigoLancamento, True)).PadLeft(15, "0"))
        ' TotalImpostos is the summed ISS value of the services, as aliased in the detail query.
        textoDetalheTipo20.Append(SubstituirDecimal(objDetalhe.TotalImpostos).PadLeft(15, "0"))
        ' A null retained ISS gives an empty string, which pads to 15 zeros, the same text a zero
        ' amount produces.
        textoDetalheTipo20.Append(If(objDetalhe.ValorIssRetido.HasValue, SubstituirDecimal(objDetalhe.ValorIssRetido.Value), "").ToString.PadLeft(15, "0"))
        textoDetalheTipo20.Append(objDetalhe.DataEmissao.ToString("yyyyMMdd"))                                                  '(Competencia da NFS-e)
        ' Construction work number from the services' work link, or 15 spaces when none is linked.
        textoDetalheTipo20.Append(ObterDadosObraServico(objDetalhe.CodigoLancamento).PadRight(15, " "))                         'Número da CNO
        ' These four fields are always blank or zero: incorporation CNPJ, provider condition,
        ' other retentions and a final 30-space field.
        textoDetalheTipo20.Append("".PadRight(15, " "))                                               'CNPJ de Incorporação
        textoDetalheTipo20.Append("".PadRight(5, " "))                                                'Habilidação/Condição do prestador
        textoDetalheTipo20.Append("".PadLeft(15, "0"))                                                'Valor de Outras Retenções
        textoDetalheTipo20.Append("".PadRight(30, " "))
        ' Carriage returns and line feeds become spaces so the description cannot break the
        ' one-record-per-line layout that WriteLine relies on. Commas become dots and dashes
        ' become spaces before accents are removed, and the text is padded to 4000.
        textoDetalheTipo20.Append(Funcoes.RemoveAcentosECaracteresEspeciais((ObterDadosServico(objDetalhe.CodigoLancamento, "CONCAT(MATERIAL.DS_MATERIAL, ITEM.DS_INFO_ADICIONAL_NFE)").Replace(vbCr, " ").Replace(vbLf, " ")).Replace(",", ".").Replace("-", " ")).PadRight(4000, " "))  'Discriminação dos serviços

        Return textoDetalheTipo20.ToString
    End Function

    ''' <summary>
    ''' Selects the branch's municipal registration and CPF/CNPJ through its entity row; company and
    ''' branch codes are integers written straight into the SQL text.
    ''' </summary>
    Private Function RetornarSqlHeader() As String
        Dim sqlHeaderTipo10 As StringBuilder = New StringBuilder

        sqlHeaderTipo10.AppendLine("SELECT TBL_EMPRESAS_FILIAIS.CD_FILIAL as CodigoFilial, ")
        sqlHeaderTipo10.AppendLine("       NR_INSCMUNICIPAL as InscricaoMunicipal,")
        sqlHeaderTipo10.AppendLine("       NR_CPFCNPJ as CPFCNPJ")
        sqlHeaderTipo10.AppendLine("FROM TBL_EMPRESAS_FILIAIS")
        sqlHeaderTipo10.AppendLine("INNER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE = TBL_EMPRESAS_FILIAIS.CD_ENTIDADE")
        sqlHeaderTipo10.AppendLine($"WHERE CD_EMPRESA = {_dadosNotas.CodigoEmpresa} AND TBL_EMPRESAS_FILIAIS.CD_FILIAL = {_dadosNotas.CodigoFilial}")

        Return sqlHeaderTipo10.ToString
    End Function

    ''' <summary>
    ''' The sums run over every service row of every listed invoice; the invoices' own services
    ''' and discount are summed over the invoices alone.
    ''' </summary>
    Private Function RetornarSqlTrailler(notas As List(Of Integer)) As String
        Dim sqlTrailerTipo90 As StringBuilder = New StringBuilder
        ' An empty list would give IN (), which is not valid SQL, so NULL is used in its place.
        Dim listaNotas As String = If(notas.Count > 0, String.Join(",", notas), "NULL")

        sqlTrailerTipo90.AppendLine("SELECT SUM(TBL_NOTAS_FATURAMENTO.NR_QUANTIDADE) as NumeroQuantidade,")
        ' The subqueries keep invoice-level amounts out of the service join: an invoice of 100.00
        ' with three service rows would sum to 300.00 over the join but to 100.00 here.
        sqlTrailerTipo90.AppendLine($"	    (SELECT SUM(VL_SERVICOS) FROM TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO in ({listaNotas})) as ValorServicos,")
        sqlTrailerTipo90.AppendLine($"	    (SELECT SUM(VL_DESCONTO) FROM TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO in ({listaNotas})) as ValorDesconto,")
        sqlTrailerTipo90.AppendLine("	    SUM(VL_OUTRAS_DEDUCOES) as ValorOutrasDeducoes,")
        sqlTrailerTipo90.AppendLine("	    (SUM(VL_ISS_RETIDO+VL_INSS_RETIDO+TBL_NOTAS_FATURAMENTO_SERVICOS.VL_IRRF+TBL_NOTAS_FATURAMENTO_SERVICOS.VL_CSLL+TBL_NOTAS_FATURAMENTO_SERVICOS.VL_PIS+TBL_NOTAS_FATURAMENTO_SERVICOS.VL_COFINS)) AS Total_Impostos")
        sqlTrailerTipo90.AppendLine("FROM TBL_NOTAS_FATURAMENTO")
        sqlTrailerTipo90.AppendLine("LEFT JOIN TBL_NOTAS_FATURAMENTO_SERVICOS ON TBL_NOTAS_FATURAMENTO_SERVICOS.CD_LANCAMENTO = TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO")
        sqlTrailerTipo90.AppendLine($"WHERE TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO in ({listaNotas}) ")

        Return sqlTrailerTipo90.ToString
    End Function

    ''' <summary>
    ''' Returns the invoice, taker, address and series data as stored, with the service amounts
    ''' summed. Every non-aggregated column must also appear in the GROUP BY, so adding a plain
    ''' column means adding it in both places.
    ''' </summary>
    Private Function RetornarSqlDetalheNotaFiscal(codigoLancamento As Integer) As String
        Dim sqlDetalheNotaFiscal As StringBuilder = New StringBuilder

        sqlDetalheNotaFiscal.AppendLine("SELECT TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO as CodigoLancamento,")
        sqlDetalheNotaFiscal.AppendLine("       DT_EMISSAO as DataEmissao,")
        sqlDetalheNotaFiscal.AppendLine("       DS_CODIGO_LISTA AS CodigoAtividadeEconomica,")
        sqlDetalheNotaFiscal.AppendLine("	   NR_SERIE_DANFE AS CodigoSerie,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENTIDADES.NR_CPFCNPJ AS CPFCNPJCliente,")
        sqlDetalheNotaFiscal.AppendLine("	   DS_ENTIDADE AS DescricaoRazaoSocialCliente,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENTIDADES.NR_INSCMUNICIPAL AS InscricaoMunicipalCliente,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENTIDADES.NR_CEP AS CEPCliente,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENTIDADES.DS_ENDERECO AS EnderecoCliente,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENTIDADES.DS_BAIRRO AS BairroCliente,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENDERECO_CIDADES.DS_CIDADE AS CidadeCliente,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENTIDADES.NR_NUMERO AS EnderecoNumeroCliente,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENTIDADES.DS_COMPLEMENTO AS EnderecoComplementoCliente,")
        sqlDetalheNotaFiscal.AppendLine("	   CONCAT(TBL_ENTIDADES.NR_DDD, TBL_ENTIDADES.NR_TELEFONE) As TelefoneCliente,")
        sqlDetalheNotaFiscal.AppendLine("	   DS_UF as UF,")
        sqlDetalheNotaFiscal.AppendLine("	   DS_ENDERECO_COBRANCA AS DescricaoEnderecoCobranca,")
        sqlDetalheNotaFiscal.AppendLine("	   DS_EMAIL AS EmailTomador,")
        sqlDetalheNotaFiscal.AppendLine("	   X_ENVIAR_DANFE_PDF AS DanfePDF,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_NOTAS_FATURAMENTO.VL_SERVICOS as ValorServicos,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_NOTAS_FATURAMENTO.VL_DESCONTO as ValorDesconto,	  ")
        sqlDetalheNotaFiscal.AppendLine("	   NR_DOCUMENTO as NumeroDocumento,")
        sqlDetalheNotaFiscal.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.NR_QUANTIDADE) AS NumeroQuantidadeServico,")
        sqlDetalheNotaFiscal.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_UNITARIO) as ValorUnitario,")
        sqlDetalheNotaFiscal.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_TOTAL) as ValorTotalItem,")
        sqlDetalheNotaFiscal.AppendLine("	   NR_IE as InscricaoEstadual,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_NOTAS_FATURAMENTO.VL_TOTAL as ValorTotal,")
        sqlDetalheNotaFiscal.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_COFINS) as ValorCofins,")
        sqlDetalheNotaFiscal.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_PIS_RETIDO) as ValorPisRetido,")
        sqlDetalheNotaFiscal.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_IRRF_RETIDO) as ValorIrrfRetido,")
        sqlDetalheNotaFiscal.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_INSS_RETIDO) as ValorInssRetido,")
        sqlDetalheNotaFiscal.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_CSLL_RETIDO) as ValorCsllRetido,")
        sqlDetalheNotaFiscal.AppendLine("	   SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_ISS_RETIDO) as ValorIssRetido,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_NOTAS_FATURAMENTO.DS_OBS as DescricaoObservacao,")
        sqlDetalheNotaFiscal.AppendLine("	   NR_ULTIMA_NOTA as NumeroUltimaNota,	  ")
        sqlDetalheNotaFiscal.AppendLine("	   SUM(VL_ISS_RETIDO) as TotalIssRetido,")
        sqlDetalheNotaFiscal.AppendLine("       SUM(VL_INSS_RETIDO) as TotalInssRetido,")
        sqlDetalheNotaFiscal.AppendLine("       SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_IRRF) as TotalIrrf,")
        sqlDetalheNotaFiscal.AppendLine("       SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_CSLL) as TotalCsll,")
        sqlDetalheNotaFiscal.AppendLine("       SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_PIS) as TotalPis,")
        sqlDetalheNotaFiscal.AppendLine("       SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.VL_COFINS) as TotalCofins,")
        sqlDetalheNotaFiscal.AppendLine("       SUM(TBL_NOTAS_FATURAMENTO_SERVICOS.Vl_ISS) as TotalImpostos,")
        sqlDetalheNotaFiscal.AppendLine("       TBL_NOTAS_FATURAMENTO_SERVICOS.AL_ISS as AliquotaISS,")
        sqlDetalheNotaFiscal.AppendLine("       TBL_CME.NR_TRIBUTACAO_ISSQN as TributacaoISSQN,")
        sqlDetalheNotaFiscal.AppendLine("       TBL_CME.CD_OPERACAO_FISCAL_BENEFICIO as CodigoOperacaoFiscalBenecicio")
        sqlDetalheNotaFiscal.AppendLine("FROM TBL_NOTAS_FATURAMENTO")
        ' Because of the inner joins, an invoice without a service row, a taker without a city, an
        ' unmatched series or a service without CME returns no row.
        sqlDetalheNotaFiscal.AppendLine("INNER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE =TBL_NOTAS_FATURAMENTO.CD_CLIENTE ")
        sqlDetalheNotaFiscal.AppendLine("INNER JOIN TBL_ENDERECO_CIDADES ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE")
        sqlDetalheNotaFiscal.AppendLine("INNER JOIN TBL_NOTAS_FATURAMENTO_SERVICOS ON TBL_NOTAS_FATURAMENTO_SERVICOS.CD_LANCAMENTO = TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO ")
        sqlDetalheNotaFiscal.AppendLine("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS ON TBL_NOTAS_FATURAMENTO.CD_SERIE_NF =  TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.CD_SERIE")
        sqlDetalheNotaFiscal.AppendLine("INNER JOIN TBL_CME ON TBL_CME.CD_CME = TBL_NOTAS_FATURAMENTO_SERVICOS.CD_CME")
        sqlDetalheNotaFiscal.AppendLine($"WHERE TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = {codigoLancamento}")

        ' AL_ISS and the two CME columns are grouped, so services with different rates or CMEs
        ' come back as separate rows.
        sqlDetalheNotaFiscal.AppendLine("GROUP BY ")
        sqlDetalheNotaFiscal.AppendLine("       TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO,")
        sqlDetalheNotaFiscal.AppendLine("	   DT_EMISSAO,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_NOTAS_FATURAMENTO.VL_SERVICOS,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_NOTAS_FATURAMENTO.VL_DESCONTO,")
        sqlDetalheNotaFiscal.AppendLine("       DS_CODIGO_LISTA,")
        sqlDetalheNotaFiscal.AppendLine("	   NR_SERIE_DANFE,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENTIDADES.NR_CPFCNPJ,")
        sqlDetalheNotaFiscal.AppendLine("	   DS_ENTIDADE,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENTIDADES.NR_INSCMUNICIPAL,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENTIDADES.NR_CEP,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENTIDADES.DS_ENDERECO,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENTIDADES.DS_BAIRRO,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENDERECO_CIDADES.DS_CIDADE,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENTIDADES.NR_NUMERO,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_ENTIDADES.DS_COMPLEMENTO,")
        sqlDetalheNotaFiscal.AppendLine("	   CONCAT(TBL_ENTIDADES.NR_DDD, TBL_ENTIDADES.NR_TELEFONE),")
        sqlDetalheNotaFiscal.AppendLine("	   DS_UF, ")
        sqlDetalheNotaFiscal.AppendLine("	   DS_ENDERECO_COBRANCA,")
        sqlDetalheNotaFiscal.AppendLine("	   DS_EMAIL,")
        sqlDetalheNotaFiscal.AppendLine("	   X_ENVIAR_DANFE_PDF,")
        sqlDetalheNotaFiscal.AppendLine("	   NR_DOCUMENTO,	   ")
        sqlDetalheNotaFiscal.AppendLine("	   NR_IE,")
        sqlDetalheNotaFiscal.AppendLine("	   NR_ULTIMA_NOTA,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_NOTAS_FATURAMENTO.VL_TOTAL,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_NOTAS_FATURAMENTO.DS_OBS,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_NOTAS_FATURAMENTO_SERVICOS.AL_ISS,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_CME.NR_TRIBUTACAO_ISSQN,")
        sqlDetalheNotaFiscal.AppendLine("	   TBL_CME.CD_OPERACAO_FISCAL_BENEFICIO")

        Return sqlDetalheNotaFiscal.ToString
    End Function

    ''' <summary>
    ''' Returns the keys of the company's and branch's invoices issued between the two dates
    ''' inclusive, optionally narrowed by series and document range.
    ''' </summary>
    Private Function RetornarSqlFiltrosGerarNFSe()
        Dim sqlFiltroNota As StringBuilder = New StringBuilder(412)

        sqlFiltroNota.AppendLine("SELECT CD_LANCAMENTO ")
        sqlFiltroNota.AppendLine("FROM TBL_NOTAS_FATURAMENTO")
        sqlFiltroNota.AppendLine("INNER JOIN TBL_EMPRESAS_FILIAIS ON TBL_EMPRESAS_FILIAIS.CD_FILIAL = TBL_NOTAS_FATURAMENTO.CD_FILIAL")
        sqlFiltroNota.AppendLine("INNER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE = TBL_EMPRESAS_FILIAIS.CD_ENTIDADE")
        ' Dates use the sortable s format, yyyy-MM-ddTHH:mm:ss, so the literal does not depend on
        ' the current culture.
        sqlFiltroNota.AppendLine($"WHERE DT_EMISSAO >= '{_dadosNotas.DataInicial.ToString("s")}' and ")
        sqlFiltroNota.AppendLine($"      DT_EMISSAO <= '{_dadosNotas.DataFinal.ToString("s")}' and")

        ' Each optional condition ends in "and", and the two mandatory conditions come last with
        ' no trailing "and", so any combination of optional filters yields valid SQL. A value of
        ' zero or less means no filter.
        If _dadosNotas.SerieNotaFiscal > 0 Then
            sqlFiltroNota.AppendLine($"	  CD_SERIE_NF = {_dadosNotas.SerieNotaFiscal} and")
        End If

        If _dadosNotas.DocumentoInicial > 0 Then
            sqlFiltroNota.AppendLine($"	  NR_DOCUMENTO >= {_dadosNotas.DocumentoInicial} and")
        End If

        If _dadosNotas.DocumentoFinal > 0 Then
            sqlFiltroNota.AppendLine($"	  NR_DOCUMENTO <= {_dadosNotas.DocumentoFinal} and")
        End If

        sqlFiltroNota.AppendLine($"	  TBL_NOTAS_FATURAMENTO.CD_EMPRESA = {_dadosNotas.CodigoEmpresa} and")
        sqlFiltroNota.AppendLine($"	  TBL_NOTAS_FATURAMENTO.CD_FILIAL = {_dadosNotas.CodigoFilial} ")

        Return sqlFiltroNota.ToString
    End Function

    ''' <summary>
    ''' Selects one column expression, aliased Filtro, from the service municipality and its state.
    ''' The result is read late-bound as Filtro, so renaming the alias breaks the read below.
    ''' </summary>
    Private Function ObterDadosPrestacaoServico(codigoLancamento As Integer, filtro As String)
        Dim sqlObterDadosServico As StringBuilder = New StringBuilder

        sqlObterDadosServico.AppendLine($"SELECT {filtro} AS Filtro")
        sqlObterDadosServico.AppendLine("FROM TBL_NOTAS_FATURAMENTO NOTA ")
        sqlObterDadosServico.AppendLine("INNER JOIN TBL_ENDERECO_CIDADES CIDADE ON CIDADE.CD_CIDADE = NOTA.CD_MUNICIPIO_SERVICO")
        sqlObterDadosServico.AppendLine("INNER JOIN TBL_ENDERECO_ESTADOS UF ON UF.CD_ESTADO = CIDADE.CD_ESTADO")
        sqlObterDadosServico.AppendLine($"WHERE NOTA.CD_LANCAMENTO = {codigoLancamento}")

        Dim objObterDadosServico = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Object)(sqlObterDadosServico.ToString)

        If (objObterDadosServico IsNot Nothing) Then
            Return objObterDadosServico.Filtro
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Reads one column of the branch's NFS-e configuration as T; filtro is inserted as a column
    ''' expression, so it must be valid SQL text.
    ''' </summary>
    Private Function ObterDadosConfiguracaoNfse(Of T)(codigoFilial As Integer, filtro As String)
        Dim sqlObterDadosEmpresa As StringBuilder = New StringBuilder

        sqlObterDadosEmpresa.AppendLine($"SELECT {filtro} FROM TBL_NFSE_CONFIGURACOES WHERE CD_FILIAL = {codigoFilial}")

        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of T)(sqlObterDadosEmpresa.ToString)
    End Function

    ''' <summary>
    ''' The regime column is listed first, ahead of *, and the scalar read is compared with 1: 1
    ''' stays 1 and any other value gives 0.
    ''' </summary>
    Private Function ObterOpcaoSimplesNacional(codigoEmpresa As Integer) As Integer
        Dim sql As StringBuilder = New StringBuilder
        sql.AppendLine($"SELECT NR_REGIME_TRIBUTACAO,* FROM TBL_EMPRESAS WHERE CD_EMPRESA = {codigoEmpresa}")

        Return IIf(RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(sql.ToString) = 1, 1, 0)
    End Function

    ''' <summary>
    ''' Service-list code of one service row of the invoice, reached through the row's material.
    ''' </summary>
    Private Function ObterCodigoItemServicoLista(codigoLancamento As Integer) As String
        Dim sql As StringBuilder = New StringBuilder
        sql.AppendLine("SELECT TOP 1 ITEM_LISTA.DS_CODIGO_LISTA FROM")
        sql.AppendLine("TBL_NOTAS_FATURAMENTO_SERVICOS ITEM ")
        sql.AppendLine("INNER JOIN TBL_MATERIAIS MATERIAL ON MATERIAL.CD_MATERIAL = ITEM.CD_SERVICO")
        sql.AppendLine("INNER JOIN TBL_SERVICOS_LISTA_SERVICOS ITEM_LISTA ON ITEM_LISTA.CD_LISTA = MATERIAL.CD_LISTA_SERVICO")
        sql.AppendLine($"WHERE ITEM.CD_LANCAMENTO = {codigoLancamento}")
        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)(sql.ToString)

    End Function

    ''' <summary>
    ''' Evaluates filtro as a column expression over one service row and its material. It supplies
    ''' both the national tax code and the service description.
    ''' </summary>
    Private Function ObterDadosServico(codigoLancamento As Integer, filtro As String) As String
        Dim sql As StringBuilder = New StringBuilder
        sql.AppendLine($"SELECT TOP 1 {filtro} FROM")
        sql.AppendLine("TBL_NOTAS_FATURAMENTO_SERVICOS ITEM ")
        sql.AppendLine("INNER JOIN TBL_MATERIAIS MATERIAL ON MATERIAL.CD_MATERIAL = ITEM.CD_SERVICO")
        sql.AppendLine("")
        sql.AppendLine($"WHERE ITEM.CD_LANCAMENTO = {codigoLancamento}")
        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)(sql.ToString)
    End Function

    ''' <summary>
    ''' True only when the taker's city CD_RAIS equals the fixed value below; a missing value
    ''' compares as an empty string in VB and gives False.
    ''' </summary>
    Private Function ValidarMunicipioRJ(codigoLancamento As Integer) As Boolean
        Dim query As StringBuilder = New StringBuilder
        query.AppendLine("SELECT CIDADE.CD_RAIS")
        query.AppendLine("FROM TBL_NOTAS_FATURAMENTO NOTA")
        query.AppendLine("INNER JOIN TBL_ENTIDADES ENTIDADE ON ENTIDADE.CD_ENTIDADE = NOTA.CD_CLIENTE")
        query.AppendLine("INNER JOIN TBL_ENDERECO_CIDADES CIDADE ON CIDADE.CD_CIDADE = ENTIDADE.CD_CIDADE")
        query.AppendLine($"WHERE CD_LANCAMENTO = {codigoLancamento}")

        Dim objValidarMunicipioRj = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)(query.ToString)

        Return IIf(objValidarMunicipioRj = "3304557", True, False)
    End Function

    ''' <summary>
    ''' The flag picks which sum is selected, and the LEFT JOIN keeps a row for an invoice with no
    ''' services.
    ''' </summary>
    Private Function ObterValorImpostos(codigoLancamento As Integer, obterValorOutras As Boolean) As Decimal
        Dim sql As StringBuilder = New StringBuilder

        sql.AppendLine("SELECT")
        If (obterValorOutras) Then
            sql.AppendLine("	    SUM(VL_OUTRAS_DEDUCOES) as ValorOutrasDeducoe")
        Else
            sql.AppendLine("      (SUM(VL_ISS_RETIDO+VL_INSS_RETIDO+TBL_NOTAS_FATURAMENTO_SERVICOS.VL_IRRF+TBL_NOTAS_FATURAMENTO_SERVICOS.VL_CSLL+TBL_NOTAS_FATURAMENTO_SERVICOS.VL_PIS+TBL_NOTAS_FATURAMENTO_SERVICOS.VL_COFINS)) AS Total_Impostos")
        End If
        sql.AppendLine("FROM TBL_NOTAS_FATURAMENTO")
        sql.AppendLine("LEFT JOIN TBL_NOTAS_FATURAMENTO_SERVICOS ON TBL_NOTAS_FATURAMENTO_SERVICOS.CD_LANCAMENTO = TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO")
        sql.AppendLine($"WHERE TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = {codigoLancamento} ")

        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Decimal)(sql.ToString)
    End Function

    ''' <summary>
    ''' Returns the first item discount found for the invoice; other service rows are ignored.
    ''' </summary>
    Private Function ObterValorDescontoServicos(codigoLancamento As Integer) As Decimal
        Dim sql As StringBuilder = New StringBuilder(100)
        sql.AppendLine("SELECT TOP 1 VL_DESCONTO_ITEM ")
        sql.AppendLine("FROM TBL_NOTAS_FATURAMENTO_SERVICOS ")
        sql.AppendLine($"WHERE CD_LANCAMENTO = {codigoLancamento}")

        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Decimal)(sql.ToString)
    End Function

    ''' <summary>
    ''' Services without a linked work are dropped by the inner join, and a Nothing result becomes
    ''' an empty string.
    ''' </summary>
    Private Function ObterDadosObraServico(codigoLancamento As Integer) As String
        Dim sql As StringBuilder = New StringBuilder(177)
        sql.AppendLine("SELECT NR_CD_OBRA")
        sql.AppendLine("FROM TBL_NOTAS_FATURAMENTO_SERVICOS SERVICO")
        sql.AppendLine("INNER JOIN TBL_OBRAS OBRA ON OBRA.CD_OBRA = SERVICO.CD_OBRA ")
        sql.AppendLine($"WHERE CD_LANCAMENTO = {codigoLancamento}")
        Dim numeroCnoObraServico As String = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)(sql.ToString)

        Return IIf(numeroCnoObraServico IsNot Nothing, numeroCnoObraServico, "")
    End Function

    ''' <summary>
    ''' Formats with two decimals and strips both group and decimal separators, so the result is a
    ''' whole number of cents: 1234.5 prints as 1,234.50 or 1.234,50 depending on culture, and both
    ''' become 123450.
    ''' </summary>
    Private Function SubstituirDecimal(valor As Decimal) As String
        Return valor.ToString("N2").Replace(",", "").Replace(".", "")
    End Function

    ''' <summary>
    ''' Runs the filter query once, and the same key list feeds both the detail loop and the
    ''' trailer.
    ''' </summary>
    Public Sub GerarArquivo()

        ' Append is False, so an existing file of this name in the folder is overwritten; the
        ' system default encoding is used.
        Dim arquivo As New StreamWriter(_dadosNotas.CaminhoArquivo & "\NotasNFSeRioDeJaneiro.txt", False, System.Text.Encoding.Default)
        Dim notas As List(Of Integer) = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Integer)(RetornarSqlFiltrosGerarNFSe)

        arquivo.WriteLine(GerarHeader())

        For i = 0 To notas.Count - 1
            arquivo.WriteLine(GerarDetalhesTipo20(notas(i)))
        Next

        arquivo.WriteLine(GerarTrailer(notas))

        ' Closing flushes the buffered lines, and the tree node is added only after the file is
        ' complete.
        arquivo.Close()

        ' Reports the written path on the export form's tree view through the form's default
        ' instance.
        frm_Exportar_RPS.TreeView.Nodes.Add("Arquivo Gerado: " & _dadosNotas.CaminhoArquivo & "\NotasNFSeRioDeJaneiro.txt")
    End Sub
End Class

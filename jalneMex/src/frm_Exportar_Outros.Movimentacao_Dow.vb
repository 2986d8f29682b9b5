' Exports item-level invoice movements, limited to products whose brand description contains DOW,
' to an XML file named MovimentacaoDow.xml in the folder typed into txt_Caminho_Arquivo.
' gerarMovimentacaoDow runs three SQL queries, for sales invoices, other issued notes and coupons.
' It builds each query by appending the caller's filter to a montarSQL function's text, after
' rewriting the filter's unqualified column names for that query's table. The rows are
' concatenated in that order and written as one Nota element per row, then the result and elapsed
' time are reported in the form's TreeView and status bar. montarSqlEstoqueDow builds a
' stock-balance query that ends in AND, so whoever uses it must append a condition.
Imports Microsoft.SqlServer
Imports System.Xml
Imports Microsoft.VisualBasic
Imports nMivorio.Global.Sistema
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor.ExportacaoDados
Imports Mivorio.Empresarial.DBO

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds MovimentacaoDow.xml from the three queries. filtro must be a SQL condition that can
    ''' follow AND and may use DT_LANCAMENTO, CD_FILIAL = and CD_EMPRESA =, which get qualified per
    ''' query. Any exception inside the Try is reported through Procedures.Trata_Erros rather than
    ''' rethrown.
    ''' </summary>
    Private Sub gerarMovimentacaoDow(ByVal filtro As System.Text.StringBuilder)

        Dim strQuery As New System.Text.StringBuilder
        ' The file name is fixed, so each run overwrites the previous export in the same folder.
        Dim strNomeArquivo As String = txt_Caminho_Arquivo.Text & "\" & "MovimentacaoDow.xml"
        ' The writer is created before the Try, so a bad folder path raises here and reaches the
        ' caller instead of Trata_Erros.
        Dim xmlArquivo As New XmlTextWriter(strNomeArquivo, System.Text.Encoding.UTF8)

        Dim listaMovimentacaoItens As New List(Of MovimentacaoDow)()
        Dim listaMovimentacaoVendas As New List(Of MovimentacaoDow)()
        Dim listaMovimentacaoOutrasNotas As New List(Of MovimentacaoDow)()
        Dim listaMovimentacaoCupons As New List(Of MovimentacaoDow)()

        Dim repositorio As New Mivorio.Empresarial.Repositorio.RepositorioBase()

        Dim dataHoraInicio As Date = Now()
        ' Being Static, this keeps its value between calls, but it is reassigned before each use,
        ' so earlier runs do not affect the elapsed time.
        Static dataHoraFim As Date
        Dim tempoEstimado As TimeSpan
        Dim contador As Integer = 0

        Try

            'Busco as vendas
            strQuery.Append(String.Format("{0} AND {1}", montarSQLVendasDow(), filtro.ToString.Replace("DT_LANCAMENTO", "TBL_NOTAS_FATURAMENTO.DT_EMISSAO").Replace("CD_FILIAL =", "TBL_NOTAS_FATURAMENTO.CD_FILIAL ="). _
               Replace("CD_EMPRESA =", "TBL_NOTAS_FATURAMENTO.CD_EMPRESA =")))
            ' The filter was rewritten just above. For example, "DT_LANCAMENTO >= '...' AND
            ' CD_FILIAL = 3" becomes "TBL_NOTAS_FATURAMENTO.DT_EMISSAO >= '...' AND
            ' TBL_NOTAS_FATURAMENTO.CD_FILIAL = 3". Only the exact text "CD_FILIAL =" with one
            ' space is qualified, so "CD_FILIAL=3" would stay ambiguous across the joined tables.
            listaMovimentacaoVendas = repositorio.BuscarTodosPorQuery(Of MovimentacaoDow)(strQuery.ToString).ToList
            ' Clearing lets the same builder hold the next query. Without it, the second query
            ' would be appended to the first.
            strQuery.Clear()

            ' The merged list keeps the order sales, other notes, coupons, and the XML follows
            ' that order.
            listaMovimentacaoItens.AddRange(listaMovimentacaoVendas)

            'Busco as outras notas
            strQuery.Append(String.Format("{0} AND {1}", montarSQLOutrasNotasDow(), filtro.ToString.Replace("DT_LANCAMENTO", "TBL_NOTAS_EMITIDAS.DT_EMISSAO").Replace("CD_FILIAL =", "TBL_NOTAS_EMITIDAS.CD_FILIAL ="). _
                Replace("CD_EMPRESA =", "TBL_NOTAS_EMITIDAS.CD_EMPRESA =")))
            ' Same rewrite as for sales, but against TBL_NOTAS_EMITIDAS, whose date column is
            ' DT_EMISSAO.
            listaMovimentacaoOutrasNotas = repositorio.BuscarTodosPorQuery(Of MovimentacaoDow)(strQuery.ToString).ToList
            strQuery.Clear()

            listaMovimentacaoItens.AddRange(listaMovimentacaoOutrasNotas)

            'Busco os cupons
            strQuery.Append(String.Format("{0} AND {1}", montarSQLCupomDow(), filtro.ToString.Replace("DT_LANCAMENTO", "TBL_PDV.DT_LANCAMENTO").Replace("CD_FILIAL =", "TBL_PDV.CD_FILIAL =").Replace("CD_EMPRESA =", "TBL_PDV.CD_EMPRESA =")))
            ' For coupons the date column keeps the name DT_LANCAMENTO and is only qualified with
            ' TBL_PDV.
            listaMovimentacaoCupons = repositorio.BuscarTodosPorQuery(Of MovimentacaoDow)(strQuery.ToString).ToList
            strQuery.Clear()

            listaMovimentacaoItens.AddRange(listaMovimentacaoCupons)

            ' Nothing is written until all three queries succeed, so a query failure leaves only
            ' the empty file the writer created.
            xmlArquivo.WriteStartDocument()
            ' The root EDI element carries the xsi, xsd and default namespace declarations as
            ' plain attributes.
            xmlArquivo.WriteStartElement("EDI")
            xmlArquivo.WriteAttributeString("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance")
            xmlArquivo.WriteAttributeString("xmlns:xsd", "http://www.w3.org/2001/XMLSchema")
            xmlArquivo.WriteAttributeString("xmlns", "urn:das-edi-schema")

            xmlArquivo.WriteStartElement("Cabecalho")
            ' Version and type are written as fixed literal codes.
            xmlArquivo.WriteElementString("Versao", "01")
            xmlArquivo.WriteElementString("Tipo", "00")
            xmlArquivo.WriteEndElement()

            xmlArquivo.WriteStartElement("Informacao")
            xmlArquivo.WriteStartElement("Notas")

            'MOVIMENTACAO'
            For Each itemeMovimentacao In listaMovimentacaoItens
                'NOTAS'
                xmlArquivo.WriteStartElement("Nota")

                'EMISSOR'
                xmlArquivo.WriteStartElement("Emissor")
                ' Each database row becomes its own Nota. An invoice with three matching items
                ' yields three Nota elements that repeat the same emitter and customer data.
                xmlArquivo.WriteElementString("CNPJ_Emissor", UtilitarioTexto.RemoverFormatacaoCnpjCpf(itemeMovimentacao.cnpj))
                xmlArquivo.WriteElementString("Razao_Social", itemeMovimentacao.razaoSocial)
                xmlArquivo.WriteEndElement()

                'DADOS FATURAMENTO'
                xmlArquivo.WriteStartElement("DadosFaturamento")
                xmlArquivo.WriteElementString("Numero_NF", itemeMovimentacao.numeroDocumento)
                xmlArquivo.WriteElementString("Serie_NF", itemeMovimentacao.serieDocumento)
                xmlArquivo.WriteElementString("Data_Emissao_NF", itemeMovimentacao.dataEmissao.ToString("yyy-MM-dd"))
                xmlArquivo.WriteElementString("Tipo_Operacao", itemeMovimentacao.tipoOperacao)
                xmlArquivo.WriteElementString("Forma_Pagamento", itemeMovimentacao.formaPagamento)
                xmlArquivo.WriteElementString("Data_Vencimento_NF", itemeMovimentacao.dataEmissao.ToString("yyy-MM-dd"))
                xmlArquivo.WriteEndElement()

                ' In VB, comparing a String with Nothing treats Nothing as empty, so both null and
                ' empty seller documents skip the Vendedor block.
                If itemeMovimentacao.cpfcnpjVendedor <> Nothing Then
                    ' The Vendedor element is written only when the stripped document has exactly
                    ' 11 characters. Any other length omits it entirely.
                    If UtilitarioTexto.RemoverFormatacaoCnpjCpf(itemeMovimentacao.cpfcnpjVendedor).Length = 11 Then
                        'VENDEDOR'
                        xmlArquivo.WriteStartElement("Vendedor")
                        xmlArquivo.WriteElementString("CPF_Vendedor", UtilitarioTexto.RemoverFormatacaoCnpjCpf(itemeMovimentacao.cpfcnpjVendedor))
                        xmlArquivo.WriteElementString("Nome_Sobrenome_Vendedor", itemeMovimentacao.nomeVendedor)
                        xmlArquivo.WriteEndElement()
                    End If
                End If

                'RECEBEDOR'
                xmlArquivo.WriteStartElement("Recebedor")
                xmlArquivo.WriteStartElement("CNPJ_CPF_Recebedor")
                ' The child element name depends on the stripped customer document. A length of 11
                ' gives CPF, and any other length, including empty, gives CNPJ.
                xmlArquivo.WriteElementString(If(UtilitarioTexto.RemoverFormatacaoCnpjCpf(itemeMovimentacao.cpfcnpjCliente).Length = 11, "CPF", "CNPJ"), UtilitarioTexto.RemoverFormatacaoCnpjCpf(itemeMovimentacao.cpfcnpjCliente))
                xmlArquivo.WriteEndElement()

                ' This uses the same length-11 test as above, so CPF pairs with Tipo_Recebedor 0
                ' and CNPJ with 1.
                If UtilitarioTexto.RemoverFormatacaoCnpjCpf(itemeMovimentacao.cpfcnpjCliente).Length = 11 Then
                    xmlArquivo.WriteElementString("Tipo_Recebedor", "0")
                Else
                    xmlArquivo.WriteElementString("Tipo_Recebedor", "1")
                End If

                xmlArquivo.WriteElementString("RazaoSocial_Recebedor", itemeMovimentacao.razaoSocialCliente)
                xmlArquivo.WriteElementString("IE_Recebedor", Funcoes.ObterSomenteNumeros(itemeMovimentacao.ieCliente))
                xmlArquivo.WriteElementString("Telefone_Recebedor", itemeMovimentacao.telefoneCliente)

                ' Mid keeps at most the first 60 characters. A 75-character address is cut to 60,
                ' and shorter ones pass unchanged.
                xmlArquivo.WriteElementString("Email_Recebedor", Mid(itemeMovimentacao.emailCliente, 1, 60))
                xmlArquivo.WriteEndElement()

                'ENDERECO RECEBEDOR'
                xmlArquivo.WriteStartElement("EnderecoRecebedor")
                xmlArquivo.WriteElementString("Tipo_Endereco_Recebedor", "0")
                xmlArquivo.WriteElementString("CEP_Recebedor", Funcoes.ObterSomenteNumeros(itemeMovimentacao.cepCliente))
                xmlArquivo.WriteElementString("CodMunicipio_Recebedor", itemeMovimentacao.codigoMunicipioCliente)
                xmlArquivo.WriteElementString("UF_Recebedor", itemeMovimentacao.ufCliente)
                xmlArquivo.WriteElementString("Municipio_Recebedor", itemeMovimentacao.municipioCliente)
                xmlArquivo.WriteElementString("Logradouro_Recebedor", itemeMovimentacao.enderecoCliente)
                xmlArquivo.WriteElementString("Numero_Recebedor", itemeMovimentacao.numeroEnderecoCliente)
                xmlArquivo.WriteElementString("Complemento_Recebedor", itemeMovimentacao.complementoEnderecoCliente)
                xmlArquivo.WriteElementString("Bairro_Recebedor", itemeMovimentacao.bairroCliente)
                xmlArquivo.WriteElementString("Fazenda_Recebedor", itemeMovimentacao.enderecoCliente)
                ' The state registration is reused for the Fazenda fields, and only its digits are
                ' kept.
                xmlArquivo.WriteElementString("IE_Fazenda_Recebedor", Funcoes.ObterSomenteNumeros(itemeMovimentacao.ieCliente))

                xmlArquivo.WriteElementString("Telefone_endereco_Recebedor", itemeMovimentacao.telefoneCliente)

                xmlArquivo.WriteElementString("Email_Fazenda_Recebedor", Mid(itemeMovimentacao.emailCliente, 1, 60))
                xmlArquivo.WriteEndElement()

                'PRODUTO'
                xmlArquivo.WriteStartElement("Produto")
                xmlArquivo.WriteElementString("Codigo_Produto", itemeMovimentacao.codigoProduto)

                xmlArquivo.WriteElementString("Descricao_Produto", itemeMovimentacao.descricaoProduto)
                ' Only the digits of the CFOP text are kept, so a value such as "5.102" would
                ' become "5102".
                xmlArquivo.WriteElementString("Codigo_tipo_NF", Funcoes.ObterSomenteNumeros(itemeMovimentacao.descricaoCFOP))
                ' The nature description is limited to 60 characters, as with the e-mail.
                xmlArquivo.WriteElementString("Descricao_tipo_NF", Mid(itemeMovimentacao.naturezaOperacao, 1, 60))
                xmlArquivo.WriteElementString("Unidade_Medida", itemeMovimentacao.unidadeMedida)
                ' Rounding keeps three decimals, and the comma swap forces a dot separator under a
                ' comma-decimal culture. For example, 12.34567 rounds to 12.346, which may print
                ' as "12,346" and is written as "12.346".
                xmlArquivo.WriteElementString("Quantidade_Faturada", Decimal.Round(itemeMovimentacao.quantidadeFaturada, 3).ToString.Replace(",", "."))
                ' "#0.00" has no thousands grouping, so 1234.5 prints as "1234,50" or "1234.50"
                ' and always ends up as "1234.50". Zero gives "0.00".
                xmlArquivo.WriteElementString("Valor_Total", Format(itemeMovimentacao.valorTotal, "#0.00").Replace(",", "."))
                xmlArquivo.WriteElementString("Valor_Desconto", Format(itemeMovimentacao.valorDesconto, "#0.00").Replace(",", "."))
                ' Unit price uses three decimals, so 7.5 is written as "7.500".
                xmlArquivo.WriteElementString("Valor_unitario", Format(itemeMovimentacao.valorUnitario, "#0.000").Replace(",", "."))

                xmlArquivo.WriteEndElement()

                ' This closes Nota. The earlier WriteEndElement closed Produto, and the order must
                ' mirror the start calls or the writer throws.
                xmlArquivo.WriteEndElement()
                contador += 1
            Next

            ' These three closes end Notas, Informacao and EDI, in reverse order of opening.
            xmlArquivo.WriteEndElement() 'NOTAS'
            xmlArquivo.WriteEndElement() 'INFORMACOES'

            xmlArquivo.WriteEndElement() 'EDI'

            ' Close flushes and releases the file before the summary is shown, so the file is
            ' complete when the success message appears.
            xmlArquivo.Close()
            dataHoraFim = Now()

            tempoEstimado = dataHoraFim.Subtract(dataHoraInicio)

            TreeView.Nodes.Add("Informações Arquivo Movimentação.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & "MovimentacaoDow.xml")
            ' Both figures are totals of the same span, not minutes plus remaining seconds. A
            ' 90-second run shows 1.500000 minutes and 90.000000 seconds.
            TreeView.Nodes.Add("Tempo decorrido: " & tempoEstimado.TotalMinutes.ToString("0.000000") & " minutos e " & tempoEstimado.TotalSeconds.ToString("0.000000") & " segundos")
            ' This count is the number of rows, meaning item lines, across all three sources, not
            ' the number of distinct invoices.
            TreeView.Nodes.Add("Número de Produtos Gerados: " & listaMovimentacaoItens.Count)
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")
            Variaveis.st_Status.Text = "Pronto."

        Catch ee As Exception
            ' Closing here releases the file handle. Whatever elements were already written stay
            ' in the file.
            xmlArquivo.Close()
            ' The method name from reflection is appended so the error report identifies where it
            ' happened.
            Procedures.Trata_Erros(ee.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a stock query for brand-filtered active materials, with the branch's name and
    ''' document joined through TBL_EMPRESAS_FILIAIS. dataLancamento is placed into the text after
    ''' Funcoes.FormatStandardDateTime.
    ''' </summary>
    Private Function montarSqlEstoqueDow(ByVal dataLancamento As String) As String

        Dim strQuery As New System.Text.StringBuilder

        strQuery.Append("SELECT SEL_MATERIAIS_ESTOQUE.CD_MATERIAL AS CODIGOPRODUTO, SEL_MATERIAIS_ESTOQUE.DS_MATERIAL AS DESCRICAOPRODUTO, SEL_MATERIAIS_ESTOQUE.DS_UNIDADE AS DESCRICAOUNIDADEMEDIDA, ")
        strQuery.Append("TBL_ENTIDADES.DS_ENTIDADE AS RAZAOSOCIAL, TBL_ENTIDADES.NR_CPFCNPJ AS CNPJ, ISNULL((SELECT TOP 1 NR_SALDO FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE  ")
        strQuery.Append("WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL)  ")
        ' The subquery takes the balance from the kardex row with the highest CD_CONTADOR,
        ' counting only positive counters dated on or before dataLancamento, for the same company,
        ' branch and material. ISNULL turns "no such row" into 0.
        strQuery.Append(String.Format("AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <={0}) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0) AS QUANTIDADEESTOQUE ", Funcoes.FormatStandardDateTime(dataLancamento)))
        strQuery.Append(" FROM SEL_MATERIAIS_ESTOQUE ")
        strQuery.Append("INNER JOIN TBL_EMPRESAS_FILIAIS ON TBL_EMPRESAS_FILIAIS.CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL ")
        strQuery.Append("INNER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE = TBL_EMPRESAS_FILIAIS.CD_ENTIDADE ")
        ' The text ends in "AND ", so a condition must be appended before it can run.
        strQuery.Append(" WHERE SEL_MATERIAIS_ESTOQUE.DS_MARCA LIKE '%DOW%' AND SEL_MATERIAIS_ESTOQUE.X_ATIVO = 1 AND ")

        Return strQuery.ToString

    End Function

    ''' <summary>
    ''' Returns a sales-invoice item query without its filter. The column aliases match the
    ''' MovimentacaoDow members read in gerarMovimentacaoDow, so renaming either side breaks the
    ''' pairing.
    ''' </summary>
    Private Function montarSQLVendasDow() As String

        Dim strQuery As New System.Text.StringBuilder

        'Vendas'
        strQuery.Append("SELECT ENTIDADEFILIAL.NR_CPFCNPJ AS cnpj, ENTIDADEFILIAL.DS_ENTIDADE AS razaoSocial, TBL_NOTAS_FATURAMENTO.NR_DOCUMENTO AS numeroDocumento, TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.NR_SERIE_DANFE AS serieDocumento,  ")
        ' Every sales row gets the constant tipoOperacao 1.
        strQuery.Append("TBL_NOTAS_FATURAMENTO.DT_EMISSAO AS dataEmissao, 1 AS tipoOperacao, TBL_FINANCEIRO_FORMAS_PAGAMENTO.CD_TIPO_PAGAMENTO AS formaPagamento, ")
        ' tipoCliente uses DATALENGTH, which counts bytes of the stored value, so only an 11-byte
        ' document gives '0'. The XML instead recomputes the type from the stripped text.
        strQuery.Append("TBL_ENTIDADES.NR_CPFCNPJ AS cpfcnpjCliente, CASE WHEN DATALENGTH(TBL_ENTIDADES.NR_CPFCNPJ) = 11 THEN '0' ELSE '1' END AS tipoCliente, TBL_ENTIDADES.DS_ENTIDADE AS razaoSocialCliente, ")
        strQuery.Append("TBL_ENTIDADES.NR_IE AS ieCliente, TBL_ENTIDADES.NR_TELEFONE AS telefoneCliente, TBL_ENTIDADES.DS_EMAIL AS emailCliente, TBL_ENTIDADES.NR_CEP AS cepCliente, TBL_ENDERECO_CIDADES.CD_RAIS AS codigoMunicipioCliente, ")
        strQuery.Append("TBL_ENDERECO_CIDADES.DS_UF AS ufCliente, TBL_ENDERECO_CIDADES.DS_CIDADE AS municipioCliente, TBL_ENTIDADES.DS_ENDERECO AS enderecoCliente, TBL_ENTIDADES.NR_NUMERO AS numeroEnderecoCliente, ")
        strQuery.Append("TBL_ENTIDADES.DS_COMPLEMENTO AS complementoEnderecoCliente, TBL_ENTIDADES.DS_BAIRRO AS bairroCliente, TBL_ENTIDADES.NR_TELEFONE AS telefoneCliente, TBL_MATERIAIS.CD_MATERIAL AS codigoProduto, ")
        strQuery.Append("TBL_MATERIAIS.DS_MATERIAL AS descricaoProduto, TBL_NOTAS_FATURAMENTO_ITENS.DS_CFOP AS descricaoCFOP, (SELECT TOP 1 TBL_CFOP.DS_NATUREZA_RESUMIDA FROM TBL_CFOP ")
        ' When several CFOP rows match the item's code, either in the inside or outside column,
        ' the one with the lowest CD_CFOP supplies the description. No match gives NULL.
        strQuery.Append("WHERE (TBL_CFOP.DS_CFOP_DENTRO = TBL_NOTAS_FATURAMENTO_ITENS.DS_CFOP OR TBL_CFOP.DS_CFOP_FORA = TBL_NOTAS_FATURAMENTO_ITENS.DS_CFOP) ORDER BY CD_CFOP ASC) AS naturezaOperacao, ")
        strQuery.Append("TBL_MATERIAIS_UNIDADE.DS_ABREVIATURA AS unidadeMedida, TBL_NOTAS_FATURAMENTO_ITENS.NR_QUANTIDADE AS quantidadeFaturada, TBL_NOTAS_FATURAMENTO_ITENS.VL_TOTAL AS valorTotal, ")
        strQuery.Append("TBL_NOTAS_FATURAMENTO_ITENS.VL_DESCONTO_ITEM AS valorDesconto, TBL_NOTAS_FATURAMENTO_ITENS.VL_UNITARIO AS valorUnitario, VENDEDOR.DS_ENTIDADE AS nomeVendedor, VENDEDOR.NR_CPFCNPJ as cpfcnpjVendedor, ")
        strQuery.Append("TBL_NOTAS_FATURAMENTO.CD_FILIAL, TBL_NOTAS_FATURAMENTO.CD_EMPRESA, TBL_MATERIAIS.X_ATIVO ")
        strQuery.Append("FROM TBL_NOTAS_FATURAMENTO ")
        strQuery.Append("INNER JOIN TBL_NOTAS_FATURAMENTO_ITENS ON TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = TBL_NOTAS_FATURAMENTO_ITENS.CD_LANCAMENTO ")
        strQuery.Append("INNER JOIN TBL_MATERIAIS ON TBL_MATERIAIS.CD_MATERIAL = TBL_NOTAS_FATURAMENTO_ITENS.CD_MATERIAL ")
        strQuery.Append("INNER JOIN TBL_MATERIAIS_MARCA ON TBL_MATERIAIS_MARCA.CD_MARCA = TBL_MATERIAIS.CD_MARCA ")
        strQuery.Append("INNER JOIN TBL_EMPRESAS_FILIAIS ON TBL_EMPRESAS_FILIAIS.CD_FILIAL = TBL_NOTAS_FATURAMENTO.CD_FILIAL ")
        ' TBL_ENTIDADES appears twice. The alias ENTIDADEFILIAL is the issuing branch, and the
        ' unaliased copy joined on CD_CLIENTE is the customer.
        strQuery.Append("INNER JOIN TBL_ENTIDADES ENTIDADEFILIAL ON ENTIDADEFILIAL.CD_ENTIDADE = TBL_EMPRESAS_FILIAIS.CD_ENTIDADE ")
        strQuery.Append("INNER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE = TBL_NOTAS_FATURAMENTO.CD_CLIENTE ")
        strQuery.Append("INNER JOIN TBL_ENDERECO_CIDADES ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE ")
        strQuery.Append("INNER JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO ON TBL_FINANCEIRO_FORMAS_PAGAMENTO.CD_FORMA_PAGAMENTO = TBL_NOTAS_FATURAMENTO.CD_FORMA_PAGAMENTO ")
        strQuery.Append("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS ON TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.CD_SERIE = TBL_NOTAS_FATURAMENTO.CD_SERIE_NF ")
        ' Unit and seller are LEFT joins, so items without them still appear with NULLs. Any other
        ' missing joined row, such as city, payment form or series, drops the item.
        strQuery.Append("LEFT JOIN TBL_MATERIAIS_UNIDADE ON TBL_MATERIAIS_UNIDADE.CD_UNIDADE = TBL_MATERIAIS.CD_UNIDADE ")
        strQuery.Append("LEFT JOIN TBL_ENTIDADES VENDEDOR ON VENDEDOR.CD_ENTIDADE = TBL_NOTAS_FATURAMENTO.CD_VENDEDOR ")
        ' Only invoices with CD_STATUS 2 are taken. The trailing space lets the caller's " AND"
        ' follow directly.
        strQuery.Append("WHERE TBL_MATERIAIS_MARCA.DS_MARCA LIKE '%DOW%' AND TBL_NOTAS_FATURAMENTO.CD_STATUS = 2 ")

        Return strQuery.ToString

    End Function

    ''' <summary>
    ''' Returns the other-notes item query. It has the same column list as the sales query, so the
    ''' rows merge into one list, but the customer is taken from CD_ENTIDADE.
    ''' </summary>
    Private Function montarSQLOutrasNotasDow() As String

        Dim strQuery As New System.Text.StringBuilder

        'Outras Notas'
        strQuery.Append("SELECT ENTIDADEFILIAL.NR_CPFCNPJ AS cnpj, ENTIDADEFILIAL.DS_ENTIDADE AS razaoSocial, TBL_NOTAS_EMITIDAS.NR_DOCUMENTO AS numeroDocumento, TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.NR_SERIE_DANFE AS serieDocumento, ")
        ' tipoOperacao comes from the document type here: CD_OPERACAO 1 maps to 0, and any other
        ' value maps to 1.
        strQuery.Append("TBL_NOTAS_EMITIDAS.DT_EMISSAO AS dataEmissao, CASE WHEN TBL_TIPO_DOCUMENTOS.CD_OPERACAO = 1 THEN 0 ELSE 1 END AS tipoOperacao, TBL_FINANCEIRO_FORMAS_PAGAMENTO.CD_TIPO_PAGAMENTO AS formaPagamento, TBL_ENTIDADES.NR_CPFCNPJ AS cpfcnpjCliente,  ")
        strQuery.Append("CASE WHEN DATALENGTH(TBL_ENTIDADES.NR_CPFCNPJ) = 11 THEN '0' ELSE '1' END AS tipoCliente, TBL_ENTIDADES.DS_ENTIDADE AS razaoSocialCliente, TBL_ENTIDADES.NR_IE AS ieCliente, TBL_ENTIDADES.NR_TELEFONE AS telefoneCliente,  ")
        strQuery.Append("TBL_ENTIDADES.DS_EMAIL AS emailCliente, TBL_ENTIDADES.NR_CEP AS cepCliente, TBL_ENDERECO_CIDADES.CD_RAIS AS codigoMunicipioCliente, TBL_ENDERECO_CIDADES.DS_UF AS ufCliente, TBL_ENDERECO_CIDADES.DS_CIDADE AS municipioCliente,  ")
        strQuery.Append("TBL_ENTIDADES.DS_ENDERECO AS enderecoCliente, TBL_ENTIDADES.NR_NUMERO AS numeroEnderecoCliente, TBL_ENTIDADES.DS_COMPLEMENTO AS complementoEnderecoCliente, TBL_ENTIDADES.DS_BAIRRO AS bairroCliente,  ")
        strQuery.Append("TBL_ENTIDADES.NR_TELEFONE AS telefoneCliente, TBL_MATERIAIS.CD_MATERIAL AS codigoProduto, TBL_MATERIAIS.DS_MATERIAL AS descricaoProduto, TBL_NOTAS_EMITIDAS_ITENS.DS_CFOP AS descricaoCFOP, ")
        strQuery.Append("(SELECT TOP 1 TBL_CFOP.DS_NATUREZA_RESUMIDA FROM TBL_CFOP WHERE (TBL_CFOP.DS_CFOP_DENTRO = TBL_NOTAS_EMITIDAS_ITENS.DS_CFOP OR TBL_CFOP.DS_CFOP_FORA = TBL_NOTAS_EMITIDAS_ITENS.DS_CFOP) ORDER BY CD_CFOP ASC) AS naturezaOperacao,  ")
        strQuery.Append("TBL_MATERIAIS_UNIDADE.DS_ABREVIATURA AS unidadeMedida, TBL_NOTAS_EMITIDAS_ITENS.NR_QUANTIDADE AS quantidadeFaturada, TBL_NOTAS_EMITIDAS_ITENS.VL_TOTAL AS valorTotal, TBL_NOTAS_EMITIDAS_ITENS.VL_DESCONTO_ITEM AS valorDesconto, ")
        strQuery.Append("TBL_NOTAS_EMITIDAS_ITENS.VL_UNITARIO AS valorUnitario, VENDEDOR.DS_ENTIDADE AS nomeVendedor, VENDEDOR.NR_CPFCNPJ as cpfcnpjVendedor, TBL_NOTAS_EMITIDAS.CD_FILIAL, TBL_NOTAS_EMITIDAS.CD_EMPRESA, TBL_MATERIAIS.X_ATIVO ")
        strQuery.Append("FROM TBL_NOTAS_EMITIDAS  ")
        strQuery.Append("INNER JOIN TBL_NOTAS_EMITIDAS_ITENS ON TBL_NOTAS_EMITIDAS.CD_NOTA = TBL_NOTAS_EMITIDAS_ITENS.CD_NOTA ")
        strQuery.Append("INNER JOIN TBL_MATERIAIS ON TBL_MATERIAIS.CD_MATERIAL = TBL_NOTAS_EMITIDAS_ITENS.CD_MATERIAL ")
        strQuery.Append("INNER JOIN TBL_MATERIAIS_MARCA ON TBL_MATERIAIS_MARCA.CD_MARCA = TBL_MATERIAIS.CD_MARCA ")
        strQuery.Append("INNER JOIN TBL_EMPRESAS_FILIAIS ON TBL_EMPRESAS_FILIAIS.CD_FILIAL = TBL_NOTAS_EMITIDAS.CD_FILIAL ")
        strQuery.Append("INNER JOIN TBL_ENTIDADES ENTIDADEFILIAL ON ENTIDADEFILIAL.CD_ENTIDADE = TBL_EMPRESAS_FILIAIS.CD_ENTIDADE ")
        strQuery.Append("INNER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE = TBL_NOTAS_EMITIDAS.CD_ENTIDADE ")
        strQuery.Append("INNER JOIN TBL_ENDERECO_CIDADES ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE ")
        ' The document-type join is an INNER join, so notes whose type is missing from
        ' TBL_TIPO_DOCUMENTOS are not exported.
        strQuery.Append("INNER JOIN TBL_TIPO_DOCUMENTOS ON TBL_TIPO_DOCUMENTOS.CD_TIPODOCUMENTO = TBL_NOTAS_EMITIDAS.CD_TIPODOCUMENTO ")
        strQuery.Append("INNER JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO ON TBL_FINANCEIRO_FORMAS_PAGAMENTO.CD_FORMA_PAGAMENTO = TBL_NOTAS_EMITIDAS.CD_FORMA_PAGAMENTO ")
        strQuery.Append("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS ON TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.CD_SERIE = TBL_NOTAS_EMITIDAS.CD_SERIE_NF ")
        strQuery.Append("LEFT JOIN TBL_MATERIAIS_UNIDADE ON TBL_MATERIAIS_UNIDADE.CD_UNIDADE = TBL_MATERIAIS.CD_UNIDADE ")
        strQuery.Append("LEFT JOIN TBL_ENTIDADES VENDEDOR ON VENDEDOR.CD_ENTIDADE = TBL_NOTAS_EMITIDAS.CD_VENDEDOR ")
        ' Unlike the sales query, there is no status condition, so only the brand and the caller's
        ' filter restrict the rows.
        strQuery.Append("WHERE TBL_MATERIAIS_MARCA.DS_MARCA LIKE '%DOW%'")

        Return strQuery.ToString

    End Function
End Class

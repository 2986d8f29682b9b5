' Exports one purchase entry (an incoming invoice) as XML and can send it to the tax integration
' web service. The export is driven by the company's export configuration row, whose boolean flags
' switch sections on or off: persons, product registry, CFOP totals, billing, item detail,
' PIS/COFINS, tax substitution and cost centers. The header and the CFOP totals are always
' written. Every section reads its own database view filtered by the entry id and writes child
' elements of one root into WsMivorio\comp.xml, tagged with a shared origin key built from the
' header. When integration is requested, the finished file is read back and posted to the service,
' and the returned key is stored on the entry.
Imports Microsoft.Win32
Imports System.Text
Imports System.Xml
Imports System.Data.OleDb
Imports ADODB
Imports System.Reflection
Imports System.IO
Imports prj_PDV.nMivorioTributario

Partial Public Class Mivorio_Tributario
    ''' <summary>
    ''' Writes the XML for entry Cd_Lancamento. It only sends the file and stores the returned key
    ''' when X_Integracao_WebService is True, and it only shows the success message box when
    ''' X_Exportacao_Unica is True. Every error raised inside the Try ends up in one Catch. That
    ''' Catch closes the writer and every recordset, then reports through Trata_Erros. The exception
    ''' is not rethrown, so a caller cannot tell success from failure by the return alone.
    ''' </summary>
    Sub LctoFisEnt_Compras(ByVal Cd_Lancamento As Integer, ByVal X_Exportacao_Unica As Boolean, ByVal X_Integracao_WebService As Boolean)

        ' The writer is created before the Try so the Catch can close it. Creating it creates or
        ' overwrites comp.xml at once. An error here, such as a missing WsMivorio folder, is not
        ' handled by the Catch below.
        Dim X = New XmlTextWriter(My.Application.Info.DirectoryPath & "\WsMivorio\comp.xml", System.Text.Encoding.UTF8)

        ' Kept outside the Try so the Catch message can include whatever the web service answered.
        ' It stays empty when the failure happens before the service call.
        Dim Retorno_Resultado As String = ""
        ' One work string is shared by the CFOP, item and PIS/COFINS sections. Each row rebuilds
        ' it from DS_CFOP first, so nothing carries over from the previous row or section.
        Dim Lctofis_Cfop_Complemento_Cfop As String = ""
        ' The recordsets and the loading flag are declared before the Try so the Catch can close
        ' them and end the loading state.
        Dim rst_Configuracao_Exportacao As New Recordset
        Dim rstProduto_1 As New Recordset
        Dim rstProduto_PI_CO As New Recordset
        Dim rstProduto_TO_FI_EN_CA As New Recordset
        Dim rstProduto_IT_EN_CA As New Recordset
        Dim rstProduto_CE_CU_EN_CA As New Recordset
        Dim rstProduto_MV_EN_CA As New Recordset
        Dim rstProduto_CF_EN_CA As New Recordset
        Dim rstProduto_CA_EN_CA As New Recordset
        Dim rstProduto_CF_OP_EN_CA As New Recordset

        Try

            Dim XmL As New XmlDocument
            Dim Sql As String
            ' Each section numbers its own ITEM attribute from 1 with its own counter.
            ' Item_Produto is shared by the product registry and the item detail, which is why it
            ' is reset to zero after the registry loop.
            Dim Item_Produto As Long = 0
            Dim Item_Pis_Cofins As Long = 0
            Dim Item_Sub As Long = 0
            Dim Item_Rateio_Centro_Custo As Long = 0
            Dim Item_Cfop As Long = 0

            ' A status text followed by Application.DoEvents lets the main form repaint between
            ' the long synchronous database and XML steps. Each later section repeats this
            ' pattern.
            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações."
            Application.DoEvents()

            'Verificando Parametros do Web Service
            ' A client-side cursor makes RecordCount reliable. With a server-side cursor, ADO can
            ' report -1.
            With rst_Configuracao_Exportacao
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Only the current row of this result is ever read. Every X_WEBSERVICE_* flag used
                ' below comes from the first configuration row found for the company.
                Sql = "SELECT * FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE (CD_EMPRESA = " & Codigo_Empresa & ")"
                .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Sql = String.Empty
                ' With no configuration row the method stops before anything is written. The
                ' writer is closed so the file handle it opened on comp.xml is released, and the
                ' file is left without XML content.
                If .RecordCount <= 0 Then
                    MsgBox("Nenhuma Configuração de Exportação Localizada!" & vbCrLf &
                           "Verifique as Configurações de Exportação da Empresa Atual" & vbCrLf &
                           "[Menu / Gerenciador Empresa / Configuração Exportação Contábil].",
                           MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    .Close()
                    rst_Configuracao_Exportacao = Nothing
                    X.Close()
                    Exit Sub
                End If
            End With

            'INICIALIZA CONTROLE DE TEMPO
            Loading_Inicia()

            ' The root element opened here wraps every section below. It must stay open until the
            ' final WriteEndElement after the cost center section; otherwise the sections would
            ' not nest under one document element.
            X.WriteStartDocument()
            X.WriteStartElement("MIVORIOEMPRESARIAL")
            X.WriteAttributeString("ID", "INTEGRACAO")
            X.WriteAttributeString("VERSAO", "1.0")

            'IMPORTAÇÃO DE PESSOAS
            If rst_Configuracao_Exportacao.Fields("X_WEBSERVICE_ENTRADA_PESSOA").Value = True Then
                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando Pessoas."
                Application.DoEvents()

                With rstProduto_1
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' Persons are selected by the entry id. The fields read below describe the
                    ' supplier of the entry.
                    Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_PESSOAS WHERE CD_LANCAMENTO = " & Cd_Lancamento
                    .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty

                    ' The PESSOA element is written only when the web service integration is
                    ' requested. In the other case the query still runs and its recordset is
                    ' simply closed. Only the current row right after Open is written, and there
                    ' is no loop over further rows.
                    If X_Integracao_WebService Then
                        X.WriteStartElement("PESSOA")
                        X.WriteElementString("NOME", .Fields("DS_ENTIDADE").Value)
                        X.WriteElementString("CNPJCPF", .Fields("NR_CPFCNPJ").Value)
                        X.WriteElementString("SEQUENCIAL", .Fields("NR_SEQUENCIAL").Value)
                        X.WriteElementString("ENDERECO", .Fields("DS_ENDERECO").Value)
                        X.WriteElementString("NUMERO", .Fields("NR_NUMERO").Value)
                        ' Nullable columns write an empty element instead of omitting it. This
                        ' keeps the same set of children in every PESSOA whether or not the column
                        ' has data.
                        If Not IsDBNull(.Fields("DS_COMPLEMENTO").Value) Then
                            X.WriteElementString("COMPLEMENTO", .Fields("DS_COMPLEMENTO").Value)
                        Else
                            X.WriteElementString("COMPLEMENTO", "")
                        End If
                        X.WriteElementString("BAIRRO", .Fields("DS_BAIRRO").Value)
                        X.WriteElementString("UF", .Fields("DS_UF").Value)
                        X.WriteElementString("CEP", .Fields("NR_CEP").Value)
                        If Not IsDBNull(.Fields("NR_DDD").Value) Then
                            X.WriteElementString("DDD", .Fields("NR_DDD").Value)
                        Else
                            X.WriteElementString("DDD", "")
                        End If
                        If Not IsDBNull(.Fields("NR_TELEFONE").Value) Then
                            X.WriteElementString("TELEFONE", .Fields("NR_TELEFONE").Value)
                        Else
                            X.WriteElementString("TELEFONE", "")
                        End If
                        X.WriteElementString("INSCRICAOESTADUAL", .Fields("NR_IE").Value)
                        If Not IsDBNull(.Fields("NR_INSCMUNICIPAL").Value) Then
                            X.WriteElementString("INSCRICAOMUNICIPAL", .Fields("NR_INSCMUNICIPAL").Value)
                        Else
                            X.WriteElementString("INSCRICAOMUNICIPAL", "")
                        End If
                        ' The boolean X_PRODUTOR_RURAL is written as text. When it is True, NR_IE
                        ' is repeated as INSCRICAOPRODUTOR; otherwise that element is empty.
                        X.WriteElementString("XPRODUTOR", .Fields("X_PRODUTOR_RURAL").Value)
                        If .Fields("X_PRODUTOR_RURAL").Value = True Then
                            X.WriteElementString("INSCRICAOPRODUTOR", .Fields("NR_IE").Value)
                        Else
                            X.WriteElementString("INSCRICAOPRODUTOR", "")
                        End If
                        If Not IsDBNull(.Fields("NR_IE_SUFRAMA").Value) Then
                            X.WriteElementString("INSCRICAOSUFRAMA", .Fields("NR_IE_SUFRAMA").Value)
                        Else
                            X.WriteElementString("INSCRICAOSUFRAMA", "")
                        End If
                        If Not IsDBNull(.Fields("DS_EMAIL").Value) Then
                            X.WriteElementString("EMAIL", .Fields("DS_EMAIL").Value)
                        Else
                            X.WriteElementString("EMAIL", "")
                        End If

                        If Not IsDBNull(.Fields("DS_HOME_PAGE").Value) Then
                            X.WriteElementString("SITE", .Fields("DS_HOME_PAGE").Value)
                        Else
                            X.WriteElementString("SITE", "")
                        End If
                        X.WriteElementString("CODIGORAIS", .Fields("CD_RAIS").Value)
                        X.WriteEndElement()
                        .Close()
                        rstProduto_1 = Nothing
                    Else
                        .Close()
                        rstProduto_1 = Nothing
                    End If

                End With
            End If

            'IMPORTAÇÃO DE PRODUTOS
            If rst_Configuracao_Exportacao.Fields("X_WEBSERVICE_ENTRADA_PRODUTO").Value = True Then
                'Produtos
                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando Cadastro de Produtos - Itens."
                Application.DoEvents()
                With rstProduto_TO_FI_EN_CA
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' The GROUP BY collapses item lines to one row per distinct combination of the
                    ' selected columns. A material that appears on several invoice lines with
                    ' identical data therefore produces a single CADASTROPRODUTOS entry.
                    Sql = "SELECT CD_MATERIAL, DS_MATERIAL, NR_CPFCNPJ_EMPRESA, CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, DS_UNIDADE, " &
                          "CD_TIPO_ITEM FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " &
                          "WHERE CD_LANCAMENTO = " & Cd_Lancamento & " " &
                          "GROUP BY CD_MATERIAL, DS_MATERIAL, NR_CPFCNPJ_EMPRESA, CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, DS_UNIDADE, " &
                          "CD_TIPO_ITEM"
                    .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty
                    If .RecordCount > 0 Then
                        .MoveFirst()
                        ' Each registry row becomes CADASTROPRODUTOS with an ITEM attribute,
                        ' wrapping one PRODUTOS element. The two WriteEndElement calls at the end
                        ' of the loop close them in reverse order.
                        While Not .EOF

                            Item_Produto += 1

                            X.WriteStartElement("CADASTROPRODUTOS")
                            X.WriteAttributeString("ITEM", Item_Produto)

                            X.WriteStartElement("PRODUTOS")
                            X.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                            X.WriteElementString("CODIGO", .Fields("CD_MATERIAL").Value)
                            X.WriteElementString("NOME", .Fields("DS_MATERIAL").Value)
                            X.WriteElementString("REFERENCIA", .Fields("CD_MATERIAL").Value)
                            ' A group code that IsNumeric rejects, including a null column, falls
                            ' back to the fixed group "99".
                            If IsNumeric(.Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value) Then
                                X.WriteElementString("CODGRUPO", .Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value)
                            Else
                                X.WriteElementString("CODGRUPO", "99")
                            End If
                            If Not IsDBNull(.Fields("CD_NCM").Value) Then
                                ' The NCM is split by position into 4, 2 and 2 characters joined
                                ' with dots. For example, 84713012 becomes 8471.30.12. A shorter
                                ' value yields shorter pieces, because Mid does not pad.
                                X.WriteElementString("NCM", Mid(.Fields("CD_NCM").Value, 1, 4) & "." &
                                                     Mid(.Fields("CD_NCM").Value, 5, 2) & "." &
                                                     Mid(.Fields("CD_NCM").Value, 7, 2))
                            Else
                                X.WriteElementString("NCM", "")
                            End If
                            X.WriteElementString("UNIDADE", .Fields("DS_UNIDADE").Value)
                            X.WriteElementString("INDICADORTIPO", .Fields("CD_TIPO_ITEM").Value)
                            X.WriteEndElement()

                            X.WriteEndElement()

                            .MoveNext()
                        End While
                    End If
                    .Close()
                    rstProduto_TO_FI_EN_CA = Nothing
                    ' The reset makes the item detail section further down number its ITEM and
                    ' SEQUENCIAL again from 1.
                    Item_Produto = 0
                End With
            End If

            'LCTO FIS ENT - CABEÇALHO
            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando Cabeçalho do Lançamento."
            Application.DoEvents()

            ' These defaults stay in effect when the header query returns no row. In that case
            ' every later section tags its elements with the origin key "0".
            Dim ChaveOrigem As String = "0"
            Dim Valor_Outras As String = "0"
            Dim Valor_Ipi_Isentas As String = "0"

            With rstProduto_CA_EN_CA
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_LANCAMENTO = " & Cd_Lancamento
                .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Sql = String.Empty

                If .RecordCount > 0 Then
                    ' The origin key ties all sections of this export to one entry. For entry 123
                    ' it is QEMP_COMP_123, and the CFOP, item, PIS/COFINS, tax substitution and
                    ' cost center elements all repeat it.
                    ChaveOrigem = "QEMP_COMP_" & .Fields("CD_LANCAMENTO").Value

                    ' With an IPI base of zero, the whole entry total is reported as "other" IPI
                    ' value. With a non-zero base, Valor_Outras keeps its default "0".
                    If .Fields("VL_BASE_IPI").Value = 0 Then
                        Valor_Outras = .Fields("VL_TOTAL").Value
                    Else
                        Valor_Ipi_Isentas = 0
                    End If

                    ' Status 4 overrides the IPI split above, so both values are zero whatever the
                    ' IPI base is.
                    If .Fields("CD_STATUS").Value = 4 Then
                        Valor_Outras = 0
                        Valor_Ipi_Isentas = 0
                    End If

                    X.WriteStartElement("LCTOFISENTCABECALHO")
                    X.WriteElementString("CHAVEORIGEM", ChaveOrigem)
                    X.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                    X.WriteElementString("CODIGOFILIAL", .Fields("CD_FILIAL_MIVORIO").Value)
                    X.WriteElementString("CNPJCLIENTE", .Fields("NR_CPFCNPJ_FORNECEDOR").Value)
                    ' DOCUMENTOINICIAL is trimmed, while DOCUMENTOFINAL writes the same column as
                    ' stored.
                    X.WriteElementString("DOCUMENTOINICIAL", Trim(.Fields("NR_DOCUMENTO").Value))
                    X.WriteElementString("DOCUMENTOFINAL", .Fields("NR_DOCUMENTO").Value)
                    X.WriteElementString("ESPECIE", .Fields("DS_ESPECIE").Value)
                    X.WriteElementString("SERIE", .Fields("DS_SERIE").Value)
                    If Not IsDBNull(.Fields("DS_SUBSERIE").Value) Then
                        X.WriteElementString("SUBSERIE", .Fields("DS_SUBSERIE").Value)
                    Else
                        X.WriteElementString("SUBSERIE", "")
                    End If

                    ' CDate converts the stored dates, and Format writes them as day-month-year
                    ' with hyphens, for example 05-03-2024. The billing section further down uses
                    ' year-month-day instead.
                    X.WriteElementString("DATAEMISSAO", Format(CDate(.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))
                    X.WriteElementString("DATAENTRADA", Format(CDate(.Fields("DT_ENTRADA").Value), "dd-MM-yyyy"))

                    ' The total, IPI base and IPI value are written only for status 2. Any other
                    ' status writes "0" for all three, matching the CDSITUACAO and CANCELADA
                    ' choice further down.
                    If .Fields("CD_STATUS").Value = 2 Then
                        ' These values go through Format and Replace, so their decimal separator
                        ' is always a dot.
                        X.WriteElementString("VALORCONTABIL", Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "0.00"), ",", "."))
                    Else
                        X.WriteElementString("VALORCONTABIL", "0")
                    End If

                    If .Fields("CD_STATUS").Value = 2 Then
                        X.WriteElementString("VALORBASEIPI", Replace(Format(CDbl(.Fields("VL_BASE_IPI").Value), "0.00"), ",", "."))
                    Else
                        X.WriteElementString("VALORBASEIPI", "0")
                    End If

                    If .Fields("CD_STATUS").Value = 2 Then
                        X.WriteElementString("VALORIPI", Replace(Format(CDbl(.Fields("VL_IPI").Value), "0.00"), ",", "."))
                    Else
                        X.WriteElementString("VALORIPI", "0")
                    End If

                    ' Valor_Ipi_Isentas is never given anything but zero above, so VALORISENTASIPI
                    ' is always "0". Valor_Outras, in contrast, can hold VL_TOTAL converted with
                    ' the current culture, which is why its comma is replaced.
                    X.WriteElementString("VALORISENTASIPI", Valor_Ipi_Isentas)
                    X.WriteElementString("VALOROUTRASIPI", Replace(Valor_Outras, ",", "."))

                    ' Only the exact text ISENTO in NR_IE marks the supplier as a non-contributor
                    ' (0). Any other value, including different casing or spacing, writes 1.
                    If .Fields("NR_IE").Value = "ISENTO" Then
                        X.WriteElementString("CONTRIBUINTE", "0")
                    Else
                        X.WriteElementString("CONTRIBUINTE", "1")
                    End If
                    X.WriteElementString("VALORACRESCIMOFINANCEIRO", "0")
                    X.WriteElementString("SIGLAESTADOORIGEM", .Fields("DS_UF_ORIGEM").Value)
                    X.WriteElementString("CODRAIS", .Fields("CD_RAIS").Value)
                    X.WriteElementString("CODIGOHISTFIS", .Fields("CD_CODIGO_HIST_FIS").Value)
                    X.WriteElementString("COMPLHIST", .Fields("DS_CODIGO_HIST_FIS").Value)
                    X.WriteElementString("MODELOSINTEGRA", .Fields("CD_SINTEGRA").Value)
                    ' Unlike the total and the IPI values, these discount, freight, other and
                    ' insurance amounts are written for every status.
                    X.WriteElementString("VALORDESCONTO", Replace(Format(CDbl(.Fields("VL_DESCONTO").Value), "0.00"), ",", "."))
                    X.WriteElementString("VALORABATTRIBUTADO", Replace(Format(CDbl(.Fields("VL_ABTNAOTRIBUTADO").Value), "0.00"), ",", "."))
                    X.WriteElementString("VALORFRETE", Replace(Format(CDbl(.Fields("VL_FRETENF").Value), "0.00"), ",", "."))
                    X.WriteElementString("VALOROUTRAS", Replace(Format(CDbl(.Fields("VL_OUTRAS").Value), "0.00"), ",", "."))
                    X.WriteElementString("VALORSEGURO", Replace(Format(CDbl(.Fields("VL_SEGURO").Value), "0.00"), ",", "."))
                    X.WriteElementString("EMITENTE", "T")
                    If Not IsDBNull(.Fields("NR_CHAVE_NFE").Value) Then
                        X.WriteElementString("CHAVENFE", .Fields("NR_CHAVE_NFE").Value)
                    Else
                        X.WriteElementString("CHAVENFE", "")
                    End If
                    If Not IsDBNull(.Fields("NR_CHAVE_NFE_REF").Value) Then
                        X.WriteElementString("CHAVENFEREF", .Fields("NR_CHAVE_NFE_REF").Value)
                    Else
                        X.WriteElementString("CHAVENFEREF", "")
                    End If

                    ' When the entry carries a FUNRURAL value, the whole entry total is reported
                    ' as the calculation base and the rate is the fixed text 2.3. Otherwise both
                    ' are 0. VALORFUNRURAL itself is always written from the column.
                    If .Fields("VL_FUNRURAL").Value > 0 Then
                        X.WriteElementString("BASECALCULOFUNRURAL", Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "0.00"), ",", "."))
                    Else
                        X.WriteElementString("BASECALCULOFUNRURAL", "0")
                    End If
                    If .Fields("VL_FUNRURAL").Value > 0 Then
                        X.WriteElementString("ALIQFUNRURAL", "2.3")
                    Else
                        X.WriteElementString("ALIQFUNRURAL", "0")
                    End If
                    X.WriteElementString("VALORFUNRURAL", Replace(Format(CDbl(.Fields("VL_FUNRURAL").Value), "0.00"), ",", "."))
                    X.WriteElementString("FRETE", .Fields("CD_FRETE").Value)
                    X.WriteElementString("INDICADORPAGAMENTO", .Fields("CD_TIPO_PAGAMENTO").Value)

                    'XML_SITUACAO 0=AUTORIZADA; 1=DENEGADA ; 2=CANCELADA
                    '---------------------------------------------------2=ENTRADAS CANCELADAS
                    '-----------------------------------------------RAIS_SIT_DOC_NAO_PROCESSADA=1

                    If .Fields("CD_STATUS").Value = 2 Then
                        X.WriteElementString("CDSITUACAO", "0")
                    Else
                        X.WriteElementString("CDSITUACAO", "2")
                    End If

                    If .Fields("CD_STATUS").Value = 2 Then
                        X.WriteElementString("CANCELADA", "0")
                    Else
                        X.WriteElementString("CANCELADA", "1")
                    End If

                    ' Reconciliation, undone-deal, Z reduction, user and data-origin values are
                    ' fixed constants. They are not read from the entry.
                    X.WriteElementString("CONCILIADA", "0")
                    X.WriteElementString("DESFEITONEGOCIO", "0")
                    X.WriteElementString("ADICIONALISS", .Fields("DS_ADICIONALISS").Value)
                    X.WriteElementString("CODIGOREDUCAOZ", "")
                    X.WriteElementString("CODIGOUSUARIO", "0")
                    X.WriteElementString("ORIGEMDADO", "3")
                    X.WriteEndElement()
                End If
            End With

            My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando Totais por Natureza - CFOP."
            Application.DoEvents()

            Dim Valor_Isentas_Cfop As String = "0"
            Dim Valor_Outras_Cfop As String = "0"

            With rstProduto_CF_OP_EN_CA
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' This view is filtered on CD_ENTRADA, whereas the other views use CD_LANCAMENTO.
                ' The same id value is passed to both.
                Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_CFOP WHERE CD_ENTRADA = " & Cd_Lancamento
                .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Sql = String.Empty
                If .RecordCount > 0 Then
                    .MoveFirst()
                    While Not .EOF

                        ' The CFOP accounting value that is not ICMS base goes either to exempt or
                        ' to other. CD_INTF_BASE_ICMS = 1 selects exempt; any other value selects
                        ' other. Example: accounting 1000 and base 600 give 400 in ISENTAS when
                        ' the flag is 1, or 400 in OUTRAS otherwise. When the base equals the
                        ' accounting value or exceeds it, both are zero. Every row sets both
                        ' variables, so no value leaks to the next row.
                        If .Fields("VL_BASE_ICMS").Value = .Fields("VL_CONTABIL").Value Then
                            Valor_Isentas_Cfop = 0
                            Valor_Outras_Cfop = 0
                        End If

                        If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_CONTABIL").Value Then
                            If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                If .Fields("VL_BASE_ICMS").Value <= .Fields("VL_CONTABIL").Value Then
                                    Valor_Isentas_Cfop = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                    Valor_Outras_Cfop = 0
                                Else
                                    Valor_Isentas_Cfop = 0
                                    Valor_Outras_Cfop = 0
                                End If
                            Else
                                If .Fields("VL_BASE_ICMS").Value <= .Fields("VL_CONTABIL").Value Then
                                    Valor_Outras_Cfop = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                    Valor_Isentas_Cfop = 0
                                Else
                                    Valor_Outras_Cfop = 0
                                    Valor_Isentas_Cfop = 0
                                End If
                            End If
                        End If

                        Item_Cfop += 1
                        X.WriteStartElement("LCTOFISENTCFOP")
                        X.WriteAttributeString("ITEM", Item_Cfop)
                        X.WriteStartElement("CFOP")
                        X.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)

                        X.WriteElementString("CODIGOFILIAL", .Fields("CD_FILIAL_MIVORIO").Value)
                        X.WriteElementString("CHAVEORIGEM", ChaveOrigem)

                        ' The CFOP code is DS_CFOP with its dots removed, plus an accounting
                        ' extension chosen by payment type. Type 0 uses the cash extension, and
                        ' types 1 and 2 use the regular one. Example: 1.102 with cash extension 01
                        ' becomes 110201. Any other payment type leaves only the digits.
                        Lctofis_Cfop_Complemento_Cfop = Replace(.Fields("DS_CFOP").Value, ".", "")

                        Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                            Case 0
                                Lctofis_Cfop_Complemento_Cfop = Lctofis_Cfop_Complemento_Cfop &
                                                    .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                            Case 1
                                Lctofis_Cfop_Complemento_Cfop = Lctofis_Cfop_Complemento_Cfop &
                                                    .Fields("DS_EXTENSAO_CONTABIL").Value
                            Case 2
                                Lctofis_Cfop_Complemento_Cfop = Lctofis_Cfop_Complemento_Cfop &
                                                    .Fields("DS_EXTENSAO_CONTABIL").Value
                        End Select

                        ' Removing spaces matters because the extension columns may carry padding.
                        ' Without this step the concatenated code would contain blanks.
                        Lctofis_Cfop_Complemento_Cfop = Replace(Lctofis_Cfop_Complemento_Cfop, " ", "")

                        X.WriteElementString("CODIGOCFOP", Lctofis_Cfop_Complemento_Cfop)
                        X.WriteElementString("TIPOIMPOSTO", "1")
                        X.WriteElementString("ALIQUOTAIMPOSTO", Replace(Format(CDbl(.Fields("AL_ICMS").Value), "0.00"), ",", "."))
                        ' The date comes from the header recordset, which is still open at this
                        ' point. Closing that recordset earlier would break this section and the
                        ' PIS/COFINS and tax substitution sections.
                        X.WriteElementString("DATALCTO", Format(CDate(rstProduto_CA_EN_CA.Fields("DT_ENTRADA").Value), "dd-MM-yyyy"))
                        X.WriteElementString("VALORCONTABILIMPOSTO", Replace(Format(CDbl(.Fields("VL_CONTABIL").Value), "0.00"), ",", "."))
                        X.WriteElementString("BASECALCULOIMPOSTO", Replace(Format(CDbl(.Fields("VL_BASE_ICMS").Value), "0.00"), ",", "."))
                        X.WriteElementString("VALORIMPOSTO", Replace(Format(CDbl(.Fields("VL_ICMS").Value), "0.00"), ",", "."))
                        ' ISENTAS and OUTRAS hold a Double converted to text with the current
                        ' culture and no fixed decimals. Only the comma is swapped, so 400.5 under
                        ' a comma culture becomes "400,5" and then "400.5".
                        X.WriteElementString("ISENTAS", Replace(Valor_Isentas_Cfop, ",", "."))
                        X.WriteElementString("OUTRAS", Replace(Valor_Outras_Cfop, ",", "."))
                        X.WriteElementString("VALOREXVALORADICIONAL", "0")
                        X.WriteElementString("CODIGOTABCTBFIS", "")
                        X.WriteEndElement()
                        X.WriteEndElement()
                        .MoveNext()
                    End While
                End If
                .Close()
            End With

            'EXPORTAÇÃO DE DUPLICATAS DE COMPRAS
            If rst_Configuracao_Exportacao.Fields("X_WEBSERVICE_ENTRADA_COBRANCA").Value = True Then

                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando Dados da Cobrança."
                Application.DoEvents()

                With rstProduto_PI_CO
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' Each row of this view is one installment of the entry's bill. The invoice
                    ' number and net value are taken from the first row only.
                    Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS " & _
                          "WHERE CD_LANCAMENTO = " & Cd_Lancamento
                    .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty

                    If .RecordCount > 0 Then
                        .MoveFirst()

                        ' COBRANCA wraps one FATURA, which is closed right after it is written,
                        ' followed by one DUPLICATA per installment. The outer WriteEndElement
                        ' after the loop closes COBRANCA.
                        X.WriteStartElement("COBRANCA") ' COBRANCA
                        X.WriteStartElement("FATURA")   ' FATURA

                        X.WriteElementString("NUMERO", .Fields("nFat").Value)
                        X.WriteElementString("VALOR", Replace(Format(CDbl(.Fields("vLiq").Value), "0.00"), ",", "."))
                        X.WriteEndElement()                                    ' Fecha a tag FATURA
                        While Not .EOF
                            X.WriteStartElement("DUPLICATA")
                            ' Each installment number is suffixed with the total installment
                            ' count. For example, installment 001 of three becomes 001-3. With a
                            ' client-side cursor, RecordCount is the full row count for every row.
                            X.WriteElementString("NUMERO", .Fields("nDup").Value & "-" & .RecordCount)
                            X.WriteElementString("DATAVENCIMENTO", Format(CDate(.Fields("dVenc").Value), "yyyy-MM-dd"))
                            X.WriteElementString("VALOR", Replace(Format(CDbl(.Fields("vDup").Value), "0.00"), ",", "."))
                            X.WriteEndElement()
                            .MoveNext()
                        End While
                        X.WriteEndElement()                                    ' Fecha a tag cobranca

                    End If
                    .Close()
                    rstProduto_PI_CO = Nothing
                End With

            End If

            If rst_Configuracao_Exportacao.Fields("X_WEBSERVICE_ENTRADA_ITENS").Value = True Then

                'Itens da Entrada
                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Itens."
                Application.DoEvents()

                ' These String variables receive numeric expressions. VB converts the numbers to
                ' text with the current culture, which is why each of them is written through a
                ' comma-to-dot Replace.
                Dim rstProduto_IT_EN_CA_Tipo10 As String = 0
                Dim rstProduto_IT_EN_CA_Tipo94 As String = 0
                Dim Valor_Outras_Ipi As String = 0
                Dim Valor_Isentas_Ipi As String = 0

                With rstProduto_IT_EN_CA
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " &
                          "WHERE CD_LANCAMENTO = " & Cd_Lancamento & " " &
                          "ORDER BY CD_MATERIAL"
                    .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty

                    If .RecordCount > 0 Then
                        .MoveFirst()

                        While Not .EOF

                            ' This is the same exempt/other split as in the CFOP section, but over
                            ' the item value, with the item's other expenses also subtracted.
                            ' Example: value 500, ICMS base 300 and other 50 give 150 as
                            ' ISENTASICMS when CD_INTF_BASE_ICMS is 1, or as OUTRASICMS otherwise.
                            If .Fields("VL_BASE_ICMS").Value = .Fields("VL_PRODUTOS").Value Then
                                rstProduto_IT_EN_CA_Tipo10 = 0
                                rstProduto_IT_EN_CA_Tipo94 = 0
                            End If

                            If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_PRODUTOS").Value Then
                                If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                    If .Fields("VL_BASE_ICMS").Value <= .Fields("VL_PRODUTOS").Value Then
                                        ' The VL_OUTROS subtraction is not checked, so its result
                                        ' can be negative when the other expenses exceed the gap
                                        ' between value and base.
                                        rstProduto_IT_EN_CA_Tipo10 = .Fields("VL_PRODUTOS").Value - .Fields("VL_BASE_ICMS").Value - .Fields("VL_OUTROS").Value
                                        rstProduto_IT_EN_CA_Tipo94 = 0
                                    Else
                                        rstProduto_IT_EN_CA_Tipo10 = 0
                                        rstProduto_IT_EN_CA_Tipo94 = 0
                                    End If
                                Else
                                    If .Fields("VL_BASE_ICMS").Value <= .Fields("VL_PRODUTOS").Value Then
                                        rstProduto_IT_EN_CA_Tipo94 = .Fields("VL_PRODUTOS").Value - .Fields("VL_BASE_ICMS").Value - .Fields("VL_OUTROS").Value
                                        rstProduto_IT_EN_CA_Tipo10 = 0
                                    Else
                                        rstProduto_IT_EN_CA_Tipo94 = 0
                                        rstProduto_IT_EN_CA_Tipo10 = 0
                                    End If
                                End If
                            End If

                            ' An item with no IPI base reports its whole product value as "other"
                            ' IPI. An item with an IPI base reports zero for both exempt and
                            ' other.
                            If .Fields("VL_BASE_IPI").Value = 0 Then
                                Valor_Outras_Ipi = .Fields("VL_PRODUTOS").Value
                                Valor_Isentas_Ipi = 0
                            Else
                                Valor_Isentas_Ipi = 0
                                Valor_Outras_Ipi = 0
                            End If


                            ' The counter restarts from 1 because it was reset after the registry
                            ' loop. It feeds both the ITEM attribute and SEQUENCIAL, so the two
                            ' are always equal within this section.
                            Item_Produto += 1

                            X.WriteStartElement("LCTOFISENTITENS")
                            X.WriteAttributeString("ITEM", Item_Produto)

                            X.WriteStartElement("PRODUTOSITENSNF")
                            X.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                            X.WriteElementString("CODIGOFILIAL", .Fields("CD_FILIAL_MIVORIO").Value)
                            X.WriteElementString("CHAVEORIGEM", ChaveOrigem)
                            X.WriteElementString("DATALCTO", Format(CDate(.Fields("DT_ENTRADA").Value), "dd-MM-yyyy"))
                            X.WriteElementString("SEQUENCIAL", Item_Produto)
                            X.WriteElementString("CODIGOPRODUTO", .Fields("CD_MATERIAL").Value)
                            Lctofis_Cfop_Complemento_Cfop = Replace(.Fields("DS_CFOP").Value, ".", "")
                            Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                Case 0
                                    Lctofis_Cfop_Complemento_Cfop = Lctofis_Cfop_Complemento_Cfop &
                                        .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                Case 1
                                    Lctofis_Cfop_Complemento_Cfop = Lctofis_Cfop_Complemento_Cfop &
                                        .Fields("DS_EXTENSAO_CONTABIL").Value
                                Case 2
                                    Lctofis_Cfop_Complemento_Cfop = Lctofis_Cfop_Complemento_Cfop &
                                        .Fields("DS_EXTENSAO_CONTABIL").Value
                            End Select
                            Lctofis_Cfop_Complemento_Cfop = Replace(Lctofis_Cfop_Complemento_Cfop, " ", "")
                            X.WriteElementString("CFOP", Lctofis_Cfop_Complemento_Cfop)

                            X.WriteElementString("SITUACAOTRITARIA", .Fields("CD_SITTRIBUTARIA").Value)
                            X.WriteElementString("UNIDADE", .Fields("DS_UNIDADE").Value)
                            ' Amounts in the item section use four decimals ("0.0000"), whereas
                            ' the header and the CFOP totals use two.
                            X.WriteElementString("QUANTIDADE", Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "0.0000"), ",", "."))
                            X.WriteElementString("UNITARIO", Replace(Format(CDbl(.Fields("VL_UNITARIO").Value), "0.0000"), ",", "."))
                            X.WriteElementString("TOTAL", Replace(Format(CDbl(.Fields("VL_PRODUTOS").Value), "0.0000"), ",", "."))
                            X.WriteElementString("BASECALCULOICMS", Replace(Format(CDbl(.Fields("VL_BASE_ICMS").Value), "0.0000"), ",", "."))
                            X.WriteElementString("ALIQUOTAICMS", Replace(Format(CDbl(.Fields("AL_ICMS").Value), "0.0000"), ",", "."))
                            X.WriteElementString("VALORICMS", Replace(Format(CDbl(.Fields("VL_ICMS").Value), "0.0000"), ",", "."))
                            X.WriteElementString("ISENTASICMS", Replace(rstProduto_IT_EN_CA_Tipo10, ",", "."))

                            X.WriteElementString("OUTRASICMS", Replace(rstProduto_IT_EN_CA_Tipo94, ",", "."))

                            X.WriteElementString("BASECALCULOIPI", Replace(Format(CDbl(.Fields("VL_BASE_IPI").Value), "0.0000"), ",", "."))

                            X.WriteElementString("ALIQUOTAIPI", Replace(Format(CDbl(.Fields("AL_IPI").Value), "0.0000"), ",", "."))
                            X.WriteElementString("VALORIPI", Replace(Format(CDbl(.Fields("VL_IPI").Value), "0.0000"), ",", "."))

                            X.WriteElementString("ISENTASIPI", Replace(Valor_Isentas_Ipi, ",", "."))
                            X.WriteElementString("OUTRASIPI", Replace(Valor_Outras_Ipi, ",", "."))

                            X.WriteElementString("BASECALCULOISS", "0")
                            X.WriteElementString("ALIQUOTAISS", "0")
                            X.WriteElementString("VALORISS", "0")
                            X.WriteElementString("ISENTASISS", "0")
                            X.WriteElementString("OUTRASISS", "0")
                            X.WriteElementString("BASECALCULOSUBTRIBUT", Replace(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value), "0.0000"), ",", "."))
                            X.WriteElementString("ALIQSUBTRIBUT", Replace(Format(CDbl(.Fields("AL_ICMS_SUBST").Value), "0.0000"), ",", "."))
                            X.WriteElementString("VALORSUBTRIBUT", Replace(Format(CDbl(.Fields("VL_ICMS_SUBST").Value), "0.0000"), ",", "."))
                            X.WriteElementString("VALORDESCONTO", Replace(Format(CDbl(.Fields("VL_DESCONTO").Value), "0.0000"), ",", "."))
                            X.WriteElementString("VALORDESPESA", Replace(Format(CDbl(.Fields("VL_OUTROS").Value), "0.0000"), ",", "."))
                            X.WriteElementString("TIPOESTOQUE", .Fields("CD_TIPO_ESTOQUE").Value)
                            X.WriteElementString("CSTIPI", .Fields("CD_SITTRIBUTARIA_IPI_ENTRADA").Value)
                            X.WriteElementString("CSTISS", "")
                            ' The ST tax situation is filled with the item's ICMS tax situation
                            ' only when the item carries an ST value. Otherwise the element is
                            ' empty.
                            If .Fields("VL_ICMS_SUBST").Value = 0 Then
                                X.WriteElementString("CSTSTICMS", "")
                            Else
                                X.WriteElementString("CSTSTICMS", .Fields("CD_SITTRIBUTARIA").Value)
                            End If
                            X.WriteElementString("QTDESELOIPI", "")
                            ' Freight and insurance are written as the raw column values converted
                            ' to text, with only the comma swapped. They are not passed through
                            ' the fixed decimal Format used for the other amounts.
                            X.WriteElementString("VLRFRETE", Replace(.Fields("VL_FRETENF").Value, ",", "."))
                            X.WriteElementString("VLRSEGURO", Replace(.Fields("VL_SEGURO").Value, ",", "."))
                            X.WriteElementString("ABATNAOTRIB", "0")
                            X.WriteElementString("OUTRASSUBTRIB", "0")
                            X.WriteElementString("ISENTASSUBTRIB", "0")

                            'INDICADOR DE MOVIMENTE (ESTOQUES)
                            If .Fields("X_ESTOQUE").Value = True Then
                                X.WriteElementString("INDICADORMOVIMENTO", "1")
                            Else
                                X.WriteElementString("INDICADORMOVIMENTO", "0")
                            End If

                            X.WriteEndElement()

                            X.WriteEndElement()

                            .MoveNext()
                        End While
                    End If
                    .Close()
                    rstProduto_TO_FI_EN_CA = Nothing
                End With

            End If

            'EXPORTAÇÃO DE PIS E COFINS DE COMPRAS
            If rst_Configuracao_Exportacao.Fields("X_WEBSERVICE_ENTRADA_PIS_COFINS").Value = True Then
                'Itens da Entrada
                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Itens PIS E COFINS"
                Application.DoEvents()
                With rstProduto_MV_EN_CA
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' This view returns one PIS/COFINS row per item, ordered by material like the
                    ' item section. Its own counter numbers ITEM and SEQUENCIAL.
                    Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_PISCOFINS " &
                          "WHERE CD_LANCAMENTO = " & Cd_Lancamento & " ORDER BY CD_MATERIAL"
                    .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty

                    If .RecordCount > 0 Then
                        .MoveFirst()

                        While Not .EOF

                            Item_Pis_Cofins += 1

                            X.WriteStartElement("LCTOFISENTPISCOFINS")
                            X.WriteAttributeString("ITEM", Item_Pis_Cofins)

                            X.WriteStartElement("PISCOFINSPRODUTO")
                            X.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                            X.WriteElementString("CODIGOFILIAL", .Fields("CD_FILIAL_MIVORIO").Value)
                            X.WriteElementString("CHAVEORIGEM", ChaveOrigem)
                            X.WriteElementString("DATALCTO", Format(CDate(rstProduto_CA_EN_CA.Fields("DT_ENTRADA").Value), "dd-MM-yyyy"))
                            X.WriteElementString("SEQUENCIAL", Item_Pis_Cofins)
                            X.WriteElementString("CODIGOPRODUTO", .Fields("CD_MATERIAL").Value)
                            Lctofis_Cfop_Complemento_Cfop = Replace(.Fields("DS_CFOP").Value, ".", "")
                            Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                Case 0
                                    Lctofis_Cfop_Complemento_Cfop = Lctofis_Cfop_Complemento_Cfop &
                                        .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                Case 1
                                    Lctofis_Cfop_Complemento_Cfop = Lctofis_Cfop_Complemento_Cfop &
                                        .Fields("DS_EXTENSAO_CONTABIL").Value
                                Case 2
                                    Lctofis_Cfop_Complemento_Cfop = Lctofis_Cfop_Complemento_Cfop &
                                        .Fields("DS_EXTENSAO_CONTABIL").Value
                            End Select
                            Lctofis_Cfop_Complemento_Cfop = Replace(Lctofis_Cfop_Complemento_Cfop, " ", "")
                            X.WriteElementString("CFOP", Lctofis_Cfop_Complemento_Cfop)

                            ' Both the revenue and the calculation base are taken from VL_TOTAL of
                            ' the row.
                            X.WriteElementString("RECEITAPISCOFINS", Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "0.0000"), ",", "."))
                            X.WriteElementString("BASECALCULOPISCOFINS", Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "0.0000"), ",", "."))

                            ' Quantity is reported only for PIS/COFINS tax situation 3. Every
                            ' other situation writes 0.
                            If .Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value = 3 Then
                                X.WriteElementString("QUANTIDADE", Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "0.0000"), ",", "."))
                            Else
                                X.WriteElementString("QUANTIDADE", "0")
                            End If

                            ' One column supplies the tax situation for both PIS and COFINS, so
                            ' the two are always written equal.
                            X.WriteElementString("CDSITUATRIBUTPIS", .Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value)
                            ' Rates and values here are the raw column text with only the comma
                            ' swapped. They are not formatted to a fixed number of decimals.
                            X.WriteElementString("ALIQPIS", Replace(.Fields("AL_PIS").Value, ",", "."))
                            X.WriteElementString("VALORPIS", Replace(.Fields("VL_PIS").Value, ",", "."))
                            X.WriteElementString("CDSITUATRIBUTCOFINS", .Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value)
                            X.WriteElementString("ALIQCOFINS", Replace(.Fields("AL_COFINS").Value, ",", "."))
                            X.WriteElementString("VALORCOFINS", Replace(.Fields("VL_COFINS").Value, ",", "."))
                            X.WriteElementString("PISSUBSTRIB", "0")
                            X.WriteElementString("COFINSSUBSTRIB", "0")
                            If Not IsDBNull(.Fields("CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS").Value) Then
                                X.WriteElementString("TIPOCREDITO", .Fields("CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS").Value)
                            Else
                                X.WriteElementString("TIPOCREDITO", "")
                            End If

                            X.WriteEndElement()

                            X.WriteEndElement()

                            .MoveNext()
                        End While
                    End If
                    .Close()
                    rstProduto_MV_EN_CA = Nothing
                End With
            End If

            If rst_Configuracao_Exportacao.Fields("X_WEBSERVICE_ENTRADA_ST").Value = True Then
                'Itens da Entrada
                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Susb. Tributária "
                Application.DoEvents()
                With rstProduto_CE_CU_EN_CA
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' Tax substitution rows are selected per entry. The state sent with each row
                    ' comes from the header recordset.
                    Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_SUBSTITUICAO_TRIBUTARIA " &
                          "WHERE CD_LANCAMENTO = " & Cd_Lancamento
                    .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty

                    If .RecordCount > 0 Then
                        .MoveFirst()

                        While Not .EOF

                            Item_Sub += 1

                            X.WriteStartElement("LCTOFISENTSUBSTRIBUTARIA")
                            X.WriteAttributeString("ITEM", Item_Sub)

                            X.WriteStartElement("SUBSTTRIBUTARIA")
                            X.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                            X.WriteElementString("CODIGOFILIAL", .Fields("CD_FILIAL_MIVORIO").Value)
                            X.WriteElementString("CHAVEORIGEM", ChaveOrigem)
                            X.WriteElementString("DATALCTO", Format(CDate(rstProduto_CA_EN_CA.Fields("DT_ENTRADA").Value), "dd-MM-yyyy"))
                            X.WriteElementString("SEQUENCIAL", Item_Sub)
                            X.WriteElementString("CODIGOPRODUTO", .Fields("CD_MATERIAL").Value)
                            ' Unlike the CFOP and item sections, this CFOP only has its dots
                            ' removed and gets no accounting extension.
                            X.WriteElementString("CFOP", Replace(.Fields("DS_CFOP").Value, ".", ""))
                            X.WriteElementString("VALORDESPESA", Replace(Format(CDbl(.Fields("VL_DESPESAS_ACESSORIAS").Value), "0.00"), ",", "."))
                            X.WriteElementString("CODIGOANTECIPACAO", .Fields("CD_ANTECIPACAO").Value)
                            X.WriteElementString("ALIQIMPOSTOCFOP", Replace(.Fields("Al_ICMS").Value, ",", "."))
                            X.WriteElementString("CODIGOOPERACAOFIS", .Fields("CD_OPERACAO_FISCAL").Value)
                            X.WriteElementString("BASECALCULOSUBTRIBUT", Replace(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value), "0.00"), ",", "."))
                            X.WriteElementString("VALORSUBTRIBUT", Replace(Format(CDbl(.Fields("Vl_ICMS_SUBST").Value), "0.00"), ",", "."))
                            X.WriteElementString("BASECALCICMSPROP", "0")
                            X.WriteElementString("VALORICMSPROP", "0")
                            X.WriteElementString("SIGLAESTADO", rstProduto_CA_EN_CA.Fields("DS_UF_ORIGEM").Value)
                            X.WriteElementString("CODIGOOBS", "")
                            X.WriteElementString("COMPLOBS", "")
                            X.WriteEndElement()

                            X.WriteEndElement()

                            .MoveNext()
                        End While
                    End If
                    .Close()
                    rstProduto_CE_CU_EN_CA = Nothing
                End With
            End If

            ' CENTRO DE CUSTO
            If rst_Configuracao_Exportacao.Fields("X_WEBSERVICE_ENTRADA_CENTRO_CUSTO").Value = True Then
                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gerando Centro de Custo "
                Application.DoEvents()

                With rstProduto_CF_EN_CA
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' Cost center apportionment rows are filtered on CD_ENTRADA, like the CFOP
                    ' view.
                    Sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_CENTRO_CUSTO " &
                                         "WHERE CD_ENTRADA = " & Cd_Lancamento
                    .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty

                    If .RecordCount > 0 Then
                        .MoveFirst()

                        While Not .EOF

                            Item_Rateio_Centro_Custo += 1

                            X.WriteStartElement("LCTOCENTROCUSTO")
                            X.WriteAttributeString("ITEM", Item_Rateio_Centro_Custo)

                            X.WriteStartElement("CENTROCUSTO")
                            X.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                            X.WriteElementString("CHAVEORIGEM", ChaveOrigem)
                            X.WriteElementString("CODIGOCENTROCUSTO", .Fields("CD_CENTRO_CUSTO").Value)
                            ' The percentage is written with two decimals and a dot. The code does
                            ' not check that the percentages of an entry add up to 100.
                            X.WriteElementString("PERCENTUAL", Replace(Format(CDbl(.Fields("NR_PERCENTUAL").Value), "0.00"), ",", "."))
                            X.WriteEndElement()

                            X.WriteEndElement()

                            .MoveNext()
                        End While
                    End If
                    .Close()
                    rstProduto_CF_EN_CA = Nothing
                End With

            End If

            ' This closes the root element. X.Close then finishes the document and releases
            ' comp.xml, which must happen before the file is reopened for reading below.
            X.WriteEndElement()
            X.Close()
            ' The header recordset is closed only here because the CFOP, PIS/COFINS and tax
            ' substitution sections read its date and state.
            rstProduto_CA_EN_CA.Close()
            rstProduto_CA_EN_CA = Nothing

            ' The configuration recordset is checked for the open state before closing. Calling
            ' Close on a recordset that is not open would raise an error.
            If rst_Configuracao_Exportacao.State = CInt(ADODB.ObjectStateEnum.adStateOpen) Then rst_Configuracao_Exportacao.Close()
            rst_Configuracao_Exportacao = Nothing

            'enviando via web service
            If X_Integracao_WebService Then
                Dim xmlString As String = ""

                ' The file just written is read back in full and parsed. The service receives its
                ' root element as an XmlNode, not the file path.
                Dim readit As System.IO.StreamReader =
                        System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\comp.xml")
                xmlString = readit.ReadToEnd()

                readit.Close()

                Dim docarquivo As XmlDocument = New XmlDocument
                docarquivo.LoadXml(xmlString)

                Dim docbuilder As System.Xml.XmlNode = docarquivo.DocumentElement


                'conexão webservice
                Dim service As ValidationSoapHeader =
                  New ValidationSoapHeader
                ' The token from CodTkWs travels in the SOAP header object assigned to the proxy.
                ' The proxy URL is then taken from Ds_Endereco_WebService.
                service.DevToken = CodTkWs

                Dim ws As New Integracao_Mivorio_Tributario
                ws.ValidationSoapHeaderValue = service

                'url webservice
                ws.Url = Ds_Endereco_WebService

                My.Forms.frm_Principal.st_Status.Text = "Aguarde... Web Service."
                Application.DoEvents()

                'WS_Retorno
                Retorno_Resultado = ws.Lancamentos_Fiscal_Entradas(docbuilder)

                ' A reply is successful when it starts with OK. The entry key is then read from
                ' characters 20 to 39 of the reply, and a shorter reply yields a shorter or empty
                ' key.
                If Mid(Retorno_Resultado, 1, 2) = "OK" Then
                    ' The success message appears only for a single export, so batch exports run
                    ' without a dialog per entry.
                    If X_Exportacao_Unica = True Then
                        MsgBox("Dados do WebService Validados com Sucesso. Chave Lançamento Entrada:" & Mid(Retorno_Resultado, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                    End If
                    My.Forms.frm_Principal.st_Status.Text = "Aguarde... Gravando Chave"
                    Dim cmdChave As New ADODB.Command
                    cmdChave.ActiveConnection = ConexaoBd.CnBanco
                    ' The entry id is concatenated into the UPDATE. Because it is an Integer
                    ' parameter, only digits can reach the SQL text.
                    cmdChave.CommandText = "UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA SET CD_CHAVE_MIVORIO_TRIBUTARIO = ?, CD_STATUS_INTEGRACAO_MIVORIO = 2 WHERE CD_ENTRADA = " & Cd_Lancamento
                    ' The key is passed as a parameter of at most 20 characters, which matches the
                    ' Mid(..., 20, 20) slice above. CD_STATUS_INTEGRACAO_MIVORIO = 2 marks the
                    ' entry as integrated.
                    cmdChave.Parameters.Append(cmdChave.CreateParameter("CD_CHAVE_MIVORIO_TRIBUTARIO", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 20, Mid(Retorno_Resultado, 20, 20)))
                    cmdChave.Execute()
                Else
                    ' A non-OK reply is reported through Trata_Erros instead of being thrown.
                    ' Execution then continues, so the status still becomes Pronto and Loading_Fim
                    ' still runs.
                    Trata_Erros("Falha no WebService de Lançamentos Fiscais Entradas!" & vbCrLf & Retorno_Resultado, "", Nothing)
                End If
            End If

            'FINALIZA CONTROLE DE TEMPO
            My.Forms.frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()
            ' Loading_Fim closes the loading state opened by Loading_Inicia. It is reached only
            ' when no exception occurs.
            Loading_Fim()

        Catch ex As Exception
            ' The writer may already be closed or partly written when the error occurs. The inner
            ' Try keeps an error from Close from stopping the recordset cleanup below.
            Try
                X.Close()
                X = Nothing
            Catch ex_fecha As Exception

            End Try

            ' Every recordset goes through the helper. Variables already set to Nothing, or
            ' recordsets never opened, are skipped by its checks, so calling it for all ten is
            ' harmless.
            Fecha_Recordset_Compras(rst_Configuracao_Exportacao)
            Fecha_Recordset_Compras(rstProduto_1)
            Fecha_Recordset_Compras(rstProduto_PI_CO)
            Fecha_Recordset_Compras(rstProduto_TO_FI_EN_CA)
            Fecha_Recordset_Compras(rstProduto_IT_EN_CA)
            Fecha_Recordset_Compras(rstProduto_CE_CU_EN_CA)
            Fecha_Recordset_Compras(rstProduto_MV_EN_CA)
            Fecha_Recordset_Compras(rstProduto_CF_EN_CA)
            Fecha_Recordset_Compras(rstProduto_CA_EN_CA)
            Fecha_Recordset_Compras(rstProduto_CF_OP_EN_CA)

            ' The report combines the exception text, the current method name from reflection and
            ' any web service reply. This shows which step failed and what the service said.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name & vbCrLf & "Retorno WebService: " & Retorno_Resultado, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closes a recordset only when it exists and is open, and ignores any error raised while
    ''' closing. This lets the error path close every recordset in turn even when one of them fails.
    ''' </summary>
    Private Sub Fecha_Recordset_Compras(ByVal rst As Recordset)
        Try
            If rst IsNot Nothing AndAlso rst.State = CInt(ADODB.ObjectStateEnum.adStateOpen) Then rst.Close()
        Catch ex_fecha As Exception

        End Try
    End Sub

End Class

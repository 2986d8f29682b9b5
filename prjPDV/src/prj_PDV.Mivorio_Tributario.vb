' Exports one outgoing invoice, chosen by its launch code, to a tax web service. It streams an XML
' document to disk with XmlTextWriter, reads the file back into an XmlDocument and passes the root
' element to the service proxy. A per-company configuration row is read first, and its flags
' decide which optional sections get written: person, issuer, products, billing, items,
' PIS/COFINS, tax substitution, cost centers and fuel. The header and the CFOP totals are always
' attempted. Each section opens its own ADO recordset on a view filtered by the same launch code,
' writes child elements under the single root, then closes that recordset. The invoice recordset
' opened for the header stays open until the root is closed, because later sections read its date,
' status and state from it.
Imports System.Xml
Imports ADODB
Imports System.IO
Imports System.Text
Imports System.Reflection

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Builds the XML for one sales invoice and sends its root element to the tax web service. When
    ''' the reply starts with "OK", it stores the returned key and sets CD_STATUS_INTEGRACAO_MIVORIO
    ''' to 2. X_Exportacao_Unica only controls whether the success message box is shown.
    ''' </summary>
    Sub LctoFisSai_Faturamento(Cd_Lancamento As Integer, X_Exportacao_Unica As Boolean)

        ' Every call writes to the same WsMivorio\fat.xml, which is recreated here and read back
        ' after writing. The writer is created outside the Try, so a failure to open it (for
        ' example a missing WsMivorio folder) reaches the caller instead of Trata_Erros.
        Dim xFileCreator As XmlTextWriter = New XmlTextWriter(My.Application.Info.DirectoryPath & "\WsMivorio\fat.xml", Encoding.UTF8)
        ' TagRetorno is declared outside the Try so the Catch can add the service reply to its
        ' error text. It is still empty when the failure happens before the service call.
        Dim TagRetorno As String = ""
        ' Scratch buffer for the CFOP code built in the CFOP, item, PIS/COFINS and substitution
        ' sections. Each section rebuilds it from the current row before writing, so no value
        ' carries over from one row to the next.
        Dim EnvProduto As String = ""
        ' All recordsets are declared before the Try so the Catch can close any that are still
        ' open. Sections set some of them to Nothing when done, and the cleanup loop skips those.
        Dim vRs_Cabec As New Recordset
        Dim vRs_Prod As New Recordset
        Dim vRs_Produtos As New Recordset
        Dim vRs_faturas As New Recordset
        Dim vRs_Itens As New Recordset
        Dim vRs_pis_cofins As New Recordset
        Dim vRs_subst_tributaria As New Recordset
        Dim vRs_centro_custo As New Recordset
        Dim vRs_combustiveis As New Recordset
        Dim vRs_Cfg_Cta As New Recordset
        ' Holds the invoice row. Unlike the other recordsets it is not closed in its own section,
        ' because later sections read DT_EMISSAO, CD_STATUS and DS_UF from its current row.
        Dim vRs_Dado_Fatura As New Recordset
        Dim vRs_Cfop As New Recordset

        ' Everything from the configuration query to the service call runs inside this one Try. A
        ' failing query, conversion, XML write or service call jumps to the Catch, which closes
        ' the writer and any open recordsets and then reports the message.
        Try

            Dim xXml As New XmlDocument
            Dim xNodeXml As XmlNode

            Dim sSql As String

            ' Numbers both the CADASTROPRODUTOS and the LCTOFISSAIITENS elements. It is reset
            ' after the product section, so item numbering starts at 1 whether or not products
            ' were written. The CFOP, PIS/COFINS, substitution, cost center and fuel sections each
            ' keep their own counter.
            Dim i As Long = 0
            Dim vSeq_PisCofins As Long = 0
            Dim vSeq_Subst As Long = 0
            Dim vSeq_Cfop As Long = 0


            ' Setting the status text and then calling DoEvents lets the main form repaint while
            ' this long synchronous routine keeps the UI thread busy. The same pair appears before
            ' each section.
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações."
            Application.DoEvents()


            ' The export continues only if the current company (Codigo_Empresa) has a row in this
            ' table. That row's X_WEBSERVICE_SAIDA_* flags are read section by section further
            ' down, so this recordset must stay open until the XML is complete.
            With vRs_Cfg_Cta
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor gives an exact RecordCount, which every count check in this
                ' method relies on. ADO server-side cursors can report -1 instead.
                .CursorLocation = CursorLocationEnum.adUseClient
                sSql = "SELECT * FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE (CD_EMPRESA = " & Codigo_Empresa & ")"
                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                sSql = String.Empty
                ' With no configuration row, the writer is closed before leaving so the file
                ' handle is released. The constructor has already created fat.xml, but nothing is
                ' written to it and the service is not called.
                If .RecordCount <= 0 Then
                    MsgBox("Nenhuma Configuração de Exportação Localizada!" & vbNewLine &
                           "Verifique as Configurações de Exportação da Empresa Atual" & vbNewLine &
                           "[Menu / Gerenciador Empresa / Configuração Exportação Contábil].",
                            MsgBoxStyle.Exclamation,
                            My.Application.Info.Title)
                    .Close()
                    vRs_Cfg_Cta = Nothing
                    ' Closing here is needed because the Catch is never reached on this early
                    ' exit, so nothing else would release the file.
                    xFileCreator.Close()
                    Exit Sub
                End If

            End With

            ' Emits the XML declaration for the UTF-8 writer. The root MIVORIOEMPRESARIAL opened
            ' next stays open until the final WriteEndElement, and every section below nests
            ' inside it in the order the code runs.
            xFileCreator.WriteStartDocument()

            xFileCreator.WriteStartElement("MIVORIOEMPRESARIAL")
            xFileCreator.WriteAttributeString("ID", "INTEGRACAO")
            xFileCreator.WriteAttributeString("VERSAO", "1.0")

            ' Called only after the configuration check succeeds. Its counterpart Loading_Fim runs
            ' at the end of the normal path.
            Call Loading_Inicia()

            ' Each optional section is gated by one Boolean flag on the configuration row. A
            ' section whose flag is False writes nothing, and the root simply lacks that element.
            If vRs_Cfg_Cta.Fields("X_WEBSERVICE_SAIDA_PESSOA").Value = True Then
                frm_Principal.st_Status.Text = "Aguarde... Gerando Pessoas."
                Application.DoEvents()

                ' Only the row the recordset opens on is written; there is no RecordCount or EOF
                ' check. Reading fields with no current row raises an ADO error, which goes to the
                ' Catch.
                With vRs_Cabec
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    sSql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CLIENTES WHERE CD_LANCAMENTO = " & Cd_Lancamento
                    .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    sSql = String.Empty

                    xFileCreator.WriteStartElement("PESSOA")
                    ' In VB, CStr on a DBNull value raises an exception. The fields converted
                    ' directly here (name, CPF/CNPJ, sequential, address, number, district, UF,
                    ' CEP, IE, RAIS) therefore must hold values. Nullable ones such as complement,
                    ' DDD and phone get an IsDBNull check that writes an empty element instead.
                    xFileCreator.WriteElementString("NOME", CStr(.Fields("DS_ENTIDADE").Value))
                    xFileCreator.WriteElementString("CNPJCPF", CStr(.Fields("NR_CPFCNPJ").Value))
                    xFileCreator.WriteElementString("SEQUENCIAL", CStr(.Fields("NR_SEQUENCIAL").Value))
                    xFileCreator.WriteElementString("ENDERECO", CStr(.Fields("DS_ENDERECO").Value))
                    xFileCreator.WriteElementString("NUMERO", CStr(.Fields("NR_NUMERO").Value))
                    If IsDBNull(.Fields("DS_COMPLEMENTO").Value) = False Then
                        xFileCreator.WriteElementString("COMPLEMENTO", CStr(.Fields("DS_COMPLEMENTO").Value))
                    Else
                        xFileCreator.WriteElementString("COMPLEMENTO", "")
                    End If
                    xFileCreator.WriteElementString("BAIRRO", CStr(.Fields("DS_BAIRRO").Value))
                    xFileCreator.WriteElementString("UF", CStr(.Fields("DS_UF").Value))
                    xFileCreator.WriteElementString("CEP", CStr(.Fields("NR_CEP").Value))
                    If IsDBNull(.Fields("NR_DDD").Value) = False Then
                        xFileCreator.WriteElementString("DDD", CStr(.Fields("NR_DDD").Value))
                    Else
                        xFileCreator.WriteElementString("DDD", "")
                    End If
                    If IsDBNull(.Fields("NR_TELEFONE").Value) = False Then
                        xFileCreator.WriteElementString("TELEFONE", CStr(.Fields("NR_TELEFONE").Value))
                    Else
                        xFileCreator.WriteElementString("TELEFONE", "")
                    End If
                    xFileCreator.WriteElementString("INSCRICAOESTADUAL", CStr(.Fields("NR_IE").Value))

                    If IsDBNull(.Fields("NR_INSCMUNICIPAL").Value) = False Then
                        xFileCreator.WriteElementString("INSCRICAOMUNICIPAL", CStr(.Fields("NR_INSCMUNICIPAL").Value))
                    Else
                        xFileCreator.WriteElementString("INSCRICAOMUNICIPAL", "")
                    End If

                    ' CStr of a Boolean field produces "True" or "False", so XPRODUTOR carries
                    ' those words rather than 1 or 0.
                    xFileCreator.WriteElementString("XPRODUTOR", CStr(.Fields("X_PRODUTOR_RURAL").Value))

                    ' For a rural producer, the state registration NR_IE is repeated as
                    ' INSCRICAOPRODUTOR; every other customer gets an empty element.
                    If .Fields("X_PRODUTOR_RURAL").Value = True Then
                        xFileCreator.WriteElementString("INSCRICAOPRODUTOR", CStr(.Fields("NR_IE").Value))
                    Else
                        xFileCreator.WriteElementString("INSCRICAOPRODUTOR", "")
                    End If

                    If IsDBNull(.Fields("NR_IE_SUFRAMA").Value) = False Then
                        xFileCreator.WriteElementString("INSCRICAOSUFRAMA", CStr(.Fields("NR_IE_SUFRAMA").Value))
                    Else
                        xFileCreator.WriteElementString("INSCRICAOSUFRAMA", "")
                    End If

                    If IsDBNull(.Fields("DS_EMAIL").Value) = False Then
                        xFileCreator.WriteElementString("EMAIL", CStr(.Fields("DS_EMAIL").Value))
                    Else
                        xFileCreator.WriteElementString("EMAIL", "")
                    End If

                    If IsDBNull(.Fields("DS_HOME_PAGE").Value) = False Then
                        xFileCreator.WriteElementString("SITE", CStr(.Fields("DS_HOME_PAGE").Value))
                    Else
                        xFileCreator.WriteElementString("SITE", "")
                    End If

                    xFileCreator.WriteElementString("CODIGORAIS", CStr(.Fields("CD_RAIS").Value))
                    ' Closes PESSOA. XmlTextWriter keeps a stack of open elements, so every
                    ' WriteStartElement in this method must be matched in reverse order or the
                    ' final document is malformed.
                    xFileCreator.WriteEndElement()

                    .Close()
                    ' Setting the recordset to Nothing after Close lets the Catch cleanup loop
                    ' skip it.
                    vRs_Cabec = Nothing
                End With
            End If


            If vRs_Cfg_Cta.Fields("X_WEBSERVICE_SAIDA_EMITENTE").Value = True Then
                frm_Principal.st_Status.Text = "Aguarde... Gerando dados do Emitente."
                Application.DoEvents()

                With vRs_Prod
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' Only CNPJ and XNOME are selected. They go straight into WriteElementString,
                    ' which takes strings, so non-string values pass through VB's implicit
                    ' conversion.
                    sSql = "SELECT CNPJ, XNOME FROM DBO.SEL_NFE_FATURAMENTO_EMITENTE WHERE CD_LANCAMENTO = " & Cd_Lancamento
                    .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    sSql = String.Empty

                    xFileCreator.WriteStartElement("EMITENTE")
                    xFileCreator.WriteElementString("CNPJ", .Fields("CNPJ").Value)
                    xFileCreator.WriteElementString("NOME", .Fields("XNOME").Value)
                    xFileCreator.WriteEndElement()
                    .Close()
                    vRs_Prod = Nothing
                End With
            End If

            If vRs_Cfg_Cta.Fields("X_WEBSERVICE_SAIDA_PRODUTO").Value = True Then
                frm_Principal.st_Status.Text = "Aguarde... Gerando Cadastro de Produtos - Itens."
                Application.DoEvents()

                With vRs_Produtos
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' The GROUP BY on every selected column collapses the per-line view to one row
                    ' per distinct material. A product sold on several lines of the invoice is
                    ' registered only once.
                    sSql = "SELECT CD_MATERIAL, DS_MATERIAL, NR_CPFCNPJ_EMPRESA, CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, " &
                           "DS_UNIDADE, CD_TIPO_ITEM " &
                           "FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_PRODUTOS " &
                           "WHERE CD_LANCAMENTO = " & Cd_Lancamento & " " &
                           "GROUP BY CD_MATERIAL, DS_MATERIAL, NR_CPFCNPJ_EMPRESA, " &
                           "CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, DS_UNIDADE, CD_TIPO_ITEM"
                    .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    sSql = String.Empty
                    If .RecordCount > 0 Then
                        .MoveFirst()
                        Do Until .EOF
                            i = i + 1
                            xFileCreator.WriteStartElement("CADASTROPRODUTOS")
                            ' The ITEM attribute receives the running count, so three distinct
                            ' products are written with ITEM 1, 2 and 3.
                            xFileCreator.WriteAttributeString("ITEM", i)

                            xFileCreator.WriteStartElement("PRODUTOS")
                            ' The company code comes from
                            ' Variaveis.Codigo_Empresa_Mivorio_Tributario, not from the database.
                            ' The same value is repeated in every section below.
                            xFileCreator.WriteElementString("CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                            xFileCreator.WriteElementString("CODIGO", .Fields("CD_MATERIAL").Value)
                            xFileCreator.WriteElementString("NOME", .Fields("DS_MATERIAL").Value)
                            ' REFERENCIA repeats the material code already sent as CODIGO.
                            xFileCreator.WriteElementString("REFERENCIA", .Fields("CD_MATERIAL").Value)

                            ' IsNumeric returns False for DBNull and for non-numeric text, so a
                            ' missing or non-numeric group falls back to "99".
                            If IsNumeric(.Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value) Then
                                xFileCreator.WriteElementString("CODGRUPO", .Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value)
                            Else
                                xFileCreator.WriteElementString("CODGRUPO", "99")
                            End If

                            If IsDBNull(.Fields("CD_NCM").Value) = False Then
                                ' Splits the stored code into characters 1-4, 5-6 and 7-8 joined
                                ' by dots, so "12345678" becomes "1234.56.78". Mid returns
                                ' whatever is available, so a shorter code such as "1234" gives
                                ' "1234..".
                                xFileCreator.WriteElementString("NCM", Mid(CStr(.Fields("CD_NCM").Value), 1, 4) & "." & Mid(CStr(.Fields("CD_NCM").Value), 5, 2) & "." & Mid(CStr(.Fields("CD_NCM").Value), 7, 2))
                            Else
                                xFileCreator.WriteElementString("NCM", "")
                            End If

                            xFileCreator.WriteElementString("UNIDADE", .Fields("DS_UNIDADE").Value)
                            xFileCreator.WriteElementString("INDICADORTIPO", .Fields("CD_TIPO_ITEM").Value)
                            xFileCreator.WriteEndElement()

                            xFileCreator.WriteEndElement()

                            .MoveNext()
                        Loop
                    End If
                    .Close()
                    vRs_Produtos = Nothing
                End With

                ' Resetting here makes the later LCTOFISSAIITENS numbering start at 1. If this
                ' section was skipped, i is still 0 anyway.
                i = 0

            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Cabeçalho do Lançamento."
            Application.DoEvents()


            ' Starts as "0" and becomes "QEMP_FV_" plus the launch code, for example
            ' "QEMP_FV_1523" for launch 1523. Every later section writes it as CHAVEORIGEM to link
            ' its elements to the header. If the invoice view returns no row, the "0" default is
            ' what they carry.
            Dim vChaveOrigem As String = "0"
            ' The IPI "outras" amount is kept as a String because it is written directly. The _AVD
            ' companion ends up "0" in every branch below.
            Dim VL_TOTAL_BASE_IPI_0 As String = "0"
            Dim VL_TOTAL_BASE_IPI_0_AVD As String = "0"

            ' This recordset is deliberately left open when the With ends. It is closed only after
            ' the root element is written, since the CFOP, item, PIS/COFINS, substitution and fuel
            ' sections all read its current row.
            With vRs_Dado_Fatura

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                sSql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO " &
                       "WHERE CD_LANCAMENTO = " & Cd_Lancamento
                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                sSql = String.Empty
                ' The header is written only when the invoice view returns a row. Later sections
                ' still read this recordset's fields, so they depend on that row being present.
                If .RecordCount > 0 Then
                    vChaveOrigem = "QEMP_FV_" & .Fields("CD_LANCAMENTO").Value
                    ' IMPOSTO IPI

                    If .Fields("VL_BASE_IPI").Value = 0 Then

                        ' IPI split: a zero IPI base makes the whole total "outras"; a base
                        ' different from the total makes the difference "outras"; an equal base
                        ' makes it zero. For example, total 1000 with base 0 gives 1000, base 600
                        ' gives 400, and base 1000 gives 0.
                        VL_TOTAL_BASE_IPI_0 = .Fields("VL_TOTAL").Value
                        VL_TOTAL_BASE_IPI_0_AVD = 0

                    ElseIf CDbl(.Fields("VL_TOTAL").Value) <> CDbl(.Fields("VL_BASE_IPI").Value) Then

                        ' Assigning a Double to a String uses the current culture, so 400.5 may
                        ' become "400,5". The Replace on VALOROUTRASIPI below turns a decimal
                        ' comma back into a dot.
                        VL_TOTAL_BASE_IPI_0 = CDbl(.Fields("VL_TOTAL").Value) - CDbl(.Fields("VL_BASE_IPI").Value)
                        VL_TOTAL_BASE_IPI_0_AVD = 0

                    Else

                        VL_TOTAL_BASE_IPI_0 = 0
                        VL_TOTAL_BASE_IPI_0_AVD = 0

                    End If

                    ' Status 4 forces both IPI split values to zero, overriding whichever branch
                    ' ran above.
                    If .Fields("CD_STATUS").Value = 4 Then
                        VL_TOTAL_BASE_IPI_0 = 0
                        VL_TOTAL_BASE_IPI_0_AVD = 0
                    End If

                    xFileCreator.WriteStartElement("LCTOFISSAICABECALHO")
                    xFileCreator.WriteElementString("CHAVEORIGEM", vChaveOrigem)
                    xFileCreator.WriteElementString("CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                    xFileCreator.WriteElementString("CODIGOFILIAL", .Fields("CD_FILIAL_MIVORIO").Value)
                    xFileCreator.WriteElementString("CNPJCLIENTE", .Fields("NR_CPFCNPJ_CLIENTE").Value)
                    ' DOCUMENTOINICIAL is trimmed but DOCUMENTOFINAL is not, so spaces around
                    ' NR_DOCUMENTO survive only in the second element.
                    xFileCreator.WriteElementString("DOCUMENTOINICIAL", Trim(.Fields("NR_DOCUMENTO").Value))
                    xFileCreator.WriteElementString("DOCUMENTOFINAL", .Fields("NR_DOCUMENTO").Value)
                    ' The species "NF/NFE" is sent as "NF"; any other species text passes through
                    ' unchanged.
                    If .Fields("DS_ESPECIE_NF").Value = "NF/NFE" Then
                        xFileCreator.WriteElementString("ESPECIE", "NF")
                    Else
                        xFileCreator.WriteElementString("ESPECIE", .Fields("DS_ESPECIE_NF").Value)
                    End If
                    xFileCreator.WriteElementString("SERIE", .Fields("NR_SERIE_DANFE").Value)
                    xFileCreator.WriteElementString("SUBSERIE", .Fields("DS_SUBSERIE").Value)
                    ' The header and the per-line sections use dd-MM-yyyy dates. Only the
                    ' DUPLICATA due dates use yyyy-MM-dd.
                    xFileCreator.WriteElementString("DATAEMISSAO", Format(CDate(.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))

                    ' Only status 2 sends real amounts for VALORCONTABIL, VALORBASEIPI and
                    ' VALORIPI; any other status sends "0". These three are not formatted, so
                    ' 1234.5 is sent as "1234.5" rather than "1234.50", once a decimal comma is
                    ' swapped for a dot.
                    If .Fields("CD_STATUS").Value = 2 Then
                        xFileCreator.WriteElementString("VALORCONTABIL", Replace(CDbl(.Fields("VL_TOTAL").Value), ",", "."))
                    Else
                        xFileCreator.WriteElementString("VALORCONTABIL", "0")
                    End If

                    If .Fields("CD_STATUS").Value = 2 Then
                        xFileCreator.WriteElementString("VALORBASEIPI", Replace(CDbl(.Fields("VL_BASE_IPI").Value), ",", "."))
                    Else
                        xFileCreator.WriteElementString("VALORBASEIPI", "0")
                    End If

                    If .Fields("CD_STATUS").Value = 2 Then
                        xFileCreator.WriteElementString("VALORIPI", Replace(CDbl(.Fields("VL_IPI").Value), ",", "."))
                    Else
                        xFileCreator.WriteElementString("VALORIPI", "0")
                    End If

                    ' Written without Replace, since the value is always "0" by this point.
                    xFileCreator.WriteElementString("VALORISENTASIPI", VL_TOTAL_BASE_IPI_0_AVD)
                    xFileCreator.WriteElementString("VALOROUTRASIPI", Replace(VL_TOTAL_BASE_IPI_0, ",", "."))

                    ' CONTRIBUINTE is "0" only when the customer's state registration is exactly
                    ' "ISENTO". Any other text, including another spelling or casing, gives "1".
                    If .Fields("NR_IE_CLIENTE").Value = "ISENTO" Then
                        xFileCreator.WriteElementString("CONTRIBUINTE", "0")
                    Else
                        xFileCreator.WriteElementString("CONTRIBUINTE", "1")
                    End If

                    xFileCreator.WriteElementString("VALORACRESCIMOFINANCEIRO", "0")
                    xFileCreator.WriteElementString("SIGLAESTADOORIGEM", .Fields("DS_UF").Value)
                    xFileCreator.WriteElementString("CODRAIS", .Fields("CD_RAIS").Value)
                    xFileCreator.WriteElementString("CODIGOHISTFIS", .Fields("CD_CODIGO_HIST_FIS").Value)
                    xFileCreator.WriteElementString("COMPLHIST", .Fields("DS_CODIGO_HIST_FIS").Value)
                    xFileCreator.WriteElementString("MODELOSINTEGRA", .Fields("CD_SINTEGRA").Value)
                    ' Monetary header fields are formatted "0.00" and then have the comma swapped
                    ' for a dot. On a comma-decimal culture 12.5 becomes "12,50" and then "12.50";
                    ' on a dot culture the Replace changes nothing. The "0.00" pattern adds no
                    ' group separators, so only the decimal mark is affected.
                    xFileCreator.WriteElementString("VALORDESCONTO", Replace(Format(CDbl(.Fields("VL_DESCONTO").Value), "0.00"), ",", "."))
                    xFileCreator.WriteElementString("VALORABATTRIBUTADO", Replace(Format(CDbl(.Fields("VL_ABTNAOTRIBUTADO").Value), "0.00"), ",", "."))
                    xFileCreator.WriteElementString("VALORFRETE", Replace(Format(CDbl(.Fields("VL_FRETE").Value), "0.00"), ",", "."))
                    xFileCreator.WriteElementString("VALOROUTRAS", Replace(Format(CDbl(.Fields("VL_OUTRAS").Value), "0.00"), ",", "."))
                    xFileCreator.WriteElementString("VALORSEGURO", Replace(Format(CDbl(.Fields("VL_SEGURO").Value), "0.00"), ",", "."))
                    xFileCreator.WriteElementString("EMITENTE", "P")

                    ' Missing NF-e keys, and referenced keys, are sent as empty elements rather
                    ' than omitted, so the element set stays the same for every invoice.
                    If IsDBNull(.Fields("NR_CHAVE_NFE").Value) = False Then
                        xFileCreator.WriteElementString("CHAVENFE", .Fields("NR_CHAVE_NFE").Value)
                    Else
                        xFileCreator.WriteElementString("CHAVENFE", "")
                    End If

                    If IsDBNull(.Fields("NR_CHAVE_NFE_REF").Value) = False Then
                        xFileCreator.WriteElementString("CHAVENFEREF", .Fields("NR_CHAVE_NFE_REF").Value)
                    Else
                        xFileCreator.WriteElementString("CHAVENFEREF", "")
                    End If

                    xFileCreator.WriteElementString("FRETE", .Fields("CD_FRETE").Value)
                    xFileCreator.WriteElementString("INDICADORPAGAMENTO", .Fields("CD_TIPO_PAGAMENTO").Value)

                    ' CDSITUACAO and CANCELADA both come from the status: status 2 gives 0 and 0,
                    ' any other status gives 2 and 1.
                    If .Fields("CD_STATUS").Value = 2 Then
                        xFileCreator.WriteElementString("CDSITUACAO", "0")
                    Else
                        xFileCreator.WriteElementString("CDSITUACAO", "2")
                    End If

                    If .Fields("CD_STATUS").Value = 2 Then
                        xFileCreator.WriteElementString("CANCELADA", "0")
                    Else
                        xFileCreator.WriteElementString("CANCELADA", "1")
                    End If

                    xFileCreator.WriteElementString("CONCILIADA", "0")
                    xFileCreator.WriteElementString("DESFEITONEGOCIO", "0")
                    xFileCreator.WriteElementString("ADICIONALISS", .Fields("DS_ADICIONALISS").Value)
                    xFileCreator.WriteElementString("CODIGOREDUCAOZ", "")
                    xFileCreator.WriteElementString("CODIGOUSUARIO", "0")
                    xFileCreator.WriteElementString("ORIGEMDADO", "3")
                    xFileCreator.WriteEndElement()
                End If
            End With

            frm_Principal.st_Status.Text = "Aguarde... Gerando Totais por Natureza - CFOP."
            Application.DoEvents()

            ' Per-CFOP ICMS split values. Each row reassigns both of them in one of the two If
            ' blocks below before they are written.
            Dim vL_Total_ISENTAS As String = "0"
            Dim vL_Total_OUTRAS As String = "0"

            ' This recordset is closed but not set to Nothing. The cleanup loop still skips it
            ' because it checks State as well as Nothing.
            With vRs_Cfop

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                sSql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CFOP " &
                            "WHERE CD_LANCAMENTO = " & Cd_Lancamento
                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                sSql = String.Empty
                If .RecordCount > 0 Then
                    .MoveFirst()
                    Do Until .EOF
                        ' When the ICMS base equals the accounting value, there is nothing left to
                        ' classify, so both exempt and other are zero.
                        If .Fields("VL_BASE_ICMS").Value = .Fields("VL_CONTABIL").Value Then
                            vL_Total_ISENTAS = 0
                            vL_Total_OUTRAS = 0
                        End If

                        ' CD_INTF_BASE_ICMS picks where the uncovered part of the accounting value
                        ' goes. With accounting 100 and base 70, a flag of 1 gives ISENTAS 30 and
                        ' OUTRAS 0; any other flag gives OUTRAS 30 and ISENTAS 0.
                        If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_CONTABIL").Value Then

                            If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                vL_Total_ISENTAS = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                vL_Total_OUTRAS = 0
                            Else
                                vL_Total_OUTRAS = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                vL_Total_ISENTAS = 0
                            End If

                        End If

                        ' Numbers the LCTOFISSAICFOP elements 1, 2, 3 in the order the view
                        ' returns the rows.
                        vSeq_Cfop = vSeq_Cfop + 1

                        xFileCreator.WriteStartElement("LCTOFISSAICFOP")
                        xFileCreator.WriteAttributeString("ITEM", vSeq_Cfop)
                        xFileCreator.WriteStartElement("CFOP")
                        xFileCreator.WriteElementString("CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                        xFileCreator.WriteElementString("CODIGOFILIAL", .Fields("CD_FILIAL_MIVORIO").Value)
                        xFileCreator.WriteElementString("CHAVEORIGEM", vChaveOrigem)
                        ' Builds the CFOP code: dots are removed, then an accounting extension is
                        ' appended by payment type and spaces are stripped. Type 0 uses the
                        ' cash-sale extension, 1 and 2 use DS_EXTENSAO_CONTABIL, and any other
                        ' value appends nothing. For example, "5.102" with extension " 01" becomes
                        ' "510201". The item, PIS/COFINS and substitution sections repeat this
                        ' logic.
                        EnvProduto = Replace(.Fields("DS_CFOP").Value, ".", "")

                        Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                            Case 0
                                EnvProduto = EnvProduto & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                            Case 1
                                EnvProduto = EnvProduto & .Fields("DS_EXTENSAO_CONTABIL").Value
                            Case 2
                                EnvProduto = EnvProduto & .Fields("DS_EXTENSAO_CONTABIL").Value
                        End Select

                        EnvProduto = Replace(EnvProduto, " ", "")
                        xFileCreator.WriteElementString("CODIGOCFOP", EnvProduto)
                        xFileCreator.WriteElementString("TIPOIMPOSTO", "1")

                        ' The status comes from the invoice recordset, not from the CFOP row. A
                        ' non-status-2 invoice therefore sends zeros on every CFOP line.
                        If vRs_Dado_Fatura.Fields("CD_STATUS").Value = 2 Then
                            xFileCreator.WriteElementString("ALIQUOTAIMPOSTO", Replace(Format(CDbl(.Fields("AL_ICMS").Value), "0.00"), ",", "."))
                        Else
                            xFileCreator.WriteElementString("ALIQUOTAIMPOSTO", "0")
                        End If

                        ' Every CFOP line takes its date from the invoice header, not from the
                        ' CFOP view.
                        xFileCreator.WriteElementString("DATALCTO", Format(CDate(vRs_Dado_Fatura.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))

                        If vRs_Dado_Fatura.Fields("CD_STATUS").Value = 2 Then
                            xFileCreator.WriteElementString("VALORCONTABILIMPOSTO", Replace(Format(CDbl(.Fields("VL_CONTABIL").Value), "0.00"), ",", "."))
                        Else
                            xFileCreator.WriteElementString("VALORCONTABILIMPOSTO", "0")
                        End If

                        If vRs_Dado_Fatura.Fields("CD_STATUS").Value = 2 Then
                            xFileCreator.WriteElementString("BASECALCULOIMPOSTO", Replace(Format(CDbl(.Fields("VL_BASE_ICMS").Value), "0.00"), ",", "."))
                        Else
                            xFileCreator.WriteElementString("BASECALCULOIMPOSTO", "0")
                        End If

                        If vRs_Dado_Fatura.Fields("CD_STATUS").Value = 2 Then
                            xFileCreator.WriteElementString("VALORIMPOSTO", Replace(Format(CDbl(.Fields("VL_ICMS").Value), "0.00"), ",", "."))
                        Else
                            xFileCreator.WriteElementString("VALORIMPOSTO", "0")
                        End If

                        If vRs_Dado_Fatura.Fields("CD_STATUS").Value = 2 Then
                            ' ISENTAS and OUTRAS are the culture-converted strings from above with
                            ' the comma swapped for a dot. They have no fixed decimals: 30 is sent
                            ' as "30", not "30.00".
                            xFileCreator.WriteElementString("ISENTAS", Replace(vL_Total_ISENTAS, ",", "."))
                        Else
                            xFileCreator.WriteElementString("ISENTAS", "0")
                        End If

                        If vRs_Dado_Fatura.Fields("CD_STATUS").Value = 2 Then
                            xFileCreator.WriteElementString("OUTRAS", Replace(vL_Total_OUTRAS, ",", "."))
                        Else
                            xFileCreator.WriteElementString("OUTRAS", "0")
                        End If

                        xFileCreator.WriteElementString("VALOREXVALORADICIONAL", "0")
                        xFileCreator.WriteElementString("CODIGOTABCTBFIS", "")
                        xFileCreator.WriteEndElement()

                        xFileCreator.WriteEndElement()
                        .MoveNext()
                    Loop
                End If
                .Close()
            End With

            ' Billing writes one FATURA from the first installment row, then a DUPLICATA for every
            ' row. Nothing is written when the view is empty.
            If vRs_Cfg_Cta.Fields("X_WEBSERVICE_SAIDA_COBRANCA").Value = True Then
                frm_Principal.st_Status.Text = "Aguarde... Gerando Dados da Cobrança."
                Application.DoEvents()

                With vRs_faturas
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    sSql = "SELECT * FROM DBO.SEL_NFE_FATURAMENTO_PARCELAS WHERE CD_LANCAMENTO = " & Cd_Lancamento
                    .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    sSql = String.Empty

                    If .RecordCount > 0 Then
                        .MoveFirst()

                        xFileCreator.WriteStartElement("COBRANCA")

                        xFileCreator.WriteStartElement("FATURA")
                        ' The invoice number and net value come from the first row only; rows are
                        ' expected to repeat them.
                        xFileCreator.WriteElementString("NUMERO", .Fields("nFat").Value)
                        xFileCreator.WriteElementString("VALOR", Replace(Format(CDbl(.Fields("vLiq").Value), "0.00"), ",", "."))
                        xFileCreator.WriteEndElement()


                        ' The FATURA writes don't move the cursor, so the loop starts on the first
                        ' row again. Every installment, the first included, becomes a DUPLICATA.
                        Do Until .EOF

                            xFileCreator.WriteStartElement("DUPLICATA")
                            ' Appends the total row count to each installment number. With
                            ' installments 1, 2 and 3, the numbers are "1-3", "2-3" and "3-3".
                            xFileCreator.WriteElementString("NUMERO", .Fields("nDup").Value & "-" & .RecordCount)
                            xFileCreator.WriteElementString("DATAVENCIMENTO", Format(CDate(.Fields("dVenc").Value), "yyyy-MM-dd"))
                            xFileCreator.WriteElementString("VALOR", Replace(Format(CDbl(.Fields("vDup").Value), "0.00"), ",", "."))
                            xFileCreator.WriteEndElement()
                            .MoveNext()
                        Loop

                        ' Closes COBRANCA after the last DUPLICATA; the FATURA was closed right
                        ' after it was written.
                        xFileCreator.WriteEndElement()

                    End If
                    .Close()
                    vRs_faturas = Nothing
                End With
            End If

            If vRs_Cfg_Cta.Fields("X_WEBSERVICE_SAIDA_ITENS").Value = True Then

                frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Itens."
                Application.DoEvents()

                ' Assigning 0 to a String stores "0". These four values are reassigned per row by
                ' the branches below and written as strings.
                Dim VL_Isentas As String = 0
                Dim VL_ICMS_OUTRAS As String = 0
                Dim VL_IPI_OUTRAS As String = 0
                Dim VL_IPI_ISENTAS As String = 0

                With vRs_Itens
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' Ordering by material keeps items of the same product adjacent. The ITEM and
                    ' SEQUENCIAL numbers follow this order.
                    sSql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Cd_Lancamento & " ORDER BY CD_MATERIAL"
                    .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    sSql = String.Empty

                    If .RecordCount > 0 Then
                        .MoveFirst()
                        Do Until .EOF

                            ' Equal base and product value leaves nothing to classify, so exempt
                            ' and other ICMS are both zero.
                            If .Fields("VL_BASE_ICMS").Value = .Fields("VL_PRODUTOS").Value Then
                                VL_Isentas = 0
                                VL_ICMS_OUTRAS = 0
                            End If

                            If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_PRODUTOS").Value Then

                                ' Flag 1 sends the uncovered part to ISENTASICMS and any other
                                ' flag sends it to OUTRASICMS, but only when the base doesn't
                                ' exceed the product value. With products 200 and base 150, flag 1
                                ' gives isentas 50, otherwise outras 50. A base of 250 against
                                ' products of 200 gives zero for both.
                                If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then

                                    If .Fields("VL_BASE_ICMS").Value <= .Fields("VL_PRODUTOS").Value Then
                                        VL_Isentas = .Fields("VL_PRODUTOS").Value - .Fields("VL_BASE_ICMS").Value
                                        VL_ICMS_OUTRAS = 0
                                    Else
                                        VL_Isentas = 0
                                        VL_ICMS_OUTRAS = 0
                                    End If
                                Else
                                    If .Fields("VL_BASE_ICMS").Value <= .Fields("VL_PRODUTOS").Value Then
                                        VL_ICMS_OUTRAS = .Fields("VL_PRODUTOS").Value - .Fields("VL_BASE_ICMS").Value
                                        VL_Isentas = 0
                                    Else
                                        VL_ICMS_OUTRAS = 0
                                        VL_Isentas = 0
                                    End If
                                End If

                            End If


                            ' IMPOSTO IPI

                            If .Fields("VL_BASE_IPI").Value = 0 Then

                                ' With no IPI base, the product value plus freight counts as IPI
                                ' "outras". For example, 250 plus 15 freight gives 265. Any
                                ' nonzero base sends zero for both IPI split values.
                                VL_IPI_OUTRAS = .Fields("VL_PRODUTOS").Value + .Fields("VL_FRETE").Value
                                VL_IPI_ISENTAS = 0

                            Else

                                VL_IPI_ISENTAS = 0
                                VL_IPI_OUTRAS = 0

                            End If


                            ' Continues from the value left after the product section, which is 0,
                            ' so items are numbered 1, 2, 3 in material order.
                            i = i + 1

                            xFileCreator.WriteStartElement("LCTOFISSAIITENS")
                            xFileCreator.WriteAttributeString("ITEM", i)
                            xFileCreator.WriteStartElement("PRODUTOSITENSNF")
                            xFileCreator.WriteElementString("CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                            xFileCreator.WriteElementString("CODIGOFILIAL", .Fields("CD_FILIAL_MIVORIO").Value)
                            xFileCreator.WriteElementString("CHAVEORIGEM", vChaveOrigem)
                            xFileCreator.WriteElementString("DATALCTO", Format(CDate(vRs_Dado_Fatura.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))
                            ' SEQUENCIAL repeats the ITEM attribute value.
                            xFileCreator.WriteElementString("SEQUENCIAL", i)
                            xFileCreator.WriteElementString("CODIGOPRODUTO", .Fields("CD_MATERIAL").Value)
                            EnvProduto = Replace(.Fields("DS_CFOP").Value, ".", "")


                            Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                Case 0
                                    EnvProduto = EnvProduto & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                Case 1
                                    EnvProduto = EnvProduto & .Fields("DS_EXTENSAO_CONTABIL").Value
                                Case 2
                                    EnvProduto = EnvProduto & .Fields("DS_EXTENSAO_CONTABIL").Value
                            End Select


                            EnvProduto = Replace(EnvProduto, " ", "")
                            xFileCreator.WriteElementString("CFOP", EnvProduto)

                            xFileCreator.WriteElementString("SITUACAOTRITARIA", .Fields("DS_SITTRIBUTARIA").Value)
                            xFileCreator.WriteElementString("UNIDADE", .Fields("DS_UNIDADE").Value)

                            ' Item quantities and amounts use four decimals, so a quantity of 3
                            ' becomes "3.0000" and 12.5 becomes "12.5000".
                            xFileCreator.WriteElementString("QUANTIDADE", Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "0.0000"), ",", "."))
                            xFileCreator.WriteElementString("UNITARIO", Replace(Format(CDbl(.Fields("VL_UNITARIO").Value), "0.0000"), ",", "."))
                            xFileCreator.WriteElementString("TOTAL", Replace(Format(CDbl(.Fields("VL_PRODUTOS").Value), "0.0000"), ",", "."))

                            xFileCreator.WriteElementString("BASECALCULOICMS", Replace(Format(CDbl(.Fields("VL_BASE_ICMS").Value), "0.0000"), ",", "."))
                            xFileCreator.WriteElementString("ALIQUOTAICMS", Replace(Format(CDbl(.Fields("AL_ICMS").Value), "0.0000"), ",", "."))
                            xFileCreator.WriteElementString("VALORICMS", Replace(Format(CDbl(.Fields("VL_ICMS").Value), "0.0000"), ",", "."))
                            ' The ICMS and IPI split values are unformatted strings. A split of 50
                            ' goes out as "50", unlike the four-decimal amounts around it.
                            xFileCreator.WriteElementString("ISENTASICMS", Replace(VL_Isentas, ",", "."))
                            xFileCreator.WriteElementString("OUTRASICMS", Replace(VL_ICMS_OUTRAS, ",", "."))

                            xFileCreator.WriteElementString("BASECALCULOIPI", Replace(Format(CDbl(.Fields("VL_BASE_IPI").Value), "0.0000"), ",", "."))
                            xFileCreator.WriteElementString("ALIQUOTAIPI", Replace(Format(CDbl(.Fields("AL_IPI").Value), "0.0000"), ",", "."))
                            xFileCreator.WriteElementString("VALORIPI", Replace(Format(CDbl(.Fields("VL_IPI").Value), "0.0000"), ",", "."))
                            xFileCreator.WriteElementString("ISENTASIPI", Replace(VL_IPI_ISENTAS, ",", "."))
                            xFileCreator.WriteElementString("OUTRASIPI", Replace(VL_IPI_OUTRAS, ",", "."))

                            ' ISS fields are always sent as "0"; this export carries no ISS data
                            ' for outgoing goods.
                            xFileCreator.WriteElementString("BASECALCULOISS", "0")
                            xFileCreator.WriteElementString("ALIQUOTAISS", "0")
                            xFileCreator.WriteElementString("VALORISS", "0")
                            xFileCreator.WriteElementString("ISENTASISS", "0")
                            xFileCreator.WriteElementString("OUTRASISS", "0")
                            xFileCreator.WriteElementString("BASECALCULOSUBTRIBUT", Replace(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value), "0.0000"), ",", "."))
                            xFileCreator.WriteElementString("ALIQSUBTRIBUT", Replace(Format(CDbl(.Fields("Al_ICMS_SUBST").Value), "0.0000"), ",", "."))
                            xFileCreator.WriteElementString("VALORSUBTRIBUT", Replace(Format(CDbl(.Fields("VL_ICMS_SUBST").Value), "0.0000"), ",", "."))
                            xFileCreator.WriteElementString("VALORDESCONTO", Replace(Format(CDbl(.Fields("VL_DESCONTO").Value), "0.0000"), ",", "."))
                            xFileCreator.WriteElementString("VALORDESPESA", Replace(Format(CDbl(.Fields("VL_OUTRAS").Value), "0.0000"), ",", "."))

                            xFileCreator.WriteElementString("TIPOESTOQUE", .Fields("CD_TIPO_ESTOQUE").Value)
                            xFileCreator.WriteElementString("CSTIPI", .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value)

                            xFileCreator.WriteElementString("CSTISS", "")

                            ' CSTSTICMS is filled only when the line has a nonzero substitution
                            ' ICMS, and then it reuses the line's DS_SITTRIBUTARIA.
                            If .Fields("VL_ICMS_SUBST").Value = 0 Then
                                xFileCreator.WriteElementString("CSTSTICMS", "")
                            Else
                                xFileCreator.WriteElementString("CSTSTICMS", .Fields("DS_SITTRIBUTARIA").Value)
                            End If

                            xFileCreator.WriteElementString("QTDESELOIPI", "")
                            ' Freight and insurance are the raw field values with the comma
                            ' swapped for a dot. They are not formatted to four decimals like the
                            ' other amounts.
                            xFileCreator.WriteElementString("VLRFRETE", Replace(.Fields("VL_FRETE").Value, ",", "."))
                            xFileCreator.WriteElementString("VLRSEGURO", Replace(.Fields("VL_SEGURO").Value, ",", "."))
                            xFileCreator.WriteElementString("ABATNAOTRIB", "0")
                            xFileCreator.WriteElementString("OUTRASSUBTRIB", "0")
                            xFileCreator.WriteElementString("ISENTASSUBTRIB", "0")

                            ' INDICADORMOVIMENTO is "1" when X_ESTOQUE is True; otherwise it is
                            ' "0".
                            If .Fields("X_ESTOQUE").Value = True Then
                                xFileCreator.WriteElementString("INDICADORMOVIMENTO", "1")
                            Else
                                xFileCreator.WriteElementString("INDICADORMOVIMENTO", "0")
                            End If

                            xFileCreator.WriteEndElement()

                            xFileCreator.WriteEndElement()
                            .MoveNext()
                        Loop
                    End If
                    .Close()
                    vRs_Produtos = Nothing
                End With
            End If


            If vRs_Cfg_Cta.Fields("X_WEBSERVICE_SAIDA_PIS_COFINS").Value = True Then
                frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Itens PIS E COFINS"
                Application.DoEvents()

                With vRs_pis_cofins
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' PIS/COFINS lines are ordered by material and numbered with their own
                    ' counter, vSeq_PisCofins, starting at 1.
                    sSql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_PISCOFINS WHERE CD_LANCAMENTO = " & Cd_Lancamento & " ORDER BY CD_MATERIAL"
                    .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    sSql = String.Empty

                    If .RecordCount > 0 Then
                        .MoveFirst()
                        Do Until .EOF
                            vSeq_PisCofins = vSeq_PisCofins + 1

                            xFileCreator.WriteStartElement("LCTOFISSAIPISCOFINS")
                            xFileCreator.WriteAttributeString("ITEM", vSeq_PisCofins)
                            xFileCreator.WriteStartElement("PISCOFINSPRODUTO")
                            xFileCreator.WriteElementString("CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                            xFileCreator.WriteElementString("CODIGOFILIAL", .Fields("CD_FILIAL_MIVORIO").Value)
                            xFileCreator.WriteElementString("CHAVEORIGEM", vChaveOrigem)

                            xFileCreator.WriteElementString("DATALCTO", Format(CDate(vRs_Dado_Fatura.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))
                            xFileCreator.WriteElementString("SEQUENCIAL", vSeq_PisCofins)

                            xFileCreator.WriteElementString("CODIGOPRODUTO", .Fields("CD_MATERIAL").Value)
                            EnvProduto = Replace(.Fields("DS_CFOP").Value, ".", "")


                            Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                Case 0
                                    EnvProduto = EnvProduto & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                Case 1
                                    EnvProduto = EnvProduto & .Fields("DS_EXTENSAO_CONTABIL").Value
                                Case 2
                                    EnvProduto = EnvProduto & .Fields("DS_EXTENSAO_CONTABIL").Value
                            End Select

                            EnvProduto = Replace(EnvProduto, " ", "")
                            xFileCreator.WriteElementString("CFOP", EnvProduto)

                            ' Revenue and calculation base are both taken from VL_TOTAL, so the
                            ' two elements always carry the same value.
                            xFileCreator.WriteElementString("RECEITAPISCOFINS", Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "0.0000"), ",", "."))
                            xFileCreator.WriteElementString("BASECALCULOPISCOFINS", Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "0.0000"), ",", "."))

                            ' The quantity is sent only when the PIS/COFINS situation code is 3;
                            ' any other code sends "0".
                            If .Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value = 3 Then
                                xFileCreator.WriteElementString("QUANTIDADE", Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "0.0000"), ",", "."))
                            Else
                                xFileCreator.WriteElementString("QUANTIDADE", "0")
                            End If


                            ' The single column CD_SITTRIBUTARIA_PIS_COFINS_SAIDA fills both the
                            ' PIS and the COFINS situation elements.
                            xFileCreator.WriteElementString("CDSITUATRIBUTPIS", .Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value)
                            ' Rates and values here are unformatted field values with the comma
                            ' swapped for a dot, so their decimal places depend on how the view
                            ' returns them.
                            xFileCreator.WriteElementString("ALIQPIS", Replace(.Fields("AL_PIS").Value, ",", "."))
                            xFileCreator.WriteElementString("VALORPIS", Replace(.Fields("VL_PIS").Value, ",", "."))
                            xFileCreator.WriteElementString("CDSITUATRIBUTCOFINS", .Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value)
                            xFileCreator.WriteElementString("ALIQCOFINS", Replace(.Fields("AL_COFINS").Value, ",", "."))
                            xFileCreator.WriteElementString("VALORCOFINS", Replace(.Fields("VL_COFINS").Value, ",", "."))
                            xFileCreator.WriteElementString("PISSUBSTRIB", "0")
                            xFileCreator.WriteElementString("COFINSSUBSTRIB", "0")

                            ' A missing SPED debit type becomes an empty TIPODEBITO element.
                            If IsDBNull(.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value) = False Then
                                xFileCreator.WriteElementString("TIPODEBITO", .Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value)
                            Else
                                xFileCreator.WriteElementString("TIPODEBITO", "")
                            End If

                            xFileCreator.WriteEndElement()
                            xFileCreator.WriteEndElement()

                            .MoveNext()
                        Loop
                    End If
                    .Close()
                    vRs_pis_cofins = Nothing
                End With
            End If

            If vRs_Cfg_Cta.Fields("X_WEBSERVICE_SAIDA_ST").Value = True Then
                frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Susb. Tributária "
                Application.DoEvents()

                With vRs_subst_tributaria
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' Substitution lines are numbered with vSeq_Subst, starting at 1. The CFOP
                    ' code below is built the same way as in the other sections.
                    sSql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_SUBSTITUICAO_TRIBUTARIA WHERE CD_LANCAMENTO = " & Cd_Lancamento
                    .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    sSql = String.Empty
                    If .RecordCount > 0 Then
                        .MoveFirst()
                        Do Until .EOF
                            vSeq_Subst = vSeq_Subst + 1

                            xFileCreator.WriteStartElement("LCTOFISSAISUBSTRIBUTARIA")
                            xFileCreator.WriteAttributeString("ITEM", vSeq_Subst)
                            xFileCreator.WriteStartElement("SUBSTTRIBUTARIA")
                            xFileCreator.WriteElementString("CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                            xFileCreator.WriteElementString("CODIGOFILIAL", .Fields("CD_FILIAL_MIVORIO").Value)
                            xFileCreator.WriteElementString("CHAVEORIGEM", vChaveOrigem)

                            xFileCreator.WriteElementString("DATALCTO", Format(CDate(vRs_Dado_Fatura.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))
                            xFileCreator.WriteElementString("SEQUENCIAL", vSeq_Subst)

                            xFileCreator.WriteElementString("CODIGOPRODUTO", .Fields("CD_MATERIAL").Value)

                            EnvProduto = Replace(.Fields("DS_CFOP").Value, ".", "")


                            Select Case .Fields("CD_TIPO_PAGAMENTO").Value
                                Case 0
                                    EnvProduto = EnvProduto & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                Case 1
                                    EnvProduto = EnvProduto & .Fields("DS_EXTENSAO_CONTABIL").Value
                                Case 2
                                    EnvProduto = EnvProduto & .Fields("DS_EXTENSAO_CONTABIL").Value
                            End Select

                            EnvProduto = Replace(EnvProduto, " ", "")
                            xFileCreator.WriteElementString("CFOP", EnvProduto)

                            ' Amounts in this section use two decimals, unlike the four used in
                            ' the item section.
                            xFileCreator.WriteElementString("VALORDESPESA", Replace(Format(CDbl(.Fields("VL_DESPESAS_ACESSORIAS").Value), "0.00"), ",", "."))
                            xFileCreator.WriteElementString("CODIGOANTECIPACAO", .Fields("CD_ANTECIPACAO").Value)
                            ' ADO looks up field names without regard to case, so "Al_ICMS" and
                            ' "Vl_ICMS_SUBST" match their columns regardless of casing.
                            xFileCreator.WriteElementString("ALIQIMPOSTOCFOP", Replace(.Fields("Al_ICMS").Value, ",", "."))
                            xFileCreator.WriteElementString("CODIGOOPERACAOFIS", .Fields("CD_OPERACAO_FISCAL").Value)
                            xFileCreator.WriteElementString("BASECALCULOSUBTRIBUT", Replace(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value), "0.00"), ",", "."))
                            xFileCreator.WriteElementString("VALORSUBTRIBUT", Replace(Format(CDbl(.Fields("Vl_ICMS_SUBST").Value), "0.00"), ",", "."))
                            xFileCreator.WriteElementString("BASECALCICMSPROP", "0")
                            xFileCreator.WriteElementString("VALORICMSPROP", "0")

                            ' The state comes from the invoice header recordset, so every
                            ' substitution line carries the header's DS_UF.
                            xFileCreator.WriteElementString("SIGLAESTADO", vRs_Dado_Fatura.Fields("DS_UF").Value)

                            xFileCreator.WriteElementString("CODIGOOBS", "")
                            xFileCreator.WriteElementString("COMPLOBS", "")

                            xFileCreator.WriteEndElement()
                            xFileCreator.WriteEndElement()

                            .MoveNext()
                        Loop
                    End If
                    .Close()
                    vRs_subst_tributaria = Nothing
                End With
            End If

            If vRs_Cfg_Cta.Fields("X_WEBSERVICE_SAIDA_CENTRO_CUSTO").Value = True Then
                frm_Principal.st_Status.Text = "Aguarde... Gerando Centro de Custo "
                Application.DoEvents()

                ' Local counter for cost center entries; it provides the ITEM attribute only.
                Dim vT As Long = 0

                With vRs_centro_custo
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    sSql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS WHERE CD_LANCAMENTO = " & Cd_Lancamento
                    .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    sSql = String.Empty

                    If .RecordCount > 0 Then
                        .MoveFirst()
                        Do Until .EOF
                            vT = vT + 1

                            xFileCreator.WriteStartElement("LCTOCENTROCUSTO")
                            xFileCreator.WriteAttributeString("ITEM", vT)
                            xFileCreator.WriteStartElement("CENTROCUSTO")
                            xFileCreator.WriteElementString("CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                            xFileCreator.WriteElementString("CHAVEORIGEM", vChaveOrigem)
                            xFileCreator.WriteElementString("CODIGOCENTROCUSTO", .Fields("CD_CENTRO_CUSTO").Value)
                            ' The percentage is formatted with two decimals, so 33.333 is sent as
                            ' "33.33".
                            xFileCreator.WriteElementString("PERCENTUAL", Replace(Format(CDbl(.Fields("NR_PERCENTUAL").Value), "0.00"), ",", "."))
                            xFileCreator.WriteEndElement()
                            xFileCreator.WriteEndElement()

                            .MoveNext()
                        Loop
                    End If
                    .Close()
                    vRs_centro_custo = Nothing
                End With
            End If

            If vRs_Cfg_Cta.Fields("X_WEBSERVICE_SAIDA_COMBUSTIVEL").Value = True Then
                frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Operações com Combustivel. "
                Application.DoEvents()

                With vRs_combustiveis
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    sSql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_OPERACOES_COMBUSTIVEIS " &
                            "WHERE CD_LANCAMENTO = " & Cd_Lancamento
                    .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    sSql = String.Empty

                    If .RecordCount > 0 Then
                        ' X provides both the ITEM attribute and SEQSAI, so the two always match:
                        ' 1, 2, 3.
                        Dim X As Long = 0
                        .MoveFirst()
                        Do Until .EOF
                            X = X + 1

                            xFileCreator.WriteStartElement("LCTOFISSAICOMBUSTIVEISTRR")
                            xFileCreator.WriteAttributeString("ITEM", X)
                            xFileCreator.WriteStartElement("COMBUSTIVEISTRR")
                            xFileCreator.WriteElementString("CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario)
                            xFileCreator.WriteElementString("CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value)
                            xFileCreator.WriteElementString("CHAVEORIGEM", vChaveOrigem)
                            xFileCreator.WriteElementString("SEQSAI", X)
                            xFileCreator.WriteElementString("DATALCTOFIS", Format(CDate(vRs_Dado_Fatura.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))
                            xFileCreator.WriteElementString("CODIGOPESSOA", "")
                            xFileCreator.WriteElementString("CODIGOAUTORI", "")
                            xFileCreator.WriteElementString("NUMPASSE", "")
                            xFileCreator.WriteElementString("TEMPERATURA", "")
                            ' The plate, volumes, weights and plate UF are written without null
                            ' checks; only the departure time has one.
                            xFileCreator.WriteElementString("VEICULOIDENT", .Fields("NR_PLACA").Value)

                            If IsDBNull(.Fields("HR_SAIDA").Value) = False Then
                                xFileCreator.WriteElementString("HORA", .Fields("HR_SAIDA").Value)
                            Else
                                xFileCreator.WriteElementString("HORA", "")
                            End If

                            xFileCreator.WriteElementString("QTDEVOLUME", .Fields("NR_VOLUMES").Value)
                            ' Weights are unformatted field values with the comma swapped for a
                            ' dot.
                            xFileCreator.WriteElementString("PESOBRUTO", Replace(.Fields("NR_PESO_BRUTO").Value, ",", "."))
                            xFileCreator.WriteElementString("PESOLIQUIDO", Replace(.Fields("NR_PESO_LIQUIDO").Value, ",", "."))
                            xFileCreator.WriteElementString("NOMMOTORISTA", "")
                            xFileCreator.WriteElementString("CPFMOTORISTA", "")
                            xFileCreator.WriteElementString("UFPLACA", .Fields("DS_UF_PLACA").Value)
                            xFileCreator.WriteEndElement()
                            xFileCreator.WriteEndElement()

                            .MoveNext()
                        Loop
                    End If
                    .Close()
                    vRs_combustiveis = Nothing
                End With
            End If


            ' Ends the root element. Close then flushes the buffer and releases the file, which
            ' must happen before File.OpenText reads it back below.
            xFileCreator.WriteEndElement()
            xFileCreator.Close()

            ' The invoice recordset is closed only now, after the last section that reads from it.
            vRs_Dado_Fatura.Close()
            vRs_Dado_Fatura = Nothing

            ' State 1 is adStateOpen, so Close is called only on an open recordset.
            If vRs_Cfg_Cta.State = 1 Then vRs_Cfg_Cta.Close()

            vRs_Cfg_Cta = Nothing

            Dim val As String = ""

            ' The file is read back as text and parsed with LoadXml. Malformed content throws here
            ' and goes to the Catch.
            Dim xFile As StreamReader = File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\fat.xml")
            val = xFile.ReadToEnd
            xFile.Close()

            Dim xDocument As New XmlDocument
            xDocument.LoadXml(val)
            ' The document element is the MIVORIOEMPRESARIAL root, and it is the node passed to
            ' the service.
            xNodeXml = xDocument.DocumentElement
            ' The SOAP header carries the token from Variaveis.CodTkWs. The endpoint URL is also
            ' set from Variaveis at runtime rather than from the proxy's default.
            Dim xValidationSoapHeader As New nMivorioTributario.ValidationSoapHeader()
            xValidationSoapHeader.DevToken = Variaveis.CodTkWs

            Dim X_Integracao_Mivorio_Tributario As New nMivorioTributario.Integracao_Mivorio_Tributario
            X_Integracao_Mivorio_Tributario.ValidationSoapHeaderValue = xValidationSoapHeader
            X_Integracao_Mivorio_Tributario.Url = Variaveis.Ds_Endereco_WebService

            frm_Principal.st_Status.Text = "Aguarde... Web Service."
            Application.DoEvents()

            ' A synchronous call that blocks the UI thread until the service replies or the
            ' request throws. An exception lands in the Catch with TagRetorno still empty.
            TagRetorno = X_Integracao_Mivorio_Tributario.Lancamentos_Fiscal_Saidas(xNodeXml)

            ' Success is decided only by the first two characters being "OK". The key is
            ' Mid(TagRetorno, 20, 20), the characters at positions 20 to 39; a reply only 30
            ' characters long yields positions 20 to 30.
            If Mid(TagRetorno, 1, 2) = "OK" Then
                ' The message box appears only for a single export. Batch callers pass False and
                ' get no interruption per invoice.
                If X_Exportacao_Unica = True Then
                    MsgBox("Dados do WebService Validados com Sucesso. Chave Lançamento Saídas:" & Mid(TagRetorno, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                End If

                frm_Principal.st_Status.Text = "Aguarde... Gravando Chave"

                ' The key is passed as a 20-character adVarChar parameter, matching the 20
                ' characters Mid extracts. The same update sets CD_STATUS_INTEGRACAO_MIVORIO to 2.
                Dim vCmd As New ADODB.Command
                With vCmd
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CommandText = "UPDATE DBO.TBL_NOTAS_FATURAMENTO " & "SET CD_CHAVE_MIVORIO_TRIBUTARIO = ?, CD_STATUS_INTEGRACAO_MIVORIO = 2 WHERE CD_LANCAMENTO = " & Cd_Lancamento
                    .Parameters.Append(.CreateParameter("CD_CHAVE", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 20, Mid(TagRetorno, 20, 20)))
                    .Execute()
                End With

                ' Runs only after the update succeeds, passing a filter built like "CD_LANCAMENTO
                ' = 1523" and the table name.
                GravarMD5(String.Format("CD_LANCAMENTO = {0}", Cd_Lancamento), "TBL_NOTAS_FATURAMENTO", "")
            Else
                ' A reply that doesn't start with "OK" writes no key and leaves the invoice row
                ' unchanged; the full reply is appended to the error text.
                Call Trata_Erros("Falha no WebService de Lançamentos Fiscais Saídas!" & vbNewLine & TagRetorno, "", Nothing)
            End If

            ' Reached after both an OK reply and a failed reply, so the status bar returns to
            ' "Pronto." either way.
            frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()

            Call Loading_Fim()

        Catch ex As Exception

            ' The inner Try swallows any error from Close, for example when the writer is already
            ' closed or was left in an invalid state, so the cleanup below still runs.
            Try
                xFileCreator.Close()
                xFileCreator = Nothing
            Catch ef As Exception
            End Try

            ' Every recordset is listed here. IsNot Nothing skips the ones already released by
            ' their sections, and State = 1 closes only those still open.
            For Each vRs As Recordset In {vRs_Cabec, vRs_Prod, vRs_Produtos, vRs_faturas, vRs_Itens, vRs_pis_cofins, vRs_subst_tributaria, vRs_centro_custo, vRs_combustiveis, vRs_Cfg_Cta, vRs_Dado_Fatura, vRs_Cfop}
                If vRs IsNot Nothing AndAlso vRs.State = 1 Then vRs.Close()
            Next

            ' The method name comes from reflection. The service reply is included only if the
            ' call had already returned before the error.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name & vbNewLine & "Retorno WebService: " & TagRetorno, "", Nothing)
        End Try

    End Sub

End Class

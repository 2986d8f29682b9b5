' Builds an XML batch for one freight document, sends it to the fiscal-outputs web service, and
' stores the key the service returns. A single XmlTextWriter writes the sections in a fixed order
' under one root: party, issuer, product catalogue, header, per-CFOP totals, item detail and
' PIS/COFINS. Each section comes from its own read-only ADO query filtered by CD_CONHECIMENTO. The
' header recordset stays open until the XML is finished, because the later sections read its
' DT_EMISSAO. The finished file is read back and parsed, and its root element is passed to the
' proxy. A reply starting with "OK" triggers an UPDATE that saves the key; any other reply, or any
' exception, goes to Trata_Erros.
Imports System.Math
Imports System.Xml
Imports System.Web
Imports prj_PDV.ConexaoBd
Imports System.IO
Imports System
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices

Partial Public Class Mivorio_Tributario
#Region "LANÇAMENTO CONHECIMENTO DE FRETE"
    ''' <summary>
    ''' Cd_Lancamento selects the freight document in every query and in the final UPDATE.
    ''' X_Exportacao_Unica only decides whether a success dialog is shown, so a False value lets a
    ''' caller export many documents without stopping for user prompts.
    ''' </summary>
    Public Sub LctoFisSai_Conhecimento_Frete(ByVal Cd_Lancamento As Integer, ByVal X_Exportacao_Unica As Boolean)
        ' The writer is created outside the Try so the Catch block can still close it. It writes
        ' to a fixed path under the application folder, so each call replaces the fat.xml left by
        ' the previous export.
        Dim xmlDoc As New XmlTextWriter(My.Application.Info.DirectoryPath & "\WsMivorio\fat.xml", System.Text.Encoding.UTF8)

        ' Declared outside the Try so the Catch message can include whatever the web service
        ' returned. It stays empty when the failure happens before the call.
        Dim XML_Retorno As String = ""
        ' Shared by the CFOP, item and PIS/COFINS loops, each of which rebuilds it from scratch
        ' for every row.
        Dim Natureza As String = ""
        Try

            ' Written to CD_STATUS_INTEGRACAO_MIVORIO only after the service answers with "OK".
            Const Status_Integracao As Integer = 2

            Dim msxmlDoc As New XmlDocument
            Dim SQL As String
            ' Sequence counters for the ITEM attributes. The catalogue uses item, which is then
            ' reset to zero and reused by the item detail. item_A numbers the CFOP blocks and
            ' item_PIS_COFINS numbers the PIS/COFINS blocks.
            Dim item As Long = 0
            Dim item_A As Long = 0
            Dim item_SimplesFacil As Long = 0
            Dim item_B As Long = 0
            Dim item_D As Long = 0
            Dim item_PIS_COFINS As Long = 0
            Dim item_E As Long = 0
            Dim item_F As Long = 0
            Dim item_G As Long = 0

            Dim objCabecalho As New ADODB.Recordset
            Dim Chave_Mivorio As String
            Dim Chave_NFEntrada As String
            Dim Chave_NFEntrada_Serie As String
            Dim Chave_Complementar_Ipi As String

            ' The root element opened here stays open while every section is written, and is
            ' closed just before the writer itself.
            xmlDoc.WriteStartDocument()
            xmlDoc.WriteStartElement("MIVORIOEMPRESARIAL")
            xmlDoc.WriteAttributeString("ID", "INTEGRACAO")
            xmlDoc.WriteAttributeString("VERSAO", "1.0")

            ' Each status update is followed by DoEvents so the label repaints during the long
            ' synchronous export.
            frm_Principal.st_Status.Text = "Aguarde... Gerando Pessoas."
            Application.DoEvents()

            Loading_Inicia()

            '------------------------------------
            'GERA DADOS DAS PESSOAS ---
            '------------------------------------
            Dim rs_Tbl_Pessoa As New ADODB.Recordset
            ' A client-side cursor is set before Open so that RecordCount is available. The same
            ' setup is repeated for every section's recordset.
            With rs_Tbl_Pessoa
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Only the current row is read, with no loop or RecordCount check, so a single
                ' PESSOA element is written from the first row returned for the document.
                SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_PESSOA WHERE CD_CONHECIMENTO = " & Cd_Lancamento

                .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                xmlDoc.WriteStartElement("PESSOA")

                xmlDoc.WriteElementString("NOME", .Fields("DS_ENTIDADE").Value)
                xmlDoc.WriteElementString("CNPJCPF", .Fields("NR_CPFCNPJ").Value)
                xmlDoc.WriteElementString("SEQUENCIAL", .Fields("NR_SEQUENCIAL").Value)
                xmlDoc.WriteElementString("ENDERECO", .Fields("DS_ENDERECO").Value)
                xmlDoc.WriteElementString("NUMERO", .Fields("NR_NUMERO").Value)

                ' Nullable columns are tested with IsDBNull and replaced by vbNullString. The tag
                ' is then still written, as an empty element, so PESSOA keeps the same structure
                ' whatever data is missing.
                If IsDBNull(.Fields("DS_COMPLEMENTO").Value) = False Then
                    xmlDoc.WriteElementString("COMPLEMENTO", .Fields("DS_COMPLEMENTO").Value)
                Else
                    xmlDoc.WriteElementString("COMPLEMENTO", vbNullString)
                End If

                xmlDoc.WriteElementString("BAIRRO", .Fields("DS_BAIRRO").Value)
                xmlDoc.WriteElementString("UF", .Fields("DS_UF").Value)
                xmlDoc.WriteElementString("CEP", .Fields("NR_CEP").Value)

                If IsDBNull(.Fields("NR_DDD").Value) = False Then
                    xmlDoc.WriteElementString("DDD", .Fields("NR_DDD").Value)
                Else
                    xmlDoc.WriteElementString("DDD", vbNullString)
                End If

                If IsDBNull(.Fields("NR_TELEFONE").Value) = False Then
                    xmlDoc.WriteElementString("TELEFONE", .Fields("NR_TELEFONE").Value)
                Else
                    xmlDoc.WriteElementString("TELEFONE", vbNullString)
                End If

                xmlDoc.WriteElementString("INSCRICAOESTADUAL", .Fields("NR_IE").Value)

                If IsDBNull(.Fields("NR_INSCMUNICIPAL").Value) = False Then
                    xmlDoc.WriteElementString("INSCRICAOMUNICIPAL", .Fields("NR_INSCMUNICIPAL").Value)
                Else
                    xmlDoc.WriteElementString("INSCRICAOMUNICIPAL", vbNullString)
                End If

                xmlDoc.WriteElementString("XPRODUTOR", .Fields("X_PRODUTOR_RURAL").Value)

                ' The state registration NR_IE is repeated as the producer registration only for
                ' rural producers; everyone else gets an empty INSCRICAOPRODUTOR.
                If .Fields("X_PRODUTOR_RURAL").Value = True Then
                    xmlDoc.WriteElementString("INSCRICAOPRODUTOR", .Fields("NR_IE").Value)
                Else
                    xmlDoc.WriteElementString("INSCRICAOPRODUTOR", vbNullString)
                End If

                If IsDBNull(.Fields("NR_IE_SUFRAMA").Value) = False Then
                    xmlDoc.WriteElementString("INSCRICAOSUFRAMA", .Fields("NR_IE_SUFRAMA").Value)
                Else
                    xmlDoc.WriteElementString("INSCRICAOSUFRAMA", vbNullString)
                End If

                If IsDBNull(.Fields("DS_EMAIL").Value) = False Then
                    xmlDoc.WriteElementString("EMAIL", .Fields("DS_EMAIL").Value)
                Else
                    xmlDoc.WriteElementString("EMAIL", vbNullString)
                End If

                If IsDBNull(.Fields("DS_HOME_PAGE").Value) = False Then
                    xmlDoc.WriteElementString("SITE", .Fields("DS_HOME_PAGE").Value)
                Else
                    xmlDoc.WriteElementString("SITE", vbNullString)
                End If

                xmlDoc.WriteElementString("CODIGORAIS", .Fields("CD_RAIS").Value)

                xmlDoc.WriteEndElement()

                .Close()

            End With

            frm_Principal.st_Status.Text = "Aguarde... Gerando dados do Emitente."
            Application.DoEvents()
            Dim rs_EmitenteNF As New ADODB.Recordset
            With rs_EmitenteNF
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' As in the party section, only the first row's CNPJ and XNOME are written into
                ' EMITENTE.
                SQL = "SELECT CNPJ, XNOME FROM DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_EMITENTE WHERE CD_CONHECIMENTO = " & Cd_Lancamento

                .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                xmlDoc.WriteStartElement("EMITENTE")
                xmlDoc.WriteElementString("CNPJ", .Fields("CNPJ").Value)
                xmlDoc.WriteElementString("NOME", .Fields("XNOME").Value)
                xmlDoc.WriteEndElement()

                .Close()

            End With

            '--------------------------------------------
            'MONTA CADASTRO DE PRODUTOS ---

            frm_Principal.st_Status.Text = "Aguarde... Gerando Cadastro de Produtos - Itens."
            Application.DoEvents()
            Dim rs_tbl_CadastroProdutos As New ADODB.Recordset
            With rs_tbl_CadastroProdutos
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' GROUP BY over every selected column collapses repeated materials. Each distinct
                ' product therefore produces one CADASTROPRODUTOS block, even if it appears on
                ' several rows of the item view.
                SQL = "SELECT CD_MATERIAL, DS_MATERIAL, CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, DS_UNIDADE, CD_TIPO_ITEM" _
                    & " FROM DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_ITENS" _
                    & " WHERE CD_CONHECIMENTO = " & Cd_Lancamento _
                    & " GROUP BY CD_MATERIAL, DS_MATERIAL, CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, DS_UNIDADE, CD_TIPO_ITEM"

                .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                If .RecordCount > 0 Then
                    .MoveFirst()
                    Do Until .EOF

                        item += 1

                        ' Each product block carries an ITEM attribute counting from 1 and wraps a
                        ' single PRODUTOS element.
                        xmlDoc.WriteStartElement("CADASTROPRODUTOS")
                            xmlDoc.WriteAttributeString("ITEM", item)

                        xmlDoc.WriteStartElement("PRODUTOS")
                        xmlDoc.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        xmlDoc.WriteElementString("CODIGO", .Fields("CD_MATERIAL").Value)
                        xmlDoc.WriteElementString("NOME", .Fields("DS_MATERIAL").Value)
                        xmlDoc.WriteElementString("REFERENCIA", .Fields("CD_MATERIAL").Value)

                        ' IsNumeric is False both for DBNull and for non-numeric text, so either
                        ' case falls back to group "99".
                        If IsNumeric(.Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value) Then
                            xmlDoc.WriteElementString("CODGRUPO", .Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value)
                        Else
                            xmlDoc.WriteElementString("CODGRUPO", "99")
                        End If

                        If IsDBNull(.Fields("CD_NCM").Value) = False Then
                            ' Inserts dots into the raw NCM digits, so "12345678" becomes
                            ' "1234.56.78". Mid returns only what is available, so a shorter code
                            ' such as "1234" still gets both dots and becomes "1234..".
                            xmlDoc.WriteElementString("NCM", Mid(.Fields("CD_NCM").Value, 1, 4) & "." & Mid(.Fields("CD_NCM").Value, 5, 2) & "." & Mid(.Fields("CD_NCM").Value, 7, 2))
                        Else
                            xmlDoc.WriteElementString("NCM", vbNullString)
                        End If

                        xmlDoc.WriteElementString("UNIDADE", .Fields("DS_UNIDADE").Value)
                        xmlDoc.WriteElementString("INDICADORTIPO", .Fields("CD_TIPO_ITEM").Value)
                        xmlDoc.WriteEndElement()
                        xmlDoc.WriteEndElement()

                        .MoveNext()

                    Loop
                End If

                .Close()

                ' Reset so the item detail section numbers its LCTOFISSAIITENS blocks and
                ' SEQUENCIAL values from 1 again.
                item = 0

            End With

            '--------------------------------------------
            'MONTA LCTOFISSAICABECALHO 

            '--------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Gerando Cabeçalho do Lançamento."
            Application.DoEvents()
            Dim rs_LctoFisSaiCabecalho As New ADODB.Recordset

            ' These defaults are kept when the header query returns no row. The two value strings
            ' end up in VALOROUTRASIPI and VALORISENTASIPI.
            Chave_Mivorio = "0"
            Dim Cupom_SubTotal As String = "0"
            Dim Cupom_VlISSQN As String = "0"

            With rs_LctoFisSaiCabecalho
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE WHERE CD_CONHECIMENTO = " & Cd_Lancamento
                .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                ' This recordset is not closed inside its With block. The CFOP, item and
                ' PIS/COFINS sections read DT_EMISSAO from it, and it is released only after the
                ' XML is finished.
                If .RecordCount > 0 Then

                    ' The origin key is the prefix plus the document code; for example, document
                    ' 1532 gives "QEMP_CTE_1532". The same key is repeated as CHAVEORIGEM in every
                    ' later section and as CODIGOREDUCAOZ.
                    Chave_Mivorio = "QEMP_CTE_" & .Fields("CD_CONHECIMENTO").Value

                    ' With no IPI base, the whole total is reported as VALOROUTRASIPI; otherwise
                    ' the subtotal stays "0". Every path here leaves Cupom_VlISSQN at zero, so
                    ' VALORISENTASIPI is written as 0.
                    If .Fields("VL_BASE_IPI").Value = 0 Then
                        Cupom_SubTotal = .Fields("VL_TOTAL").Value  'CLIENTE VAREJO
                    Else
                        Cupom_VlISSQN = 0
                    End If

                    ' Cupons que foram cancelados, o mivorio não aceita lançamentos com valores nas rubricas
                    If .Fields("CD_STATUS").Value = 4 Then
                        Cupom_SubTotal = 0
                        Cupom_VlISSQN = 0
                    End If

                    xmlDoc.WriteStartElement("LCTOFISSAICABECALHO")
                    xmlDoc.WriteElementString("CHAVEORIGEM", Chave_Mivorio)
                    xmlDoc.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                    xmlDoc.WriteElementString("CODIGOFILIAL", .Fields("CD_FILIAL_MIVORIO").Value)
                    xmlDoc.WriteElementString("CNPJCLIENTE", .Fields("NR_CPFCNPJ_CLIENTE").Value)
                    xmlDoc.WriteElementString("DOCUMENTOINICIAL", Trim(.Fields("NR_DOCUMENTO").Value))
                    xmlDoc.WriteElementString("DOCUMENTOFINAL", .Fields("NR_DOCUMENTO").Value)

                    ' The combined species "NF/NFE" is sent as "NF"; every other species code
                    ' passes through unchanged.
                    If .Fields("DS_ESPECIE_NF").Value = "NF/NFE" Then
                        xmlDoc.WriteElementString("ESPECIE", "NF")
                    Else
                        xmlDoc.WriteElementString("ESPECIE", .Fields("DS_ESPECIE_NF").Value)
                    End If

                    xmlDoc.WriteElementString("SERIE", .Fields("DS_SERIE").Value)
                    xmlDoc.WriteElementString("SUBSERIE", .Fields("DS_SUBSERIE").Value)
                    ' The date is converted with CDate and written as day, month and four-digit
                    ' year separated by dashes. Every DATALCTO below uses the same format.
                    xmlDoc.WriteElementString("DATAEMISSAO", Format$(CDate(.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))


                    ' Only status 2 documents carry their total, IPI base and IPI amount. Any
                    ' other status, including the cancelled status 4, sends zeros, in line with
                    ' the CDSITUACAO and CANCELADA flags further down.
                    If .Fields("CD_STATUS").Value = 2 Then
                        ' CDbl converted to String uses the current culture's decimal separator,
                        ' so the comma is replaced with a dot as in the detail sections.
                        xmlDoc.WriteElementString("VALORCONTABIL", Replace(CDbl(.Fields("VL_TOTAL").Value), ",", "."))
                    Else
                        xmlDoc.WriteElementString("VALORCONTABIL", "0")
                    End If

                    If .Fields("CD_STATUS").Value = 2 Then
                        xmlDoc.WriteElementString("VALORBASEIPI", Replace(CDbl(.Fields("VL_BASE_IPI").Value), ",", "."))
                    Else
                        xmlDoc.WriteElementString("VALORBASEIPI", "0")
                    End If


                    If .Fields("CD_STATUS").Value = 2 Then
                        xmlDoc.WriteElementString("VALORIPI", Replace(CDbl(.Fields("VL_IPI").Value), ",", "."))
                    Else
                        xmlDoc.WriteElementString("VALORIPI", "0")
                    End If


                    xmlDoc.WriteElementString("VALORISENTASIPI", Cupom_VlISSQN)
                    xmlDoc.WriteElementString("VALOROUTRASIPI", Replace(Cupom_SubTotal, ",", "."))

                    ' Only a registration equal to the literal "ISENTO" marks the customer as a
                    ' non-contributor (0); a null or any other value gives 1. AndAlso stops the
                    ' text comparison from running on DBNull.
                    If IsDBNull(.Fields("NR_IE_CLIENTE").Value) = False AndAlso .Fields("NR_IE_CLIENTE").Value = "ISENTO" Then
                        xmlDoc.WriteElementString("CONTRIBUINTE", "0")
                    Else
                        xmlDoc.WriteElementString("CONTRIBUINTE", "1")
                    End If


                    xmlDoc.WriteElementString("VALORACRESCIMOFINANCEIRO", "0")
                    xmlDoc.WriteElementString("SIGLAESTADOORIGEM", .Fields("DS_UF_ORIGEM").Value)
                    xmlDoc.WriteElementString("CODRAIS", .Fields("CD_RAIS").Value)
                    xmlDoc.WriteElementString("CODIGOHISTFIS", .Fields("CD_CODIGO_HIST_FIS").Value)
                    xmlDoc.WriteElementString("COMPLHIST", .Fields("DS_CODIGO_HIST_FIS").Value)
                    xmlDoc.WriteElementString("MODELOSINTEGRA", .Fields("CD_MODELO").Value)

                    ' Header money values are fixed to two decimals by Format before the separator
                    ' swap. For example, 1234.5 formats as "1234,50" under a comma culture and is
                    ' sent as "1234.50".
                    xmlDoc.WriteElementString("VALORDESCONTO", Replace(Format(CDbl(.Fields("VL_DESCONTO").Value), "0.00"), ",", "."))
                    xmlDoc.WriteElementString("VALORABATTRIBUTADO", Replace(Format(CDbl(.Fields("VL_ABTNAOTRIBUTADO").Value), "0.00"), ",", "."))
                    xmlDoc.WriteElementString("VALORFRETE", Replace(Format(CDbl(.Fields("VL_FRETE").Value), "0.00"), ",", "."))
                    xmlDoc.WriteElementString("VALOROUTRAS", Replace(Format(CDbl(.Fields("VL_OUTRAS").Value), "0.00"), ",", "."))
                    xmlDoc.WriteElementString("VALORSEGURO", Replace(Format(CDbl(.Fields("VL_SEGURO").Value), "0.00"), ",", "."))


                    xmlDoc.WriteElementString("EMITENTE", "P")

                    If IsDBNull(.Fields("NR_CHAVE_NFE").Value) = False Then
                        xmlDoc.WriteElementString("CHAVENFE", .Fields("NR_CHAVE_NFE").Value)
                    Else
                        xmlDoc.WriteElementString("CHAVENFE", vbNullString)
                    End If

                    If IsDBNull(.Fields("NR_CHAVE_NFE_REF").Value) = False Then
                        xmlDoc.WriteElementString("CHAVENFEREF", .Fields("NR_CHAVE_NFE_REF").Value)
                    Else
                        xmlDoc.WriteElementString("CHAVENFEREF", vbNullString)
                    End If

                    xmlDoc.WriteElementString("FRETE", .Fields("CD_FRETE").Value)
                    xmlDoc.WriteElementString("INDICADORPAGAMENTO", .Fields("CD_TIPO_PAGAMENTO").Value)

                    ' Status 2 gives CDSITUACAO 0 and CANCELADA 0; every other status gives 2 and
                    ' 1.
                    If .Fields("CD_STATUS").Value = 2 Then
                        xmlDoc.WriteElementString("CDSITUACAO", "0")
                    Else
                        xmlDoc.WriteElementString("CDSITUACAO", "2")
                    End If

                    If .Fields("CD_STATUS").Value = 2 Then
                        xmlDoc.WriteElementString("CANCELADA", "0")
                    Else
                        xmlDoc.WriteElementString("CANCELADA", "1")
                    End If

                    xmlDoc.WriteElementString("CONCILIADA", "0")
                    xmlDoc.WriteElementString("DESFEITONEGOCIO", "0")
                    xmlDoc.WriteElementString("ADICIONALISS", .Fields("DS_ADICIONALISS").Value)

                    ' A non-null CD_REDUCAO_Z only decides whether the element gets a value. The
                    ' value written is the origin key, not the column's content.
                    If IsDBNull(.Fields("CD_REDUCAO_Z").Value) = False Then
                        xmlDoc.WriteElementString("CODIGOREDUCAOZ", Chave_Mivorio)
                    Else
                        xmlDoc.WriteElementString("CODIGOREDUCAOZ", vbNullString)
                    End If

                    xmlDoc.WriteElementString("CODIGOUSUARIO", "0")
                    xmlDoc.WriteElementString("ORIGEMDADO", "3")

                    xmlDoc.WriteEndElement()
                End If

            End With

            '--------------------------------------------
            ' MONTA RESUMO NA TABELA CFOP ---

            frm_Principal.st_Status.Text = "Aguarde... Gerando Totais por Natureza - CFOP."
            Application.DoEvents()

            ' Runs the header's query again, producing one LCTOFISSAICFOP block per row returned.
            Dim rs_CFOP As New ADODB.RecordsetClass
            Dim VlSngIsentas As String = "0"
            Dim VlSngOutras As String = "0"
            Dim vl_CupomAcessorias As Single

            With rs_CFOP
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE WHERE CD_CONHECIMENTO = " & Cd_Lancamento
                .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                If .RecordCount > 0 Then
                    .MoveFirst()
                    Dim Modalidade_Pgto As Object

                    Do Until .EOF
                        ' Splits the part of the accounting value that lies outside the ICMS base.
                        ' For example, VL_CONTABIL 100 and VL_BASE_ICMS 60 with CD_INTF_BASE_ICMS
                        ' 1 gives ISENTAS 40 and OUTRAS 0; any other indicator gives OUTRAS 40 and
                        ' ISENTAS 0, and equal values give zero for both. The difference is stored
                        ' as a culture-formatted string, which is why the comma is replaced when
                        ' it is written.
                        If .Fields("VL_BASE_ICMS").Value = .Fields("VL_CONTABIL").Value Then
                            VlSngIsentas = 0
                            VlSngOutras = 0
                        End If

                        If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_CONTABIL").Value Then
                            If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                VlSngIsentas = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                VlSngOutras = 0
                            Else
                                VlSngOutras = .Fields("VL_CONTABIL").Value - .Fields("VL_BASE_ICMS").Value
                                VlSngIsentas = 0
                            End If
                        End If

                        item_A += 1

                        xmlDoc.WriteStartElement("LCTOFISSAICFOP")
                        xmlDoc.WriteAttributeString("ITEM", item_A)

                        xmlDoc.WriteStartElement("CFOP")
                        xmlDoc.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        xmlDoc.WriteElementString("CODIGOFILIAL", .Fields("CD_FILIAL_MIVORIO").Value)
                        xmlDoc.WriteElementString("CHAVEORIGEM", Chave_Mivorio)

                        ' Builds the CFOP code without dots, plus an accounting extension chosen
                        ' by payment type. Type 0 adds the cash extension, types 1 and 2 add the
                        ' regular one, and any other value adds nothing. Spaces are removed only
                        ' after joining, so "5.353" with " 01" becomes "535301".
                        Natureza = Replace(.Fields("DS_CFOP").Value, ".", "")
                        Modalidade_Pgto = .Fields("CD_TIPO_PAGAMENTO").Value
                        If Modalidade_Pgto = 0 Then
                            Natureza = Natureza & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                        ElseIf Modalidade_Pgto = 1 Then
                            Natureza = Natureza & .Fields("DS_EXTENSAO_CONTABIL").Value
                        ElseIf Modalidade_Pgto = 2 Then
                            Natureza = Natureza & .Fields("DS_EXTENSAO_CONTABIL").Value
                        End If

                        Natureza = Replace(Natureza, " ", "")


                        xmlDoc.WriteElementString("CODIGOCFOP", Natureza)
                        xmlDoc.WriteElementString("TIPOIMPOSTO", "1")


                        xmlDoc.WriteElementString("ALIQUOTAIMPOSTO", Replace(Format(CDbl(.Fields("AL_ICMS").Value), "0.00"), ",", "."))
                        ' The date comes from the still-open header recordset, not from this row.
                        xmlDoc.WriteElementString("DATALCTO", Format$(CDate(rs_LctoFisSaiCabecalho.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))
                        xmlDoc.WriteElementString("VALORCONTABILIMPOSTO", Replace(Format(CDbl(.Fields("VL_CONTABIL").Value), "0.00"), ",", "."))
                        xmlDoc.WriteElementString("BASECALCULOIMPOSTO", Replace(Format(CDbl(.Fields("VL_BASE_ICMS").Value), "0.00"), ",", "."))
                        xmlDoc.WriteElementString("VALORIMPOSTO", Replace(Format(CDbl(.Fields("VL_ICMS").Value), "0.00"), ",", "."))
                        xmlDoc.WriteElementString("ISENTAS", Replace(VlSngIsentas, ",", "."))
                        xmlDoc.WriteElementString("OUTRAS", Replace(VlSngOutras, ",", "."))
                        xmlDoc.WriteElementString("VALOREXVALORADICIONAL", "0")
                        xmlDoc.WriteElementString("CODIGOTABCTBFIS", "")
                        xmlDoc.WriteEndElement()
                        xmlDoc.WriteEndElement()

                        .MoveNext()

                    Loop
                End If

                .Close()

            End With
            '--------------------------------------------
            ' MONTA DETALHAMENTO DOS ITENS ---


            frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Itens."
            Application.DoEvents()
            ' Another pass over the same view. Each row becomes one LCTOFISSAIITENS block that
            ' describes the freight as a single item of quantity 1, priced at VL_TOTAL.
            Dim rs_LctoFisSaiItens As New ADODB.RecordsetClass
            Dim CfopOutras As String
            Dim CfopIsentas As String
            Dim CfopOutrasIPI As String
            Dim CfopIsentasIPI As String

            ' Assigning the number 0 to these String variables stores "0", which is the text
            ' written when no difference exists.
            CfopOutras = 0
            CfopIsentas = 0
            CfopOutrasIPI = 0
            CfopIsentasIPI = 0

            With rs_LctoFisSaiItens
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE WHERE CD_CONHECIMENTO = " & Cd_Lancamento
                .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                If .RecordCount > 0 Then
                    .MoveFirst()
                    Dim Modalidade_Pgto As Object

                    Do Until .EOF
                        ' Same split as the CFOP section, but measured against VL_TOTAL.
                        ' CfopOutras feeds ISENTASICMS and CfopIsentas feeds OUTRASICMS, so with
                        ' CD_INTF_BASE_ICMS 1 the difference lands in ISENTASICMS, matching
                        ' ISENTAS in the CFOP block. For example, VL_TOTAL 100 and base 60 give
                        ' ISENTASICMS 40 and OUTRASICMS 0.
                        If .Fields("VL_BASE_ICMS").Value = .Fields("VL_TOTAL").Value Then
                            CfopOutras = 0
                            CfopIsentas = 0
                        End If

                        If .Fields("VL_BASE_ICMS").Value <> .Fields("VL_TOTAL").Value Then
                            If .Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                CfopOutras = .Fields("VL_TOTAL").Value - .Fields("VL_BASE_ICMS").Value
                                CfopIsentas = 0
                            Else
                                CfopIsentas = .Fields("VL_TOTAL").Value - .Fields("VL_BASE_ICMS").Value
                                CfopOutras = 0
                            End If
                        End If

                        ' Mirrors the header rule: with no IPI base the full total goes to
                        ' OUTRASIPI; otherwise both IPI split values are zero.
                        If .Fields("VL_BASE_IPI").Value = 0 Then  'CLIENTE VAREJO
                            CfopOutrasIPI = .Fields("VL_TOTAL").Value
                            CfopIsentasIPI = 0
                        Else
                            CfopIsentasIPI = 0
                            CfopOutrasIPI = 0
                        End If

                        item += 1

                        xmlDoc.WriteStartElement("LCTOFISSAIITENS")
                        xmlDoc.WriteAttributeString("ITEM", item)

                        '-------------------------------------------------------------------
                        'GRAVA 'PRODUTOSITENSNF'
                        xmlDoc.WriteStartElement("PRODUTOSITENSNF")
                        xmlDoc.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        xmlDoc.WriteElementString("CODIGOFILIAL", .Fields("CD_FILIAL_MIVORIO").Value)
                        xmlDoc.WriteElementString("CHAVEORIGEM", Chave_Mivorio)
                        xmlDoc.WriteElementString("DATALCTO", Format$(CDate(rs_LctoFisSaiCabecalho.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))

                        ' SEQUENCIAL repeats the ITEM attribute value, so both start at 1 here
                        ' because item was reset after the catalogue.
                        xmlDoc.WriteElementString("SEQUENCIAL", item)
                        xmlDoc.WriteElementString("CODIGOPRODUTO", .Fields("CD_MATERIAL").Value)

                        Natureza = Replace(.Fields("DS_CFOP").Value, ".", "")

                        Modalidade_Pgto = .Fields("CD_TIPO_PAGAMENTO").Value
                        If Modalidade_Pgto = 0 Then
                            Natureza = Natureza & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                        ElseIf Modalidade_Pgto = 1 Then
                            Natureza = Natureza & .Fields("DS_EXTENSAO_CONTABIL").Value
                        ElseIf Modalidade_Pgto = 2 Then
                            Natureza = Natureza & .Fields("DS_EXTENSAO_CONTABIL").Value
                        End If

                        Natureza = Replace(Natureza, " ", "")

                        xmlDoc.WriteElementString("CFOP", Natureza)
                        xmlDoc.WriteElementString("SITUACAOTRITARIA", .Fields("DS_SITTRIBUTARIA").Value)
                        xmlDoc.WriteElementString("UNIDADE", .Fields("DS_UNIDADE").Value)

                        ' Quantity is fixed at 1, so UNITARIO and TOTAL are the same four-decimal
                        ' VL_TOTAL.
                        xmlDoc.WriteElementString("QUANTIDADE", "1")
                        xmlDoc.WriteElementString("UNITARIO", Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("TOTAL", Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("BASECALCULOICMS", Replace(Format(CDbl(.Fields("VL_BASE_ICMS").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("ALIQUOTAICMS", Replace(Format(CDbl(.Fields("AL_ICMS").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("VALORICMS", Replace(Format(CDbl(.Fields("VL_ICMS").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("ISENTASICMS", Replace(CfopOutras, ",", "."))
                        xmlDoc.WriteElementString("OUTRASICMS", Replace(CfopIsentas, ",", "."))
                        xmlDoc.WriteElementString("BASECALCULOIPI", Replace(Format(CDbl(.Fields("VL_BASE_IPI").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("ALIQUOTAIPI", Replace(Format(CDbl(.Fields("AL_IPI").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("VALORIPI", Replace(Format(CDbl(.Fields("VL_IPI").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("ISENTASIPI", Replace(CfopIsentasIPI, ",", "."))
                        xmlDoc.WriteElementString("OUTRASIPI", Replace(CfopOutrasIPI, ",", "."))
                        xmlDoc.WriteElementString("BASECALCULOISS", "0")
                        xmlDoc.WriteElementString("ALIQUOTAISS", "0")
                        xmlDoc.WriteElementString("VALORISS", "0")
                        xmlDoc.WriteElementString("ISENTASISS", "0")
                        xmlDoc.WriteElementString("OUTRASISS", "0")
                        xmlDoc.WriteElementString("BASECALCULOSUBTRIBUT", Replace(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("ALIQSUBTRIBUT", "0")
                        xmlDoc.WriteElementString("VALORSUBTRIBUT", Replace(Format(CDbl(.Fields("VL_ICMS_SUBST").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("VALORDESCONTO", Replace(Format(CDbl(.Fields("VL_DESCONTO").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("VALORDESPESA", Replace(Format(CDbl(.Fields("VL_OUTRAS").Value), "0.0000"), ",", "."))

                        xmlDoc.WriteElementString("TIPOESTOQUE", .Fields("CD_TIPO_ESTOQUE").Value)
                        xmlDoc.WriteElementString("CSTIPI", .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value)
                        xmlDoc.WriteElementString("CSTISS", vbNullString)

                        ' The ICMS situation code is copied into CSTSTICMS only when substitution
                        ' tax is present; a zero substitution value leaves the element empty.
                        If .Fields("VL_ICMS_SUBST").Value = 0 Then
                            xmlDoc.WriteElementString("CSTSTICMS", vbNullString)
                        Else
                            xmlDoc.WriteElementString("CSTSTICMS", .Fields("CD_SITTRIBUTARIA").Value)
                        End If

                        xmlDoc.WriteElementString("QTDESELOIPI", vbNullString)
                        ' These two values skip Format, so they keep the field's own string
                        ' conversion, with no fixed decimal count, and only have the comma swapped
                        ' for a dot.
                        xmlDoc.WriteElementString("VLRFRETE", Replace(.Fields("VL_FRETE").Value, ",", "."))
                        xmlDoc.WriteElementString("VLRSEGURO", Replace(.Fields("VL_SEGURO").Value, ",", "."))
                        xmlDoc.WriteElementString("ABATNAOTRIB", "0")
                        xmlDoc.WriteElementString("OUTRASSUBTRIB", "0")
                        xmlDoc.WriteElementString("ISENTASSUBTRIB", "0")

                        ' X_ESTOQUE True gives INDICADORMOVIMENTO 1; False gives 0.
                        If .Fields("X_ESTOQUE").Value = True Then
                            xmlDoc.WriteElementString("INDICADORMOVIMENTO", "1")
                        Else
                            xmlDoc.WriteElementString("INDICADORMOVIMENTO", "0")
                        End If
                        xmlDoc.WriteEndElement()

                        'Fim 'PRODUTOSITENSNF'
                        '-------------------------------------------------------------------
                        xmlDoc.WriteEndElement()
                        .MoveNext()
                    Loop
                End If

                .Close()

            End With

            '--------------------------------------------
            ' MONTA DETALHAMENTO DOS ITENS PIS E COFINS---

            frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Itens PIS E COFINS"
            Application.DoEvents()

            Dim rs_PIS_COFINS As New ADODB.Recordset

            With rs_PIS_COFINS
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Each row of the PIS/COFINS view produces one LCTOFISSAIPISCOFINS block, numbered
                ' by item_PIS_COFINS from 1. SEQUENCIAL repeats that number.
                SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_PIS_COFINS WHERE CD_CONHECIMENTO = " & Cd_Lancamento
                .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                If .RecordCount > 0 Then
                    .MoveFirst()
                    Dim Modalidade_Pgto As Object

                    Do Until .EOF

                        item_PIS_COFINS += 1


                        xmlDoc.WriteStartElement("LCTOFISSAIPISCOFINS")
                        xmlDoc.WriteAttributeString("ITEM", item_PIS_COFINS)

                        xmlDoc.WriteStartElement("PISCOFINSPRODUTO")
                        xmlDoc.WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        xmlDoc.WriteElementString("CODIGOFILIAL", .Fields("CD_FILIAL_MIVORIO").Value)
                        xmlDoc.WriteElementString("CHAVEORIGEM", Chave_Mivorio)
                        xmlDoc.WriteElementString("DATALCTO", Format$(CDate(rs_LctoFisSaiCabecalho.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))

                        xmlDoc.WriteElementString("SEQUENCIAL", item_PIS_COFINS)
                        xmlDoc.WriteElementString("CODIGOPRODUTO", .Fields("CD_MATERIAL").Value)

                        Natureza = Replace(.Fields("DS_CFOP").Value, ".", "")
                        Modalidade_Pgto = .Fields("CD_TIPO_PAGAMENTO").Value
                        If Modalidade_Pgto = 0 Then
                            Natureza = Natureza & .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                        ElseIf Modalidade_Pgto = 1 Then
                            Natureza = Natureza & .Fields("DS_EXTENSAO_CONTABIL").Value
                        ElseIf Modalidade_Pgto = 2 Then
                            Natureza = Natureza & .Fields("DS_EXTENSAO_CONTABIL").Value
                        End If

                        Natureza = Replace(Natureza, " ", "")

                        xmlDoc.WriteElementString("CFOP", Natureza)
                        ' Revenue and calculation base are both the row's VL_TOTAL, and the same
                        ' tax situation code is sent for PIS and for COFINS.
                        xmlDoc.WriteElementString("RECEITAPISCOFINS", Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("BASECALCULOPISCOFINS", Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "0.0000"), ",", "."))
                        xmlDoc.WriteElementString("QUANTIDADE", "1")
                        xmlDoc.WriteElementString("CDSITUATRIBUTPIS", .Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value)
                        ' Rates and amounts are sent unformatted apart from the separator swap,
                        ' unlike the four-decimal values elsewhere in this method.
                        xmlDoc.WriteElementString("ALIQPIS", Replace(.Fields("AL_PIS").Value, ",", "."))
                        xmlDoc.WriteElementString("VALORPIS", Replace(.Fields("VL_PIS").Value, ",", "."))
                        xmlDoc.WriteElementString("CDSITUATRIBUTCOFINS", .Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value)
                        xmlDoc.WriteElementString("ALIQCOFINS", Replace(.Fields("AL_COFINS").Value, ",", "."))
                        xmlDoc.WriteElementString("VALORCOFINS", Replace(.Fields("VL_COFINS").Value, ",", "."))
                        xmlDoc.WriteElementString("PISSUBSTRIB", "0")
                        xmlDoc.WriteElementString("COFINSSUBSTRIB", "0")
                        xmlDoc.WriteEndElement()

                        xmlDoc.WriteEndElement()

                        .MoveNext()
                    Loop
                End If

                .Close()

            End With

            ' Closing the root and then the writer completes the file on disk, which must happen
            ' before it is read back below.
            xmlDoc.WriteEndElement()
            xmlDoc.Close()
            ' The header recordset is released only here, after the last section that reads its
            ' emission date.
            rs_LctoFisSaiCabecalho.Close()
            rs_LctoFisSaiCabecalho = Nothing

            ' 'Leitura do arquivo para verificação
            '------------------------------------
            Dim ArquivoXml As String = ""
            ' The file is read back as text and reparsed so the service receives the document
            ' element as an XML node. A malformed file makes LoadXml throw, and the error reaches
            ' the Catch block.
            Dim SR As StreamReader = File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\fat.xml")
            ArquivoXml = SR.ReadToEnd()
            SR.Close()

            ' 'Leitura do arquivo XML
            '------------------------------------

            Dim xDoc As New XmlDocument()
            xDoc.LoadXml(ArquivoXml)
            Dim Node = xDoc.DocumentElement

            ' The SOAP header carries the token from CodTkWs and is attached to the proxy before
            ' the call. The endpoint is taken from Ds_Endereco_WebService, replacing the proxy's
            ' built-in address.
            Dim vldHeader As New prj_PDV.nMivorioTributario.ValidationSoapHeader


            ' 'Preenchimento do header
            '------------------------------------
            vldHeader.DevToken = CodTkWs


            ' 'Execute the Web service
            '------------------------------------

            'Produção
            Dim xPDV As New prj_PDV.nMivorioTributario.Integracao_Mivorio_Tributario()
            xPDV.ValidationSoapHeaderValue = vldHeader

            xPDV.Url = Ds_Endereco_WebService

            ' 'Execução do Web Service
            '------------------------------------

            ''------------------------------------
            ''GRAVAÇÃO DA NOTAS

            frm_Principal.st_Status.Text = "Aguarde... Web Service."
            Application.DoEvents()

            ' This is a blocking call. The reply is a plain string, and its first two characters
            ' decide success.
            XML_Retorno = xPDV.Lancamentos_Fiscal_Saidas(Node)

            ' On success, the 20 characters starting at position 20 of the reply are taken as the
            ' key, both for the dialog and for the UPDATE.
            If Mid(XML_Retorno, 1, 2) = "OK" Then

                If X_Exportacao_Unica = True Then
                    MsgBox("Dados do WebService Validados com Sucesso. Chave Lançamento Saídas:" & Mid(XML_Retorno, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                End If

                frm_Principal.st_Status.Text = "Aguarde... Gravando Chave"

                '------------------------------------
                ' ATUALIZA CÓDIGO DA CARGA DE PDV

                Dim cmd_Chave As New ADODB.Command
                cmd_Chave.ActiveConnection = ConexaoBd.CnBanco
                cmd_Chave.CommandText = "UPDATE DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE" _
                                          & " SET CD_CHAVE_MIVORIO_TRIBUTARIO = ?, CD_STATUS_INTEGRACAO_MIVORIO = " & Status_Integracao _
                                          & " WHERE CD_CONHECIMENTO = " & Cd_Lancamento
                ' The key is passed as a 20-character varchar parameter, while the status constant
                ' and the document code are concatenated into the command text.
                cmd_Chave.Parameters.Append(cmd_Chave.CreateParameter("CD_CHAVE", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 20, Mid(XML_Retorno, 20, 20)))
                cmd_Chave.Execute()
            Else
                ' A non-OK reply is reported with its full text, and no UPDATE runs, so the
                ' document's integration status and key stay as they were.
                Trata_Erros("Falha no WebService de Lançamentos Fiscais Saídas!" & vbNewLine & XML_Retorno, "", Nothing)
            End If

            frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()

            Loading_Fim()

        Catch ex As Exception
            ' The writer may already be closed or only partly written. Closing it is attempted and
            ' any error from that is ignored, so the original exception is the one reported.
            Try
                xmlDoc.Close()
                xmlDoc = Nothing
            Catch
                ' Ignore error
            End Try

            ' The report names the current method via reflection and includes the web service
            ' reply, which is empty if the failure happened before the call.
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Retorno WebService: " & XML_Retorno, "", Nothing)
        End Try

    End Sub
#End Region

End Class

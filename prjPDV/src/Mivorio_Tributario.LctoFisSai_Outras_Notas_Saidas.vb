' Builds an XML export of one issued note's outgoing fiscal entries, sends it to the tax
' integration web service and, when the reply starts with OK, stores the key the service returns
' on the note. A company configuration row is read first, and its flags decide which optional
' sections are written: person, issuer, products, billing, items, PIS/COFINS, tax substitution and
' cost centers. The header and the per-CFOP totals are always attempted. Each section opens its
' own client-side recordset filtered by Cd_Lancamento, writes elements through one shared
' XmlTextWriter into fat.xml, then closes that recordset. The header recordset stays open to the
' end, because later sections read its issue date, status, referenced-coupon flag and origin
' state. An exception inside the main Try closes the writer and every recordset that is still
' open, then reports the error.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Text
Imports System.Xml
Imports System.IO

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Exports a single note, identified by Cd_Lancamento, which is used both as CD_LANCAMENTO in
    ''' the export views and as CD_NOTA in the note tables. X_Exportacao_Unica only controls whether
    ''' the success message box is shown, so a batch caller can pass False and avoid one dialog per
    ''' note.
    ''' </summary>
    Public Sub LctoFisSai_Outras_Notas_Saidas(ByVal Cd_Lancamento As Integer,
                                              ByVal X_Exportacao_Unica As Boolean)

        ' Passing a file name to XmlTextWriter creates fat.xml, or truncates an existing one,
        ' under WsMivorio in the application folder. Every run therefore starts from an empty
        ' file. The file is later read back and parsed, so nothing else may write to it while this
        ' method runs.
        Dim objWriter As New XmlTextWriter(My.Application.Info.DirectoryPath & "\WsMivorio\fat.xml", System.Text.Encoding.UTF8) '
        ' StrRetorno is declared outside the Try so the Catch can add the service reply to its
        ' error text. It stays empty if the failure happens before the service call.
        Dim StrRetorno As String = ""

        ' Ds_Cfop_copia is scratch space shared by the CFOP, items, PIS/COFINS and tax
        ' substitution sections. Each row rebuilds it from DS_CFOP, so no value carries over from
        ' one row to the next.
        Dim Ds_Cfop_copia As String = ""

        ' Declared outside the Try so the Catch can close whichever are still open.
        Dim Rs_Itens As New ADODB.Recordset
        Dim Rs_Cobranca As New ADODB.Recordset
        Dim Rs_Materiais As New ADODB.Recordset
        Dim Rs_Empresas As New ADODB.Recordset
        Dim Rs_PisCofins As New ADODB.Recordset
        Dim Rs_St As New ADODB.Recordset
        Dim Rs_CentroCusto As New ADODB.Recordset
        Dim Rs_Emitente As New ADODB.Recordset
        Dim Rs_Config As New ADODB.Recordset
        Dim Rs_Tributario As New ADODB.Recordset
        ' This is the class type rather than the Recordset interface, but it can still be passed
        ' to Fechar_Recordset_Saidas, which takes the interface.
        Dim Rs_Tributario_Saida_Cfop As New ADODB.RecordsetClass
        Try

            Dim XmlCabDoc As New XmlDocument
            Dim StrSql1 As String

            ' Qt_Registros numbers the ITEM attribute in both the products section and the items
            ' section. It is reset to 0 after the products loop, so the items also start at 1. The
            ' other counters each belong to one section.
            Dim Qt_Registros As Long = 0
            Dim Qt_Registros_PisCofins As Long = 0
            Dim Qt_Registros_St As Long = 0
            Dim Qt_Registros_SaidaCFOP As Long = 0
            Dim Qt_Registros_CentroCusto As Long = 0

            ' Each status message is followed by DoEvents, so the label repaints while this long
            ' synchronous export runs on the UI thread.
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações."
            Application.DoEvents()
            '
            ' Carcaterísticas a Serem Enviadas para o XML
            '
            ' Only the first row is read. Its X_WEBSERVICE_SAIDA_* flags decide which optional
            ' sections go into the file. The header and CFOP totals are always written.
            StrSql1 = "SELECT * FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE (CD_EMPRESA = " & Codigo_Empresa & ")"

            ' A client-side cursor makes RecordCount return the real row count instead of -1.
            ' Every RecordCount check in this method depends on that.
            With Rs_Config
                .ActiveConnection = cnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .Open(StrSql1, , 2, 1)
            End With

            StrSql1 = String.Empty

            ' With no configuration row, the user is told where to set one up and the method
            ' leaves early. The writer is closed here because it already holds fat.xml open, so
            ' the file remains with no XML content.
            If Rs_Config.RecordCount <= 0 Then
                MsgBox("Nenhuma Configuração de Exportação Localizada!" & vbNewLine &
                       "Verifique as Configurações de Exportação da Empresa Atual" & vbNewLine &
                       "[Menu / Gerenciador Empresa / Configuração Exportação Contábil].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Rs_Config.Close()
                Rs_Config = Nothing
                objWriter.Close()
                Exit Sub
            End If

            ' The root element is opened before any section and closed only after the last one.
            ' Every section writes its elements as children of this root.
            objWriter.WriteStartDocument()
            objWriter.WriteStartElement("MIVORIOEMPRESARIAL")
            objWriter.WriteAttributeString("ID", "INTEGRACAO")
            objWriter.WriteAttributeString("VERSAO", "1.0")
            ' Loading_Inicia is paired with Loading_Fim near the end of the successful path.
            Call Loading_Inicia()

            '
            ' Verifica se Vai ser Enviado de Pessoas
            '

            If Rs_Config.Fields("X_WEBSERVICE_SAIDA_PESSOA").Value = True Then

                frm_Principal.st_Status.Text = "Aguarde... Gerando Pessoas."
                Application.DoEvents()

                With Rs_Empresas
                    .ActiveConnection = cnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With
                StrSql1 = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_PESSOAS " &
                                       "WHERE CD_LANCAMENTO = " & Cd_Lancamento

                ' Only the current (first) row is read and no RecordCount check is made. The view
                ' is expected to return the note's counterpart as a single row.
                Rs_Empresas.Open(StrSql1, , 2, 1)

                StrSql1 = String.Empty

                With objWriter
                    .WriteStartElement("PESSOA")
                    .WriteElementString("NOME", CStr(Rs_Empresas.Fields("DS_ENTIDADE").Value))
                    .WriteElementString("CNPJCPF", CStr(Rs_Empresas.Fields("NR_CPFCNPJ").Value))
                    .WriteElementString("SEQUENCIAL", CStr(Rs_Empresas.Fields("NR_SEQUENCIAL").Value))
                    .WriteElementString("ENDERECO", CStr(Rs_Empresas.Fields("DS_ENDERECO").Value))
                    .WriteElementString("NUMERO", CStr(Rs_Empresas.Fields("NR_NUMERO").Value))
                    ' Nullable columns are written as empty elements instead of being skipped, so
                    ' the PESSOA element always has the same set of children.
                    If Not IsDBNull(Rs_Empresas.Fields("DS_COMPLEMENTO").Value) Then
                        .WriteElementString("COMPLEMENTO", CStr(Rs_Empresas.Fields("DS_COMPLEMENTO").Value))
                    Else
                        .WriteElementString("COMPLEMENTO", "")
                    End If
                    .WriteElementString("BAIRRO", CStr(Rs_Empresas.Fields("DS_BAIRRO").Value))
                    .WriteElementString("UF", CStr(Rs_Empresas.Fields("DS_UF").Value))
                    .WriteElementString("CEP", CStr(Rs_Empresas.Fields("NR_CEP").Value))
                    If Not IsDBNull(Rs_Empresas.Fields("NR_DDD").Value) Then
                        .WriteElementString("DDD", CStr(Rs_Empresas.Fields("NR_DDD").Value))
                    Else
                        .WriteElementString("DDD", "")
                    End If
                    If Not IsDBNull(Rs_Empresas.Fields("NR_TELEFONE").Value) Then
                        .WriteElementString("TELEFONE", CStr(Rs_Empresas.Fields("NR_TELEFONE").Value))
                    Else
                        .WriteElementString("TELEFONE", "")
                    End If
                    .WriteElementString("INSCRICAOESTADUAL", CStr(Rs_Empresas.Fields("NR_IE").Value))
                    If Not IsDBNull(Rs_Empresas.Fields("NR_INSCMUNICIPAL").Value) Then
                        .WriteElementString("INSCRICAOMUNICIPAL", CStr(Rs_Empresas.Fields("NR_INSCMUNICIPAL").Value))
                    Else
                        .WriteElementString("INSCRICAOMUNICIPAL", "")
                    End If
                    ' CStr of a Boolean field gives "True" or "False" as text, not 1 or 0.
                    .WriteElementString("XPRODUTOR", CStr(Rs_Empresas.Fields("X_PRODUTOR_RURAL").Value))
                    ' For rural producers the state registration NR_IE is sent a second time as
                    ' INSCRICAOPRODUTOR. Everyone else gets an empty element.
                    If Rs_Empresas.Fields("X_PRODUTOR_RURAL").Value = True Then
                        .WriteElementString("INSCRICAOPRODUTOR", CStr(Rs_Empresas.Fields("NR_IE").Value))
                    Else
                        .WriteElementString("INSCRICAOPRODUTOR", "")
                    End If
                    If Not IsDBNull(Rs_Empresas.Fields("NR_IE_SUFRAMA").Value) Then
                        .WriteElementString("INSCRICAOSUFRAMA", CStr(Rs_Empresas.Fields("NR_IE_SUFRAMA").Value))
                    Else
                        .WriteElementString("INSCRICAOSUFRAMA", "")
                    End If
                    If Not IsDBNull(Rs_Empresas.Fields("DS_EMAIL").Value) Then
                        .WriteElementString("EMAIL", CStr(Rs_Empresas.Fields("DS_EMAIL").Value))
                    Else
                        .WriteElementString("EMAIL", "")
                    End If
                    If Not IsDBNull(Rs_Empresas.Fields("DS_HOME_PAGE").Value) Then
                        .WriteElementString("SITE", CStr(Rs_Empresas.Fields("DS_HOME_PAGE").Value))
                    Else
                        .WriteElementString("SITE", "")
                    End If
                    .WriteElementString("CODIGORAIS", CStr(Rs_Empresas.Fields("CD_RAIS").Value))
                    .WriteEndElement()
                End With
                ' Recordsets are set to Nothing after closing, so the Catch helper skips them if a
                ' later section fails.
                Rs_Empresas.Close()
                Rs_Empresas = Nothing
                Rs_Empresas = Nothing
            End If

            '
            ' Verifica se Vai ser Enviado a Emitente
            '

            If Rs_Config.Fields("X_WEBSERVICE_SAIDA_EMITENTE").Value = True Then
                frm_Principal.st_Status.Text = "Aguarde... Gerando dados do Emitente."
                Application.DoEvents()

                With Rs_Emitente
                    .ActiveConnection = cnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With
                ' The issuer view is filtered by CD_NOTA with the same Cd_Lancamento value. Only
                ' the first row's CNPJ and XNOME are written.
                StrSql1 = "SELECT CNPJ, XNOME FROM DBO.SEL_NFE_OUTRAS_NOTAS_EMITENTE WHERE CD_NOTA = " & Cd_Lancamento

                Rs_Emitente.Open(StrSql1, , 2, 1)

                StrSql1 = String.Empty


                With objWriter
                    .WriteStartElement("EMITENTE")
                    .WriteElementString("CNPJ", CStr(Rs_Emitente.Fields("CNPJ").Value))
                    .WriteElementString("NOME", CStr(Rs_Emitente.Fields("XNOME").Value))
                    .WriteEndElement()
                End With

                Rs_Emitente.Close()
                Rs_Emitente = Nothing
                Rs_Emitente = Nothing
            End If

            '
            ' Cadastro de Produtos - Itens
            '
            If Rs_Config.Fields("X_WEBSERVICE_SAIDA_PRODUTO").Value = True Then
                frm_Principal.st_Status.Text = "Aguarde... Gerando Cadastro de Produtos - Itens."
                Application.DoEvents()
                With Rs_Materiais
                    .ActiveConnection = cnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With
                ' GROUP BY over every selected column reduces the item lines to one row per
                ' distinct product. A material sold on several lines of the note is therefore
                ' registered only once.
                StrSql1 = "SELECT CD_MATERIAL, DS_MATERIAL, NR_CPFCNPJ_EMPRESA, CD_NCM, CD_GRUPO_MIVORIO_TRIBUTARIO, " &
                                        "DS_UNIDADE, CD_TIPO_ITEM " &
                                   "FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS " &
                                  "WHERE CD_LANCAMENTO = " & Cd_Lancamento &
                                  " GROUP BY CD_MATERIAL, DS_MATERIAL, NR_CPFCNPJ_EMPRESA, CD_NCM, " &
                                            "CD_GRUPO_MIVORIO_TRIBUTARIO, DS_UNIDADE, CD_TIPO_ITEM"

                Rs_Materiais.Open(StrSql1, , 2, 1)

                StrSql1 = String.Empty

                If Rs_Materiais.RecordCount > 0 Then
                    Rs_Materiais.MoveFirst()
                    While Not Rs_Materiais.EOF

                        Qt_Registros = Qt_Registros + 1

                        With objWriter


                            .WriteStartElement("CADASTROPRODUTOS")
                            ' The ITEM attribute is the running count within this section. For
                            ' example, the third distinct product gets ITEM="3".
                            .WriteAttributeString("ITEM", Qt_Registros)
                            .WriteStartElement("PRODUTOS")
                            .WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                            .WriteElementString("CODIGO", CStr(Rs_Materiais.Fields("CD_MATERIAL").Value))
                            .WriteElementString("NOME", CStr(Rs_Materiais.Fields("DS_MATERIAL").Value))
                            .WriteElementString("REFERENCIA", CStr(Rs_Materiais.Fields("CD_MATERIAL").Value))

                            ' CD_GRUPO_MIVORIO_TRIBUTARIO is sent only when IsNumeric accepts it.
                            ' A null or non-numeric group falls back to the fixed code 99.
                            If IsNumeric(Rs_Materiais.Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value) Then
                                .WriteElementString("CODGRUPO", CStr(Rs_Materiais.Fields("CD_GRUPO_MIVORIO_TRIBUTARIO").Value))
                            Else
                                .WriteElementString("CODGRUPO", "99")
                            End If

                            ' EX:"8544.42.00"
                            If Not IsDBNull(Rs_Materiais.Fields("CD_NCM").Value) Then
                                ' The NCM is split into digits 1-4, 5-6 and 7-8 with dots between
                                ' them. For example, 85444200 becomes 8544 + 42 + 00. Mid returns
                                ' empty text past the end, so a shorter code such as 8544 becomes
                                ' "8544..".
                                .WriteElementString("NCM",
                                    Mid(CStr(Rs_Materiais.Fields("CD_NCM").Value), 1, 4) & "." &
                                    Mid(CStr(Rs_Materiais.Fields("CD_NCM").Value), 5, 2) & "." &
                                    Mid(CStr(Rs_Materiais.Fields("CD_NCM").Value), 7, 2))
                            Else
                                .WriteElementString("NCM", "")
                            End If
                            .WriteElementString("UNIDADE", CStr(Rs_Materiais.Fields("DS_UNIDADE").Value))
                            .WriteElementString("INDICADORTIPO", CStr(Rs_Materiais.Fields("CD_TIPO_ITEM").Value))
                            .WriteEndElement()
                            .WriteEndElement()
                        End With
                        Rs_Materiais.MoveNext()
                    End While
                End If
                Rs_Materiais.Close()
                Rs_Materiais = Nothing
                ' The reset is needed because the items section reuses Qt_Registros. Without it,
                ' item ITEM and SEQUENCIAL values would continue after the last product number.
                Qt_Registros = 0
                Rs_Materiais = Nothing
            End If


            '
            ' Cabeçalho das Notas Emitidas para Enviar Dados de Lançamentos Fiscais de Saídas
            '

            frm_Principal.st_Status.Text = "Aguarde... Gerando Cabeçalho do Lançamento."
            Application.DoEvents()

            ' These defaults are kept if the header view returns no rows. In that case every later
            ' CHAVEORIGEM is sent as "0".
            Dim CdChaveLanctoSaidas As String = "0"
            Dim Ipi_Isenta As String = "0"
            Dim Ipi_Outras As String = "0"

            With Rs_Tributario
                .ActiveConnection = cnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            StrSql1 = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS " &
                                       "WHERE CD_LANCAMENTO = " & Cd_Lancamento

            Rs_Tributario.Open(StrSql1, , 2, 1)

            StrSql1 = String.Empty

            ' The header is built from the first row only. The same row stays current until the
            ' end and supplies date, status and flags to the CFOP, items, PIS/COFINS and tax
            ' substitution sections.
            If Rs_Tributario.RecordCount > 0 Then

                '************************************************************************************************
                ' Se o Valor da Base do IPI < 1 os Campos Previstos para o Envio das Informações em Caso de 
                ' Lançamento de Nota de Sáida pode Receber Duas Naturezas "NOTAS FISCAIS CANCELADAS E QUE NÃO 
                ' FORAM EMBORRACHADAS” ou “Os valores da coluna VL_TOTAL ou VL_CONTABIL" *******************************
                '************************************************************************************************

                CdChaveLanctoSaidas = "QEMP_SAI_OUT_" & Rs_Tributario.Fields("CD_LANCAMENTO").Value

                ' With no IPI base, the whole note total is sent as "outras IPI". Ipi_Isenta is
                ' only ever assigned 0. The total is stored as text in the current culture's
                ' number format and written at VALOROUTRASIPI with a dot for a comma.
                If Rs_Tributario.Fields("VL_BASE_IPI").Value = 0 Then
                    Ipi_Outras = Rs_Tributario.Fields("VL_TOTAL").Value
                Else
                    Ipi_Isenta = 0
                End If

                ' This check runs after the IPI base check, so status 4 overrides it. Even a note
                ' with zero IPI base then sends 0 instead of its total.
                If Rs_Tributario.Fields("CD_STATUS").Value = 4 Then
                    Ipi_Outras = 0
                    Ipi_Isenta = 0
                End If

                With objWriter
                    .WriteStartElement("LCTOFISSAICABECALHO")
                    .WriteElementString("CHAVEORIGEM", CdChaveLanctoSaidas)
                    .WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                    .WriteElementString("CODIGOFILIAL", CStr(Rs_Tributario.Fields("CD_FILIAL_MIVORIO").Value))
                    .WriteElementString("CNPJCLIENTE", CStr(Rs_Tributario.Fields("NR_CPFCNPJ_FORNECEDOR").Value))
                    ' The trimmed document number is sent as DOCUMENTOINICIAL, and the same number
                    ' is sent as DOCUMENTOFINAL, so the range covers exactly this one note.
                    .WriteElementString("DOCUMENTOINICIAL", Trim(CStr(Rs_Tributario.Fields("NR_DOCUMENTO").Value)))
                    .WriteElementString("DOCUMENTOFINAL", CStr(Rs_Tributario.Fields("NR_DOCUMENTO").Value))
                    '
                    ' Enviado Somente NF
                    '
                    If Rs_Tributario.Fields("DS_ESPECIE_NF").Value = "NF/NFE" Then
                        .WriteElementString("ESPECIE", "NF")
                    Else
                        .WriteElementString("ESPECIE", CStr(Rs_Tributario.Fields("DS_ESPECIE_NF").Value))
                    End If
                    .WriteElementString("SERIE", CStr(Rs_Tributario.Fields("NR_SERIE_DANFE").Value))
                    .WriteElementString("SUBSERIE", CStr(Rs_Tributario.Fields("DS_SUBSERIE").Value))
                    ' The custom format gives a two-digit day, two-digit month and four-digit year
                    ' joined by literal hyphens. The CFOP, items, PIS/COFINS and tax substitution
                    ' sections use the same pattern.
                    .WriteElementString("DATAEMISSAO", Format(CDate(Rs_Tributario.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))
                    '
                    ' Se Nota Cancelada tem que Zerar o Valor do Total
                    '
                    If Rs_Tributario.Fields("CD_STATUS").Value = 2 Then

                        If Rs_Tributario.Fields("X_CUPOM_REFERENCIADO").Value = True Then
                            .WriteElementString("VALORCONTABIL", "0")
                        Else
                            ' A Double as text uses the current culture's decimal separator, which
                            ' becomes a dot, and no fixed number of decimals.
                            .WriteElementString("VALORCONTABIL", Replace(CDbl(Rs_Tributario.Fields("VL_TOTAL").Value), ",", "."))
                        End If
                    Else
                        .WriteElementString("VALORCONTABIL", "0")
                    End If
                    '
                    ' Se Nota Cancelada tem que Zerar a Base do IPI
                    '
                    If Rs_Tributario.Fields("CD_STATUS").Value = 2 Then
                        .WriteElementString("VALORBASEIPI", Replace(CDbl(Rs_Tributario.Fields("VL_BASE_IPI").Value), ",", "."))
                    Else
                        .WriteElementString("VALORBASEIPI", "0")
                    End If
                    '
                    ' Se Nota Cancelada tem que Zerar o Valor do IPI
                    '
                    If Rs_Tributario.Fields("CD_STATUS").Value = 2 Then
                        .WriteElementString("VALORIPI", Replace(CDbl(Rs_Tributario.Fields("VL_IPI").Value), ",", "."))
                    Else
                        .WriteElementString("VALORIPI", "0")
                    End If

                    .WriteElementString("VALORISENTASIPI", Ipi_Isenta)
                    .WriteElementString("VALOROUTRASIPI", Replace(Ipi_Outras, ",", "."))
                    ' Quando for Contribuinte tem que Enviar 1
                    If Rs_Tributario.Fields("NR_IE").Value = "ISENTO" Then
                        .WriteElementString("CONTRIBUINTE", "0")
                    Else
                        .WriteElementString("CONTRIBUINTE", "1")
                    End If
                    .WriteElementString("VALORACRESCIMOFINANCEIRO", "0")
                    .WriteElementString("SIGLAESTADOORIGEM", CStr(Rs_Tributario.Fields("DS_UF_ORIGEM").Value))
                    .WriteElementString("CODRAIS", CStr(Rs_Tributario.Fields("CD_RAIS").Value))
                    .WriteElementString("CODIGOHISTFIS", CStr(Rs_Tributario.Fields("CD_CODIGO_HIST_FIS").Value))
                    .WriteElementString("COMPLHIST", CStr(Rs_Tributario.Fields("DS_CODIGO_HIST_FIS").Value))
                    .WriteElementString("MODELOSINTEGRA", CStr(Rs_Tributario.Fields("CD_SINTEGRA").Value))
                    ' Format with 0.00 fixes two decimals in the current culture, and Replace then
                    ' turns a comma separator into a dot. For example, 12.5 becomes "12,50" under
                    ' a comma culture and is sent as 12.50.
                    .WriteElementString("VALORDESCONTO", Replace(Format(CDbl(Rs_Tributario.Fields("VL_DESCONTO").Value), "0.00"), ",", "."))
                    .WriteElementString("VALORABATTRIBUTADO", Replace(Format(CDbl(Rs_Tributario.Fields("VL_ABTNAOTRIBUTADO").Value), "0.00"), ",", "."))
                    .WriteElementString("VALORFRETE", Replace(Format(CDbl(Rs_Tributario.Fields("VL_FRETE").Value), "0.00"), ",", "."))
                    .WriteElementString("VALOROUTRAS", Replace(Format(CDbl(Rs_Tributario.Fields("VL_OUTRAS").Value), "0.00"), ",", "."))
                    .WriteElementString("VALORSEGURO", Replace(Format(CDbl(Rs_Tributario.Fields("VL_SEGURO").Value), "0.00"), ",", "."))
                    ' Several header fields are fixed values: EMITENTE P, VALORACRESCIMOFINANCEIRO
                    ' 0, CONCILIADA 0, DESFEITONEGOCIO 0, CODIGOUSUARIO 0 and ORIGEMDADO 3. Only
                    ' the database-driven fields vary between notes.
                    .WriteElementString("EMITENTE", "P")
                    If Not IsDBNull(Rs_Tributario.Fields("NR_CHAVE_NFE").Value) Then
                        .WriteElementString("CHAVENFE", CStr(Rs_Tributario.Fields("NR_CHAVE_NFE").Value))
                    Else
                        .WriteElementString("CHAVENFE", "")
                    End If
                    If Not IsDBNull(Rs_Tributario.Fields("NR_CHAVE_NFE_REF").Value) Then
                        .WriteElementString("CHAVENFEREF", CStr(Rs_Tributario.Fields("NR_CHAVE_NFE_REF").Value))
                    Else
                        .WriteElementString("CHAVENFEREF", "")
                    End If
                    .WriteElementString("FRETE", CStr(Rs_Tributario.Fields("CD_FRETE").Value))
                    .WriteElementString("INDICADORPAGAMENTO", CStr(Rs_Tributario.Fields("CD_TIPO_PAGAMENTO").Value))
                    ' CDSITUACAO and CANCELADA both depend on CD_STATUS. Status 2 gives CDSITUACAO
                    ' 0 and CANCELADA 0, and any other status gives CDSITUACAO 2 and CANCELADA 1.
                    If Rs_Tributario.Fields("CD_STATUS").Value = 2 Then
                        .WriteElementString("CDSITUACAO", "0")
                    Else
                        .WriteElementString("CDSITUACAO", "2")
                    End If

                    If Rs_Tributario.Fields("CD_STATUS").Value = 2 Then
                        .WriteElementString("CANCELADA", "0")
                    Else
                        .WriteElementString("CANCELADA", "1")
                    End If
                    .WriteElementString("CONCILIADA", "0")
                    .WriteElementString("DESFEITONEGOCIO", "0")
                    .WriteElementString("ADICIONALISS", CStr(Rs_Tributario.Fields("DS_ADICIONALISS").Value))
                    .WriteElementString("CODIGOREDUCAOZ", "")
                    .WriteElementString("CODIGOUSUARIO", "0")
                    .WriteElementString("ORIGEMDADO", "3")
                    .WriteEndElement()
                End With

            End If


            '
            ' Natureza / CFOP : Lançamento Fiscais de Saídas
            '
            frm_Principal.st_Status.Text = "Aguarde... Gerando Totais por Natureza - CFOP."
            Application.DoEvents()

            ' These are strings, so numeric results assigned below are converted using the current
            ' culture. That is why each use later replaces a comma with a dot.
            Dim Ipi_Isenta_Cfop As String = "0"
            Dim Ipi_Outras_Cfop As String = "0"

            ' This section is not controlled by any configuration flag. It always runs, even when
            ' the header view returned nothing.
            With Rs_Tributario_Saida_Cfop
                .ActiveConnection = cnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            StrSql1 = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS_CFOP " &
                                      "WHERE CD_LANCAMENTO = " & Cd_Lancamento

            Rs_Tributario_Saida_Cfop.Open(StrSql1, , 2, 1)
            StrSql1 = String.Empty

            If Rs_Tributario_Saida_Cfop.RecordCount > 0 Then

                Rs_Tributario_Saida_Cfop.MoveFirst()
                While Not Rs_Tributario_Saida_Cfop.EOF

                    '
                    ' Verifica o Valor Ipi Isenta e Outras de IPI Conforme Codigo ==> CD_INTF_BASE_ICMS
                    '
                    If Rs_Tributario_Saida_Cfop.Fields("VL_BASE_ICMS").Value = Rs_Tributario_Saida_Cfop.Fields("VL_CONTABIL").Value Then
                        Ipi_Isenta_Cfop = 0
                        Ipi_Outras_Cfop = 0
                    End If

                    If Rs_Tributario_Saida_Cfop.Fields("VL_BASE_ICMS").Value <> Rs_Tributario_Saida_Cfop.Fields("VL_CONTABIL").Value Then

                        ' The difference between accounting value and ICMS base goes to exempt
                        ' when CD_INTF_BASE_ICMS is 1, and to others otherwise. For example, an
                        ' accounting value of 1000 and a base of 800 gives ISENTAS 200 under code
                        ' 1, or OUTRAS 200 under any other code.
                        If Rs_Tributario_Saida_Cfop.Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                            Ipi_Isenta_Cfop = Rs_Tributario_Saida_Cfop.Fields("VL_CONTABIL").Value - Rs_Tributario_Saida_Cfop.Fields("VL_BASE_ICMS").Value
                            Ipi_Outras_Cfop = 0
                        Else
                            Ipi_Outras_Cfop = Rs_Tributario_Saida_Cfop.Fields("VL_CONTABIL").Value - Rs_Tributario_Saida_Cfop.Fields("VL_BASE_ICMS").Value
                            Ipi_Isenta_Cfop = 0
                        End If

                    End If

                    Qt_Registros_SaidaCFOP = Qt_Registros_SaidaCFOP + 1

                    With objWriter
                        .WriteStartElement("LCTOFISSAICFOP")
                        ' A separate counter keeps CFOP ITEM numbers independent of the product
                        ' and item numbering. The first CFOP row is always 1.
                        .WriteAttributeString("ITEM", Qt_Registros_SaidaCFOP)
                        .WriteStartElement("CFOP")
                        .WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                        .WriteElementString("CODIGOFILIAL", CStr(Rs_Tributario_Saida_Cfop.Fields("CD_FILIAL_MIVORIO").Value))
                        .WriteElementString("CHAVEORIGEM", CdChaveLanctoSaidas)
                        ' Dots are removed from the CFOP and an accounting extension is appended.
                        ' For example, 5.102 with payment type 0 and a cash extension of 01 gives
                        ' 510201. Payment types 1 and 2 take DS_EXTENSAO_CONTABIL instead. Any
                        ' other payment type sends the bare digits.
                        Ds_Cfop_copia = Replace(Rs_Tributario_Saida_Cfop.Fields("DS_CFOP").Value, ".", "")

                        Select Case Rs_Tributario_Saida_Cfop.Fields("CD_TIPO_PAGAMENTO").Value
                            Case 0

                                Ds_Cfop_copia = Ds_Cfop_copia & Rs_Tributario_Saida_Cfop.Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value

                            Case 1

                                Ds_Cfop_copia = Ds_Cfop_copia & Rs_Tributario_Saida_Cfop.Fields("DS_EXTENSAO_CONTABIL").Value

                            Case 2
                                Ds_Cfop_copia = Ds_Cfop_copia & Rs_Tributario_Saida_Cfop.Fields("DS_EXTENSAO_CONTABIL").Value

                        End Select
                        ' Removing spaces after the append ensures that blanks inside the CFOP
                        ' text or its extension never reach CODIGOCFOP.
                        Ds_Cfop_copia = Replace(Ds_Cfop_copia, " ", "")
                        .WriteElementString("CODIGOCFOP", Ds_Cfop_copia)

                        .WriteElementString("TIPOIMPOSTO", "1")

                        ' The launch date is the header's issue date, not a column of the CFOP
                        ' row, so every CFOP element carries the same date.
                        .WriteElementString("DATALCTO", Format(CDate(Rs_Tributario.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))

                        ' The referenced-coupon flag is checked before the status. A referenced
                        ' coupon sends 0 even under CD_STATUS 2, and otherwise only status 2 sends
                        ' the CFOP accounting value.
                        If Rs_Tributario.Fields("X_CUPOM_REFERENCIADO").Value = True Then

                            .WriteElementString("VALORCONTABILIMPOSTO", "0")
                        Else
                            If Rs_Tributario.Fields("CD_STATUS").Value = 2 Then
                                .WriteElementString("VALORCONTABILIMPOSTO", Replace(Format(CDbl(Rs_Tributario_Saida_Cfop.Fields("VL_CONTABIL").Value), "0.00"), ",", "."))
                            Else
                                .WriteElementString("VALORCONTABILIMPOSTO", "0")
                            End If
                        End If


                        ' Rate, base, ICMS value, exempt and others all follow the header's
                        ' CD_STATUS. Status 2 sends this row's figures, and any other status sends
                        ' 0 for each.
                        If Rs_Tributario.Fields("CD_STATUS").Value = 2 Then
                            .WriteElementString("ALIQUOTAIMPOSTO", Replace(Format(CDbl(Rs_Tributario_Saida_Cfop.Fields("AL_ICMS").Value), "0.00"), ",", "."))
                        Else
                            .WriteElementString("ALIQUOTAIMPOSTO", "0")
                        End If

                        If Rs_Tributario.Fields("CD_STATUS").Value = 2 Then
                            .WriteElementString("BASECALCULOIMPOSTO", Replace(Format(CDbl(Rs_Tributario_Saida_Cfop.Fields("VL_BASE_ICMS").Value), "0.00"), ",", "."))
                        Else
                            .WriteElementString("BASECALCULOIMPOSTO", "0")
                        End If

                        If Rs_Tributario.Fields("CD_STATUS").Value = 2 Then
                            .WriteElementString("VALORIMPOSTO", Replace(Format(CDbl(Rs_Tributario_Saida_Cfop.Fields("VL_ICMS").Value), "0.00"), ",", "."))
                        Else
                            .WriteElementString("VALORIMPOSTO", "0")
                        End If


                        If Rs_Tributario.Fields("CD_STATUS").Value = 2 Then
                            ' This writes the string computed for this row with a comma turned
                            ' into a dot. Unlike the other amounts, it has no fixed number of
                            ' decimals, so 200 is sent as 200 and 200.5 as 200.5.
                            .WriteElementString("ISENTAS", Replace(Ipi_Isenta_Cfop, ",", "."))
                        Else

                            .WriteElementString("ISENTAS", "0")
                        End If


                        If Rs_Tributario.Fields("CD_STATUS").Value = 2 Then
                            .WriteElementString("OUTRAS", Replace(Ipi_Outras_Cfop, ",", "."))
                        Else
                            .WriteElementString("OUTRAS", "0")
                        End If

                        .WriteElementString("VALOREXVALORADICIONAL", "0")
                        .WriteElementString("CODIGOTABCTBFIS", "")
                        .WriteEndElement()
                        .WriteEndElement()
                        ' The move happens inside the With block but after both end elements, so
                        ' each CFOP element is complete before the next row is read.
                        Rs_Tributario_Saida_Cfop.MoveNext()
                    End With
                End While
            End If

            ' This recordset is closed unconditionally because its section always runs. An empty
            ' result still reaches this point.
            Rs_Tributario_Saida_Cfop.Close()
            Rs_Tributario_Saida_Cfop = Nothing


            '
            ' Dados para Cobrança 
            '
            If Rs_Config.Fields("X_WEBSERVICE_SAIDA_COBRANCA").Value = True Then
                frm_Principal.st_Status.Text = "Aguarde... Gerando Dados da Cobrança."
                Application.DoEvents()
                With Rs_Cobranca
                    .ActiveConnection = cnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With
                StrSql1 = "SELECT * FROM DBO.SEL_NFE_OUTRAS_NOTAS_PARCELAS " &
                   "WHERE CD_NOTA = " & Cd_Lancamento

                ' Installments are read by CD_NOTA. With no rows, no COBRANCA element is written
                ' at all.
                Rs_Cobranca.Open(StrSql1, , 2, 1)
                StrSql1 = String.Empty

                If Rs_Cobranca.RecordCount > 0 Then
                    Rs_Cobranca.MoveFirst()
                    'Faturas
                    With objWriter
                        .WriteStartElement("COBRANCA")
                        ' The invoice number and net value come from the first installment row
                        ' only. The loop below then starts again from that same row for the
                        ' duplicates.
                        .WriteStartElement("FATURA")
                        .WriteElementString("NUMERO", CStr(Rs_Cobranca.Fields("nFat").Value))
                        .WriteElementString("VALOR", Replace(Format(CDbl(Rs_Cobranca.Fields("vLiq").Value), "0.00"), ",", "."))
                        .WriteEndElement()
                        ' Duplicatas
                        While Not Rs_Cobranca.EOF

                            .WriteStartElement("DUPLICATA")
                            ' The duplicate number is suffixed with the total row count. For
                            ' example, installment 001 of a three-installment note is sent as
                            ' 001-3.
                            .WriteElementString("NUMERO", CStr(Rs_Cobranca.Fields("nDup").Value & "-" & Rs_Cobranca.RecordCount))
                            ' Billing due dates use year-month-day, unlike the day-month-year
                            ' format of every other date in this file.
                            .WriteElementString("DATAVENCIMENTO", Format(CDate(Rs_Cobranca.Fields("dVenc").Value), "yyyy-MM-dd"))
                            .WriteElementString("VALOR", Replace(Format(CDbl(Rs_Cobranca.Fields("vDup").Value), "0.00"), ",", "."))
                            .WriteEndElement()
                            Rs_Cobranca.MoveNext()
                        End While
                        ' This closes COBRANCA. The FATURA element was already closed before the
                        ' loop.
                        .WriteEndElement()
                    End With
                End If

                Rs_Cobranca.Close()
                Rs_Cobranca = Nothing
            End If
            '
            ' Detalhamento de Itens para Enviar Dados de Lançamentos Fiscais de Saídas
            '

            If Rs_Config.Fields("X_WEBSERVICE_SAIDA_ITENS").Value = True Then
                frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Itens."
                Application.DoEvents()

                ' These strings hold the exempt and other ICMS and IPI amounts for the current
                ' item. Each loop iteration assigns all four before they are written.
                Dim StrTributado As String
                Dim StrNaoTributado As String
                Dim Ipi_Isenta_Itens_Servicos As String
                Dim Ipi_Outras_Itens_Servicos As String

                Ipi_Isenta_Itens_Servicos = "0"
                Ipi_Outras_Itens_Servicos = "0"
                StrTributado = "0"
                StrNaoTributado = "0"
                With Rs_Itens
                    .ActiveConnection = cnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                ' Items are sorted by CD_MATERIAL, so SEQUENCIAL numbers follow material order and
                ' do not follow the order of lines on the note.
                StrSql1 = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS " &
                                       "WHERE CD_LANCAMENTO = " & Cd_Lancamento & " " &
                                    "ORDER BY CD_MATERIAL"

                Rs_Itens.Open(StrSql1, , 2, 1)
                StrSql1 = String.Empty

                If Rs_Itens.RecordCount > 0 Then
                    Rs_Itens.MoveFirst()
                    While Not Rs_Itens.EOF

                        '
                        ' Verifica o IPI Isenta e Outras
                        '
                        If Rs_Itens.Fields("VL_BASE_ICMS").Value = Rs_Itens.Fields("VL_TOTAL").Value Then
                            StrTributado = "0"
                            StrNaoTributado = "0"
                        End If

                        If Rs_Itens.Fields("VL_BASE_ICMS").Value <> Rs_Itens.Fields("VL_TOTAL").Value Then


                            If Rs_Itens.Fields("CD_INTF_BASE_ICMS").Value = 1 Then

                                ' For example, a total of 150 and a base of 100 gives ISENTASICMS
                                ' 50 when CD_INTF_BASE_ICMS is 1. Any other code gives OUTRASICMS
                                ' 50. The other amount in each pair is 0.
                                If Rs_Itens.Fields("VL_BASE_ICMS").Value <= Rs_Itens.Fields("VL_TOTAL").Value Then
                                    StrTributado = Rs_Itens.Fields("VL_TOTAL").Value - Rs_Itens.Fields("VL_BASE_ICMS").Value
                                    StrNaoTributado = "0"
                                Else
                                    StrTributado = "0"
                                    StrNaoTributado = "0"
                                End If

                            Else
                                If Rs_Itens.Fields("VL_BASE_ICMS").Value <= Rs_Itens.Fields("VL_TOTAL").Value Then
                                    StrNaoTributado = Rs_Itens.Fields("VL_TOTAL").Value - Rs_Itens.Fields("VL_BASE_ICMS").Value
                                    StrTributado = "0"
                                Else
                                    StrNaoTributado = "0"
                                    StrTributado = "0"
                                End If

                            End If
                        End If


                        ' With no IPI base, the whole item total is sent as others IPI. Exempt IPI
                        ' is always 0 here.
                        If Rs_Itens.Fields("VL_BASE_IPI").Value = 0 Then

                            Ipi_Outras_Itens_Servicos = Rs_Itens.Fields("VL_TOTAL").Value
                            Ipi_Isenta_Itens_Servicos = "0"
                        Else

                            Ipi_Isenta_Itens_Servicos = "0"
                            Ipi_Outras_Itens_Servicos = "0"
                        End If

                        Qt_Registros = Qt_Registros + 1

                        With objWriter
                            .WriteStartElement("LCTOFISSAIITENS")
                            ' The same counter supplies both the ITEM attribute and SEQUENCIAL, so
                            ' the two always match within an item element.
                            .WriteAttributeString("ITEM", Qt_Registros)
                            .WriteStartElement("PRODUTOSITENSNF")
                            ' Codigo da Empresa no Mivorio
                            .WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                            .WriteElementString("CODIGOFILIAL", CStr(Rs_Itens.Fields("CD_FILIAL_MIVORIO").Value))
                            .WriteElementString("CHAVEORIGEM", CdChaveLanctoSaidas) ' ID Informado na Importação dos Arquivos
                            ' Unlike the CFOP, PIS/COFINS and tax substitution sections, the item
                            ' launch date comes from the item row's own DT_EMISSAO.
                            .WriteElementString("DATALCTO", Format(CDate(Rs_Itens.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))
                            .WriteElementString("SEQUENCIAL", Qt_Registros) ' Número Sequencia do Item
                            .WriteElementString("CODIGOPRODUTO", CStr(Rs_Itens.Fields("CD_MATERIAL").Value)) '  CD_MATERIAL do Item
                            Ds_Cfop_copia = Replace(Rs_Itens.Fields("DS_CFOP").Value, ".", "")

                            Select Case Rs_Itens.Fields("CD_TIPO_PAGAMENTO").Value
                                Case 0

                                    Ds_Cfop_copia = Ds_Cfop_copia & Rs_Itens.Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value

                                Case 1

                                    Ds_Cfop_copia = Ds_Cfop_copia & Rs_Itens.Fields("DS_EXTENSAO_CONTABIL").Value

                                Case 2
                                    Ds_Cfop_copia = Ds_Cfop_copia & Rs_Itens.Fields("DS_EXTENSAO_CONTABIL").Value

                            End Select
                            Ds_Cfop_copia = Replace(Ds_Cfop_copia, " ", "")
                            .WriteElementString("CFOP", Ds_Cfop_copia)
                            .WriteElementString("SITUACAOTRITARIA", CStr(Rs_Itens.Fields("CD_SITTRIBUTARIA").Value)) '  Codigo Tributario Item 
                            .WriteElementString("UNIDADE", CStr(Rs_Itens.Fields("DS_UNIDADE").Value)) '  Unidade de Medida do Item
                            ' Quantity and unit price use four decimals. For example, 2 is sent as
                            ' 2.0000.
                            .WriteElementString("QUANTIDADE", Replace(Format(CDbl(Rs_Itens.Fields("NR_QUANTIDADE").Value), "0.0000"), ",", ".")) '  Quantidade do Item
                            .WriteElementString("UNITARIO", Replace(Format(CDbl(Rs_Itens.Fields("VL_UNITARIO").Value), "0.0000"), ",", "."))
                            '
                            ' Se Nota Cancelada tem que Zerar Tudo Menos Quantidade
                            '
                            If Rs_Tributario.Fields("X_CUPOM_REFERENCIADO").Value = True Then
                                .WriteElementString("TOTAL", "0")
                                .WriteElementString("BASECALCULOICMS", "0")
                                .WriteElementString("ALIQUOTAICMS", "0")
                                .WriteElementString("VALORICMS", "0")
                                .WriteElementString("ISENTASICMS", "0")
                                .WriteElementString("OUTRASICMS", "0")
                                .WriteElementString("BASECALCULOIPI", "0")
                                .WriteElementString("ALIQUOTAIPI", "0")
                                .WriteElementString("VALORIPI", "0")
                                .WriteElementString("ISENTASIPI", "0")
                                .WriteElementString("OUTRASIPI", "0")
                                .WriteElementString("BASECALCULOISS", "0")
                                .WriteElementString("ALIQUOTAISS", "0")
                                .WriteElementString("VALORISS", "0")
                                .WriteElementString("ISENTASISS", "0")
                                .WriteElementString("OUTRASISS", "0")
                                .WriteElementString("BASECALCULOSUBTRIBUT", "0")
                                .WriteElementString("ALIQSUBTRIBUT", "0")
                                .WriteElementString("VALORSUBTRIBUT", "0")
                                .WriteElementString("VALORDESCONTO", "0")
                                .WriteElementString("VALORDESPESA", "0")
                                .WriteElementString("TIPOESTOQUE", CStr(Rs_Itens.Fields("CD_TIPO_ESTOQUE").Value))
                                .WriteElementString("CSTIPI", CStr(Rs_Itens.Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value))
                                .WriteElementString("CSTISS", "") ' Desativado
                            Else
                                ' Item amounts here use four decimals, while the header and CFOP
                                ' amounts use two.
                                .WriteElementString("TOTAL", Replace(Format(CDbl(Rs_Itens.Fields("VL_TOTAL").Value), "0.0000"), ",", ".")) '  Valor Total do Item
                                .WriteElementString("BASECALCULOICMS", Replace(Format(CDbl(Rs_Itens.Fields("VL_BASE_ICMS").Value), "0.0000"), ",", "."))
                                .WriteElementString("ALIQUOTAICMS", Replace(Format(CDbl(Rs_Itens.Fields("AL_ICMS").Value), "0.0000"), ",", "."))
                                .WriteElementString("VALORICMS", Replace(Format(CDbl(Rs_Itens.Fields("VL_ICMS").Value), "0.0000"), ",", "."))
                                .WriteElementString("ISENTASICMS", Replace(StrTributado, ",", "."))
                                .WriteElementString("OUTRASICMS", Replace(StrNaoTributado, ",", "."))
                                .WriteElementString("BASECALCULOIPI", Replace(Format(CDbl(Rs_Itens.Fields("VL_BASE_IPI").Value), "0.0000"), ",", ".")) '  Valor da Base de Calculo do IPI
                                .WriteElementString("ALIQUOTAIPI", Replace(Format(CDbl(Rs_Itens.Fields("AL_IPI").Value), "0.0000"), ",", ".")) '  % de IPI do Item
                                .WriteElementString("VALORIPI", Replace(Format(CDbl(Rs_Itens.Fields("VL_IPI").Value), "0.0000"), ",", ".")) '  Valor Total do IPI
                                .WriteElementString("ISENTASIPI", Replace(Ipi_Isenta_Itens_Servicos, ",", "."))
                                .WriteElementString("OUTRASIPI", Replace(Ipi_Outras_Itens_Servicos, ",", "."))
                                .WriteElementString("BASECALCULOISS", "0")
                                .WriteElementString("ALIQUOTAISS", "0")
                                .WriteElementString("VALORISS", "0")
                                .WriteElementString("ISENTASISS", "0")
                                .WriteElementString("OUTRASISS", "0")
                                .WriteElementString("BASECALCULOSUBTRIBUT", Replace(Format(CDbl(Rs_Itens.Fields("VL_BASE_ICMS_SUBST").Value), "0.0000"), ",", ".")) '  Valor Base se Substituição Tributária do Item
                                .WriteElementString("ALIQSUBTRIBUT", Replace(Format(CDbl(Rs_Itens.Fields("AL_ICMS_SUBST").Value), "0.0000"), ",", ".")) '  % Substituição Tributária do Item
                                .WriteElementString("VALORSUBTRIBUT", Replace(Format(CDbl(Rs_Itens.Fields("VL_ICMS_SUBST").Value), "0.0000"), ",", ".")) '  Valor Total Substituição Tributária Item
                                .WriteElementString("VALORDESCONTO", Replace(Format(CDbl(Rs_Itens.Fields("VL_DESCONTO").Value), "0.0000"), ",", ".")) '  Valor Total de Desconto do Item
                                .WriteElementString("VALORDESPESA", Replace(Format(CDbl(Rs_Itens.Fields("VL_OUTRAS").Value), "0.0000"), ",", ".")) '  Valor das Despesas Sobre o Item
                                .WriteElementString("TIPOESTOQUE", CStr(Rs_Itens.Fields("CD_TIPO_ESTOQUE").Value))

                                .WriteElementString("CSTIPI", CStr(Rs_Itens.Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value))
                                .WriteElementString("CSTISS", "") ' Desativado

                            End If

                            ' The ICMS CST is repeated as the substitution CST only when the item
                            ' has an ICMS substitution value. Otherwise the element is empty.
                            If Rs_Itens.Fields("VL_ICMS_SUBST").Value = 0 Then
                                .WriteElementString("CSTSTICMS", "")
                            Else
                                .WriteElementString("CSTSTICMS", CStr(Rs_Itens.Fields("CD_SITTRIBUTARIA").Value))
                            End If


                            .WriteElementString("QTDESELOIPI", "")
                            ' Freight and insurance go through CStr instead of Format, so their
                            ' decimal count follows the stored value. Only the comma is swapped
                            ' for a dot.
                            .WriteElementString("VLRFRETE", Replace(CStr(Rs_Itens.Fields("VL_FRETE").Value), ",", ".")) '  Valor do Frete que já Compõe o Valor Total
                            .WriteElementString("VLRSEGURO", Replace(CStr(Rs_Itens.Fields("VL_SEGURO").Value), ",", ".")) '  Valor do Seguro que já Compõe o Valor Total
                            .WriteElementString("ABATNAOTRIB", "0")
                            .WriteElementString("OUTRASSUBTRIB", "0")
                            .WriteElementString("ISENTASSUBTRIB", "0")
                            ' X_ESTOQUE decides the movement indicator: true sends 1, anything
                            ' else sends 0.
                            If Rs_Itens.Fields("X_ESTOQUE").Value = True Then
                                .WriteElementString("INDICADORMOVIMENTO", "1")
                            Else
                                .WriteElementString("INDICADORMOVIMENTO", "0")
                            End If

                            .WriteEndElement()
                            .WriteEndElement()
                        End With
                        Rs_Itens.MoveNext()
                    End While
                End If
                ' Only Rs_Itens was opened in this section. Rs_Materiais was already set to
                ' Nothing in the products section, or was never opened.
                Rs_Itens.Close()
                Rs_Materiais = Nothing
                Rs_Itens = Nothing
            End If


            '
            ' Detalhamento de Itens para Enviar Dados de Pis e Confins
            '
            If Rs_Config.Fields("X_WEBSERVICE_SAIDA_PIS_COFINS").Value = True Then

                frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Itens PIS E COFINS"
                Application.DoEvents()

                With Rs_PisCofins
                    .ActiveConnection = cnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With
                ' Like the items query, this one is ordered by CD_MATERIAL, and its own counter
                ' gives the SEQUENCIAL numbers.
                StrSql1 = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_PISCOFINS " &
                          "WHERE CD_LANCAMENTO = " & Cd_Lancamento & " " &
                       "ORDER BY CD_MATERIAL"

                Rs_PisCofins.Open(StrSql1, , 2, 1)
                StrSql1 = String.Empty
                If Rs_PisCofins.RecordCount > 0 Then
                    Rs_PisCofins.MoveFirst()
                    While Not Rs_PisCofins.EOF

                        Qt_Registros_PisCofins = Qt_Registros_PisCofins + 1

                        With objWriter
                            .WriteStartElement("LCTOFISSAIPISCOFINS")
                            .WriteAttributeString("ITEM", Qt_Registros_PisCofins)
                            .WriteStartElement("PISCOFINSPRODUTO")
                            ' 1 Identificação do Lançamento Fiscal de Entrada ou Saída
                            .WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                            .WriteElementString("CODIGOFILIAL", CStr(Rs_PisCofins.Fields("CD_FILIAL_MIVORIO").Value))
                            .WriteElementString("CHAVEORIGEM", CdChaveLanctoSaidas) ' ID Informado na Importação dos Arquivos
                            ' The launch date comes from the header row, so every PIS/COFINS
                            ' element shares the note's issue date.
                            .WriteElementString("DATALCTO", Format(CDate(Rs_Tributario.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))
                            .WriteElementString("SEQUENCIAL", Qt_Registros_PisCofins) ' Número Sequencia do Item
                            .WriteElementString("CODIGOPRODUTO", CStr(Rs_PisCofins.Fields("CD_MATERIAL").Value)) '  CD_MATERIAL do Item
                            Ds_Cfop_copia = Replace(Rs_PisCofins.Fields("DS_CFOP").Value, ".", "")

                            Select Case Rs_PisCofins.Fields("CD_TIPO_PAGAMENTO").Value
                                Case 0

                                    Ds_Cfop_copia = Ds_Cfop_copia & Rs_PisCofins.Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value

                                Case 1

                                    Ds_Cfop_copia = Ds_Cfop_copia & Rs_PisCofins.Fields("DS_EXTENSAO_CONTABIL").Value

                                Case 2
                                    Ds_Cfop_copia = Ds_Cfop_copia & Rs_PisCofins.Fields("DS_EXTENSAO_CONTABIL").Value

                            End Select
                            Ds_Cfop_copia = Replace(Ds_Cfop_copia, " ", "")
                            .WriteElementString("CFOP", Ds_Cfop_copia)

                            ' Revenue and calculation base are both the item total, formatted to
                            ' four decimals, with no deduction applied.
                            .WriteElementString("RECEITAPISCOFINS", Replace(Format(CDbl(Rs_PisCofins.Fields("VL_TOTAL").Value), "0.0000"), ",", ".")) 'Sem Desconto

                            .WriteElementString("BASECALCULOPISCOFINS", Replace(Format(CDbl(Rs_PisCofins.Fields("VL_TOTAL").Value), "0.0000"), ",", "."))  'Sem Desconto

                            ' Quantity is sent only when the PIS/COFINS CST is 3. Every other CST
                            ' sends 0.
                            If Rs_PisCofins.Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value = 3 Then
                                .WriteElementString("QUANTIDADE", Replace(Format(CDbl(Rs_PisCofins.Fields("NR_QUANTIDADE").Value), "0.0000"), ",", "."))
                            Else
                                .WriteElementString("QUANTIDADE", "0")
                            End If

                            ' One CST column supplies both the PIS code and the COFINS code, so
                            ' the two are always equal in the export.
                            .WriteElementString("CDSITUATRIBUTPIS", CStr(Rs_PisCofins.Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value)) '  Codigo Tributário Itens PIS
                            ' Rates and values are written with CStr, so their decimal count
                            ' follows the stored number. For example, 1.65 stored with a comma
                            ' separator is sent as 1.65.
                            .WriteElementString("ALIQPIS", Replace(CStr(Rs_PisCofins.Fields("AL_PIS").Value), ",", "."))
                            .WriteElementString("VALORPIS", Replace(CStr(Rs_PisCofins.Fields("VL_PIS").Value), ",", "."))
                            .WriteElementString("CDSITUATRIBUTCOFINS", CStr(Rs_PisCofins.Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value)) '  Codigo Tributário Itens COFINS
                            .WriteElementString("ALIQCOFINS", Replace(CStr(Rs_PisCofins.Fields("AL_COFINS").Value), ",", ".")) '  % de COFINS do Item
                            .WriteElementString("VALORCOFINS", Replace(CStr(Rs_PisCofins.Fields("VL_COFINS").Value), ",", ".")) '  Valor Total do COFINS
                            .WriteElementString("PISSUBSTRIB", "0")
                            .WriteElementString("COFINSSUBSTRIB", "0")

                            ' A null debit-type code is sent as an empty element, so TIPODEBITO is
                            ' always present.
                            If Not IsDBNull(Rs_PisCofins.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value) Then
                                .WriteElementString("TIPODEBITO", CStr(Rs_PisCofins.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value)) ' Tabela 4.3.8
                            Else
                                .WriteElementString("TIPODEBITO", "")
                            End If

                            .WriteEndElement()
                            .WriteEndElement()
                        End With
                        Rs_PisCofins.MoveNext()
                    End While
                End If

                Rs_PisCofins.Close()
                Rs_PisCofins = Nothing
                Rs_PisCofins = Nothing
            End If

            '
            ' Detalhamento de Itens para Enviar Dados de Substituição Tributária
            '
            If Rs_Config.Fields("X_WEBSERVICE_SAIDA_ST").Value = True Then

                frm_Principal.st_Status.Text = "Aguarde... Gerando Detalhamento Susb. Tributária "
                Application.DoEvents()

                With Rs_St
                    .ActiveConnection = cnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With
                ' Each substitution row becomes one element and is numbered by its own counter,
                ' starting at 1.
                StrSql1 = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS_SUBSTITUICAO_TRIBUTARIA " &
                          "WHERE CD_LANCAMENTO = " & Cd_Lancamento

                Rs_St.Open(StrSql1, , 2, 1)

                StrSql1 = String.Empty

                If Rs_St.RecordCount > 0 Then
                    Rs_St.MoveFirst()
                    While Not Rs_St.EOF

                        Qt_Registros_St = Qt_Registros_St + 1

                        With objWriter
                            .WriteStartElement("LCTOFISSAISUBSTRIBUTARIA")
                            .WriteAttributeString("ITEM", Qt_Registros_St)
                            .WriteStartElement("SUBSTTRIBUTARIA")
                            .WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                            .WriteElementString("CODIGOFILIAL", CStr(Rs_St.Fields("CD_FILIAL_MIVORIO").Value))
                            .WriteElementString("CHAVEORIGEM", CdChaveLanctoSaidas)
                            .WriteElementString("DATALCTO", Format(CDate(Rs_Tributario.Fields("DT_EMISSAO").Value), "dd-MM-yyyy"))
                            .WriteElementString("SEQUENCIAL", Qt_Registros_St)
                            .WriteElementString("CODIGOPRODUTO", CStr(Rs_St.Fields("CD_MATERIAL").Value))

                            Ds_Cfop_copia = Replace(Rs_St.Fields("DS_CFOP").Value, ".", "")

                            Select Case Rs_St.Fields("CD_TIPO_PAGAMENTO").Value
                                Case 0

                                    Ds_Cfop_copia = Ds_Cfop_copia & Rs_St.Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value

                                Case 1

                                    Ds_Cfop_copia = Ds_Cfop_copia & Rs_St.Fields("DS_EXTENSAO_CONTABIL").Value

                                Case 2
                                    Ds_Cfop_copia = Ds_Cfop_copia & Rs_St.Fields("DS_EXTENSAO_CONTABIL").Value

                            End Select
                            Ds_Cfop_copia = Replace(Ds_Cfop_copia, " ", "")
                            .WriteElementString("CFOP", Ds_Cfop_copia)
                            ' Accessory expenses, substitution base and substitution value use two
                            ' decimals. The ICMS rate goes through CStr and keeps the stored
                            ' precision.
                            .WriteElementString("VALORDESPESA", Replace(Format(CDbl(Rs_St.Fields("VL_DESPESAS_ACESSORIAS").Value), "0.00"), ",", "."))
                            .WriteElementString("CODIGOANTECIPACAO", CStr(Rs_St.Fields("CD_ANTECIPACAO").Value))
                            .WriteElementString("ALIQIMPOSTOCFOP", Replace(CStr(Rs_St.Fields("Al_ICMS").Value), ",", "."))
                            .WriteElementString("CODIGOOPERACAOFIS", CStr(Rs_St.Fields("CD_OPERACAO_FISCAL").Value))
                            .WriteElementString("BASECALCULOSUBTRIBUT", Replace(Format(CDbl(Rs_St.Fields("VL_BASE_ICMS_SUBST").Value), "0.00"), ",", "."))
                            .WriteElementString("VALORSUBTRIBUT", Replace(Format(CDbl(Rs_St.Fields("Vl_ICMS_SUBST").Value), "0.00"), ",", "."))
                            .WriteElementString("BASECALCICMSPROP", "0")
                            .WriteElementString("VALORICMSPROP", "0")
                            ' The state comes from the header's DS_UF_ORIGEM, not the substitution
                            ' row, so every element carries the note's origin state.
                            .WriteElementString("SIGLAESTADO", CStr(Rs_Tributario.Fields("DS_UF_ORIGEM").Value))
                            .WriteElementString("CODIGOOBS", "")
                            .WriteElementString("COMPLOBS", "")
                            .WriteEndElement()
                            .WriteEndElement()
                        End With
                        Rs_St.MoveNext()
                    End While
                End If

                Rs_St.Close()
                Rs_St = Nothing
                Rs_St = Nothing
            End If
            '
            ' Detalhamento de Centro de Custo
            '
            If Rs_Config.Fields("X_WEBSERVICE_SAIDA_CENTRO_CUSTO").Value = True Then

                frm_Principal.st_Status.Text = "Aguarde... Gerando Centro de Custo "
                Application.DoEvents()

                With Rs_CentroCusto
                    .ActiveConnection = cnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With
                ' Cost centers carry only the company, the origin key, the center code and the
                ' share. They have no branch or date.
                StrSql1 = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_CENTRO_CUSTO " &
                                       "WHERE CD_LANCAMENTO = " & Cd_Lancamento

                Rs_CentroCusto.Open(StrSql1, , 2, 1)
                StrSql1 = String.Empty

                If Rs_CentroCusto.RecordCount > 0 Then
                    Rs_CentroCusto.MoveFirst()
                    While Not Rs_CentroCusto.EOF

                        Qt_Registros_CentroCusto = Qt_Registros_CentroCusto + 1

                        With objWriter
                            .WriteStartElement("LCTOCENTROCUSTO")
                            .WriteAttributeString("ITEM", Qt_Registros_CentroCusto)
                            .WriteStartElement("CENTROCUSTO")

                            ' 1 Identificação Centro de Custo de Lançamento
                            .WriteElementString("CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario)
                            .WriteElementString("CHAVEORIGEM", CdChaveLanctoSaidas) ' ID Informado na Importação dos Arquivos
                            .WriteElementString("CODIGOCENTROCUSTO", CStr(Rs_CentroCusto.Fields("CD_CENTRO_CUSTO").Value))
                            ' The percentage is rounded to two decimals. For example, 33.333 is
                            ' sent as 33.33.
                            .WriteElementString("PERCENTUAL", Replace(Format(CDbl(Rs_CentroCusto.Fields("NR_PERCENTUAL").Value), "0.00"), ",", "."))

                            .WriteEndElement()
                            .WriteEndElement()
                        End With
                        Rs_CentroCusto.MoveNext()
                    End While
                End If

                Rs_CentroCusto.Close()
                Rs_CentroCusto = Nothing
                Rs_CentroCusto = Nothing
            End If

            ' This closes the root element. Closing the writer then flushes everything to disk and
            ' releases fat.xml, which must happen before the file is opened again for reading.
            objWriter.WriteEndElement()
            objWriter.Close()
            ' The header recordset is closed only here, because every section before this point
            ' could still read its current row.
            Rs_Tributario.Close()
            Rs_Tributario = Nothing

            ' Rs_Config is closed only if it is still open, because the early exit path already
            ' closed it. On this path it has stayed open the whole time.
            If Rs_Config.State = ADODB.ObjectStateEnum.adStateOpen Then
                Rs_Config.Close()
            End If

            Rs_Config = Nothing

            Dim StrXml As String = ""
            Dim objSR As StreamReader

            ' Reading the file back and parsing it with LoadXml means a malformed document raises
            ' an exception before the service is called.
            objSR = File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\fat.xml")
            StrXml = objSR.ReadToEnd
            objSR.Close()

            Dim XmlDoc As New XmlDocument
            XmlDoc.LoadXml(StrXml)

            ' The root element MIVORIOEMPRESARIAL, with all its sections, is what the service
            ' receives.
            Dim XmlNode As XmlNode = XmlDoc.DocumentElement

            ' The token goes in the SOAP validation header, and the endpoint URL is set per call
            ' from Ds_Endereco_WebService, so the proxy's default address is not used.
            Dim objValidationHeader As New nMivorioTributario.ValidationSoapHeader()
            objValidationHeader.DevToken = CodTkWs
            Dim Ws_Tributario As New nMivorioTributario.Integracao_Mivorio_Tributario

            Ws_Tributario.ValidationSoapHeaderValue = objValidationHeader
            Ws_Tributario.Url = Ds_Endereco_WebService

            frm_Principal.st_Status.Text = "Aguarde... Web Service."
            Application.DoEvents()

            ' The service returns plain text. Success is recognised only by its first two
            ' characters, and the key is read at a fixed position.
            StrRetorno = Ws_Tributario.Lancamentos_Fiscal_Saidas(XmlNode)

            If Mid(StrRetorno, 1, 2) = "OK" Then
                If X_Exportacao_Unica Then
                    ' The key is taken as characters 20 to 39 of the reply. A reply shorter than
                    ' 20 characters yields an empty key, and one of 25 characters yields only 6.
                    MsgBox("Dados do WebService Validados com Sucesso. Chave Lançamento Saídas:" & Mid(StrRetorno, 20, 20), MsgBoxStyle.Information, My.Application.Info.Title)
                End If
                frm_Principal.st_Status.Text = "Aguarde... Gravando Chave"
                Dim Cmd_Chave As New ADODB.Command
                With Cmd_Chave
                    .ActiveConnection = cnBanco
                    ' On success the note gets the returned key and integration status 2. The key
                    ' is bound as a varchar parameter of size 20, which matches the length taken
                    ' with Mid.
                    .CommandText = "UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_CHAVE_MIVORIO_TRIBUTARIO = ?, CD_STATUS_INTEGRACAO_MIVORIO = 2 WHERE CD_NOTA = " & Cd_Lancamento
                    .Parameters.Append(.CreateParameter("CD_CHAVE", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 20, Mid(StrRetorno, 20, 20)))
                    .Execute()
                End With
            Else
                ' On a non-OK reply, the reply text is reported and no key or status is written to
                ' the note.
                Call Trata_Erros("Falha no WebService de Lançamentos Fiscais Saídas!" & vbNewLine & StrRetorno, "", Nothing)
            End If

            ' This runs after either outcome, with the filter CD_NOTA = entry number and the table
            ' TBL_NOTAS_EMITIDAS.
            Call GravarMD5(String.Format("CD_NOTA = {0}",
                                         Cd_Lancamento),
                          "TBL_NOTAS_EMITIDAS", "")

            frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()
            Call Loading_Fim()

        Catch ex As Exception
            ' The writer may already be closed or set to Nothing when the exception happens. Any
            ' error from closing it again is swallowed so that cleanup continues.
            Try
                objWriter.Close()
                objWriter = Nothing
            Catch ex1 As Exception
            End Try
            ' Every recordset goes through the helper, whether or not its section ran. The helper
            ' itself skips those that were set to Nothing or never opened.
            Fechar_Recordset_Saidas(Rs_Config)
            Fechar_Recordset_Saidas(Rs_Tributario)
            Fechar_Recordset_Saidas(Rs_Tributario_Saida_Cfop)
            Fechar_Recordset_Saidas(Rs_Itens)
            Fechar_Recordset_Saidas(Rs_Cobranca)
            Fechar_Recordset_Saidas(Rs_Materiais)
            Fechar_Recordset_Saidas(Rs_Empresas)
            Fechar_Recordset_Saidas(Rs_PisCofins)
            Fechar_Recordset_Saidas(Rs_St)
            Fechar_Recordset_Saidas(Rs_CentroCusto)
            Fechar_Recordset_Saidas(Rs_Emitente)
            ' The error text joins the exception message, this method's name from reflection and
            ' the service reply, which is empty if the failure came before the call.
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & vbNewLine &
                             "Retorno WebService: " & StrRetorno, "", Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Closes a recordset only when it exists and is open, and ignores any error raised while
    ''' closing. Called for every recordset from the Catch, one failed close cannot stop the rest
    ''' from being closed or prevent the original error from being reported.
    ''' </summary>
    Private Sub Fechar_Recordset_Saidas(ByVal Rs As ADODB.Recordset)
        Try
            ' State is tested with a bitwise And against adStateOpen, so a recordset that is open
            ' and also fetching or executing still counts as open. AndAlso keeps State from being
            ' read on Nothing.
            If Rs IsNot Nothing AndAlso (Rs.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then
                Rs.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class

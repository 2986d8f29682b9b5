' Builds an NF-e "distribution" XML (the signed note wrapped in nfeProc together with a protNFe
' protocol block) or a copy of a SAT/MFE coupon XML, driven by the global frm_Chamou, which names
' the calling form. The single routine runs in a fixed order: an optional protocol query through
' the nfe object, reading the protocol fields from the database, a call to _Nfe.Abrir_XML,
' locating the signed XML on disk, and writing the output file. Each stage branches on the same
' frm_Chamou values and reads the current form fields or grid row, so those forms must be loaded
' with a row selected. Progress is shown in frm_Principal.st_Status.
Imports prj_PDV.Variaveis
Imports ADODB
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports Pririro
Imports Mivorio.Empresaria.DBO
Imports Mivorio.Tools
Imports System.Web
Imports Mivorio.Empresarial.Utilitarios
Imports x_Produto = Mivorio.Empresarial.Entities.Produto
Imports System.Net.Mime.MediaTypeNames
Imports System.Net.Mail
Imports System.Text
Imports System.Globalization.CultureInfo
Imports System.IO
Imports System.Xml
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Utilitarios.Utilitarios
Imports Mivorio.Empresarial.Bibliotecas

Partial Module Procedures

#Region "Função Responsável pela Distribuição dos Arquivos XML - NF-e"
    ''' <summary>
    ''' X_Distribuir controls whether the web-service protocol query runs first. Ds_Diretorio is the
    ''' base folder for the Arquivos, NFe and SAT/MFE subfolders; an empty value means the
    ''' application folder. Errors are caught and passed to Trata_Erros instead of being rethrown.
    ''' </summary>
    Sub Gera_XML_Distribuicao(X_Distribuir As Boolean, Optional Ds_Diretorio As String = "")
        Try
            ' When the caller is "enviar_Email", all the work is skipped and only the status text
            ' is reset to "Pronto.".
            If frm_Chamou <> "enviar_Email" Then

                ' These locals hold the protocol fields read from the database. They keep their
                ' empty or zero defaults when the query returns no row, and the protNFe block is
                ' then written with those defaults.
                Dim Codigo_Status_NFe As Integer = 0
                Dim Descricao_Status As String = ""
                Dim Chave_Nfe As String = ""
                Dim Protocolo_Nfe As String = ""
                Dim Data_Hora_Protocolo As String = ""
                Dim Recibo_Nfe As String = ""
                Dim Versao_Nfe As String = ""
                Dim Ambiente_Nfe As String = ""
                Dim DigVal As String = ""
                Dim xRsArquivo As Recordset
                Dim SQL As String = ""
                Dim xConteudoArquivo As String = ""
                Dim cDiretorio As String = Ds_Diretorio
                Dim xDocumento As String = ""

                ' Every path built below is appended to cDiretorio, so this default decides where
                ' Arquivos, NFe\Assinadas and the Distribuicao folders are looked for and created.
                If cDiretorio = String.Empty Then
                    cDiretorio = My.Application.Info.DirectoryPath
                End If

                Dim _Nfe As New nfe

                ' The protocol query runs only when distribution is requested and the caller is an
                ' NF-e or NFC-e XML form. SAT and Danfe NFC-e callers match no case and make no
                ' query.
                If X_Distribuir Then

                    ' A certificate name is needed only when the certificate central is not in
                    ' use. If the name is still blank after _Nfe.Busca_Nome_X509, the routine
                    ' leaves here, before any file work and without resetting the status text.
                    If CentralCertificadosServico.ObterUsoCentralCertificados() = False Then
                        'Busca Nome Certificado
                        If Trim(Ds_Nome_Certificado) = "" Then
                            Ds_Nome_Certificado = _Nfe.Busca_Nome_X509()
                            If Trim(Ds_Nome_Certificado) = "" Then
                                Exit Sub
                            End If
                        End If
                    End If

                    ' Each case passes the note key and the certificate name to
                    ' WS_Consulta_Rapida. The last argument is 0 for Outras Notas and 1 for
                    ' Faturamento and NFC-e. The NFC-e case takes the key from the grid's current
                    ' row.
                    Select Case frm_Chamou
                        Case "frm_Outras_Notas", "frm_Outras_Notas_Danfe"
                            _Nfe.WS_Consulta_Rapida(Ds_Nome_Certificado, _Nfe.WS_Endereco("NfeConsultaProtocolo"), frm_Outras_Notas.ed_NFE.Text, 0)
                        Case "frm_Notas_Faturamento", "frm_Notas_Faturamento_Danfe"
                            _Nfe.WS_Consulta_Rapida(Ds_Nome_Certificado, _Nfe.WS_Endereco("NfeConsultaProtocolo"), frm_Notas_Faturamento.ed_NFE.Text, 1)
                        Case "frm_NFCe_Gerenciamento_Arquivo_XML"
                            _Nfe.WS_Consulta_Rapida(Ds_Nome_Certificado, _Nfe.WS_Endereco("NfeConsultaProtocolo"), frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.Rows(frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.CurrentRow.Index).Cells("NR_CHAVE_NFE").Value, 1)
                    End Select
                End If

                ' A client-side cursor is used so that RecordCount holds the real row count, which
                ' the check after the open relies on.
                xRsArquivo = New Recordset
                SQL = ""

                With xRsArquivo
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    frm_Principal.st_Status.Text = "Aguarde... Buscando Dados do XML NF-e."

                    ' Each caller reads the same nine protocol columns from its own view.
                    ' ISNULL(…, 0) stops a null from reaching the string and integer locals, so a
                    ' note with no key yields "0".
                    Select Case frm_Chamou
                        Case "frm_Notas_Faturamento", "frm_Notas_Faturamento_Danfe"
                            SQL = "SELECT ISNULL(NR_CHAVE_NFE, 0) AS NR_CHAVE_NFE, " &
                                  "ISNULL(NR_PROTOCOLO_NFE, 0) AS NR_PROTOCOLO_NFE, " &
                                  "ISNULL(DT_PROTOCOLO_NFE, 0) AS DT_PROTOCOLO_NFE, " &
                                  "ISNULL(NR_RECIBO_NFE, 0) AS NR_RECIBO_NFE, " &
                                  "ISNULL(DS_VERSAO_NFE, 0) AS DS_VERSAO_NFE, " &
                                  "ISNULL(NR_AMBIENTE_NFE, 0) AS NR_AMBIENTE_NFE, " &
                                  "ISNULL(DS_DIGEST_VALUE_NFE, 0) AS DS_DIGEST_VALUE_NFE, " &
                                  "ISNULL(CD_STATUS_NFE_RETORNO, 0) AS CD_STATUS_NFE_RETORNO, " &
                                  "ISNULL(DS_STATUS_NFE_RETORNO, 0) AS DS_STATUS_NFE_RETORNO " &
                                  "FROM SEL_NOTAS_FATURAMENTO " &
                                  "WHERE CD_LANCAMENTO = " & Val(frm_Notas_Faturamento.lbl_Cod.Text)
                        Case "frm_Outras_Notas", "frm_Outras_Notas_Danfe"
                            SQL = "SELECT ISNULL(NR_CHAVE_NFE, 0) AS NR_CHAVE_NFE, " &
                                  "ISNULL(NR_PROTOCOLO_NFE, 0) AS NR_PROTOCOLO_NFE, " &
                                  "ISNULL(DT_PROTOCOLO_NFE, 0) AS DT_PROTOCOLO_NFE, " &
                                  "ISNULL(NR_RECIBO_NFE, 0) AS NR_RECIBO_NFE, " &
                                  "ISNULL(DS_VERSAO_NFE, 0) AS DS_VERSAO_NFE, " &
                                  "ISNULL(NR_AMBIENTE_NFE, 0) AS NR_AMBIENTE_NFE, " &
                                  "ISNULL(DS_DIGEST_VALUE_NFE, 0) AS DS_DIGEST_VALUE_NFE, " &
                                  "ISNULL(CD_STATUS_NFE_RETORNO, 0) AS CD_STATUS_NFE_RETORNO, " &
                                  "ISNULL(DS_STATUS_NFE_RETORNO, 0) AS DS_STATUS_NFE_RETORNO " &
                                  "FROM DBO.SEL_NOTAS_EMITIDAS " &
                                  "WHERE CD_NOTA = " & Val(frm_Outras_Notas.lbl_Cod.Text)
                        ' NFC-e rows are keyed by PDV and coupon number. Appending "" turns a null
                        ' grid cell into a string before Val, and an empty value becomes 0.
                        Case "frm_NFCe_Gerenciamento_Arquivo_XML"
                            SQL = "SELECT ISNULL(NR_CHAVE_NFE, 0) AS NR_CHAVE_NFE, " &
                                  "ISNULL(NR_PROTOCOLO_NFE, 0) AS NR_PROTOCOLO_NFE, " &
                                  "ISNULL(DT_PROTOCOLO_NFE, 0) AS DT_PROTOCOLO_NFE, " &
                                  "ISNULL(NR_RECIBO_NFE, 0) AS NR_RECIBO_NFE, " &
                                  "ISNULL(DS_VERSAO_NFE, 0) AS DS_VERSAO_NFE, " &
                                  "ISNULL(NR_AMBIENTE_NFE, 0) AS NR_AMBIENTE_NFE, " &
                                  "ISNULL(DS_DIGEST_VALUE_NFE, 0) AS DS_DIGEST_VALUE_NFE, " &
                                  "ISNULL(CD_STATUS_NFE_RETORNO, 0) AS CD_STATUS_NFE_RETORNO, " &
                                  "ISNULL(DS_STATUS_NFE_RETORNO, 0) AS DS_STATUS_NFE_RETORNO " &
                                  "FROM DBO.SEL_PDV_PESQUISA_NFCE " &
                                  "WHERE CD_PDV = " & Val(frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.Rows(frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.CurrentRow.Index).Cells("CD_LANCAMENTO").Value & "") & _
                                  " AND NR_CUPOM_FISCAL = " & Val(frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.Rows(frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.CurrentRow.Index).Cells("NR_DOCUMENTO").Value & "")
                        ' Same lookup as the previous case, but the PDV and coupon values come
                        ' from the CD_PDV and NR_CUPOM_FISCAL columns of frm_NFCe_Gerenciamento's
                        ' grid.
                        Case "frm_NFCe_Gerenciamento_Danfe_NFCe"
                            SQL = "SELECT ISNULL(NR_CHAVE_NFE, 0) AS NR_CHAVE_NFE, " &
                                  "ISNULL(NR_PROTOCOLO_NFE, 0) AS NR_PROTOCOLO_NFE, " &
                                  "ISNULL(DT_PROTOCOLO_NFE, 0) AS DT_PROTOCOLO_NFE, " &
                                  "ISNULL(NR_RECIBO_NFE, 0) AS NR_RECIBO_NFE, " &
                                  "ISNULL(DS_VERSAO_NFE, 0) AS DS_VERSAO_NFE, " &
                                  "ISNULL(NR_AMBIENTE_NFE, 0) AS NR_AMBIENTE_NFE, " &
                                  "ISNULL(DS_DIGEST_VALUE_NFE, 0) AS DS_DIGEST_VALUE_NFE, " &
                                  "ISNULL(CD_STATUS_NFE_RETORNO, 0) AS CD_STATUS_NFE_RETORNO, " &
                                  "ISNULL(DS_STATUS_NFE_RETORNO, 0) AS DS_STATUS_NFE_RETORNO " &
                                  "FROM DBO.SEL_PDV_PESQUISA_NFCE " &
                                  "WHERE CD_PDV = " & Val(frm_NFCe_Gerenciamento.dgv_Pesquisa.Rows(frm_NFCe_Gerenciamento.dgv_Pesquisa.CurrentRow.Index).Cells("CD_PDV").Value & "") & _
                                  " AND NR_CUPOM_FISCAL = " & Val(frm_NFCe_Gerenciamento.dgv_Pesquisa.Rows(frm_NFCe_Gerenciamento.dgv_Pesquisa.CurrentRow.Index).Cells("NR_CUPOM_FISCAL").Value & "")
                        ' This is the only query that also selects NR_CUPOM_FISCAL, which the
                        ' xDocumento fallback below reads when the key comes back as "0".
                        Case "frm_SATCFe_Gerenciamento_Arquivo_XML"
                            SQL = "SELECT ISNULL(NR_CHAVE_NFE, 0) AS NR_CHAVE_NFE, " &
                                  "NR_CUPOM_FISCAL, " &
                                  "ISNULL(NR_PROTOCOLO_NFE, 0) AS NR_PROTOCOLO_NFE, " &
                                  "ISNULL(DT_PROTOCOLO_NFE, 0) AS DT_PROTOCOLO_NFE, " &
                                  "ISNULL(NR_RECIBO_NFE, 0) AS NR_RECIBO_NFE, " &
                                  "ISNULL(DS_VERSAO_NFE, 0) AS DS_VERSAO_NFE, " &
                                  "ISNULL(NR_AMBIENTE_NFE, 0) AS NR_AMBIENTE_NFE, " &
                                  "ISNULL(DS_DIGEST_VALUE_NFE, 0) AS DS_DIGEST_VALUE_NFE, " &
                                  "ISNULL(CD_STATUS_NFE_RETORNO, 0) AS CD_STATUS_NFE_RETORNO, " &
                                  "ISNULL(DS_STATUS_NFE_RETORNO, 0) AS DS_STATUS_NFE_RETORNO " &
                                  "FROM DBO.SEL_PDV_PESQUISA_NFCE " &
                                  "WHERE CD_PDV = " & Val(frm_SATCFe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.Rows(frm_SATCFe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.CurrentRow.Index).Cells("CD_LANCAMENTO").Value & "") & _
                                  " AND NR_CUPOM_FISCAL = " & Val(frm_SATCFe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.Rows(frm_SATCFe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.CurrentRow.Index).Cells("NR_DOCUMENTO").Value & "")
                    End Select

                    ' The calling method's name is passed along with the recordset and the SQL to
                    ' Abrir_RecordSet.
                    Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, "", xRsArquivo, SQL)

                    SQL = String.Empty

                    ' Only the first row is read. With no row, every protocol field keeps its
                    ' default and xDocumento stays empty.
                    If .RecordCount > 0 Then
                        Codigo_Status_NFe = .Fields("CD_STATUS_NFE_RETORNO").Value
                        Descricao_Status = .Fields("DS_STATUS_NFE_RETORNO").Value
                        Chave_Nfe = .Fields("NR_CHAVE_NFE").Value
                        Protocolo_Nfe = .Fields("NR_PROTOCOLO_NFE").Value
                        ' The result is built as a date part, then "T", then a time part. Replace
                        ' turns any "/" in the date into "-", Mid keeps at most 10 characters, and
                        ' the time is formatted as HH:mm:ss, giving yyyy-MM-ddTHH:mm:ss.
                        Data_Hora_Protocolo = Mid(Replace(Format(CDate(.Fields("DT_PROTOCOLO_NFE").Value), "yyyy-MM-dd"), "/", "-"), 1, 10) & "T" & _
                                              (Mid(Format(CDate(.Fields("DT_PROTOCOLO_NFE").Value), "HH:mm:ss"), 1, 10))
                        Recibo_Nfe = .Fields("NR_RECIBO_NFE").Value
                        Ambiente_Nfe = .Fields("NR_AMBIENTE_NFE").Value
                        Versao_Nfe = .Fields("DS_VERSAO_NFE").Value
                        DigVal = .Fields("DS_DIGEST_VALUE_NFE").Value
                        ' The SAT coupon XML is identified by the coupon number when no access key
                        ' exists ("0" from ISNULL); otherwise the key is used.
                        xDocumento = If(.Fields("NR_CHAVE_NFE").Value = "0", .Fields("NR_CUPOM_FISCAL").Value, .Fields("NR_CHAVE_NFE").Value)
                    End If

                    ' The recordset is closed and released before any file work, so the connection
                    ' is not held during disk I/O.
                    .Close()
                    xRsArquivo = Nothing
                End With

                ' Each caller passes a record code, a document identifier, a numeric code (0, 1,
                ' 3, 5 or 4) and False to _Nfe.Abrir_XML. Only the SAT case passes cDiretorio; the
                ' others pass "".
                Select Case frm_Chamou
                    Case "frm_Outras_Notas", "frm_Outras_Notas_Danfe"
                        _Nfe.Abrir_XML(frm_Outras_Notas.lbl_Cod.Text, frm_Outras_Notas.ed_NFE.Text, 0, False, "")
                    Case "frm_Notas_Faturamento", "frm_Notas_Faturamento_Danfe"
                        _Nfe.Abrir_XML(frm_Notas_Faturamento.lbl_Cod.Text, frm_Notas_Faturamento.ed_NFE.Text, 1, False, "")
                    Case "frm_NFCe_Gerenciamento_Arquivo_XML"
                        _Nfe.Abrir_XML(frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.Rows(frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.CurrentRow.Index).Cells("CD_ID").Value, frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.Rows(frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.CurrentRow.Index).Cells("NR_CHAVE_NFE").Value, 3, False, "")
                    Case "frm_NFCe_Gerenciamento_Danfe_NFCe"
                        _Nfe.Abrir_XML(frm_NFCe_Gerenciamento.dgv_Pesquisa.Rows(frm_NFCe_Gerenciamento.dgv_Pesquisa.CurrentRow.Index).Cells("CD_PDV").Value, frm_NFCe_Gerenciamento.dgv_Pesquisa.Rows(frm_NFCe_Gerenciamento.dgv_Pesquisa.CurrentRow.Index).Cells("NR_CHAVE_NFE").Value, 5, False, "")
                    Case "frm_SATCFe_Gerenciamento_Arquivo_XML"
                        _Nfe.Abrir_XML(frm_SATCFe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.Rows(frm_SATCFe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.CurrentRow.Index).Cells("CD_ID").Value, xDocumento, 4, False, cDiretorio)
                End Select

                xConteudoArquivo = ""
                ' The file name key defaults to xDocumento. The NF-e forms and the NFC-e XML form
                ' replace it with the key shown on screen, so Danfe NFC-e and SAT callers keep the
                ' value from the database.
                Dim cChave_NFe As String = xDocumento

                Select Case frm_Chamou
                    Case "frm_Notas_Faturamento", "frm_Notas_Faturamento_Danfe"
                        cChave_NFe = frm_Notas_Faturamento.ed_NFE.Text
                    Case "frm_Outras_Notas", "frm_Outras_Notas_Danfe"
                        cChave_NFe = frm_Outras_Notas.ed_NFE.Text
                    Case "frm_NFCe_Gerenciamento_Arquivo_XML"
                        cChave_NFe = frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.Rows(frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.CurrentRow.Index).Cells("NR_CHAVE_NFE").Value
                End Select

                ' Three locations are tried in order, and the first file found supplies the
                ' content: Arquivos\key.xml, then Arquivos\key-nfe_sign.xml, then
                ' NFe\Assinadas\key-nfe_sign.xml. A plain .xml file is used exactly as read.
                If System.IO.File.Exists(cDiretorio & "\Arquivos\" & cChave_NFe & ".xml") Then
                    Dim oReadStream As StreamReader = System.IO.File.OpenText(cDiretorio & "\Arquivos\" & cChave_NFe & ".xml")

                    xConteudoArquivo = oReadStream.ReadToEnd()

                    oReadStream.Close()

                ElseIf System.IO.File.Exists(cDiretorio & "\Arquivos\" & cChave_NFe & "-nfe_sign.xml") Then
                    Dim oReadStream As StreamReader = System.IO.File.OpenText(cDiretorio & "\Arquivos\" & cChave_NFe & "-nfe_sign.xml")

                    xConteudoArquivo = oReadStream.ReadToEnd()

                    oReadStream.Close()

                    Select Case frm_Chamou
                        Case "frm_Notas_Faturamento", "frm_Notas_Faturamento_Danfe", "frm_Outras_Notas", "frm_Outras_Notas_Danfe"
                            ' For NF-e callers, the text after the first "?>" is kept to drop the
                            ' file's own XML declaration, because a new declaration is written
                            ' ahead of nfeProc. Example: "<?xml version="1.0"?><NFe>…</NFe>"
                            ' becomes "<NFe>…</NFe>".
                            xConteudoArquivo = Split(xConteudoArquivo, "?>")(1)
                    End Select

                ElseIf System.IO.File.Exists(cDiretorio & "\NFe\Assinadas\" & cChave_NFe & "-nfe_sign.xml") Then
                    Dim oReadStream As StreamReader = System.IO.File.OpenText(cDiretorio & "\NFe\Assinadas\" & cChave_NFe & "-nfe_sign.xml")

                    xConteudoArquivo = oReadStream.ReadToEnd()

                    oReadStream.Close()

                    Select Case frm_Chamou
                        Case "frm_Notas_Faturamento", "frm_Notas_Faturamento_Danfe", "frm_Outras_Notas", "frm_Outras_Notas_Danfe"
                            ' Same declaration stripping as the previous branch, applied to the
                            ' copy found in NFe\Assinadas.
                            xConteudoArquivo = Split(xConteudoArquivo, "?>")(1)
                    End Select
                End If

                Dim vDiretorioImpCupom As String = ""

                ' SAT output goes under an MFE folder when the configured printer model is MfeCfe,
                ' and under a SAT folder for any other model.
                If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                    vDiretorioImpCupom = "MFE"
                Else
                    vDiretorioImpCupom = "SAT"
                End If

                ' When no source file was found or it was blank, no output file is created and the
                ' routine only resets the status text.
                If Trim(xConteudoArquivo) <> "" Then
                    If frm_Chamou = "frm_SATCFe_Gerenciamento_Arquivo_XML" Then
                        ' The folder is created only when missing. The SAT path depends on
                        ' vDiretorioImpCupom, for example cDiretorio\MFE\Distribuicao.
                        If Not System.IO.Directory.Exists(cDiretorio & String.Format("\{0}\Distribuicao", vDiretorioImpCupom)) Then
                            System.IO.Directory.CreateDirectory(cDiretorio & String.Format("\{0}\Distribuicao", vDiretorioImpCupom))
                        End If
                    Else
                        If Not System.IO.Directory.Exists(cDiretorio & "\NFe\Distribuicao") Then
                            System.IO.Directory.CreateDirectory(cDiretorio & "\NFe\Distribuicao")
                        End If
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição."

                    Dim createText As StreamWriter = Nothing

                    ' Output naming depends on the caller. NFC-e files use the key from the
                    ' database plus -procNFe.xml. NF-e callers, including the Case Else default,
                    ' use the receipt number plus -procNFe.xml. SAT files keep the key or coupon
                    ' name with a plain .xml extension.
                    Select Case frm_Chamou
                        Case "frm_NFCe_Gerenciamento_Arquivo_XML"
                            createText = System.IO.File.CreateText(cDiretorio & "\NFe\Distribuicao\" & Chave_Nfe & "-procNFe.xml")
                        Case "frm_NFe_Gerenciamento_Faturamento", "frm_NFe_Gerenciamento_Outras", "frm_NFe_Armazena_XML_Faturamento", "frm_NFe_Armazena_XML_Outras"
                            createText = System.IO.File.CreateText(cDiretorio & "\NFe\Distribuicao\" & Recibo_Nfe & "-procNFe.xml")
                        Case "frm_SATCFe_Gerenciamento_Arquivo_XML"
                            createText = System.IO.File.CreateText(cDiretorio & String.Format("\{0}\Distribuicao\", vDiretorioImpCupom) & cChave_NFe & ".xml")
                        Case Else
                            createText = System.IO.File.CreateText(cDiretorio & "\NFe\Distribuicao\" & Recibo_Nfe & "-procNFe.xml")
                    End Select

                    ' NFC-e gets a declaration without an encoding attribute. NF-e callers get a
                    ' UTF-8 declaration and an opening nfeProc. Every other caller writes no
                    ' declaration, so its content is copied unchanged.
                    Select Case frm_Chamou
                        Case "frm_NFCe_Gerenciamento_Arquivo_XML"
                            createText.Write("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " ?>")
                        Case "frm_NFe_Gerenciamento_Faturamento", "frm_NFe_Gerenciamento_Outras", "frm_NFe_Armazena_XML_Faturamento", "frm_NFe_Armazena_XML_Outras",
                             "frm_Notas_Faturamento", "frm_Notas_Faturamento_Danfe", "frm_Outras_Notas", "frm_Outras_Notas_Danfe"
                            createText.Write("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & " ?>")

                            frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - NF-e."

                            ' Quotes are removed before searching, so versao="4.00" and
                            ' versao=4.00 both match. Version 1.10 is checked first, then 4.00,
                            ' and any other version falls back to 2.00.
                            If Replace(xConteudoArquivo, Chr(34), "").IndexOf("versao=1.10") >= 0 Then
                                createText.Write("<nfeProc versao=" & Chr(34) & "1.10" & Chr(34) & " xmlns=" & Chr(34) & "http://www.portalfiscal.inf.br/nfe" & Chr(34) & ">")
                            ElseIf Replace(xConteudoArquivo, Chr(34), "").IndexOf("versao=4.00") >= 0 Then
                                createText.Write("<nfeProc versao=" & Chr(34) & "4.00" & Chr(34) & " xmlns=" & Chr(34) & "http://www.portalfiscal.inf.br/nfe" & Chr(34) & ">")
                            Else
                                createText.Write("<nfeProc versao=" & Chr(34) & "2.00" & Chr(34) & " xmlns=" & Chr(34) & "http://www.portalfiscal.inf.br/nfe" & Chr(34) & ">")
                            End If
                    End Select

                    frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - Dados."

                    ' The note content goes between the nfeProc opening and the protocol block.
                    ' For NFC-e and SAT this write is the whole body of the output.
                    createText.Write(xConteudoArquivo)

                    ' The protNFe block and the closing nfeProc are written only for the same NF-e
                    ' callers that opened nfeProc, so its opening and closing tags stay paired.
                    Select Case frm_Chamou
                        Case "frm_NFe_Gerenciamento_Faturamento", "frm_NFe_Gerenciamento_Outras", _
                             "frm_NFe_Armazena_XML_Faturamento", "frm_NFe_Armazena_XML_Outras", _
                             "frm_Notas_Faturamento", "frm_Notas_Faturamento_Danfe", "frm_Outras_Notas", "frm_Outras_Notas_Danfe"

                            frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - Versão."

                            ' The protNFe version attribute uses the same detection rule as
                            ' nfeProc, so both elements carry the same version.
                            If Replace(xConteudoArquivo, Chr(34), "").IndexOf("versao=1.10") >= 0 Then
                                createText.Write("<protNFe versao=" & Chr(34) & "1.10" & Chr(34) & ">")
                            ElseIf Replace(xConteudoArquivo, Chr(34), "").IndexOf("versao=4.00") >= 0 Then
                                createText.Write("<protNFe versao=" & Chr(34) & "4.00" & Chr(34) & ">")
                            Else
                                createText.Write("<protNFe versao=" & Chr(34) & "2.00" & Chr(34) & ">")
                            End If

                            frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - Protocolo."

                            ' infProt is filled from the database fields read earlier. The Id is
                            ' "NFe" followed by the protocol number, verAplic takes DS_VERSAO_NFE,
                            ' and cStat takes the integer status code.
                            createText.Write("<infProt Id=" & Chr(34) & "NFe" & Protocolo_Nfe & Chr(34) & ">")
                            createText.Write("<tpAmb>" & Ambiente_Nfe & "</tpAmb>")
                            createText.Write("<verAplic>" & Versao_Nfe & "</verAplic>")
                            createText.Write("<chNFe>" & Chave_Nfe & "</chNFe>")
                            createText.Write("<dhRecbto>" & Data_Hora_Protocolo & "</dhRecbto>")
                            createText.Write("<nProt>" & Protocolo_Nfe & "</nProt>")
                            createText.Write("<digVal>" & DigVal & "</digVal>")
                            createText.Write("<cStat>" & Codigo_Status_NFe & "</cStat>")
                            createText.Write("<xMotivo>" & Descricao_Status & "</xMotivo>")
                            createText.Write("</infProt>")
                            createText.Write("</protNFe>")
                            createText.Write("</nfeProc>")
                    End Select

                    ' Closing the writer flushes the buffered text to disk. Without it, the output
                    ' file could be left incomplete.
                    createText.Close()
                End If
            End If

            ' Reached on every path except the early exit for a missing certificate, including the
            ' "enviar_Email" skip and the case with no content.
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' The exception message is reported together with this method's name as the event
            ' description.
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub
#End Region

End Module

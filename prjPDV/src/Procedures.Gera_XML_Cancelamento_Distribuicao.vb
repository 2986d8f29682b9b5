' Builds a cancellation distribution XML file for an NF-e or NFC-e chosen by the calling form
' named in frm_Chamou. It reads the protocol, status, version and key data from a database view,
' calls FL_Nfe.Abrir_XML_Cancelamento, then loads the saved "-ped-can.xml" request from the
' Arquivos folder or from NFe\Canceladas. The result goes to NFe\Distribuicao. For NFC-e the
' request is copied with an XML declaration. Otherwise it is wrapped in procCancNFe, together with
' a retCancNFe block built from the database values. Any exception is passed to Trata_Erros, and
' the status bar is left showing the last step reached.
Imports System.IO
Imports System.Math
Imports System.Management
Imports Pririro.Fiscal
Imports DirectShowLib
Imports ADODB
Imports Pririro
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Data.Sql
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial

Partial Module Procedures

    Private dgv_Pesquisa As DataGridView

    Public Sub Gera_XML_Cancelamento_Distribuicao(X_Distribuir As Boolean)

        Try

            ' Holds the return status code read from CD_STATUS_NFE_RETORNO, which is later written
            ' as cStat.
            Dim I As Integer = 0
            Dim X_Motivo As String = ""

            Dim X_Nfe As String = ""
            Dim X_Protocolo As String = ""
            Dim X_Recibo As String = ""

            Dim X_Data_Recebimento As String = ""
            Dim X_Versao As String = ""
            Dim X_Digest_Value As String = ""

            Dim X_Ambiente As String = ""

            Dim FL_Nfe As New nfe
            Dim Rs As New ADODB.Recordset
            ' Numeric UF code taken from the status-bar UF text; it is replaced from the query row
            ' when one is found, so it only survives as a fallback when the query returns nothing.
            Dim X_UF As String = FL_Nfe.UF_N(frm_Principal.st_UF.Text)

            With Rs
                Dim sSQL As String = ""

                .ActiveConnection = CnBanco
                ' A client-side cursor lets RecordCount report the real row count, which the check
                ' below depends on.
                .CursorLocation = CursorLocationEnum.adUseClient

                frm_Principal.st_Status.Text = "Aguarde... Buscando Dados do XML NF-e."

                ' Picks the source view and key from the calling form. Callers not listed here,
                ' such as the NFe_Gerenciamento and NFe_Armazena forms, leave sSQL empty.
                Select Case frm_Chamou
                    Case "frm_Notas_Faturamento",
                         "frm_Notas_Faturamento_Danfe",
                         "frm_Notas_Faturamento_Cancelamento"

                        ' ISNULL turns missing columns into 0. A missing UF falls back to the
                        ' status-bar UF, with single quotes doubled so the SQL literal stays
                        ' intact.
                        sSQL = "SELECT ISNULL(NR_CHAVE_NFE, 0) AS NR_CHAVE_NFE," &
                               " ISNULL(DS_UF_FILIAL, '" & Replace(frm_Principal.st_UF.Text, "'", "''") & "') AS DS_UF_FILIAL," &
                               " ISNULL(NR_PROTOCOLO_NFE_CANCELAMENTO, 0) AS NR_PROTOCOLO_NFE_CANCELAMENTO," &
                               " ISNULL(DT_PROTOCOLO_NFE_CANCELAMENTO, 0) AS DT_PROTOCOLO_NFE_CANCELAMENTO," &
                               " ISNULL(NR_PROTOCOLO_NFE, 0) AS NR_PROTOCOLO_NFE," &
                               " ISNULL(DT_PROTOCOLO_NFE, 0) AS DT_PROTOCOLO_NFE," &
                               " ISNULL(NR_RECIBO_NFE, 0) AS NR_RECIBO_NFE," &
                               " ISNULL(DS_VERSAO_NFE_CANCELAMENTO, 0) AS DS_VERSAO_NFE_CANCELAMENTO," &
                               " ISNULL(DS_VERSAO_NFE, 0) AS DS_VERSAO_NFE," &
                               " ISNULL(NR_AMBIENTE_NFE, 0) AS NR_AMBIENTE_NFE," &
                               " ISNULL(DS_DIGEST_VALUE_NFE, 0) AS DS_DIGEST_VALUE_NFE," &
                               " ISNULL(CD_STATUS_NFE_RETORNO, 0) AS CD_STATUS_NFE_RETORNO," &
                               " ISNULL(DS_STATUS_NFE_RETORNO, 0) AS DS_STATUS_NFE_RETORNO" &
                               " FROM DBO.SEL_NOTAS_FATURAMENTO" &
                               " WHERE CD_LANCAMENTO = " & Val(frm_Notas_Faturamento.lbl_Cod.Text)
                    Case "frm_Outras_Notas",
                         "frm_Outras_Notas_Danfe",
                         "frm_Outras_Notas_Cancelamento"

                        sSQL = "SELECT ISNULL(NR_CHAVE_NFE, 0) AS NR_CHAVE_NFE," &
                               " ISNULL(DS_UF_FILIAL, '" & Replace(frm_Principal.st_UF.Text, "'", "''") & "') AS DS_UF_FILIAL," &
                               " ISNULL(NR_PROTOCOLO_NFE_CANCELAMENTO, 0) AS NR_PROTOCOLO_NFE_CANCELAMENTO," &
                               " ISNULL(DT_PROTOCOLO_NFE_CANCELAMENTO, 0) AS DT_PROTOCOLO_NFE_CANCELAMENTO," &
                               " ISNULL(NR_PROTOCOLO_NFE, 0) AS NR_PROTOCOLO_NFE," &
                               " ISNULL(DT_PROTOCOLO_NFE, 0) AS DT_PROTOCOLO_NFE," &
                               " ISNULL(NR_RECIBO_NFE, 0) AS NR_RECIBO_NFE," &
                               " ISNULL(DS_VERSAO_NFE_CANCELAMENTO, 0) AS DS_VERSAO_NFE_CANCELAMENTO," &
                               " ISNULL(DS_VERSAO_NFE, 0) AS DS_VERSAO_NFE," &
                               " ISNULL(NR_AMBIENTE_NFE, 0) AS NR_AMBIENTE_NFE," &
                               " ISNULL(DS_DIGEST_VALUE_NFE, 0) AS DS_DIGEST_VALUE_NFE," &
                               " ISNULL(CD_STATUS_NFE_RETORNO, 0) AS CD_STATUS_NFE_RETORNO," &
                               " ISNULL(DS_STATUS_NFE_RETORNO, 0) AS DS_STATUS_NFE_RETORNO" &
                               " FROM DBO.SEL_NOTAS_EMITIDAS    " &
                               "WHERE CD_NOTA       = " & Val(frm_Outras_Notas.lbl_Cod.Text)
                    ' The NFC-e view has no cancellation columns, so the authorization protocol,
                    ' date and version are aliased under the cancellation names and the reading
                    ' code below works the same for every source. The key is the NR_DOCUMENTO cell
                    ' of the grid's current row, appended unquoted.
                    Case "frm_NFCe_Gerenciamento_Arquivo_XML"

                        sSQL = "SELECT ISNULL(NR_CHAVE_NFE, 0) AS NR_CHAVE_NFE," &
                               " ('" & Replace(frm_Principal.st_UF.Text, "'", "''") & "') AS DS_UF_FILIAL," &
                               " ISNULL(NR_PROTOCOLO_NFE, 0) AS NR_PROTOCOLO_NFE_CANCELAMENTO," &
                               " ISNULL(DT_PROTOCOLO_NFE, 0) AS DT_PROTOCOLO_NFE_CANCELAMENTO," &
                               " ISNULL(NR_PROTOCOLO_NFE, 0) AS NR_PROTOCOLO_NFE," &
                               " ISNULL(DT_PROTOCOLO_NFE, 0) AS DT_PROTOCOLO_NFE," &
                               " ISNULL(NR_RECIBO_NFE, 0) AS NR_RECIBO_NFE," &
                               " ISNULL(DS_VERSAO_NFE, 0) AS DS_VERSAO_NFE_CANCELAMENTO," &
                               " ISNULL(DS_VERSAO_NFE, 0) AS DS_VERSAO_NFE," &
                               " ISNULL(NR_AMBIENTE_NFE, 0) AS NR_AMBIENTE_NFE," &
                               " ISNULL(DS_DIGEST_VALUE_NFE, 0) AS DS_DIGEST_VALUE_NFE," &
                               " ISNULL(CD_STATUS_NFE_RETORNO, 0) AS CD_STATUS_NFE_RETORNO," &
                               " ISNULL(DS_STATUS_NFE_RETORNO, 0) AS DS_STATUS_NFE_RETORNO" &
                               " FROM DBO.SEL_PDV_PESQUISA_NFCE" &
                               " WHERE NR_CUPOM_FISCAL = " & frm_NFCe_Gerenciamento_Arquivo_XML.
                                                             dgv_Pesquisa.Rows(frm_NFCe_Gerenciamento_Arquivo_XML.
                                                             dgv_Pesquisa.CurrentRow.Index).Cells("NR_DOCUMENTO").Value
                End Select

                Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name,
                                     "",
                                     Rs,
                                     sSQL)

                ' The query text is not needed after the recordset is opened.
                sSQL = String.Empty

                ' With no matching row, every X_ value stays an empty string and X_UF keeps the
                ' status-bar value.
                If .RecordCount > 0 Then

                    X_UF = FL_Nfe.UF_N(.Fields("DS_UF_FILIAL").Value)
                    I = .Fields("CD_STATUS_NFE_RETORNO").Value
                    X_Motivo = .Fields("DS_STATUS_NFE_RETORNO").Value

                    X_Nfe = .Fields("NR_CHAVE_NFE").Value
                    X_Recibo = .Fields("NR_RECIBO_NFE").Value

                    X_Ambiente = .Fields("NR_AMBIENTE_NFE").Value

                    X_Digest_Value = .Fields("DS_DIGEST_VALUE_NFE").Value

                    ' Prefers the cancellation protocol and uses the authorization protocol only
                    ' when that field is DBNull.
                    If Not IsDBNull(.Fields("NR_PROTOCOLO_NFE_CANCELAMENTO").Value) Then
                        X_Protocolo = .Fields("NR_PROTOCOLO_NFE_CANCELAMENTO").Value
                    Else
                        X_Protocolo = .Fields("NR_PROTOCOLO_NFE").Value
                    End If

                    If Not IsDBNull(.Fields("DT_PROTOCOLO_NFE_CANCELAMENTO").Value) Then
                        ' Builds dhRecbto as the date in yyyy-MM-dd form (first 10 characters, any
                        ' slash turned into a hyphen), then "T", then characters 12 to 19 of the
                        ' field's string form. This assumes the field's string form is a
                        ' 10-character date, a space, then an 8-character time, so for "...
                        ' 14:05:33" the result ends in "T14:05:33".
                        X_Data_Recebimento = Mid(Replace(Format(CDate(.Fields("DT_PROTOCOLO_NFE_CANCELAMENTO").Value), "yyyy-MM-dd"), "/", "-"), 1, 10) & "T" & Mid(.Fields("DT_PROTOCOLO_NFE_CANCELAMENTO").Value, 12, 8)
                    Else
                        X_Data_Recebimento = Mid(Replace(Format(CDate(.Fields("DT_PROTOCOLO_NFE").Value), "yyyy-MM-dd"), "/", "-"), 1, 10) & "T" & Mid(.Fields("DT_PROTOCOLO_NFE").Value, 12, 8)
                    End If

                    ' The version written into verAplic prefers the cancellation version and falls
                    ' back to the NF-e version.
                    If Not IsDBNull(.Fields("DS_VERSAO_NFE_CANCELAMENTO").Value) Then
                        X_Versao = .Fields("DS_VERSAO_NFE_CANCELAMENTO").Value
                    Else
                        X_Versao = .Fields("DS_VERSAO_NFE").Value
                    End If

                End If

                ' The recordset is closed and released before any file work starts.
                .Close()
                Rs = Nothing

            End With

            ' The third argument differs by source: 1 for billing notes, 0 for other notes and 3
            ' for NFC-e. The record code and key come from the form fields, or from the CD_ID and
            ' NR_CHAVE_NFE cells of the current grid row.
            Select Case frm_Chamou
                Case "frm_Notas_Faturamento",
                     "frm_Notas_Faturamento_Danfe",
                     "frm_Notas_Faturamento_Cancelamento"
                    FL_Nfe.Abrir_XML_Cancelamento(frm_Notas_Faturamento.lbl_Cod.Text, frm_Notas_Faturamento.ed_NFE.Text, 1, False)
                Case "frm_Outras_Notas",
                     "frm_Outras_Notas_Danfe",
                     "frm_Outras_Notas_Cancelamento"
                    FL_Nfe.Abrir_XML_Cancelamento(frm_Outras_Notas.lbl_Cod.Text, frm_Outras_Notas.ed_NFE.Text, 0, False)
                Case "frm_NFCe_Gerenciamento_Arquivo_XML"
                    FL_Nfe.Abrir_XML_Cancelamento(frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.
                                                  Rows(frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.CurrentRow.Index).Cells("CD_ID").Value,
                                                  frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.
                                                  Rows(frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.CurrentRow.Index).Cells("NR_CHAVE_NFE").Value,
                                                  3,
                                                  False)
            End Select

            Dim X_Arquivo_NFe_Cancel As String = ""
            Dim X_Chave As String = ""

            ' X_Chave is the file-name stem used for both the request file read below and the
            ' distribution file written later.
            Select Case frm_Chamou
                Case "frm_Notas_Faturamento",
                     "frm_Notas_Faturamento_Danfe",
                     "frm_Notas_Faturamento_Cancelamento"
                    X_Chave = frm_Notas_Faturamento.ed_NFE.Text
                Case "frm_Outras_Notas",
                     "frm_Outras_Notas_Danfe",
                     "frm_Outras_Notas_Cancelamento"
                    X_Chave = frm_Outras_Notas.ed_NFE.Text
                Case "frm_NFCe_Gerenciamento_Arquivo_XML"
                    X_Chave = frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.
                              Rows(frm_NFCe_Gerenciamento_Arquivo_XML.dgv_Pesquisa.CurrentRow.Index).Cells("NR_CHAVE_NFE").Value
            End Select

            ' The Arquivos folder is checked first and NFe\Canceladas second. If neither file
            ' exists, X_Arquivo_NFe_Cancel stays empty and no distribution file is written.
            If File.Exists(My.Application.Info.DirectoryPath & "\Arquivos\" & X_Chave & "-ped-can.xml") Then

                Dim Reader As StreamReader = File.OpenText(My.Application.Info.DirectoryPath & "\Arquivos\" & X_Chave & "-ped-can.xml")

                X_Arquivo_NFe_Cancel = Reader.ReadToEnd
                Reader.Close()

                'Ler o arquivo injetando - início
                Select Case frm_Chamou
                    Case "frm_Notas_Faturamento",
                         "frm_Notas_Faturamento_Danfe",
                         "frm_Notas_Faturamento_Cancelamento",
                         "frm_Outras_Notas",
                         "frm_Outras_Notas_Danfe",
                         "frm_Outras_Notas_Cancelamento"
                        ' Keeps only the text after the first "?>" to drop the XML declaration, so
                        ' the request can be nested inside procCancNFe. A file with no "?>" makes
                        ' index 1 out of range, and the Catch below reports it. NFC-e callers keep
                        ' the full text, declaration included.
                        X_Arquivo_NFe_Cancel = Split(X_Arquivo_NFe_Cancel, "?>")(1)
                    Case Else

                End Select
                'Ler o arquivo injetando - fim

            ElseIf File.Exists(My.Application.Info.DirectoryPath & "\NFe\Canceladas\" & X_Chave & "-ped-can.xml") Then

                Dim Reader As StreamReader = File.OpenText(My.Application.Info.DirectoryPath & "\NFe\Canceladas\" & X_Chave & "-ped-can.xml")

                X_Arquivo_NFe_Cancel = Reader.ReadToEnd
                Reader.Close()

                'Ler o arquivo injetando - início
                Select Case frm_Chamou
                    Case "frm_Notas_Faturamento",
                         "frm_Notas_Faturamento_Danfe",
                         "frm_Notas_Faturamento_Cancelamento",
                         "frm_Outras_Notas",
                         "frm_Outras_Notas_Danfe",
                         "frm_Outras_Notas_Cancelamento"
                        ' Same declaration stripping as for the Arquivos copy.
                        X_Arquivo_NFe_Cancel = Split(X_Arquivo_NFe_Cancel, "?>")(1)
                    Case Else

                End Select
                'Ler o arquivo injetando - fim

            End If

            ' A file holding only whitespace counts as empty and produces no output.
            If Trim(X_Arquivo_NFe_Cancel) <> "" Then

                ' Creates the output folder on first use so File.CreateText does not fail on a
                ' missing directory.
                If Not Directory.Exists(My.Application.Info.DirectoryPath & "\NFe\Distribuicao") Then
                    Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\NFe\Distribuicao")
                End If

                frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição."

                Dim Writer As StreamWriter = Nothing

                ' Every branch targets the same path. File.CreateText overwrites any earlier
                ' distribution file for this key.
                Select Case frm_Chamou
                    Case "frm_NFe_Gerenciamento_Faturamento",
                         "frm_NFe_Gerenciamento_Outras",
                         "frm_NFe_Armazena_XML_Faturamento",
                         "frm_NFe_Armazena_XML_Outras"
                        Writer = File.CreateText(My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & X_Chave & "-ped-can.xml")
                    Case "frm_NFCe_Gerenciamento_Arquivo_XML"
                        Writer = File.CreateText(My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & X_Chave & "-ped-can.xml")
                    Case Else
                        Writer = File.CreateText(My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & X_Chave & "-ped-can.xml")
                End Select

                ' Two output shapes: NFC-e gets the request copied as is, while the NF-e callers
                ' get the request wrapped together with a built retCancNFe answer.
                Select Case frm_Chamou
                    Case "frm_NFCe_Gerenciamento_Arquivo_XML"

                        ' The NFC-e text kept its original declaration, so one is added only when
                        ' the content lacks it.
                        If Not X_Arquivo_NFe_Cancel.Contains("<?xml version=") Then
                            Writer.Write("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " ?>")
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - Dados."

                        Writer.Write(X_Arquivo_NFe_Cancel)

                        ' Closing the writer flushes the buffered text to disk; without it the
                        ' file could be left empty or cut short.
                        Writer.Close()

                    Case "frm_NFe_Gerenciamento_Faturamento",
                         "frm_NFe_Gerenciamento_Outras",
                         "frm_NFe_Armazena_XML_Faturamento",
                         "frm_NFe_Armazena_XML_Outras",
                         "frm_Notas_Faturamento",
                         "frm_Notas_Faturamento_Danfe",
                         "frm_Notas_Faturamento_Cancelamento",
                         "frm_Outras_Notas",
                         "frm_Outras_Notas_Danfe",
                         "frm_Outras_Notas_Cancelamento"

                        ' The declared UTF-8 encoding matches the writer, since File.CreateText
                        ' writes UTF-8.
                        Writer.Write("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & " ?>") 'No DataGrid Gerenciamento, retirar o "Chr(34)".

                        frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - NF-e."

                        ' Quotes are stripped before the search so versao="1.10" matches the plain
                        ' text versao=1.10. Any other version, or none at all, yields "2.00".
                        If Replace(X_Arquivo_NFe_Cancel, Chr(34), "").IndexOf("versao=1.10") >= 0 Then
                            Writer.Write("<procCancNFe versao=" & Chr(34) & "1.10" & Chr(34) & " xmlns=" & Chr(34) & "http://www.portalfiscal.inf.br/nfe" & Chr(34) & ">")
                        Else
                            Writer.Write("<procCancNFe versao=" & Chr(34) & "2.00" & Chr(34) & " xmlns=" & Chr(34) & "http://www.portalfiscal.inf.br/nfe" & Chr(34) & ">")
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - Dados."

                        Writer.Write(X_Arquivo_NFe_Cancel)

                        frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - Versão."

                        ' Repeats the same version test so retCancNFe carries the same versao as
                        ' the enclosing procCancNFe.
                        If Replace(X_Arquivo_NFe_Cancel, Chr(34), "").IndexOf("versao=1.10") >= 0 Then
                            Writer.Write("<retCancNFe versao=" & Chr(34) & "1.10" & Chr(34) & ">")
                        Else
                            Writer.Write("<retCancNFe versao=" & Chr(34) & "2.00" & Chr(34) & ">")
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - Protocolo."

                        ' The Id attribute is "Id" followed by the protocol number, so protocol
                        ' 135 gives Id="Id135". The same number is written again in nProt.
                        Writer.Write("<infCanc Id=" & Chr(34) & "Id" & X_Protocolo & Chr(34) & ">")
                        ' The tpAmb, verAplic, cStat, xMotivo, cUF and chNFe values come straight
                        ' from the row read above, or stay empty when no row was found.
                        Writer.Write("<tpAmb>" & X_Ambiente & "</tpAmb>")
                        Writer.Write("<verAplic>" & X_Versao & "</verAplic>")
                        Writer.Write("<cStat>" & I & "</cStat>")
                        Writer.Write("<xMotivo>" & X_Motivo & "</xMotivo>")
                        Writer.Write("<cUF>" & X_UF & "</cUF>")
                        Writer.Write("<chNFe>" & X_Nfe & "</chNFe>")
                        ' Uses the date and time string assembled from the protocol date field
                        ' above.
                        Writer.Write("<dhRecbto>" & X_Data_Recebimento & "</dhRecbto>")
                        Writer.Write("<nProt>" & X_Protocolo & "</nProt>")
                        ' The closing tags follow the nesting infCanc inside retCancNFe inside
                        ' procCancNFe, after the request content.
                        Writer.Write("</infCanc>")
                        Writer.Write("</retCancNFe>")
                        Writer.Write("</procCancNFe>")

                        Writer.Close()

                    Case Else

                End Select

            End If

            ' Reached only when no exception occurred. A failure leaves the status bar on the step
            ' that was running.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Reports the exception message together with this method's name through the shared
            ' error handler; nothing is rethrown to the caller.
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name,
                             "",
                             Nothing)
        End Try

    End Sub

End Module

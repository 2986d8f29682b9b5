' Lets the operator choose a range, either by date or by reduction counter, and then print a
' fiscal memory reading on the configured fiscal printer, save that reading to a text file under
' PafEcf, or build Cotepe-style files through Arquivo_MFD. The same two text boxes hold dates or
' counters depending on X_Data and X_Reducao, and their focus, key and validation handlers prepare
' that input. btn_Confirmar_Click validates the range, picks a path from X_Completa, the three
' Cotepe boxes and X_GerarArquivo, and inside each path calls the vendor library that matches
' Codigo_Modelo_Impressora. File paths clear stale return files, copy the model's output in, sign
' the result and open it.
Imports System.ComponentModel
Imports Pririro.Fiscal.ECF

''' <summary>
''' Besides its one field, the form reads and writes program-wide values such as
''' Codigo_Modelo_Impressora, iRetorno, iRetorno_FiscNet, frm_Chamou, Cd_Impressora and the two key
''' strings passed to generateEAD, so other code sees the changes it makes to them.
''' </summary>
Public Class frm_MemoriaFical_Total


#Region " TRATAMENTO DE CHAVES E FOCOS "

    ''' <summary>
    ''' Hands every key pressed on the form to Enter_Tab together with the form itself. Any
    ''' exception is reported through Trata_Erros instead of escaping the event handler.
    ''' </summary>
    Private Sub frm_MemoriaFical_Total_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        Try

            Enter_Tab(Me, e)

        Catch ex As Exception
            ' The reflected method name is appended to the message, so the error report shows
            ' which handler failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Pririro.Fiscal printer object. Only the Case 1 branches of btn_Confirmar_Click use it;
    ''' every other model goes through module-level library functions.
    ''' </summary>
    Dim ImpressoraECF As ImpressoraFiscal

#Region " CONTROLES DO FORMULÁRIO "

    ''' <summary>
    ''' The printer object is built before the boxes are filled, so it exists by the time the
    ''' Pririro branches of btn_Confirmar_Click run. If Construir throws, the boxes are not filled
    ''' either, because both steps share one Try.
    ''' </summary>
    Private Sub frm_MemoriaFical_Total_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ImpressoraECF = ImpressoraFiscal.Construir()

            ' Both boxes receive the same server value, so the range the form opens with starts
            ' and ends on that one value.
            txt_DtInicial.Text = CStr(Busca_DataHora_Servidor(1))
            txt_DtFinal.Text = CStr(Busca_DataHora_Servidor(1))

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Dispose releases the form directly; nothing in this handler asks for confirmation or saves
    ''' state.
    ''' </summary>
    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Dispose()
    End Sub

    ''' <summary>
    ''' The hint text names the field. SemFocus on LostFocus is the matching call for the same box.
    ''' </summary>
    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        Call ComFocus(txt_DtInicial, "Data Inicial.", 1)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        Call SemFocus(txt_DtInicial, 1)
    End Sub

    ''' <summary>
    ''' Enter is turned into a Tab keystroke so focus moves to the next control, which in turn
    ''' raises Validating on this box.
    ''' </summary>
    Private Sub txt_DtInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then
            SendKeys.Send("{TAB}")
        End If
        ' Convert.ToInt32 yields the character code, for example 53 for the digit 5. The typed
        ' character is replaced by whatever Numeros returns for that code, and this also runs
        ' after an Enter.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Cancelling here keeps focus in the box until the text passes Format_Data.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtInicial.Validating

        Try
            ' Only date mode is checked while typing. Reduction counters are checked only when the
            ' confirm button is pressed.
            If X_Data.Checked Then

                ' A blank box is accepted here. The confirm button rejects it later through
                ' IsDate.
                If Trim(txt_DtInicial.Text) = "" Then Exit Sub
                ' Format_Data gets both the box and its text. A False result cancels the focus
                ' change and skips the rest of the handler.
                If Not CBool(Format_Data(txt_DtInicial, txt_DtInicial.Text)) Then e.Cancel = True : Exit Sub
                ' An empty message clears any error icon that an earlier failed attempt left on
                ' the box.
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")

                ' Each time the initial box validates, the final box is overwritten with the same
                ' date. The user therefore has to edit the final date after the initial one.
                txt_DtFinal.Text = txt_DtInicial.Text
                If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                    MsgBox("A DATA FINAL NÃO PODE SER INFERIOR A DATA INICIAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        Call ComFocus(txt_DtFinal, "Data Final.", 1)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        Call SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then
            SendKeys.Send("{TAB}")
        End If
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Mirrors the initial-date handler, except that the final box is not overwritten and the order
    ''' check runs even when Format_Data fails.
    ''' </summary>
    Private Sub txt_DtFinal_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtFinal.Validating

        Try

            If X_Data.Checked Then

                If Trim(txt_DtFinal.Text) = "" Then Exit Sub
                ' A failed format cancels the focus change. A good one clears the error icon.
                If Not CBool(Format_Data(txt_DtFinal, txt_DtFinal.Text)) Then
                    e.Cancel = True
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
                End If
                ' IsDate on the initial box keeps CDate from running on an empty or partial
                ' initial date. Equal dates pass, because only a strictly earlier final date is
                ' rejected.
                If IsDate(txt_DtInicial.Text) AndAlso CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                    MsgBox("A DATA FINAL NÃO PODE SER INFERIOR A DATA INICIAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Switching to date mode relabels both boxes, empties them and puts focus on the first one, so
    ''' a counter typed earlier is never read as a date.
    ''' </summary>
    Private Sub X_Data_CheckedChanged(sender As Object, e As EventArgs) Handles X_Data.CheckedChanged

        lbl_Inicio.Text = "Data Inicial"
        lbl_Final.Text = "Data Final"

        txt_DtInicial.Text = ""
        txt_DtFinal.Text = ""
        txt_DtInicial.Focus()

    End Sub

    ''' <summary>
    ''' Same reset as date mode, but the labels now ask for reduction counters. btn_Confirmar_Click
    ''' tells the two meanings apart only by X_Data.Checked and X_Reducao.Checked.
    ''' </summary>
    Private Sub X_Reducao_CheckedChanged(sender As Object, e As EventArgs) Handles X_Reducao.CheckedChanged

        lbl_Inicio.Text = "Redução Inicial"
        lbl_Final.Text = "Redução Final"

        txt_DtInicial.Text = ""
        txt_DtFinal.Text = ""
        txt_DtInicial.Focus()

    End Sub

    Private Sub X_GerarArquivo_Click(sender As Object, e As EventArgs)
        X_GerarArquivo_Cotepe.Checked = False
        X_GerarArquivo_CotepeMFD.Checked = False
        X_GerarArquivo_CotepeTDM.Checked = False
    End Sub

    ''' <summary>
    ''' Ticking this box clears the other two Cotepe boxes, and unticking it ticks both of them.
    ''' Ticking Cotepe leaves MFD and TDM off, while unticking Cotepe turns MFD and TDM on.
    ''' </summary>
    Private Sub X_GerarArquivo_Cotepe_Click(sender As Object, e As EventArgs) Handles X_GerarArquivo_Cotepe.Click
        If X_GerarArquivo_Cotepe.Checked = True Then
            X_GerarArquivo_CotepeMFD.Checked = False
            X_GerarArquivo_CotepeTDM.Checked = False
        Else
            X_GerarArquivo_CotepeMFD.Checked = True
            X_GerarArquivo_CotepeTDM.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the MFD box: ticked alone, or unticked with the other two ticked.
    ''' </summary>
    Private Sub X_GerarArquivo_CotepeMFD_Click(sender As Object, e As EventArgs) Handles X_GerarArquivo_CotepeMFD.Click
        If X_GerarArquivo_CotepeMFD.Checked = True Then
            X_GerarArquivo_Cotepe.Checked = False
            X_GerarArquivo_CotepeTDM.Checked = False
        Else
            X_GerarArquivo_Cotepe.Checked = True
            X_GerarArquivo_CotepeTDM.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the TDM box.
    ''' </summary>
    Private Sub X_GerarArquivo_CotepeTDM_Click(sender As Object, e As EventArgs) Handles X_GerarArquivo_CotepeTDM.Click
        If X_GerarArquivo_CotepeTDM.Checked = True Then
            X_GerarArquivo_Cotepe.Checked = False
            X_GerarArquivo_CotepeMFD.Checked = False
        Else
            X_GerarArquivo_Cotepe.Checked = True
            X_GerarArquivo_CotepeMFD.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Runs whenever X_Simplificada's Checked value changes, in either direction. It disables the
    ''' file-type group and clears all three Cotepe boxes, so a simplified request never reaches the
    ''' Cotepe path.
    ''' </summary>
    Private Sub X_Simplificada_CheckedChanged(sender As Object, e As EventArgs) Handles X_Simplificada.CheckedChanged
        gb_Tipo_Arquivo.Enabled = False
        X_GerarArquivo_Cotepe.Checked = False
        X_GerarArquivo_CotepeMFD.Checked = False
        X_GerarArquivo_CotepeTDM.Checked = False
    End Sub

    ''' <summary>
    ''' Turns the file-type group back on. The Cotepe boxes stay cleared until the user ticks one.
    ''' </summary>
    Private Sub X_Completa_CheckedChanged(sender As Object, e As EventArgs) Handles X_Completa.CheckedChanged
        gb_Tipo_Arquivo.Enabled = True
    End Sub

    ''' <summary>
    ''' Validates the range, then follows one of three paths. When X_Completa is off, it reads a
    ''' simplified reading into a file or prints it. When X_Completa is on and any Cotepe box is
    ''' ticked, it calls Arquivo_MFD. Otherwise it reads a complete reading into a file or prints
    ''' it. Inside the file and print paths, a Select on Codigo_Modelo_Impressora picks the vendor
    ''' calls. Each Exit Sub on a validation failure returns before any file or printer work starts.
    ''' </summary>
    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click

        ' Declared outside the Try so the outer Catch can still close it. On print paths it is
        ' never assigned.
        Dim VlTxtLMF As System.IO.StreamWriter
        ' These strings are reused across branches for dates, counters and mode letters, and
        ' numbers and dates are converted into them implicitly.
        Dim VtDados1 As String
        Dim VtDados2 As String
        Dim VtDados3 As String
        Dim VtDados_3 As String
        Dim VtDados_5 As String
        Dim VtDados_6 As String

        Try

            ' Date checks run in date mode and also whenever any Cotepe box is ticked outside
            ' reduction mode.
            If X_Data.Checked = True Or (X_Reducao.Checked = False And (X_GerarArquivo_Cotepe.Checked = True Or X_GerarArquivo_CotepeMFD.Checked = True Or X_GerarArquivo_CotepeTDM.Checked = True)) Then
                ' IsDate rejects empty or malformed text before any CDate below could throw.
                If IsDate(txt_DtInicial.Text) = False Then
                    MsgBox("A DATA INICIAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                If IsDate(txt_DtFinal.Text) = False Then
                    MsgBox("A DATA FINAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                ' An equal start and end date passes, because only a final date strictly before
                ' the initial one stops the request.
                If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                    MsgBox("A DATA INICIAL DEVE SER MAIOR QUE A DATA FINAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

            End If

            If X_Reducao.Checked = True Then
                ' In reduction mode both boxes must hold numbers. IsNumeric accepts text such as
                ' "5" or "5.0".
                If IsNumeric(txt_DtInicial.Text) = False Then
                    MsgBox("A REDUÇÃO INICIAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                If IsNumeric(txt_DtFinal.Text) = False Then
                    MsgBox("A REDUÇÃO FINAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                ' The boxes are compared as numbers, not text. An initial of 9 and a final of 10
                ' therefore passes, even though "10" sorts before "9" as a string.
                If CDbl(txt_DtFinal.Text) < CDbl(txt_DtInicial.Text) Then
                    MsgBox("A REDUÇÃO INICIAL DEVE SER MAIOR QUE A REDUÇÃO FINAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                ' Counters up to and including 9999 are accepted. 10000 and above are refused for
                ' each box separately.
                If CDbl(txt_DtInicial.Text) > 9999 Then
                    MsgBox("A REDUÇÃO INICIAL DEVE SER MENOR QUE 9999.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                If CDbl(txt_DtFinal.Text) > 9999 Then
                    MsgBox("A REDUÇÃO FINAL DEVE SER MENOR QUE 9999.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            ' PafEcf under the application folder receives every file written by the file branches
            ' below.
            If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\PafEcf") Then
                System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\PafEcf")
            End If

            ' Simplified path. X_Completa off means the Cotepe boxes were cleared by
            ' X_Simplificada's handler or never ticked.
            If X_Completa.Checked = False Then
                ' Ticked means save the reading to a file. Unticked means print it on the ECF.
                If X_GerarArquivo.Checked Then

                    ' The libraries leave their output in these return files. Each model later
                    ' copies the file only if it exists, so removing old copies first keeps a
                    ' previous reading from being copied in. On Windows, file names ignore case,
                    ' so C:\RETORNO.TXT and C:\Retorno.TXT are the same file.
                    If System.IO.File.Exists("C:\RETORNO.TXT") Then
                        System.IO.File.Delete("C:\RETORNO.TXT")
                    End If

                    If System.IO.File.Exists("C:\Retorno.TXT") Then
                        System.IO.File.Delete("C:\Retorno.TXT")
                    End If

                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Retorno.TXT") Then
                        System.IO.File.Delete(My.Application.Info.DirectoryPath & "\Retorno.TXT")
                    End If

                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT") Then
                        System.IO.File.Delete(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT")
                    End If

                    ' The name joins both range values with "/" turned into "-", because a "/"
                    ' would act as a path separator. A reduction range of 5 to 10 gives
                    ' MFD5_10.txt.
                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\MFD" & Replace(txt_DtInicial.Text, "/", "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt") Then
                        System.IO.File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\MFD" & Replace(txt_DtInicial.Text, "/", "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt")
                    End If

                    ' ASCII encoding turns any character outside that range into "?" in the saved
                    ' text. The writer overwrites any existing content.
                    VlTxtLMF = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\PafEcf\MFD" & Replace(txt_DtInicial.Text, "/", "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt", False, System.Text.Encoding.ASCII)

                    ' Each case leaves the reading in VlTxtLMF, either written directly or copied
                    ' from the return file that the vendor call produces.
                    Select Case Codigo_Modelo_Impressora

                        Case ModeloImpressora.Pririro

                            ' True here asks for the simplified reading, the counterpart of the
                            ' False used in the complete path.
                            If X_Data.Checked Then
                                ' The returned text uses LF line ends. Replacing LF with CRLF
                                ' turns "A" LF "B" into "A" CR LF "B".
                                VlTxtLMF.Write(Replace(ImpressoraECF.RelatoriosFiscais.ReceberLeituraMemoriaFiscal(CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text), True), vbLf, vbCrLf))

                            Else

                                ' CDbl then CInt turns text like "12" or "12.0" into the integer
                                ' 12, which selects the overload that reads by reduction counter.
                                VlTxtLMF.Write(Replace(ImpressoraECF.RelatoriosFiscais.ReceberLeituraMemoriaFiscal(CInt(CDbl(txt_DtInicial.Text)), CInt(CDbl(txt_DtFinal.Text)), True), vbLf, vbCrLf))

                            End If

                        Case ModeloImpressora.Daruma

                            '************************************************************************************************************DARUMA************************************************************************************************************************************************
                            Dim VtDados As String = "0"
                            ' VtChave and VtDados first carry a registry key and value. Here "0"
                            ' goes with the simplified path, and the complete path writes "1" to
                            ' the same key.
                            Dim VtChave As String = "ECF\LMFCompleta"

                            ' The setting must be written before the read, because the read call
                            ' below takes only the range.
                            iRetorno = regAlterarValor_Daruma(VtChave, VtDados)

                            If X_Data.Checked Then
                                ' The Date converts to text in the machine's short date format.
                                ' Under dd/MM/yyyy, removing "/" leaves ddMMyyyy.
                                VtDados = Replace(CDate(txt_DtInicial.Text), "/", "")
                                VtChave = Replace(CDate(txt_DtFinal.Text), "/", "")

                                ' The serial variant returns the reading to this program through
                                ' RETORNO.TXT. The print branch uses iMFLer_ECF_Daruma instead.
                                iRetorno = iMFLerSerial_ECF_Daruma(VtDados, VtChave)
                                ' The return value 1 means success for the Daruma, Elgin, Sweda
                                ' and Pririro calls. The Epson calls below use 0 instead.
                                If iRetorno <> 1 Then
                                    DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                End If
                            Else
                                ' Assigning a Double to a String drops formatting, so a counter
                                ' typed as "0012" is sent as "12".
                                VtDados = CDbl(txt_DtInicial.Text)
                                VtChave = CDbl(txt_DtFinal.Text)

                                iRetorno = iMFLerSerial_ECF_Daruma(VtDados, VtChave)
                                If iRetorno <> 1 Then
                                    DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                End If
                            End If

                            ' Daruma's output is read from the application folder. The earlier
                            ' delete of Retorno.TXT removes this same file, since Windows ignores
                            ' case in names.
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\RETORNO.TXT") Then
                                Dim VlArquivoTXT As System.IO.StreamReader
                                VlArquivoTXT = New IO.StreamReader(My.Application.Info.DirectoryPath & "\RETORNO.TXT", System.Text.Encoding.ASCII)
                                Dim RetornoArquivo As String = ""
                                RetornoArquivo = VlArquivoTXT.ReadToEnd
                                VlTxtLMF.Write(Replace(RetornoArquivo, vbLf, vbCrLf))
                                VlArquivoTXT.Close()
                            End If
                            '************************************************************************************************************DARUMA************************************************************************************************************************************************

                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                            ' Clears parameters left by any earlier FiscNet command before this
                            ' one's are added.
                            Call FiscNet_Limpa_Parametros()
                            If X_Data.Checked Then
                                ' iRetorno_FiscNet is passed as the handle of each call. The
                                ' trailing numbers are passed to the library exactly as given, one
                                ' per parameter.
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataInicial", txt_DtInicial.Text, 2)
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataFinal", txt_DtFinal.Text, 2)
                            Else
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoInicial", txt_DtInicial.Text, 5)
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoFinal", txt_DtFinal.Text, 5)
                            End If
                            ' "S" is used in the file branches and "I" in the print branches.
                            ' LeituraSimplificada is "1" on this path and "0" on the complete
                            ' path.
                            DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "Destino", "S", 7)
                            DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "LeituraSimplificada", "1", 9)
                            ' The command only queues the reading. The text is fetched separately
                            ' further down.
                            DLLG2_ExecutaComando(CInt(iRetorno_FiscNet), "EmiteLeituraMF")

                            ' On failure the writer is closed first, so the empty MFD file is
                            ' released before leaving. No success message is shown.
                            If Not FiscNet_Verifica_iRetorno_Impressora("Leitura MFD - DLLG2_ExecutaComando: EmiteLeituraMF", True) Then VlTxtLMF.Close() : Exit Sub

                            ' Waits half a second between running the command and asking for its
                            ' printed text.
                            System.Threading.Thread.Sleep(500)

                            Dim VlDadosRemessa As String = ""

                            ' Whatever text VlDadosRemessa holds after this call is what gets
                            ' written. A False result closes the writer and stops.
                            If Not FiscNet_Obtem_Retornos(VlDadosRemessa, "Espelho MFD", "LeImpressao", "TextoImpressao", "", 7, True) Then VlTxtLMF.Close() : Exit Sub

                            Dim LinhasEspelho As String = ""
                            ' Column counter for the rewrap below. It starts at 1 and resets at
                            ' the start of every source line.
                            Dim _imprime As Long = 1
                            Dim VlLinha As String = ""


                            Try

                                ' The raw text is saved and the file closed, so that ReadAllLines
                                ' can reopen it and split it into lines.
                                VlTxtLMF.Write(VlDadosRemessa)
                                VlTxtLMF.Close()

                                Dim lineCount As Integer
                                Dim Arq_Original() As String
                                Dim _imp As String

                                ' ReadAllLines returns the lines without their line ends. An empty
                                ' file gives an empty array, and the rewrite then stores nothing.
                                Arq_Original = System.IO.File.ReadAllLines(My.Application.Info.DirectoryPath & "\PafEcf\MFD" & Replace(txt_DtInicial.Text, "/", "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt")

                                For lineCount = 0 To Arq_Original.Length - 1

                                    _imp = Replace(CType(Arq_Original(lineCount).ToString, String), vbLf, vbCrLf)
                                    _imprime = 1
                                    ' A break is inserted after every 48 characters, because the
                                    ' counter hits 49 then. A 100-character line becomes 48, CRLF,
                                    ' 48, CRLF, 4, CRLF. A line of exactly 48 characters is
                                    ' followed by a blank line.
                                    For x As Integer = 1 To Len(_imp)
                                        LinhasEspelho &= Mid(_imp, x, 1)
                                        _imprime += 1
                                        If _imprime = 49 Then
                                            LinhasEspelho &= vbCrLf
                                            _imprime = 1
                                        End If
                                    Next

                                    LinhasEspelho &= vbCrLf
                                Next

                                ' Reopening with append False replaces the raw text with the
                                ' wrapped version under the same name. The Close after the Select
                                ' then acts on this already closed writer, which StreamWriter
                                ' allows.
                                VlTxtLMF = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\PafEcf\MFD" & Replace(txt_DtInicial.Text, "/", "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt", False, System.Text.Encoding.ASCII)
                                VlTxtLMF.Write(LinhasEspelho)
                                VlTxtLMF.Close()

                            Catch AS_ex As Exception

                                ' Any failure during the rewrap is swallowed after closing the
                                ' writer. Whatever was already saved stays in place and the flow
                                ' continues to the success check.
                                VlTxtLMF.Close()

                            End Try

                        Case ModeloImpressora.Epson

                            ' VlRetornoEpson is a 1024-space buffer handed to the library,
                            ' matching the 1024 passed as the last argument. VlSaidaEpson is never
                            ' set, so CStr sends "0".
                            Dim VlRetornoEpson As String = Space(1024) & vbCrLf
                            Dim VlSaidaEpson As Integer

                            If X_Data.Checked Then
                                VtDados1 = Replace(CDate(txt_DtInicial.Text), "/", "")
                                VtDados2 = Replace(CDate(txt_DtFinal.Text), "/", "")

                                ' The library is told to write to C:\RETORNO.TXT, which is the
                                ' file read back below. The third argument is 19 for dates and 18
                                ' for counters on this simplified file path.
                                iRetorno = EPSON_RelatorioFiscal_Leitura_MF(VtDados1, VtDados2, 19, VlRetornoEpson, "C:\RETORNO.TXT", CStr(VlSaidaEpson), 1024)

                            Else

                                ' Counters go in as plain numeric text, just as for Daruma.
                                VtDados1 = CDbl(txt_DtInicial.Text)
                                VtDados2 = CDbl(txt_DtFinal.Text)

                                iRetorno = EPSON_RelatorioFiscal_Leitura_MF(VtDados1, VtDados2, 18, VlRetornoEpson, "C:\RETORNO.TXT", CStr(VlSaidaEpson), 1024)

                            End If

                            ' Unlike the other libraries here, the Epson call reports success as
                            ' 0, so any other value is handed to the error helper.
                            If iRetorno <> 0 Then
                                Epson_Verifica_iRetorno_Impressora("EPSON_RelatorioFiscal_Leitura_MF")
                            End If

                            ' The copy step runs even after a failed call, but the earlier delete
                            ' means only output from this run can be copied.
                            If System.IO.File.Exists("C:\RETORNO.TXT") Then
                                Dim VlArquivoTXT As System.IO.StreamReader
                                VlArquivoTXT = New IO.StreamReader("C:\RETORNO.TXT", System.Text.Encoding.ASCII)
                                Dim RetornoArquivo As String = ""
                                RetornoArquivo = VlArquivoTXT.ReadToEnd
                                VlTxtLMF.Write(Replace(RetornoArquivo, vbLf, vbCrLf))
                                VlArquivoTXT.Close()
                            End If


                        Case ModeloImpressora.ElginX5

                            If X_Data.Checked Then
                                ' The Date is stored as text in the short date format with its
                                ' slashes kept. The mode letter "s" completes the three arguments.
                                VtDados1 = CDate(txt_DtInicial.Text)
                                VtDados2 = CDate(txt_DtFinal.Text)
                                VtDados3 = "s"

                                iRetorno = Elgin_LeituraMemoriaFiscalSerialData(VtDados1, VtDados2, VtDados3)
                                If iRetorno <> 1 Then
                                    Elgin_Verifica_iRetorno_Impressora("MFD Simplificada - Elgin_LeituraMemoriaFiscalSerialData")
                                End If
                            Else
                                ' The variable names are shuffled, but the call order is initial
                                ' counter, final counter and then mode letter, the same as in the
                                ' date call.
                                VtDados3 = CDbl(txt_DtInicial.Text)
                                VtDados1 = CDbl(txt_DtFinal.Text)
                                VtDados2 = "s"

                                iRetorno = Elgin_LeituraMemoriaFiscalSerialReducao(VtDados3, VtDados1, VtDados2)
                                If iRetorno <> 1 Then
                                    Elgin_Verifica_iRetorno_Impressora("MFD Simplificada - Elgin_LeituraMemoriaFiscalSerialReducao")
                                End If
                            End If

                            ' The Elgin library leaves its output in IMPRESSAO.TXT in the
                            ' application folder, not in a return file.
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT") Then
                                Dim VlArquivoTXT As System.IO.StreamReader
                                VlArquivoTXT = New IO.StreamReader(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT", System.Text.Encoding.ASCII)
                                Dim RetornoArquivo As String = ""
                                RetornoArquivo = VlArquivoTXT.ReadToEnd
                                VlTxtLMF.Write(Replace(RetornoArquivo, vbLf, vbCrLf))
                                VlArquivoTXT.Close()
                            End If

                        Case ModeloImpressora.Sweda

                            ' Same pattern as Elgin: date text, date text and "s", with success
                            ' reported as 1.
                            If X_Data.Checked Then
                                VtDados1 = CDate(txt_DtInicial.Text)
                                VtDados2 = CDate(txt_DtFinal.Text)
                                VtDados3 = "s"
                                iRetorno = ECF_LeituraMemoriaFiscalSerialDataMFD(VtDados1, VtDados2, VtDados3)

                                If iRetorno <> 1 Then
                                    Sweda_Verifica_iRetorno_Impressora("MFD Simplificada - ECF_LeituraMemoriaFiscalData")
                                End If
                            Else
                                ' As with Elgin, VtDados3 carries the initial counter and VtDados1
                                ' the final one, and they are passed in that order.
                                VtDados3 = CDbl(txt_DtInicial.Text)
                                VtDados1 = CDbl(txt_DtFinal.Text)
                                VtDados2 = "s"
                                iRetorno = ECF_LeituraMemoriaFiscalSerialReducaoMFD(VtDados3, VtDados1, VtDados2)

                                If iRetorno <> 1 Then
                                    Sweda_Verifica_iRetorno_Impressora("MFD Simplificada - ECF_LeituraMemoriaFiscalSerialReducao")
                                End If
                            End If

                            ' Sweda's output is read from C:\RETORNO.TXT.
                            If System.IO.File.Exists("C:\RETORNO.TXT") Then
                                Dim VlArquivoTXT As System.IO.StreamReader
                                VlArquivoTXT = New IO.StreamReader("C:\RETORNO.TXT", System.Text.Encoding.ASCII)
                                Dim RetornoArquivo As String = ""
                                RetornoArquivo = VlArquivoTXT.ReadToEnd
                                VlTxtLMF.Write(Replace(RetornoArquivo, vbLf, vbCrLf))
                                VlArquivoTXT.Close()
                            End If

                        Case ModeloImpressora.PririroUsb
                            ' The serial MFD calls save the reading to a file. The print branch
                            ' uses the non-serial names with the same arguments.
                            If X_Data.Checked Then
                                VtDados1 = CDate(txt_DtInicial.Text)
                                VtDados2 = CDate(txt_DtFinal.Text)
                                VtDados3 = "s"
                                iRetorno = Pririro_FI_LeituraMemoriaFiscalSerialDataMFD(VtDados1, VtDados2, VtDados3)

                                If iRetorno <> 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("MFD Simplificada - Pririro_FI_LeituraMemoriaFiscalSerialDataMFD", False)
                                End If
                            Else
                                ' The variable roles match the Sweda branch: initial, final, then
                                ' "s".
                                VtDados3 = CDbl(txt_DtInicial.Text)
                                VtDados1 = CDbl(txt_DtFinal.Text)
                                VtDados2 = "s"
                                iRetorno = Pririro_FI_LeituraMemoriaFiscalSerialReducaoMFD(VtDados3, VtDados1, VtDados2)

                                If iRetorno <> 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("MFD Simplificada - Pririro_FI_LeituraMemoriaFiscalReducaoMFD", False)
                                End If
                            End If

                            ' The output is read from Retorno.TXT in the application folder.
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Retorno.TXT") Then
                                Dim VlArquivoTXT As System.IO.StreamReader
                                VlArquivoTXT = New IO.StreamReader(My.Application.Info.DirectoryPath & "\Retorno.TXT", System.Text.Encoding.ASCII)
                                Dim RetornoArquivo As String = ""
                                RetornoArquivo = VlArquivoTXT.ReadToEnd
                                VlTxtLMF.Write(Replace(RetornoArquivo, vbLf, vbCrLf))
                                VlArquivoTXT.Close()
                            End If


                    End Select

                    ' Closes the writer for cases that wrote directly. If Codigo_Modelo_Impressora
                    ' matched no case, this leaves an empty file.
                    VlTxtLMF.Close()

                    ' The file exists even when it is empty, so this check reports that a file was
                    ' created, not that a reading was captured.
                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\MFD" & Replace(txt_DtInicial.Text, "/", "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt") Then
                        MsgBox("ARQUIVO GERADO COM SUCESSO!" & vbCrLf & "CAMINHO: " & My.Application.Info.DirectoryPath & "\PafEcf\MFD" & Replace(txt_DtInicial.Text, "/", "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt", MsgBoxStyle.Information, My.Application.Info.Title)
                        Dim VlDsRetorno As String = Space(256)
                        Dim VlCaminho As String = My.Application.Info.DirectoryPath & "\PafEcf\MFD" & Replace(txt_DtInicial.Text, "/", "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt"
                        ' VlDsRetorno is a 256-space buffer for the library's reply. The two key
                        ' strings are program-wide values.
                        iRetorno = generateEAD(VlCaminho, Ds_Chave_Publica, Ds_Chave_Privada, VlDsRetorno, 1)
                        ' A result of 0 shows a generic error. The file is still opened
                        ' afterwards.
                        If iRetorno = 0 Then
                            MsgBox("Erro de execução!", MsgBoxStyle.Information, "Atenção")
                        End If

                        ' Passes the saved file to Process.Start so the operator sees the reading
                        ' straight away.
                        Process.Start(My.Application.Info.DirectoryPath & "\PafEcf\MFD" & Replace(txt_DtInicial.Text, "/", "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt")
                    End If

                Else

                    ' Print path. Nothing is written locally, and the reading goes to the printer
                    ' through each vendor call.
                    Select Case Codigo_Modelo_Impressora

                        Case ModeloImpressora.Pririro
                            If X_Data.Checked Then
                                ' True selects the simplified printed reading. The counter
                                ' overload follows the same CInt(CDbl(...)) conversion as the file
                                ' branch.
                                ImpressoraECF.RelatoriosFiscais.ImprimirLeituraMemoriaFiscal(CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text), True)

                            Else
                                ImpressoraECF.RelatoriosFiscais.ImprimirLeituraMemoriaFiscal(CInt(CDbl(txt_DtInicial.Text)), CInt(CDbl(txt_DtFinal.Text)), True)

                            End If
                        Case ModeloImpressora.Daruma

                            '************************************************************************************************************DARUMA************************************************************************************************************************************************
                            Dim VtDados As String
                            ' The same registry key set to "0" as on the simplified file path.
                            ' VtDados and VtChave then become the range strings.
                            Dim VtChave As String = "ECF\LMFCompleta"

                            VtDados = "0"
                            iRetorno = regAlterarValor_Daruma(VtChave, VtDados)

                            If X_Data.Checked Then
                                VtDados = Replace(CDate(txt_DtInicial.Text), "/", "")
                                VtChave = Replace(CDate(txt_DtFinal.Text), "/", "")

                                ' The non-serial call prints on the ECF instead of writing
                                ' RETORNO.TXT, so nothing is read back.
                                iRetorno = iMFLer_ECF_Daruma(VtDados, VtChave)
                                If iRetorno <> 1 Then
                                    DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                End If
                            Else
                                VtDados = CDbl(txt_DtInicial.Text)
                                VtChave = CDbl(txt_DtFinal.Text)

                                iRetorno = iMFLer_ECF_Daruma(VtDados, VtChave)
                                If iRetorno <> 1 Then
                                    DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                End If
                            End If
                            '************************************************************************************************************DARUMA************************************************************************************************************************************************

                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                            Call FiscNet_Limpa_Parametros()
                            If X_Data.Checked Then
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataInicial", txt_DtInicial.Text, 2)
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataFinal", txt_DtFinal.Text, 2)
                            Else
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoInicial", txt_DtInicial.Text, 5)
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoFinal", txt_DtFinal.Text, 5)
                            End If
                            ' "I" sends the reading to the printer instead of returning text, so
                            ' no sleep or fetch follows.
                            DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "Destino", "I", 7)
                            DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "LeituraSimplificada", "1", 9)
                            DLLG2_ExecutaComando(CInt(iRetorno_FiscNet), "EmiteLeituraMF")

                            ' On failure the method returns before Grava_Demais_Documentos, so a
                            ' failed print is not recorded.
                            If Not FiscNet_Verifica_iRetorno_Impressora("Leitura MFD - DLLG2_ExecutaComando: EmiteLeituraMF", True) Then Exit Sub


                        Case ModeloImpressora.Epson

                            If X_Data.Checked Then
                                VtDados1 = Replace(CDate(txt_DtInicial.Text), "/", "")
                                VtDados2 = Replace(CDate(txt_DtFinal.Text), "/", "")


                                VtDados_3 = ""
                                VtDados_5 = ""
                                VtDados_6 = ""
                                ' On print paths the buffer, output file and output arguments are
                                ' empty strings. The mode is 7 for dates here and 6 for counters.
                                iRetorno = EPSON_RelatorioFiscal_Leitura_MF(VtDados1, VtDados2, 7, VtDados_3, VtDados_5, VtDados_6, 1024)
                            Else
                                VtDados_6 = CDbl(txt_DtInicial.Text)
                                VtDados_5 = CDbl(txt_DtFinal.Text)

                                ' The counters sit in VtDados_6 and VtDados_5 only for this call.
                                iRetorno = EPSON_RelatorioFiscal_Leitura_MF(VtDados_6, VtDados_5, 6, "", "", "", 1024)
                            End If

                            If iRetorno <> 0 Then
                                Epson_Verifica_iRetorno_Impressora("EPSON_RelatorioFiscal_Leitura_MF")
                            End If

                        Case ModeloImpressora.ElginX5

                            If X_Data.Checked Then
                                VtDados1 = CDate(txt_DtInicial.Text)
                                VtDados2 = CDate(txt_DtFinal.Text)
                                VtDados3 = "s"
                                iRetorno = Elgin_LeituraMemoriaFiscalData(VtDados1, VtDados2, VtDados3)

                                If iRetorno <> 1 Then
                                    Elgin_Verifica_iRetorno_Impressora("Elgin_LeituraMemoriaFiscalData")
                                End If
                            Else
                                ' The roles shift again: VtDados3 is initial, VtDados2 final, and
                                ' VtDados1 holds "s", passed in that order.
                                VtDados3 = CDbl(txt_DtInicial.Text)
                                VtDados2 = CDbl(txt_DtFinal.Text)
                                VtDados1 = "s"
                                iRetorno = Elgin_LeituraMemoriaFiscalReducao(VtDados3, VtDados2, VtDados1)

                                If iRetorno <> 1 Then
                                    Elgin_Verifica_iRetorno_Impressora("Elgin_LeituraMemoriaFiscalReducao")
                                End If
                            End If

                        Case ModeloImpressora.Sweda

                            If X_Data.Checked Then
                                VtDados1 = CDate(txt_DtInicial.Text)
                                VtDados2 = CDate(txt_DtFinal.Text)
                                VtDados3 = "s"
                                ' The print calls drop "Serial" from the name and keep the same
                                ' three arguments as the file branch.
                                iRetorno = ECF_LeituraMemoriaFiscalDataMFD(VtDados1, VtDados2, VtDados3)

                                If iRetorno <> 1 Then
                                    Sweda_Verifica_iRetorno_Impressora("ECF_LeituraMemoriaFiscalDataMFD")
                                End If
                            Else
                                VtDados3 = CDbl(txt_DtInicial.Text)
                                VtDados2 = CDbl(txt_DtFinal.Text)
                                VtDados1 = "s"
                                iRetorno = ECF_LeituraMemoriaFiscalReducaoMFD(VtDados3, VtDados2, VtDados1)

                                If iRetorno <> 1 Then
                                    Sweda_Verifica_iRetorno_Impressora("ECF_LeituraMemoriaFiscalDataMFD")
                                End If
                            End If


                        Case ModeloImpressora.PririroUsb
                            If X_Data.Checked Then
                                VtDados1 = CDate(txt_DtInicial.Text)
                                VtDados2 = CDate(txt_DtFinal.Text)
                                VtDados3 = "s"
                                ' Same arguments as the PririroUsb file branch, sent to the
                                ' printing call.
                                iRetorno = Pririro_FI_LeituraMemoriaFiscalDataMFD(VtDados1, VtDados2, VtDados3)

                                If iRetorno <> 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("Pririro_FI_LeituraMemoriaFiscalSerialDataMFD", False)
                                End If
                            Else
                                VtDados3 = CDbl(txt_DtInicial.Text)
                                VtDados2 = CDbl(txt_DtFinal.Text)
                                VtDados1 = "s"
                                iRetorno = Pririro_FI_LeituraMemoriaFiscalReducaoMFD(VtDados3, VtDados2, VtDados1)

                                If iRetorno <> 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("Pririro_FI_LeituraMemoriaFiscalSerialReducaoMFD", False)
                                End If
                            End If

                    End Select

                    ' Both labels on the main form show progress while the document is recorded.
                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Demais Documentos - LMF."
                    frm_Principal.lbl_Produto.Text = "Aguarde... Atualizando Demais Documentos - LMF."
                    ' Runs after any of the print cases returns without an early exit, including
                    ' after a vendor error that only showed a message.
                    frm_Principal.Grava_Demais_Documentos("MF", "", "", False, "", "", "", "")

                End If

            ElseIf X_GerarArquivo_Cotepe.Checked = True Or X_GerarArquivo_CotepeMFD.Checked = True Or X_GerarArquivo_CotepeTDM.Checked = True Then

                ' The program-wide frm_Chamou is set before any Arquivo_MFD call, so code reading
                ' it during those calls sees this form. It is cleared again at the end of the
                ' normal path.
                frm_Chamou = "frm_MemoriaFical_Total"

                ' In date mode the typed dates go straight to Arquivo_MFD, once for each ticked
                ' box. With all three ticked, MF, MFD and TDM files are made in turn.
                If X_Data.Checked = True Then
                    If X_GerarArquivo_Cotepe.Checked = True Then
                        Arquivo_MFD("MF", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                    End If

                    If X_GerarArquivo_CotepeMFD.Checked = True Then
                        Arquivo_MFD("MFD", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                    End If

                    If X_GerarArquivo_CotepeTDM.Checked = True Then
                        Arquivo_MFD("TDM", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                    End If

                End If

                ' In reduction mode the counters are first turned into a date range from the
                ' reductions recorded in the database. Daruma is the exception and keeps the raw
                ' counters.
                If X_Reducao.Checked = True Then

                    Dim VlTabela As New ADODB.Recordset
                    Dim VlSele As String = ""

                    frm_Principal.st_Status.Text = "Aguarde... Buscando Reduções Z."
                    ' Lets the status text repaint before the query blocks the UI thread.
                    System.Windows.Forms.Application.DoEvents()

                    With VlTabela
                        .ActiveConnection = CnBanco
                        ' A client-side cursor makes RecordCount report the real row count and
                        ' allows MoveLast below.
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        ' CLng turns the validated counter text into whole numbers, so "7.6"
                        ' becomes 8. Rows are limited to this printer's Cd_Impressora and sorted
                        ' by date, so the first and last rows bound the range.
                        VlSele = "SELECT DT_MOVIMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE NR_CONTADOR_REDUCAO_Z BETWEEN  " & CLng(txt_DtInicial.Text) & " AND " & CLng(txt_DtFinal.Text) & " AND CD_IMPRESSORA  = " & Cd_Impressora & " ORDER BY DT_MOVIMENTO"
                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, VlTabela, VlSele)
                        ' The query text is cleared once Abrir_RecordSet has used it.
                        VlSele = String.Empty
                        ' Zero rows means no reduction in that counter range for this printer, and
                        ' the else branch warns instead of creating files.
                        If .RecordCount > 0 Then

                            Dim VtDtInicial As String
                            Dim VtDtFinal As String

                            Select Case Codigo_Modelo_Impressora

                                Case ModeloImpressora.Pririro, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                                    ' The first row holds the earliest date. It is formatted as
                                    ' dd/MM/yyyy so Arquivo_MFD gets the same text shape as typed
                                    ' dates.
                                    VtDtInicial = Format(CDate(VlTabela.Fields("DT_MOVIMENTO").Value), "dd/MM/yyyy")
                                    ' Moving to the last row gives the latest date, which ends the
                                    ' range.
                                    VlTabela.MoveLast()
                                    VtDtFinal = Format(CDate(VlTabela.Fields("DT_MOVIMENTO").Value), "dd/MM/yyyy")

                                    If X_GerarArquivo_Cotepe.Checked = True Then
                                        Arquivo_MFD("MF", False, True, False, False, VtDtInicial, VtDtFinal)
                                    End If

                                    If X_GerarArquivo_CotepeMFD.Checked = True Then
                                        Arquivo_MFD("MFD", False, True, False, False, VtDtInicial, VtDtFinal)
                                    End If

                                    If X_GerarArquivo_CotepeTDM.Checked = True Then
                                        Arquivo_MFD("TDM", False, True, False, False, VtDtInicial, VtDtFinal)
                                    End If

                                ' Daruma receives the counters exactly as typed, not the dates
                                ' looked up from the database.
                                Case ModeloImpressora.Daruma
                                    frm_Chamou = "frm_MemoriaFical_Total"
                                    If X_GerarArquivo_Cotepe.Checked = True Then
                                        Arquivo_MFD("MF", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                                    End If

                                    If X_GerarArquivo_CotepeMFD.Checked = True Then
                                        Arquivo_MFD("MFD", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                                    End If

                                    If X_GerarArquivo_CotepeTDM.Checked = True Then
                                        Arquivo_MFD("TDM", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                                    End If

                            End Select


                        Else
                            MsgBox("Não foi encontrado nenhum registro de Redução Z para esta ECF. Verifique!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        End If

                        ' The recordset is closed in both cases, found or not found.
                        .Close()

                    End With

                End If

            Else
                If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\PafEcf") Then
                    System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\PafEcf")
                End If

                If X_GerarArquivo.Checked Then
                    ' The name holds the ECF serial and the server time to the second, with a
                    ' space between date and time, giving EMF<serial>_yyyyMMdd HHmmss.txt. Two
                    ' runs within the same second share a name.
                    Dim NomeArquivo As String = "EMF" & Nr_Fabricacao_ECF & "_" & Format(Busca_DataHora_Servidor(4), "yyyyMMdd HHmmss") & ".txt"

                    ' A file with this exact name only exists after a run within the same second,
                    ' and it is replaced.
                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & NomeArquivo) Then
                        System.IO.File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\" & NomeArquivo)
                    End If

                    ' Same stale-file cleanup as on the simplified path. The app-folder
                    ' RETORNO.TXT is the same file as Retorno.TXT on Windows.
                    If System.IO.File.Exists("C:\RETORNO.TXT") Then
                        System.IO.File.Delete("C:\RETORNO.TXT")
                    End If

                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Retorno.TXT") Then
                        System.IO.File.Delete(My.Application.Info.DirectoryPath & "\Retorno.TXT")
                    End If

                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT") Then
                        System.IO.File.Delete(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT")
                    End If

                    ' This path opens the file as UTF-8, while the simplified path uses ASCII. The
                    ' FiscNet case below rewrites it as ASCII.
                    VlTxtLMF = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\PafEcf\" & NomeArquivo, False, System.Text.Encoding.UTF8)

                    Select Case Codigo_Modelo_Impressora

                        Case ModeloImpressora.Pririro

                            If X_Data.Checked Then

                                ' False requests the complete reading from the Pririro.Fiscal
                                ' object.
                                VlTxtLMF.Write(Replace(ImpressoraECF.RelatoriosFiscais.ReceberLeituraMemoriaFiscal(CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text), False), vbLf, vbCrLf))

                            Else

                                VlTxtLMF.Write(Replace(ImpressoraECF.RelatoriosFiscais.ReceberLeituraMemoriaFiscal(CInt(CDbl(txt_DtInicial.Text)), CInt(CDbl(txt_DtFinal.Text)), False), vbLf, vbCrLf))

                            End If

                        Case ModeloImpressora.Daruma

                            '************************************************************************************************************DARUMA************************************************************************************************************************************************
                            Dim VtChave As String
                            Dim VtDados As String

                            VtChave = "ECF\LMFCompleta"
                            ' "1" is the complete-reading value of the same registry key that the
                            ' simplified branches set to "0".
                            VtDados = "1"
                            iRetorno = regAlterarValor_Daruma(VtChave, VtDados)

                            If X_Data.Checked Then
                                VtDados = Replace(CDate(txt_DtInicial.Text), "/", "")
                                VtChave = Replace(CDate(txt_DtFinal.Text), "/", "")

                                iRetorno = iMFLerSerial_ECF_Daruma(VtDados, VtChave)
                                If iRetorno <> 1 Then
                                    DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                End If
                            Else
                                ' Counters travel as numeric text, so leading zeros are dropped.
                                VtDados = CDbl(txt_DtInicial.Text)
                                VtChave = CDbl(txt_DtFinal.Text)

                                iRetorno = iMFLerSerial_ECF_Daruma(VtDados, VtChave)
                                If iRetorno <> 1 Then
                                    DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                End If
                            End If

                            ' Read back from the application folder, as in the simplified Daruma
                            ' branch.
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\RETORNO.TXT") Then
                                Dim VlArquivoTXT As System.IO.StreamReader
                                VlArquivoTXT = New IO.StreamReader(My.Application.Info.DirectoryPath & "\RETORNO.TXT", System.Text.Encoding.ASCII)
                                Dim RetornoArquivo As String = ""
                                RetornoArquivo = VlArquivoTXT.ReadToEnd
                                VlTxtLMF.Write(Replace(RetornoArquivo, vbLf, vbCrLf))
                                VlArquivoTXT.Close()
                            End If
                            '************************************************************************************************************DARUMA************************************************************************************************************************************************

                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                            Call FiscNet_Limpa_Parametros()
                            If X_Data.Checked Then
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataInicial", txt_DtInicial.Text, 2)
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataFinal", txt_DtFinal.Text, 2)
                            Else
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoInicial", txt_DtInicial.Text, 5)
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoFinal", txt_DtFinal.Text, 5)
                            End If
                            ' "S" returns the text for the file. "0" asks for the full,
                            ' non-simplified reading.
                            DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "Destino", "S", 7)
                            DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "LeituraSimplificada", "0", 9)
                            DLLG2_ExecutaComando(CInt(iRetorno_FiscNet), "EmiteLeituraMF")

                            ' A failure closes the UTF-8 file and leaves it empty under its
                            ' timestamped name.
                            If Not FiscNet_Verifica_iRetorno_Impressora("Leitura MFD - DLLG2_ExecutaComando: EmiteLeituraMF", True) Then VlTxtLMF.Close() : Exit Sub

                            System.Threading.Thread.Sleep(500)

                            Dim VlDadosRemessa As String = ""

                            ' Same fetch as the simplified path. Its text becomes the raw file
                            ' content before wrapping.
                            If Not FiscNet_Obtem_Retornos(VlDadosRemessa, "Espelho MFD", "LeImpressao", "TextoImpressao", "", 7, True) Then VlTxtLMF.Close() : Exit Sub

                            Dim LinhasEspelho As String = ""
                            Dim _imprime As Long = 1
                            Dim VlLinha As String = ""


                            Try

                                VlTxtLMF.Write(VlDadosRemessa)
                                VlTxtLMF.Close()

                                Dim lineCount As Integer
                                Dim Arq_Original() As String
                                Dim _imp As String

                                ' Rereads the file saved a moment ago by timestamped name, then
                                ' wraps it at 48 characters as in the simplified path.
                                Arq_Original = System.IO.File.ReadAllLines(My.Application.Info.DirectoryPath & "\PafEcf\" & NomeArquivo)

                                For lineCount = 0 To Arq_Original.Length - 1

                                    _imp = Replace(CType(Arq_Original(lineCount).ToString, String), vbLf, vbCrLf)
                                    _imprime = 1
                                    For x As Integer = 1 To Len(_imp)
                                        LinhasEspelho &= Mid(_imp, x, 1)
                                        _imprime += 1
                                        If _imprime = 49 Then
                                            LinhasEspelho &= vbCrLf
                                            _imprime = 1
                                        End If
                                    Next

                                    LinhasEspelho &= vbCrLf
                                Next

                                ' Overwrites the same file in ASCII with the wrapped lines.
                                VlTxtLMF = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\PafEcf\" & NomeArquivo, False, System.Text.Encoding.ASCII)
                                VlTxtLMF.Write(LinhasEspelho)
                                VlTxtLMF.Close()

                            Catch AS_ex As Exception

                                VlTxtLMF.Close()

                            End Try

                        Case ModeloImpressora.Epson
                            ' Same 1024-space buffer and unset output value as the simplified
                            ' Epson file branch.
                            Dim VlRetornoEpson As String = Space(1024) & vbCrLf
                            Dim VlSaidaEpson As Integer

                            If X_Data.Checked = True Then
                                VtDados1 = Replace(CDate(txt_DtInicial.Text), "/", "")
                                VtDados2 = Replace(CDate(txt_DtFinal.Text), "/", "")

                                ' On this complete file path the mode is 17 for dates and 16 for
                                ' counters, and the output again lands in C:\RETORNO.TXT.
                                iRetorno = EPSON_RelatorioFiscal_Leitura_MF(VtDados1, VtDados2, 17, VlRetornoEpson, "C:\RETORNO.TXT", CStr(VlSaidaEpson), 1024)
                            Else
                                VtDados1 = CDbl(txt_DtInicial.Text)
                                VtDados2 = CDbl(txt_DtFinal.Text)

                                iRetorno = EPSON_RelatorioFiscal_Leitura_MF(VtDados1, VtDados2, 16, VlRetornoEpson, "C:\RETORNO.TXT", CStr(VlSaidaEpson), 1024)
                            End If

                            ' Epson success is 0 here as well.
                            If iRetorno <> 0 Then
                                Epson_Verifica_iRetorno_Impressora("EPSON_RelatorioFiscal_Leitura_MF")
                            End If

                            If System.IO.File.Exists("C:\RETORNO.TXT") Then
                                Dim VlArquivoTXT As System.IO.StreamReader
                                VlArquivoTXT = New IO.StreamReader("C:\RETORNO.TXT", System.Text.Encoding.ASCII)
                                Dim RetornoArquivo As String = ""
                                RetornoArquivo = VlArquivoTXT.ReadToEnd
                                VlTxtLMF.Write(Replace(RetornoArquivo, vbLf, vbCrLf))
                                VlArquivoTXT.Close()
                            End If

                        Case ModeloImpressora.ElginX5

                            If X_Data.Checked Then
                                VtDados1 = CDate(txt_DtInicial.Text)
                                VtDados2 = CDate(txt_DtFinal.Text)
                                ' "c" marks a complete reading in the Elgin, Sweda and Pririro
                                ' calls, and "s" a simplified one.
                                VtDados3 = "c"

                                iRetorno = Elgin_LeituraMemoriaFiscalSerialData(VtDados1, VtDados2, VtDados3)
                                If iRetorno <> 1 Then
                                    Elgin_Verifica_iRetorno_Impressora("MFD Completa - Elgin_LeituraMemoriaFiscalSerialData")
                                End If
                            Else
                                ' Initial counter, final counter and "c", in the same call order
                                ' as the simplified branch.
                                VtDados3 = CDbl(txt_DtInicial.Text)
                                VtDados1 = CDbl(txt_DtFinal.Text)
                                VtDados2 = "c"

                                iRetorno = Elgin_LeituraMemoriaFiscalSerialReducao(VtDados3, VtDados1, VtDados2)
                                If iRetorno <> 1 Then
                                    Elgin_Verifica_iRetorno_Impressora("MFD Completa - Elgin_LeituraMemoriaFiscalSerialReducao")
                                End If
                            End If

                            ' The complete Elgin reading is also read back from IMPRESSAO.TXT.
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT") Then
                                Dim VlArquivoTXT As System.IO.StreamReader
                                VlArquivoTXT = New IO.StreamReader(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT", System.Text.Encoding.ASCII)
                                Dim RetornoArquivo As String = ""
                                RetornoArquivo = VlArquivoTXT.ReadToEnd
                                VlTxtLMF.Write(Replace(RetornoArquivo, vbLf, vbCrLf))
                                VlArquivoTXT.Close()
                            End If

                        Case ModeloImpressora.Sweda

                            ' The Sweda file calls match the simplified branch except for "c".
                            If X_Data.Checked Then
                                VtDados1 = CDate(txt_DtInicial.Text)
                                VtDados2 = CDate(txt_DtFinal.Text)
                                VtDados3 = "c"
                                iRetorno = ECF_LeituraMemoriaFiscalSerialDataMFD(VtDados1, VtDados2, VtDados3)

                                If iRetorno <> 1 Then
                                    Sweda_Verifica_iRetorno_Impressora("MFD Simplificada - ECF_LeituraMemoriaFiscalData")
                                End If
                            Else
                                VtDados3 = CDbl(txt_DtInicial.Text)
                                VtDados1 = CDbl(txt_DtFinal.Text)
                                VtDados2 = "c"
                                iRetorno = ECF_LeituraMemoriaFiscalSerialReducaoMFD(VtDados3, VtDados1, VtDados2)

                                If iRetorno <> 1 Then
                                    Sweda_Verifica_iRetorno_Impressora("MFD Simplificada - ECF_LeituraMemoriaFiscalSerialReducao")
                                End If
                            End If

                            ' The same C:\RETORNO.TXT read-back as on the simplified path.
                            If System.IO.File.Exists("C:\RETORNO.TXT") Then
                                Dim VlArquivoTXT As System.IO.StreamReader
                                VlArquivoTXT = New IO.StreamReader("C:\RETORNO.TXT", System.Text.Encoding.ASCII)
                                Dim RetornoArquivo As String = ""
                                RetornoArquivo = VlArquivoTXT.ReadToEnd
                                VlTxtLMF.Write(Replace(RetornoArquivo, vbLf, vbCrLf))
                                VlArquivoTXT.Close()
                            End If

                        Case ModeloImpressora.PririroUsb
                            ' The PririroUsb file calls match the simplified branch except for
                            ' "c".
                            If X_Data.Checked Then
                                VtDados1 = CDate(txt_DtInicial.Text)
                                VtDados2 = CDate(txt_DtFinal.Text)
                                VtDados3 = "c"
                                iRetorno = Pririro_FI_LeituraMemoriaFiscalSerialDataMFD(VtDados1, VtDados2, VtDados3)

                                If iRetorno <> 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("MFD Completa - Pririro_FI_LeituraMemoriaFiscalSerialDataMFD", False)
                                End If
                            Else
                                VtDados3 = CDbl(txt_DtInicial.Text)
                                VtDados2 = CDbl(txt_DtFinal.Text)
                                VtDados1 = "c"
                                iRetorno = Pririro_FI_LeituraMemoriaFiscalSerialReducaoMFD(VtDados3, VtDados2, VtDados1)

                                If iRetorno <> 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("MFD Completa - Pririro_FI_LeituraMemoriaFiscalSerialReducaoMFD", False)
                                End If
                            End If

                            ' The output is read from Retorno.TXT in the application folder.
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Retorno.TXT") Then
                                Dim VlArquivoTXT As System.IO.StreamReader
                                VlArquivoTXT = New IO.StreamReader(My.Application.Info.DirectoryPath & "\Retorno.TXT", System.Text.Encoding.ASCII)
                                Dim RetornoArquivo As String = ""
                                RetornoArquivo = VlArquivoTXT.ReadToEnd
                                VlTxtLMF.Write(Replace(RetornoArquivo, vbLf, vbCrLf))
                                VlArquivoTXT.Close()
                            End If

                    End Select

                    ' The same closing step as the simplified path. For FiscNet the writer is
                    ' already closed.
                    VlTxtLMF.Close()

                    ' Success is judged by the file's existence, exactly as on the simplified
                    ' path.
                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & NomeArquivo) = True Then
                        MsgBox("ARQUIVO GERADO COM SUCESSO!" & vbCrLf & "CAMINHO: " & My.Application.Info.DirectoryPath & "\PafEcf\" & NomeArquivo, MsgBoxStyle.Information, My.Application.Info.Title)
                        Dim VlDsRetorno As String = Space(256)
                        Dim VlCaminho As String = My.Application.Info.DirectoryPath & "\PafEcf\" & NomeArquivo
                        ' The complete file is signed with the same key strings and 256-space
                        ' reply buffer.
                        iRetorno = generateEAD(VlCaminho, Ds_Chave_Publica, Ds_Chave_Privada, VlDsRetorno, 1)
                        If iRetorno = 0 Then
                            MsgBox("Erro de execução!", MsgBoxStyle.Information, "Atenção")
                        End If

                        ' The file is opened even when signing returned 0.
                        Process.Start(My.Application.Info.DirectoryPath & "\PafEcf\" & NomeArquivo)
                    End If

                Else

                    ' Prints the complete reading on the ECF and, as on the simplified print path,
                    ' records the document afterwards.
                    Select Case Codigo_Modelo_Impressora

                        Case ModeloImpressora.Pririro

                            If X_Data.Checked Then
                                ' False selects the complete printed reading from the
                                ' Pririro.Fiscal object.
                                ImpressoraECF.RelatoriosFiscais.ImprimirLeituraMemoriaFiscal(CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text), False)

                            Else
                                ImpressoraECF.RelatoriosFiscais.ImprimirLeituraMemoriaFiscal(CInt(CDbl(txt_DtInicial.Text)), CInt(CDbl(txt_DtFinal.Text)), False)

                            End If

                        Case ModeloImpressora.Daruma

                            '************************************************************************************************************DARUMA************************************************************************************************************************************************
                            Dim VtDados As String
                            Dim VtChave As String = "ECF\LMFCompleta"

                            ' The registry value "1" goes with a complete reading before the print
                            ' call.
                            VtDados = "1"
                            iRetorno = regAlterarValor_Daruma(VtChave, VtDados)

                            If X_Data.Checked Then
                                VtDados = Replace(CDate(txt_DtInicial.Text), "/", "")
                                VtChave = Replace(CDate(txt_DtFinal.Text), "/", "")

                                iRetorno = iMFLer_ECF_Daruma(VtDados, VtChave)
                                If iRetorno <> 1 Then
                                    DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                End If
                            Else
                                VtDados = CDbl(txt_DtInicial.Text)
                                VtChave = CDbl(txt_DtFinal.Text)

                                iRetorno = iMFLer_ECF_Daruma(VtDados, VtChave)
                                If iRetorno <> 1 Then
                                    DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                End If
                            End If
                            '************************************************************************************************************DARUMA************************************************************************************************************************************************

                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                            Call FiscNet_Limpa_Parametros()
                            If X_Data.Checked Then
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataInicial", txt_DtInicial.Text, 2)
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataFinal", txt_DtFinal.Text, 2)
                            Else
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoInicial", txt_DtInicial.Text, 5)
                                DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoFinal", txt_DtFinal.Text, 5)
                            End If
                            ' "I" prints on the ECF, and "0" requests the full reading.
                            DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "Destino", "I", 7)
                            DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "LeituraSimplificada", "0", 9)
                            DLLG2_ExecutaComando(CInt(iRetorno_FiscNet), "EmiteLeituraMF")

                            ' A FiscNet failure skips the recording of the document below.
                            If Not FiscNet_Verifica_iRetorno_Impressora("Leitura MFD - DLLG2_ExecutaComando: EmiteLeituraMF", True) Then Exit Sub


                        Case ModeloImpressora.Epson

                            If X_Data.Checked Then
                                VtDados1 = Replace(CDate(txt_DtInicial.Text), "/", "")
                                VtDados2 = Replace(CDate(txt_DtFinal.Text), "/", "")


                                VtDados_3 = ""
                                VtDados_5 = ""
                                VtDados_6 = ""
                                ' The complete print modes are 5 for dates and 4 for counters,
                                ' with empty output arguments.
                                iRetorno = EPSON_RelatorioFiscal_Leitura_MF(VtDados1, VtDados2, 5, VtDados_3, VtDados_5, VtDados_6, 1024)
                            Else
                                VtDados_6 = CDbl(txt_DtInicial.Text)
                                VtDados_5 = CDbl(txt_DtFinal.Text)

                                iRetorno = EPSON_RelatorioFiscal_Leitura_MF(VtDados_6, VtDados_5, 4, "", "", "", 1024)
                            End If

                            If iRetorno <> 0 Then
                                Epson_Verifica_iRetorno_Impressora("EPSON_RelatorioFiscal_Leitura_MF")
                            End If

                        Case ModeloImpressora.ElginX5

                            If X_Data.Checked Then
                                VtDados1 = CDate(txt_DtInicial.Text)
                                VtDados2 = CDate(txt_DtFinal.Text)
                                VtDados3 = "c"
                                ' The date overload with "c" prints the complete Elgin reading.
                                iRetorno = Elgin_LeituraMemoriaFiscalData(VtDados1, VtDados2, VtDados3)

                                If iRetorno <> 1 Then
                                    Elgin_Verifica_iRetorno_Impressora("ECF_LeituraMemoriaFiscalDataMFD")
                                End If
                            Else
                                VtDados3 = CDbl(txt_DtInicial.Text)
                                VtDados2 = CDbl(txt_DtFinal.Text)
                                ' Initial, final and "c", passed in that order.
                                VtDados1 = "c"
                                iRetorno = Elgin_LeituraMemoriaFiscalReducao(VtDados3, VtDados2, VtDados1)

                                If iRetorno <> 1 Then
                                    Elgin_Verifica_iRetorno_Impressora("ECF_LeituraMemoriaFiscalDataMFD")
                                End If
                            End If

                        Case ModeloImpressora.Sweda

                            If X_Data.Checked Then
                                VtDados1 = CDate(txt_DtInicial.Text)
                                VtDados2 = CDate(txt_DtFinal.Text)
                                VtDados3 = "c"
                                ' The Sweda print call takes the same date text and mode letter
                                ' arrangement as the file call.
                                iRetorno = ECF_LeituraMemoriaFiscalDataMFD(VtDados1, VtDados2, VtDados3)

                                If iRetorno <> 1 Then
                                    Sweda_Verifica_iRetorno_Impressora("ECF_LeituraMemoriaFiscalDataMFD")
                                End If
                            Else
                                VtDados3 = CDbl(txt_DtInicial.Text)
                                VtDados2 = CDbl(txt_DtFinal.Text)
                                VtDados1 = "c"
                                iRetorno = ECF_LeituraMemoriaFiscalReducaoMFD(VtDados3, VtDados2, VtDados1)

                                If iRetorno <> 1 Then
                                    Sweda_Verifica_iRetorno_Impressora("ECF_LeituraMemoriaFiscalDataMFD")
                                End If
                            End If


                        Case ModeloImpressora.PririroUsb
                            If X_Data.Checked Then
                                VtDados1 = CDate(txt_DtInicial.Text)
                                VtDados2 = CDate(txt_DtFinal.Text)
                                VtDados3 = "c"
                                ' Prints the complete reading for PririroUsb with date text and
                                ' "c".
                                iRetorno = Pririro_FI_LeituraMemoriaFiscalDataMFD(VtDados1, VtDados2, VtDados3)

                                If iRetorno <> 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("MFD Completa - Pririro_FI_LeituraMemoriaFiscalSerialDataMFD", False)
                                End If
                            Else
                                VtDados3 = CDbl(txt_DtInicial.Text)
                                VtDados2 = CDbl(txt_DtFinal.Text)
                                VtDados1 = "c"
                                ' Initial counter, final counter, then "c".
                                iRetorno = Pririro_FI_LeituraMemoriaFiscalReducaoMFD(VtDados3, VtDados2, VtDados1)

                                If iRetorno <> 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("MFD Completa - Pririro_FI_LeituraMemoriaFiscalSerialReducaoMFD", False)
                                End If
                            End If

                    End Select

                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Demais Documentos - LMF."
                    frm_Principal.lbl_Produto.Text = "Aguarde... Atualizando Demais Documentos - LMF."
                    ' Records the printed reading in the same way as the simplified print path.
                    frm_Principal.Grava_Demais_Documentos("MF", "", "", False, "", "", "", "")

                End If

            End If

            ' Clears the shared caller name set for the Cotepe path. It runs on every path that
            ' reaches the end without an exception.
            frm_Chamou = ""

            ' Leaves the main form's label in its idle text.
            frm_Principal.lbl_Produto.Text = "Pronto."

        Catch ex As Exception

            ' VlTxtLMF is Nothing when the failure happened before any file was opened, and may
            ' already be closed. The empty Catch absorbs either case so the original error can
            ' still be reported.
            Try
                VlTxtLMF.Close()
            Catch

            End Try

            ' Reports the original exception, not anything raised while closing the writer.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

#End Region

End Class

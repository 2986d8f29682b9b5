' Collects either a date range or a COO number range and, for each checked file kind (MF, MFD,
' TDM), asks Procedures.Arquivo_MFD to produce a file, after making sure a PafEcf folder exists
' beside the executable. The same two text boxes hold either dates or COO numbers. The X_Data and
' X_COO click handlers relabel and refill them, and the Validating handlers check dates only while
' X_Data is checked. The click handlers of the three file-kind checkboxes change the state of the
' other two. Variaveis.frm_Chamou carries this form's name while generation runs and is emptied
' afterwards, whether generation finishes or throws.
Imports System.ComponentModel
Imports System.IO
Imports Pririro.Fiscal.ECF
Imports Pririro
Public Class frm_ArqAC_1704
    ''' <summary>
    ''' Built once in the Load handler through ImpressoraFiscal.Construir.
    ''' </summary>
    Dim ImpressoraECF As ImpressoraFiscal

    ''' <summary>
    ''' Validates the range for the selected mode, stopping at the first failed rule with a message.
    ''' It then calls Arquivo_MFD once per checked file kind, passing both box texts exactly as
    ''' typed.
    ''' </summary>
    Private Sub btn_Confirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Confirmar.Click
        Dim sArquivo As StreamWriter = Nothing
        Try
            '================================================================================
            '=== Valida o Formulario.
            If X_Data.Checked = True Then
                ' In date mode both boxes must parse as dates, and the final date may not come
                ' before the initial one.
                If IsDate(txt_DtInicial.Text) = False Then
                    MsgBox("A DATA INICIAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                If IsDate(txt_DtFinal.Text) = False Then
                    MsgBox("A DATA FINAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                ' For example, an initial date of 10/05 and a final date of 09/05 stop here.
                If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                    MsgBox("A DATA INICIAL DEVE SER MAIOR QUE A DATA FINAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            ' In COO mode both boxes must be numeric, the final number may not be below the
            ' initial one, and neither may exceed 999999.
            If X_COO.Checked = True Then
                If IsNumeric(txt_DtInicial.Text) = False Then
                    MsgBox("O COO INICIAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                If IsNumeric(txt_DtFinal.Text) = False Then
                    MsgBox("O COO FINAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                If CDbl(txt_DtFinal.Text) < CDbl(txt_DtInicial.Text) Then
                    MsgBox("O COO INICIAL DEVE SER MAIOR QUE O COO FINAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                ' The text is converted to a number for this comparison, so 999999 itself passes
                ' and 1000000 stops here.
                If txt_DtInicial.Text > 999999 Then
                    MsgBox("O COO INICIAL DEVE SER MENOR QUE 999999.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                If txt_DtFinal.Text > 999999 Then
                    MsgBox("O COO FINAL DEVE SER MENOR QUE 999999.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            '=== Verifica se Existe a Pasta PafEcf
            If Not IO.Directory.Exists(My.Application.Info.DirectoryPath & "\PafEcf") Then IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\PafEcf")

            ' When no file kind is checked nothing is generated, and control still reaches the
            ' lines that empty frm_Chamou and set the status text.
            If X_GerarArquivo_Cotepe.Checked = True Or X_GerarArquivo_CotepeMFD.Checked = True Or X_GerarArquivo_CotepeTDM.Checked = True Then
                ' This is set for the duration of the Arquivo_MFD calls. If an exception reaches
                ' the Catch, it is reset there.
                Variaveis.frm_Chamou = "frm_ArqAC_1704"

                ' Date mode passes True in the third flag. Kinds run in the order MF, MFD, TDM,
                ' and an exception in one skips the kinds after it.
                If X_Data.Checked = True Then
                    If X_GerarArquivo_Cotepe.Checked Then
                        Procedures.Arquivo_MFD("MF", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                    End If

                    If X_GerarArquivo_CotepeMFD.Checked Then
                        Procedures.Arquivo_MFD("MFD", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                    End If

                    If X_GerarArquivo_CotepeTDM.Checked Then
                        Procedures.Arquivo_MFD("TDM", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                    End If
                ElseIf X_COO.Checked = True Then
                    ' COO mode differs only by passing True in the fourth flag instead of the
                    ' third.
                    If X_GerarArquivo_Cotepe.Checked Then
                        Procedures.Arquivo_MFD("MF", False, False, True, False, txt_DtInicial.Text, txt_DtFinal.Text)
                    End If

                    If X_GerarArquivo_CotepeMFD.Checked Then
                        Procedures.Arquivo_MFD("MFD", False, False, True, False, txt_DtInicial.Text, txt_DtFinal.Text)
                    End If

                    If X_GerarArquivo_CotepeTDM.Checked Then
                        Procedures.Arquivo_MFD("TDM", False, False, True, False, txt_DtInicial.Text, txt_DtFinal.Text)
                    End If
                End If
            End If

            ' Reports completion on the main form's product label.
            Variaveis.frm_Chamou = ""
            frm_Principal.lbl_Produto.Text = "Pronto."
        Catch ex As Exception
            Variaveis.frm_Chamou = ""
            ' Any error from closing the writer is swallowed so that the error report below still
            ' runs.
            Try
                sArquivo.Close()
                sArquivo = Nothing
            Catch
            End Try

            ' The report joins the exception message with the current method's name and passes
            ' this form's name.
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Hands every key press the form receives to Procedures.Enter_Tab, together with the form
    ''' itself.
    ''' </summary>
    Private Sub frm_ArqAC_1704_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            Procedures.Enter_Tab(Me, e)
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills both boxes with the value Funcoes.Busca_DataHora_Servidor returns for argument 1.
    ''' </summary>
    Private Sub frm_ArqAC_1704_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ImpressoraECF = ImpressoraFiscal.Construir()

            txt_DtInicial.Text = Funcoes.Busca_DataHora_Servidor(1)
            txt_DtFinal.Text = Funcoes.Busca_DataHora_Servidor(1)
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        ' Disposing the form closes it without generating anything.
        MyBase.Dispose()
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        Procedures.ComFocus(txt_DtInicial, "Data Inicial.", 1)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        Procedures.SemFocus(txt_DtInicial, 1)
    End Sub

    ''' <summary>
    ''' Enter moves focus by sending TAB. Every character, Enter included, is then replaced by what
    ''' Funcoes.Numeros returns for its character code.
    ''' </summary>
    Private Sub txt_DtInicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        If e.KeyChar = ChrW(13) Then
            SendKeys.Send("{TAB}")
        End If

        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Runs only in date mode and only for non-empty text. A False result from Format_Data cancels
    ''' validation, which keeps focus in the box.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            If X_Data.Checked Then
                If Trim(txt_DtInicial.Text) <> "" Then
                    If CBool(Funcoes.Format_Data(txt_DtInicial, txt_DtInicial.Text)) = False Then
                        e.Cancel = True
                    Else
                        Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")

                        ' Copying the accepted initial date into the final box resets the range to
                        ' a single day whenever the initial date is edited.
                        txt_DtFinal.Text = txt_DtInicial.Text

                        If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                            MsgBox("A DATA FINAL NÃO PODE SER INFERIOR A DATA INICIAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            e.Cancel = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        Procedures.ComFocus(txt_DtFinal, "Data Final.", 1)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        Procedures.SemFocus(txt_DtFinal, 1)
    End Sub

    ''' <summary>
    ''' Same key handling as the initial box: Enter sends TAB, and each character passes through
    ''' Funcoes.Numeros.
    ''' </summary>
    Private Sub txt_DtFinal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        If e.KeyChar = ChrW(13) Then
            SendKeys.Send("{TAB}")
        End If

        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Same date-mode rule as the initial box, but the final box's text is left as entered.
    ''' </summary>
    Private Sub txt_DtFinal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If X_Data.Checked Then
                If Trim(txt_DtFinal.Text) <> "" Then
                    If CBool(Funcoes.Format_Data(txt_DtFinal, txt_DtFinal.Text)) = False Then
                        e.Cancel = True
                    Else
                        Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
                    End If

                    ' The order check runs whether or not formatting succeeded, and only when the
                    ' initial box holds a date.
                    If IsDate(txt_DtInicial.Text) AndAlso CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                        MsgBox("A DATA FINAL NÃO PODE SER INFERIOR A DATA INICIAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        e.Cancel = True
                    End If
                End If
            End If
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Switching to date mode relabels the boxes, refills both with the server-derived value and
    ''' focuses the initial box.
    ''' </summary>
    Private Sub X_Data_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X_Data.Click
        lbl_Inicio.Text = "Data Inicial"
        lbl_Final.Text = "Data Final"

        txt_DtInicial.Text = Funcoes.Busca_DataHora_Servidor(1)
        txt_DtFinal.Text = Funcoes.Busca_DataHora_Servidor(1)
        txt_DtInicial.Focus()
    End Sub

    ''' <summary>
    ''' Switching to COO mode empties both boxes, so the user must type both numbers before
    ''' confirming.
    ''' </summary>
    Private Sub X_COO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X_COO.Click
        lbl_Inicio.Text = "COO Inicial"
        lbl_Final.Text = "COO Final"

        txt_DtInicial.Text = ""
        txt_DtFinal.Text = ""
        txt_DtInicial.Focus()
    End Sub

    ''' <summary>
    ''' Clears all three file-kind boxes on a Cotepe click.
    ''' </summary>
    Private Sub X_GerarArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X_GerarArquivo_Cotepe.Click
        X_GerarArquivo_Cotepe.Checked = False
        X_GerarArquivo_CotepeMFD.Checked = False
        X_GerarArquivo_CotepeTDM.Checked = False
    End Sub

    ''' <summary>
    ''' Checking Cotepe clears MFD and TDM; unchecking it checks both of them.
    ''' </summary>
    Private Sub X_GerarArquivo_Cotepe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X_GerarArquivo_Cotepe.Click
        If X_GerarArquivo_Cotepe.Checked Then
            X_GerarArquivo_CotepeMFD.Checked = False
            X_GerarArquivo_CotepeTDM.Checked = False
        Else
            X_GerarArquivo_CotepeMFD.Checked = True
            X_GerarArquivo_CotepeTDM.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Checking MFD clears Cotepe and TDM; unchecking it checks both of them.
    ''' </summary>
    Private Sub X_GerarArquivo_CotepeMFD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X_GerarArquivo_CotepeMFD.Click
        If X_GerarArquivo_CotepeMFD.Checked Then
            X_GerarArquivo_Cotepe.Checked = False
            X_GerarArquivo_CotepeTDM.Checked = False
        Else
            X_GerarArquivo_Cotepe.Checked = True
            X_GerarArquivo_CotepeTDM.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Checking TDM clears Cotepe and MFD; unchecking it checks both of them.
    ''' </summary>
    Private Sub X_GerarArquivo_CotepeTDM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X_GerarArquivo_CotepeTDM.Click
        If X_GerarArquivo_CotepeTDM.Checked Then
            X_GerarArquivo_Cotepe.Checked = False
            X_GerarArquivo_CotepeMFD.Checked = False
        Else
            X_GerarArquivo_Cotepe.Checked = True
            X_GerarArquivo_CotepeMFD.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Disables the file-kind group and unchecks all three kinds, so confirming afterwards
    ''' generates no file.
    ''' </summary>
    Private Sub X_Simplificada_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        gb_Tipo_Arquivo.Enabled = False
        X_GerarArquivo_Cotepe.Checked = False
        X_GerarArquivo_CotepeMFD.Checked = False
        X_GerarArquivo_CotepeTDM.Checked = False
    End Sub

    ''' <summary>
    ''' Re-enables the group but leaves all three kinds unchecked.
    ''' </summary>
    Private Sub X_Completa_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        gb_Tipo_Arquivo.Enabled = True
    End Sub
End Class

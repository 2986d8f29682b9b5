''' <summary>
''' Asks for a password before crediting is allowed and reports the result through the shared flag
''' X_Autorizou_Credito, not through a return value. Load clears the flag. Confirm sets it to True
''' and closes only when the password matches. Cancel clears it and closes, so the caller reads the
''' flag after the form is gone.
''' </summary>
Public Class frm_Autoriza_Credito

    Private Sub Autorizar()
        Try

            ' The typed password must equal a fixed literal exactly; the user name box is not
            ' consulted here. On a mismatch the form stays open, the flag keeps its False value,
            ' and focus returns to the password box for a retry.
            If Not txt_Senha.Text = "#ECF!@" Then
                MsgBox("Senha do Usuário Inválida.", MsgBoxStyle.Critical, My.Application.Info.Title)
                txt_Senha.Focus()
                Exit Sub
            End If

            ' The flag must be set before Close, since the caller checks it once the form has
            ' closed.
            X_Autorizou_Credito = True
            Close()

        Catch erro As Exception
            Trata_Erros(erro.Message & vbNewLine & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub frm_Autoriza_Credito_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Enter_Tab(Me, e)
    End Sub

    Private Sub frm_Autoriza_Credito_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Reset on every load so an approval from an earlier opening cannot carry over.
            X_Autorizou_Credito = False
        Catch erro As Exception
            Trata_Erros(erro.Message & vbNewLine & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub cmd_Confirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Confirmar.Click
        Try
            Autorizar()
        Catch erro As Exception
            Trata_Erros(erro.Message & vbNewLine & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    Private Sub cmd_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Cancelar.Click
        X_Autorizou_Credito = False
        Close()
    End Sub

#Region "Mudança de Foco"

    Private Sub txt_Usuario_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Usuario.GotFocus
        ComFocus(txt_Usuario, "Nome de Usuário.", 0)
    End Sub

    Private Sub txt_Usuario_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Usuario.KeyPress
        ' Marking the comma as handled stops it from being typed into the user name.
        If e.KeyChar = "," Then e.Handled = True
    End Sub

    Private Sub txt_Usuario_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Usuario.LostFocus
        SemFocus(txt_Usuario, 1)
    End Sub

    Private Sub txt_Senha_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Senha.GotFocus
        ComFocus(txt_Senha, "Digite Sua Senha.", 0)
    End Sub

    Private Sub txt_Senha_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Senha.LostFocus
        SemFocus(txt_Senha, 1)
    End Sub

#End Region

End Class

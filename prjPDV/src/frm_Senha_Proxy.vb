''' <summary>
''' Takes a user name and password from two boxes, stores them in the shared
''' Ds_Usuario_Internet_Proxy and Ds_Senha_Internet_Proxy values on confirm, and closes.
''' </summary>
Public Class frm_Senha_Proxy

    Private Sub cmd_Confirmar_Click(sender As Object, e As EventArgs) Handles cmd_Confirmar.Click

        ' Both values are stored exactly as typed, even when empty; nothing is checked before
        ' closing.
        Ds_Usuario_Internet_Proxy = txt_Usuario.Text
        Ds_Senha_Internet_Proxy = txt_Senha.Text
        Me.Close()

    End Sub
    Private Sub frm_Senha_Proxy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

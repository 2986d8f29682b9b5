''' <summary>
''' Closes the form on confirm and passes each key press to Enter_Tab; any exception goes to
''' Trata_Erros with the handler's method name and the form's name.
''' </summary>
Public Class frm_Senha_Proxy


    Private Sub cmd_Confirmar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmd_Confirmar.Click

        Me.Close()

    End Sub


    Private Sub frm_Senha_Proxy_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MyBase.KeyPress

        Try

            Enter_Tab(Me, e)

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

End Class

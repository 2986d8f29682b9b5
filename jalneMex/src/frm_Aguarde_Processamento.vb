''' <summary>
''' Keeps the wait form on screen: each tick of the Time timer restores it from minimized or shows
''' it, then brings it to the front, and it disposes itself once closed.
''' </summary>
Public Class frm_Aguarde_Processamento

    Private Sub frm_Aguarde_Processamento_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            Me.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Time_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Time.Tick

        Try

            If WindowState = FormWindowState.Minimized Then
                WindowState = FormWindowState.Normal
            Else
                Me.Show()
            End If

            Me.BringToFront()

        Catch ex As Exception
        End Try

    End Sub

End Class

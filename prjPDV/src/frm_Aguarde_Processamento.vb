''' <summary>
''' Shows a wait form while a supplied action runs as a background task, and the timer polls that
''' task and closes the form once it completes.
''' </summary>
Public Class frm_Aguarde_Processamento


    Dim funcaoExecutar As Task = Nothing

    Private Sub frm_Aguarde_Processamento_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            MyBase.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Time_Tick(sender As Object, e As EventArgs) Handles Time.Tick
        Try
            Me.BringToFront()

            ' Before ExecutarFuncao runs, this yields Nothing, which If treats as False, so the
            ' form stays open.
            If funcaoExecutar?.IsCompleted Then
                Time.Enabled = False
                MyBase.Dispose()
                Me.Close()
            End If

        Catch ex As Exception

        End Try

    End Sub


    Public Sub ExecutarFuncao(funcao As Action)
        funcaoExecutar = New Task(funcao)
        funcaoExecutar.Start()
    End Sub
End Class

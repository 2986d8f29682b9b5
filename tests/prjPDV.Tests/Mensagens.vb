Imports System.Reflection

''' <summary>
''' Closes every message box that the code under test shows on this thread, keeping its text, so
''' that a modal MsgBox does not stop the test. Reads Mono's message box form.
''' </summary>
Friend NotInheritable Class Mensagens
    Implements IDisposable

    Public ReadOnly Textos As New List(Of String)
    Private WithEvents Relogio As New Timer With {.Interval = 100}

    Public Sub New()
        Relogio.Start()
    End Sub

    Private Sub Relogio_Tick(sender As Object, e As EventArgs) Handles Relogio.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.GetType().Name = "MessageBoxForm" Then
                Textos.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Relogio.Dispose()
    End Sub
End Class

Imports System.Windows.Forms

''' <summary>
''' Closes the message boxes a screen opens while a test drives it, counting them, so a modal
''' MsgBox does not stop the run.
''' </summary>
Friend NotInheritable Class FechaMensagens
    Implements IDisposable

    Private ReadOnly _timer As New Timer With {.Interval = 50}
    Public Property Fechadas As Integer
    ' What each closed box said (Mono's message box keeps its text in msgbox_text; frm_Erros in txt_Erro).
    Public ReadOnly Textos As New List(Of String)

    Public Sub New()
        AddHandler _timer.Tick, Sub()
                                    For Each janela As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        If janela.Modal Then
                                            Fechadas += 1
                                            Dim Texto = janela.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                            If Texto IsNot Nothing Then Textos.Add(CStr(Texto.GetValue(janela)))
                                            For Each Erro In janela.Controls.Find("txt_Erro", True)
                                                Textos.Add(Erro.Text)
                                            Next
                                            janela.Close()
                                        End If
                                    Next
                                End Sub
        _timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub

End Class

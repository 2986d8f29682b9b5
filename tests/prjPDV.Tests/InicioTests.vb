Imports Xunit

''' <summary>
''' The start of the point-of-sale program: Sub Main (prj_PDV.Program) and the login window.
''' </summary>
Public Class InicioTests

    <Fact>
    Public Sub SubMain_AbreJanelaDeLogin()
        Dim Titulo As String = Nothing
        Using Relogio As New Timer With {.Interval = 100}, Caixas As New Mensagens
            AddHandler Relogio.Tick,
                Sub()
                    Dim Logon As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frm_Logon")
                    If Logon IsNot Nothing AndAlso Logon.Visible Then
                        Titulo = Logon.Text
                        Logon.Close()
                        Application.ExitThread()
                    End If
                End Sub
            Relogio.Start()
            prj_PDV.Program.Main()
        End Using
        Assert.Equal("Logon do Usuário", Titulo)
    End Sub

End Class

Imports Xunit

''' <summary>
''' The start of the point-of-sale program: Sub Main (prj_PDV.Program) opens the login window.
''' </summary>
Public Class InicioTests

    Private Shared Sub AnotarTitulo(Logon As Form)
        Programa.Anotar("Janela: " & Logon.Text)
    End Sub

    <Fact>
    Public Sub SubMain_AbreJanelaDeLogin()
        Dim Textos = Programa.Executar(AddressOf AnotarTitulo)
        Assert.Contains("Janela: Logon do Usuário", Textos)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro:") OrElse t.StartsWith("Exceção:"))
    End Sub

End Class

Imports Xunit

''' <summary>
''' The start of the point-of-sale program: Sub Main (prj_PDV.Program) opens frm_Logon, whose load
''' builds frm_Principal: its constructor shows the login view first, then frm_Logon opens.
''' </summary>
Public Class InicioTests

    Private Shared Sub AnotarTitulo(Logon As Form)
        Programa.Anotar("Janela: " & Logon.Text)
    End Sub

    <Fact>
    Public Sub SubMain_AbreJanelaDeLogin()
        Dim Textos = Programa.Executar(AddressOf AnotarTitulo)
        Assert.Equal({"Janela: Integração ecommerce", "Janela: Logon do Usuário"}, Textos.Take(2))
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro:") OrElse t.StartsWith("Exceção:"))
    End Sub

End Class

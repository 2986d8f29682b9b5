Imports Xunit

''' <summary>
''' The login (frm_Logon.Conectar) through Sub Main, against the database of db/setup.sh, with
''' conexao.xml and configuracao_inicial.xml beside the program as ./start.sh puts them, once the
''' login view of frm_Principal's constructor was passed (Programa) with the seed's ADMIN / admin.
''' </summary>
Public Class LogonTests

    Private Shared Sub Conectar(Logon As Form, Usuario As String)
        Dim Campo = Function(Nome As String) Logon.Controls.Find(Nome, True).Single()
        Campo("cmb_Conexao").Text = "PDV"
        Campo("txt_Usuario").Text = Usuario
        Campo("txt_Senha").Text = "admin"
        CType(Campo("cmd_Conectar"), Button).PerformClick()
        If Application.OpenForms.Cast(Of Form).Any(Function(f) f.Name = "frm_Principal" AndAlso f.Visible) Then Programa.Anotar("frm_Principal aberta")
    End Sub

    Private Shared Sub ConectarAdmin(Logon As Form)
        Conectar(Logon, "ADMIN")
    End Sub

    Private Shared Sub ConectarSemUsuario(Logon As Form)
        Conectar(Logon, "")
    End Sub

    <Fact>
    Public Sub UsuarioDoCadastro_ChegaNaLicencaERecusado()
        Dim Textos = Programa.Executar(AddressOf ConectarAdmin)
        Assert.Contains(Textos, Function(t) t.StartsWith("Licença não encontrada ou não confere com os dados de registro."))
        Assert.DoesNotContain("frm_Principal aberta", Textos)
    End Sub

    <Fact>
    Public Sub UsuarioVazio_NaoChegaNaLicenca()
        Dim Textos = Programa.Executar(AddressOf ConectarSemUsuario)
        Assert.NotEmpty(Textos)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Licença não encontrada"))
        Assert.DoesNotContain("frm_Principal aberta", Textos)
    End Sub

End Class

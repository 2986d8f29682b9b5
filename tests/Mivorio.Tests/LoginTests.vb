' Logs into the PDV through LoginViewModel against the seeded database. Entrar returns True or
' False. On success it fills DadosLoginRealizado with the user, the connection settings and the
' printer settings. On failure it leaves DadosLoginRealizado as Nothing and puts the reason in
' MensagemErro.
Imports Mivorio.Empresarial.Design.ViewModels.Login
Imports Mivorio.Empresarial.Entities.Padroes.Enum

' The login of the PDV on db/setup.sh's database (user ADMIN, password admin, db/seed.sql),
' through the connection of conexao.xml beside the program.
Public Class LoginTests

    <Fact>
    Public Sub Entrar_UsuarioESenhaValidos_EntregaUsuarioConexaoEImpressora()
        Dim login As New LoginViewModel(Sistema.PDV, "1.0.0.0") With {.Usuario = "ADMIN", .Senha = "admin"}

        ' MensagemErro is given as the assertion message, so a failed login shows its reason in
        ' the test output.
        Assert.True(login.Entrar(), login.MensagemErro)

        Dim dados = login.DadosLoginRealizado
        Assert.Equal(1, dados.Usuario.Codigo)
        Assert.Equal("ADMIN", dados.Usuario.Login)
        Assert.True(dados.Usuario.Administrador)
        ' This value, like the printer code 9, is read from the seeded rows and not from the view
        ' model.
        Assert.Equal(3, dados.Usuario.MinimoCaracterPesqusias)
        Assert.Equal("pdv", dados.ConexaoConfiguracao.NomeBanco)
        Assert.Equal("pdv", dados.ConexaoConfiguracao.SenhaBanco)
        Assert.Equal(9, dados.ConfiguracaoImpressora.Codigo)
    End Sub

    <Fact>
    Public Sub Entrar_UsuarioDesconhecidoOuSenhaErrada_Recusa()
        Dim desconhecido As New LoginViewModel(Sistema.PDV, "1.0.0.0") With {.Usuario = "NINGUEM", .Senha = "admin"}
        Assert.False(desconhecido.Entrar())
        Assert.Equal("Nenhum Usuário com está Identificação.", desconhecido.MensagemErro)
        Assert.Null(desconhecido.DadosLoginRealizado)

        ' The user field here holds the code "1" instead of the login name. The error that comes
        ' back is the wrong-password one, not the unknown-user one, so the code is accepted for
        ' identifying the user.
        Dim senhaErrada As New LoginViewModel(Sistema.PDV, "1.0.0.0") With {.Usuario = "1", .Senha = "errada"}
        Assert.False(senhaErrada.Entrar())
        Assert.Equal("Senha do Usuário Inválida.", senhaErrada.MensagemErro)
    End Sub

End Class

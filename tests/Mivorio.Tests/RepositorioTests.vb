Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Repositorio.PDV
Imports Mivorio.Empresarial.Repositorio.Usuarios
Imports PdvVenda = Mivorio.Empresarial.Entities.PDV.Pdv

' The repositories the program builds on RepositorioBaseEmpresarial.ObterInstancia, on the
' "Empresarial" connection the login saves (App.config here), against db/setup.sh's database.
Public Class RepositorioTests

    ' IntegracaoLogin loads the user's shortcut keys; a user who has none gets the defaults saved.
    <Fact>
    Public Sub ObterTeclasConfiguracao_UsuarioSemTeclas_GravaEDevolveAsTeclasPadrao()
        Dim repositorio = RepositorioBaseEmpresarial.ObterInstancia
        repositorio.ExecutarComando("DELETE FROM DBO.TBL_TECLAS_USUARIO WHERE CD_USUARIO = ?", 9001)
        Try
            Dim teclas = New UsuarioRepositorio(repositorio).ObterTeclasConfiguracao(9001)

            Assert.Equal(112, teclas.TeclaNovo)
            Assert.Equal(121, teclas.TeclaSair)
            Assert.Equal(116, teclas.TeclaCampoPesquisar)
            Assert.Equal(1, repositorio.BuscarPorQuery(Of Integer)("SELECT COUNT(*) FROM DBO.TBL_TECLAS_USUARIO WHERE CD_USUARIO = ?", 9001))
        Finally
            repositorio.ExecutarComando("DELETE FROM DBO.TBL_TECLAS_USUARIO WHERE CD_USUARIO = ?", 9001)
        End Try
    End Sub

    ' TransmissaoNFCe saves a sale and reads it back by the code the insert returned.
    <Fact>
    Public Sub InserirPdv_DevolveOCodigoDaVendaGravada()
        Dim repositorio As New PdvRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
        Dim agora = New Date(2026, 12, 14, 10, 30, 0)
        Dim codigo = repositorio.InserirPdv(New PdvVenda With {
            .CodigoEmpresa = 1, .CodigoFilial = 1, .CodigoEntidade = 2, .Status = 5, .NumeroCpfCnpj = "123.456.789-09",
            .Valor = 12.34D, .QuantidadeItens = 1, .DataLancamento = agora, .InformouCpfCnpjCupom = True})
        Try
            Dim venda = repositorio.ObterPdv(codigo)

            Assert.True(codigo > 0)
            Assert.Equal(codigo, venda.Codigo)
            Assert.Equal(2, venda.CodigoEntidade)
            Assert.Equal("123.456.789-09", venda.NumeroCpfCnpj)
            Assert.Equal(12.34D, venda.Valor)
            Assert.Equal(agora, venda.DataLancamento.Value)
            Assert.True(venda.InformouCpfCnpjCupom)
        Finally
            RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = ?", codigo)
        End Try
    End Sub

End Class

Imports System.Data
Imports Mivorio.Empresarial.DBO.Enumeradoes
Imports Mivorio.Empresarial.IntegracaoTributario
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Repositorio
Imports nMivorio.IntegracaoContabil

' The connection to the tax bookkeeping database as jalneMex's integration uses it, here a PostgreSQL
' one (db/setup.sh's "tributario", the stand-in of stubs/tributario): the values jalneMex hands over as
' text (dates "dd-MM-yyyy", numbers with "." and five decimals) are written in the types of the
' table's columns.
Public Class IntegracaoTributarioTests

    <Fact>
    Public Sub AdicionarParametro_NoPostgreSql_GravaOTextoNoTipoDaColuna()
        Dim conexao As New GerenciadorFirebirdPostgreSql With {.Descricao = "TESTE", .DescricaoServidor = "localhost", .NumeroPorta = 5432, .NomeBanco = "tributario", .Usuario = "pdv", .Senha = "pdv"}
        Assert.Equal(TipoBanco.PostgreSQL, conexao.ObterTipoBanco())
        Try
            conexao.ExecutarComando(conexao.CriarComando("DELETE FROM LCTOINV WHERE CODIGOEMPRESA = 7"))
            Dim tabela = Ler(conexao)

            Dim comando = conexao.CriarComando("INSERT INTO LCTOINV (CODIGOEMPRESA, DATAINVENT, QTDEESTOQUE, CODIGOPRODUTO) VALUES (@CODIGOEMPRESA, @DATAINVENT, @QTDEESTOQUE, @CODIGOPRODUTO)")
            conexao.AdicionarParametro(comando, "@CODIGOEMPRESA", 7L, tabela)
            conexao.AdicionarParametro(comando, "@DATAINVENT", "14-12-2026", tabela)
            conexao.AdicionarParametro(comando, "@QTDEESTOQUE", "1234.50000", tabela)
            conexao.AdicionarParametro(comando, "@CODIGOPRODUTO", Nothing, tabela)
            Assert.Equal(1, conexao.ExecutarComando(comando))

            Dim linha = Ler(conexao).Rows(0)
            Assert.Equal(7, CInt(linha("CODIGOEMPRESA")))
            Assert.Equal(New Date(2026, 12, 14), CDate(linha("DATAINVENT")))
            Assert.Equal(1234.5D, CDec(linha("QTDEESTOQUE")))
            Assert.True(IsDBNull(linha("CODIGOPRODUTO")))
        Finally
            conexao.ExecutarComando(conexao.CriarComando("DELETE FROM LCTOINV WHERE CODIGOEMPRESA = 7"))
            conexao.FecharConexao()
        End Try
    End Sub

    ' A connection to the tax database registered as jalneMex's screen picks it (txtConexao).
    Private Const CodigoConexao As Integer = 9301

    Private Shared Sub RegistrarConexao()
        Dim repositorio = RepositorioBaseEmpresarial.ObterInstancia
        repositorio.ExecutarComando("DELETE FROM DBO.TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO WHERE CD_CONEXAO = ?", CodigoConexao)
        repositorio.ExecutarComando("INSERT INTO DBO.TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO (CD_CONEXAO, DS_CONEXAO, DS_SERVIDOR, DS_NOME_BANCO, NR_PORTA, DS_USUARIO, DS_SENHA) VALUES (?, ?, ?, ?, ?, ?, ?)",
                                    CodigoConexao, "TRIBUTARIO TESTE", "localhost", "tributario", "5432", "pdv", "pdv")
    End Sub

    ' A receipt settled into a linked bank account, after its accounting entry went to LCTOCTB,
    ' gets its cash-book line (Q100) as LancamentoContabil's integration writes it: money in for
    ' receivables; a second run of the entry rewrites the line instead of adding one.
    <Fact>
    Public Sub IntegrarQ100_ContasAReceber_GravaUmaLinhaDeEntradaPorLancamento()
        RegistrarConexao()
        Dim conexao = New UtilitariosBusca(1, 1).BuscarConexaoBancoFireBird(CodigoConexao)
        Dim repositorioTributario As New RepositorioBase(conexao.RetornarStringConexao(), conexao.ObterTipoBanco())
        repositorioTributario.ExecutarComando("DELETE FROM CCTOCTBQ100 WHERE CODIGOEMPRESA = ? AND CHAVELCTOCTB = ?", 1, 77)
        Dim lcto As New IntegracaoCtb With {.CodigoEmpresa = 1, .CodigoEstab = 1, .ChaveLctoCtb = 77, .DataLctoCtb = New Date(2026, 12, 14),
                                            .NumeroDcto = 123, .ComplHist = "RECEBIMENTO NF 123", .ValorLctoCtb = 150.5D}
        Dim integracao As New IntegracaoLancamentoQ100(New RepositorioBase(), repositorioTributario, 1, 1, 5, "Manual", TipoIntegracao.CONTAS_A_RECEBER)

        integracao.IntegrarQ100(lcto)
        lcto.ValorLctoCtb = 200D
        integracao.IntegrarQ100(lcto)

        Dim linhas = repositorioTributario.BuscarTodosPorQuery(Of Object)("SELECT CHAVELCTOCTB, DATALCTOCTB, NUMERODCTO, VALORENTRADA, VALORSAIDA, CODIGOUSUARIO FROM CCTOCTBQ100 WHERE CODIGOEMPRESA = ? AND CHAVELCTOCTB = ?", 1, 77)
        Assert.Single(linhas)
        Assert.Equal(77, CInt(linhas(0).chavelctoctb))
        Assert.Equal(New Date(2026, 12, 14), CDate(linhas(0).datalctoctb))
        Assert.Equal("123", CStr(linhas(0).numerodcto))
        Assert.Equal(200D, CDec(linhas(0).valorentrada))
        Assert.Equal(0D, CDec(linhas(0).valorsaida))
        Assert.Equal(5, CInt(linhas(0).codigousuario))
    End Sub

    ' A connection code that is not registered stops the run before anything is read: the screen
    ' gets a failed result and the day's integration log says why.
    <Fact>
    Public Sub IntegracaoDuplicatasBaixa_ConexaoNaoCadastrada_FalhaEGravaLog()
        Dim resultado = New IntegracaoDuplicatasBaixa("1", "1", 5, "Manual", OrigemDuplicata.DuplicataContasAReceberBaixasManual, "9399").ExecutarIntegracaoCompleta("01/12/2026", "31/12/2026")

        Assert.False(resultado.SucessoTotal)
        Assert.Equal(0, resultado.TotalAIntegrar)
        Assert.Contains("não cadastrada: '9399'", IO.File.ReadAllText(Log.CaminhoLog()))
    End Sub

    Private Shared Function Ler(ByVal conexao As GerenciadorFirebirdPostgreSql) As DataTable
        Dim dados As New DataSet()
        Dim adaptador = conexao.ObterAdapter("SELECT * FROM LCTOINV WHERE CODIGOEMPRESA = 7")
        adaptador.FillSchema(dados, SchemaType.Source, "LCTOINV")
        adaptador.Fill(dados, "LCTOINV")
        Return dados.Tables(0)
    End Function

End Class

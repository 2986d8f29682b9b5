Imports Mivorio.Empresarial.Entities.PDV
Imports Mivorio.Empresarial.Repositorio.PDV
Imports prj_PDV

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The point-of-sale program (prjPDV) on the database of db/ (schema.sql and seed.sql loaded by
''' db/setup.sh on localhost:5432): the login through frm_Principal.ChamarTelaLogin (the login view,
''' then IntegracaoLogin.IntegrarDados), a sale written as the program
''' writes it, and the program's own T-SQL through the ADODB stand-in.
''' </summary>
Public Class BancoTests

    ' The program runs with the Brazilian users' settings (dates dd/MM/yyyy, decimal comma).
    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ''' <summary>Logs in as the seed's user ADMIN / admin on conexao.xml's connection, through frm_Principal's login view.</summary>
    Private Shared Sub Entrar()
        Principal()
    End Sub

    ''' <summary>The program's connection (ConexaoBd.CnBanco), opened by the login.</summary>
    Private Shared ReadOnly Property CnBanco As ADODB.Connection
        Get
            Return CType(Valor("ConexaoBd", "CnBanco"), ADODB.Connection)
        End Get
    End Property

    Private Shared ReadOnly Property Usuario As Integer
        Get
            Return CInt(Valor("Variaveis", "Codigo_Usuario"))
        End Get
    End Property

    Private Shared Function Ler(sql As String) As ADODB.Recordset
        Dim rs As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
        rs.Open(sql, CnBanco, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Return rs
    End Function

    ' The login's settings come from the seed: the connection of conexao.xml opened as CnBanco,
    ' user 1 (administrator), printer model 11 of config_pdv.xml, the user's default function keys
    ' (F1 = 112 for "Novo") and the server's date.
    <Fact>
    Public Sub Login_CarregaConfiguracoesDoBanco()
        Entrar()

        Assert.Equal(1, CnBanco.State)
        Assert.Equal("pdv", CStr(Valor("ConexaoBd", "DataBase")))
        Assert.Equal(1L, CLng(Valor("Variaveis", "Codigo_Usuario")))
        Assert.True(CBool(Valor("Variaveis", "X_Usuario_Administrador")))
        Assert.Equal(9L, CLng(Valor("Variaveis", "Codigo_Modelo_Impressora")))
        Assert.Equal(112L, CLng(Valor("Variaveis", "Cd_Novo")))
        Assert.Equal(Today, CDate(Valor("Variaveis", "Dt_Servidor_Login")))
    End Sub

    ' A receipt written as frm_Principal.CadastrarCupom writes it (the Cupom row through GeradorSql)
    ' with three lines written as TransmissaoNFCe writes them (PdvRepositorio), its discount spread
    ' as CalcularImpostos does (SP_RATEIO_DESCONTOS_PVD), read back through SEL_PDV with the names
    ' of its codes and through SEL_PDV_ITENS with the receipt's data on each line.
    <Fact>
    Public Sub Venda_GravadaPeloPrograma_VoltaPorSelPdvESelPdvItens()
        Entrar()
        Dim repositorio = TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia
        Dim cupom As New Cupom With {
            .CD_USUARIO = Usuario, .CD_USUARIOAT = Usuario, .CD_EMPRESA = 1, .CD_FILIAL = 1,
            .NR_SERIE = "EMULADOR", .CD_CLIENTE = 2, .CD_FORMA_PAGAMENTO = 1, .CD_VENDEDOR = 3, .CD_STATUS = 1, .CD_IMPRESSORA = 1,
            .DT_LANCAMENTO = Today, .HR_LANCAMENTO = Now, .DT_CUPOM_FISCAL = Now, .HR_CUPOM_FISCAL = Now, .NR_CUPOM_FISCAL = 0,
            .VL_DESCONTO = 1D}
        Dim codigo As Integer = repositorio.Inserir(New Mivorio.Mapper.GeradorSql().GerarSqlInsercaoControles(cupom, "TBL_PDV"))
        Try
            Dim pdv As New PdvRepositorio(repositorio)
            For item = 1 To 3
                pdv.InserirPdvItem(New PdvItens With {.CodigoLancamento = codigo, .CodigoItem = item, .CodigoMaterial = 1,
                                   .DescricaoMaterial = "PRODUTO PADRAO", .Unidade = "UN", .Quantidade = 1D, .ValorUnitario = 10D,
                                   .ValorTotal = 10D, .CodigoUsuario = Usuario})
            Next
            repositorio.Query($"SP_RATEIO_DESCONTOS_PVD {codigo}")

            Dim venda = Ler("SELECT DS_ENTIDADE, DS_VENDEDOR, DS_FORMA_PAGAMENTO, DS_IMPRESSORA, DS_FILIAL, VL_DESCONTO FROM DBO.SEL_PDV WHERE CD_PDV = " & codigo)
            Assert.Equal(1, venda.RecordCount)
            Assert.Equal("CONSUMIDOR FINAL", venda.Fields("DS_ENTIDADE").Value)
            Assert.Equal("VENDEDOR PADRAO", venda.Fields("DS_VENDEDOR").Value)
            Assert.Equal("DINHEIRO", venda.Fields("DS_FORMA_PAGAMENTO").Value)
            Assert.Equal("CAIXA 01", venda.Fields("DS_IMPRESSORA").Value)
            Assert.Equal("MATRIZ", venda.Fields("DS_FILIAL").Value)
            Assert.Equal(1D, CDec(venda.Fields("VL_DESCONTO").Value))

            ' One cent of the 1.00 discount is left by rounding 0.333...: the last line takes it.
            Dim itens = Ler("SELECT CD_ITEM, NR_SERIE, CD_IMPRESSORA, VL_TOTAL, VL_DESCONTO_RATEADO FROM DBO.SEL_PDV_ITENS WHERE CD_PDV = " & codigo & " ORDER BY CD_ITEM")
            Dim rateio As New List(Of Decimal)
            Do While Not itens.EOF
                Assert.Equal("EMULADOR", itens.Fields("NR_SERIE").Value)
                Assert.Equal(10D, CDec(itens.Fields("VL_TOTAL").Value))
                rateio.Add(CDec(itens.Fields("VL_DESCONTO_RATEADO").Value))
                itens.MoveNext()
            Loop
            Assert.Equal(New Decimal() {0.33D, 0.33D, 0.34D}, rateio.ToArray())
        Finally
            repositorio.Query("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & codigo)
            repositorio.Query("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = " & codigo)
        End Try
    End Sub

    ' The latest quote of a currency (Funcoes.Get_Cotacao_Moeda_Tabela_Preco, the price-table
    ' conversion of the sale screens): its "SELECT TOP 1 VL_COTACAO ... ORDER BY DT_COTACAO DESC",
    ' T-SQL that the ADODB stand-in rewrites, gives the newest quote, not the first one written.
    <Fact>
    Public Sub CotacaoMoeda_TopComOrderBy_UsaACotacaoMaisRecente()
        Entrar()
        Dim repositorio = TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia
        repositorio.Query("INSERT INTO DBO.TBL_FINANCEIRO_MOEDAS_COTACAO (CD_MOEDA, CD_ITEM, DT_COTACAO, VL_COTACAO) VALUES (901, 1, '2026-01-10', 5.25)")
        repositorio.Query("INSERT INTO DBO.TBL_FINANCEIRO_MOEDAS_COTACAO (CD_MOEDA, CD_ITEM, DT_COTACAO, VL_COTACAO) VALUES (901, 2, '2026-03-10', 5.75)")
        repositorio.Query("INSERT INTO DBO.TBL_FINANCEIRO_MOEDAS_COTACAO (CD_MOEDA, CD_ITEM, DT_COTACAO, VL_COTACAO) VALUES (901, 3, '2026-02-10', 5.5)")
        Try
            Dim argumentos() As Object = {"901", "14/12/2026", "10"}
            Chamar("Funcoes", "Get_Cotacao_Moeda_Tabela_Preco", argumentos)
            Assert.Equal(57.5, CDbl(argumentos(2)))
        Finally
            repositorio.Query("DELETE FROM DBO.TBL_FINANCEIRO_MOEDAS_COTACAO WHERE CD_MOEDA = 901")
        End Try
    End Sub

End Class

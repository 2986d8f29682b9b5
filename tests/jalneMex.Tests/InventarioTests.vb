Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' frm_Exportar_Inventario's files for branch 1 of the seed company, run as its Executar button runs them.
Public Class InventarioTests

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    Private Shared Function Exportar(tipo As Integer, pasta As String) As String()
        Directory.CreateDirectory(pasta)
        For Each arquivo In Directory.GetFiles(pasta)
            File.Delete(arquivo)
        Next
        ' The screen takes a folder only when Dir finds a file in it.
        File.WriteAllText(Path.Combine(pasta, "leia.txt"), "")
        Using New FechaMensagens
            Dim tela As New frm_Exportar_Inventario
            Campo(Of ComboBox)(tela, "cmb_Tipo").SelectedIndex = tipo
            Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
            Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "31/10/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/10/2025"
            Campo(Of TextBox)(tela, "txt_Caminho").Text = pasta & Path.DirectorySeparatorChar
            tela.btn_Executar_Click(Nothing, EventArgs.Empty)
        End Using
        Return Directory.GetFiles(pasta).Where(Function(a) Not a.EndsWith("leia.txt")).SelectMany(Function(a) File.ReadAllLines(a)).ToArray()
    End Function

    Private Shared Sub Conectar()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Usuario = 1 : Variaveis.Codigo_Filial = 1
    End Sub

    ' Two products with stock on the kardex at the reference date give two lines with their
    ' balance, average cost and total; the totals line sums them.
    <Fact>
    Public Sub Inventario_GravaCadaProdutoComSaldoNaData()
        Conectar()
        Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, X_SERVICO) VALUES (?, 'PARAFUSO 97', 0), (?, 'PORCA 97', 0)", 9701, 9702)
        Executar("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL, VL_CUSTO_MEDIO) VALUES (1, 1, ?, 9, 3), (1, 1, ?, 1, 2)", 9701, 9702)
        Executar("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_ESTOQUE (CD_CONTADOR, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DT_LANCAMENTO, NR_SALDO) VALUES (1, 1, 1, ?, '2025-10-10', 4), (1, 1, 1, ?, '2025-10-12', 6), (2, 1, 1, ?, '2025-11-02', 1)", 9701, 9702, 9702)
        Executar("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_CUSTO (CD_CONTADOR, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DT_LANCAMENTO, VL_CUSTO_MEDIO) VALUES (1, 1, 1, ?, '2025-10-10', 12.5), (1, 1, 1, ?, '2025-10-12', 2)", 9701, 9702)

        Dim linhas = Exportar(0, Path.Combine(Path.GetTempPath(), "jalneMex_inventario"))
        Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)

        Dim produtos = linhas.Where(Function(l) l.StartsWith("|1|1|1|97")).Select(Function(l) l.Split("|"c)).ToArray()
        Assert.Equal({"PARAFUSO 97", "PORCA 97"}, produtos.Select(Function(c) c(8)))
        Assert.Equal("EMPRESA PADRAO LTDA", produtos(0)(10))
        Assert.Equal({3D, 4D, 12.5D, 50D}, produtos(0).Skip(20).Take(4).Select(Function(c) CDec(c)))
        Assert.Equal({2D, 6D, 2D, 12D}, produtos(1).Skip(20).Take(4).Select(Function(c) CDec(c)))
    End Sub

    ' Two accounting entries of the day give a day line, one line each with the debit and credit
    ' accounts' codes and names and the value, and the day's total.
    <Fact>
    Public Sub LancamentosContabeis_GravaCadaLancamentoDoDiaComAsContas()
        Conectar()
        Executar("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA IN (?, ?)", 9701, 9702)
        Executar("INSERT INTO DBO.TBL_CONTABIL_PLANO_CONTAS (CD_CONTA, CD_EMPRESA, DS_CONTA) VALUES (?, 1, 'CAIXA 97'), (?, 1, 'VENDAS 97')", 9701, 9702)
        Executar("INSERT INTO DBO.TBL_CONTABIL_LANCAMENTOS_CTB (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CONTA_DEBITO, CD_CONTA_CREDITO, DT_LANCAMENTO, NR_DOCUMENTO, VL_LANCAMENTO) VALUES (?, 1, 1, 9701, 9702, '2025-10-31', 11, 150.25), (?, 1, 1, 9702, 9701, '2025-10-31', 12, 20)", 9701, 9702)

        Dim linhas = Exportar(8, Path.Combine(Path.GetTempPath(), "jalneMex_lancamentos"))
        Executar("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA IN (?, ?)", 9701, 9702)

        Assert.Contains("|1|31/10/2025", linhas)
        Assert.Equal({"|2|11|9701|CAIXA 97|9702|VENDAS 97|150,2500|", "|2|12|9702|VENDAS 97|9701|CAIXA 97|20,0000|"}, linhas.Where(Function(l) l.StartsWith("|2|")))
        Assert.Equal("|3|170,2500", linhas.Last())
    End Sub

End Class

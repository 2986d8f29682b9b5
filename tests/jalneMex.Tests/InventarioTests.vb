' Exercises frm_Exportar_Inventario's file types one at a time, each picked by its cmb_Tipo index.
' A test calls Conectar, seeds rows under its own 97xx to 99xx codes, runs Exportar, deletes what
' it seeded and checks the pipe-separated lines. Exportar returns the lines of every file the run
' wrote, so an assertion finds its block by a known header line and reads the lines after it by
' offset. Where a block's lines come in no fixed order, they are sorted before comparing. Two
' tests seed user 97's rows in shared temporary tables to show they stay out of user 1's file.
Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' frm_Exportar_Inventario's files for branch 1 of the seed company, run as its Executar button runs them.
Public Class InventarioTests

    Public Sub New()
        ' pt-BR makes the dd/MM/yyyy dates parse day first and the values come out with a comma
        ' and four decimals, as in 150,2500.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ''' <summary>
    ''' inicio defaults to 31/10/2025, the same day as the end, so tests that leave it out run a
    ''' single day; an empty filial leaves the branch box blank.
    ''' </summary>
    Private Shared Function Exportar(tipo As Integer, pasta As String, Optional inicio As String = "31/10/2025", Optional filial As String = "1") As String()
        ' CreateDirectory does nothing when the folder exists, and its old files are deleted one
        ' by one, so only this run's files are read.
        Directory.CreateDirectory(pasta)
        For Each arquivo In Directory.GetFiles(pasta)
            File.Delete(arquivo)
        Next
        ' The box counter wraps the run as in the other export tests, but no count is read from it
        ' here.
        Using New FechaMensagens
            Dim tela As New frm_Exportar_Inventario
            Campo(Of ComboBox)(tela, "cmb_Tipo").SelectedIndex = tipo
            Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
            Campo(Of TextBox)(tela, "txt_Filial").Text = filial
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = inicio
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/10/2025"
            Campo(Of TextBox)(tela, "txt_Caminho").Text = pasta & Path.DirectorySeparatorChar
            ' Called directly on a form that is never shown, so no Load event runs before the
            ' handler.
            tela.btn_Executar_Click(Nothing, EventArgs.Empty)
        End Using
        ' Lines of all files are joined in GetFiles order, so a type writing more than one file
        ' still gives a single array.
        Return Directory.GetFiles(pasta).SelectMany(Function(a) File.ReadAllLines(a)).ToArray()
    End Function

    ''' <summary>
    ''' Each test opens its own connection. User 1 is the CD_USUARIO that MovimentacaoProduto reads
    ''' TMP_KARDEX with, and the user the other-user tests keep apart from user 97.
    ''' </summary>
    Private Shared Sub Conectar()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Usuario = 1 : Variaveis.Codigo_Filial = 1
    End Sub

    ' Two products with stock on the kardex at the reference date give two lines with their
    ' balance, average cost and total; the totals line sums them. The seed's products, before any
    ' document, give their opening stock at their stock row's average cost.
    <Fact>
    Public Sub Inventario_GravaCadaProdutoComSaldoNaData()
        Conectar()
        ' Kardex and stock rows are cleared before the materials they name, removing what an
        ' earlier run left.
        Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, X_SERVICO) VALUES (?, 'PARAFUSO 97', 0), (?, 'PORCA 97', 0)", 9701, 9702)
        ' The stock row's quantities, 9 and 1, never reach the file; only its average costs, 3 and
        ' 2, do.
        Executar("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL, VL_CUSTO_MEDIO) VALUES (1, 1, ?, 9, 3), (1, 1, ?, 1, 2)", 9701, 9702)
        ' For 9702, the 02/11 balance of 1 falls after the 31/10 reference date, so its 12/10
        ' balance of 6 is the one written.
        Executar("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_ESTOQUE (CD_CONTADOR, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DT_LANCAMENTO, NR_SALDO) VALUES (1, 1, 1, ?, '2025-10-10', 4), (1, 1, 1, ?, '2025-10-12', 6), (2, 1, 1, ?, '2025-11-02', 1)", 9701, 9702, 9702)
        ' Cost kardex: 12.5 for 9701 and 2 for 9702, each on the day of its stock balance.
        Executar("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_CUSTO (CD_CONTADOR, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DT_LANCAMENTO, VL_CUSTO_MEDIO) VALUES (1, 1, 1, ?, '2025-10-10', 12.5), (1, 1, 1, ?, '2025-10-12', 2)", 9701, 9702)

        ' Index 0, with the default single day 31/10/2025.
        Dim linhas = Exportar(0, Path.Combine(Path.GetTempPath(), "jalneMex_inventario"))
        ' Removed right after the run, before any assertion, so a failed check still leaves no
        ' rows.
        Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL IN (?, ?)", 9701, 9702)

        ' Product lines begin with company, branch and a 1, then the code; the 97 prefix catches
        ' 9701 and 9702, expected in code order.
        Dim produtos = linhas.Where(Function(l) l.StartsWith("|1|1|1|97")).Select(Function(l) l.Split("|"c)).ToArray()
        Assert.Equal({"PARAFUSO 97", "PORCA 97"}, produtos.Select(Function(c) c(8)))
        ' Field 10 carries the company's name.
        Assert.Equal("EMPRESA PADRAO LTDA", produtos(0)(10))
        ' Fields 20 to 23 for 9701: stock row cost 3, kardex balance 4, cost kardex 12.5, and 4 ×
        ' 12.5 = 50.
        Assert.Equal({3D, 4D, 12.5D, 50D}, produtos(0).Skip(20).Take(4).Select(Function(c) CDec(c)))
        ' For 9702: stock row cost 2, balance 6, cost 2, and 6 × 2 = 12.
        Assert.Equal({2D, 6D, 2D, 12D}, produtos(1).Skip(20).Take(4).Select(Function(c) CDec(c)))
        ' Seed products 1, 2 and 20 of company 1 are picked by fields 1 and 4; Length > 23 skips
        ' header and totals lines too short to hold fields 20 to 23.
        Dim semeados = linhas.Select(Function(l) l.Split("|"c)).Where(Function(c) c.Length > 23 AndAlso c(1) = "1" AndAlso {"1", "2", "20"}.Contains(c(4))).ToArray()
        Assert.Equal({"PARAFUSO SEXTAVADO", "PRODUTO PADRAO", "REFRIGERANTE LATA"}, semeados.Select(Function(c) c(8)))
        ' Three groups of four: cost, opening balance 100, cost again, and 100 × cost, as in 3 ×
        ' 100 = 300 for the last.
        Assert.Equal({6D, 100D, 6D, 600D, 6D, 100D, 6D, 600D, 3D, 100D, 3D, 300D}, semeados.SelectMany(Function(c) c.Skip(20).Take(4).Select(Function(v) CDec(v))))
        ' Single also requires product 28 to appear exactly once.
        Dim chocolate = linhas.Select(Function(l) l.Split("|"c)).Single(Function(c) c.Length > 23 AndAlso c(1) = "1" AndAlso c(4) = "28")
        Assert.Equal("CHOCOLATE BARRA", chocolate(8))
        ' 2.7 × 100 = 270.
        Assert.Equal({2.7D, 100D, 2.7D, 270D}, chocolate.Skip(20).Take(4).Select(Function(v) CDec(v)))
    End Sub

    ' Two accounting entries of the day give a day line, one line each with the debit and credit
    ' accounts' codes and names and the value, and the day's total.
    <Fact>
    Public Sub LancamentosContabeis_GravaCadaLancamentoDoDiaComAsContas()
        Conectar()
        ' Entries before their accounts, clearing an earlier run's rows.
        Executar("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA IN (?, ?)", 9701, 9702)
        ' Two accounts of company 1 whose names appear on each entry's line.
        Executar("INSERT INTO DBO.TBL_CONTABIL_PLANO_CONTAS (CD_CONTA, CD_EMPRESA, DS_CONTA) VALUES (?, 1, 'CAIXA 97'), (?, 1, 'VENDAS 97')", 9701, 9702)
        ' Both on 31/10/2025: 150.25 from 9701 to 9702, and 20 back the other way.
        Executar("INSERT INTO DBO.TBL_CONTABIL_LANCAMENTOS_CTB (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CONTA_DEBITO, CD_CONTA_CREDITO, DT_LANCAMENTO, NR_DOCUMENTO, VL_LANCAMENTO) VALUES (?, 1, 1, 9701, 9702, '2025-10-31', 11, 150.25), (?, 1, 1, 9702, 9701, '2025-10-31', 12, 20)", 9701, 9702)

        ' Index 8, with the default single day 31/10/2025.
        Dim linhas = Exportar(8, Path.Combine(Path.GetTempPath(), "jalneMex_lancamentos"))
        Executar("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA IN (?, ?)", 9701, 9702)

        Assert.Contains("|1|31/10/2025", linhas)
        ' Each line: document, debit code and name, credit code and name, value with four
        ' decimals, and a closing pipe.
        Assert.Equal({"|2|11|9701|CAIXA 97|9702|VENDAS 97|150,2500|", "|2|12|9702|VENDAS 97|9701|CAIXA 97|20,0000|"}, linhas.Where(Function(l) l.StartsWith("|2|")))
        ' 150.25 + 20 = 170.25, the day's total and the file's last line.
        Assert.Equal("|3|170,2500", linhas.Last())
    End Sub

    ' An entry of the final day posted at 10:30 is in that day's block and total.
    <Fact>
    Public Sub LancamentosContabeis_GravaLancamentoDoUltimoDiaComHora()
        Conectar()
        Executar("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO = ?", 9703)
        ' Accounts 9701 and 9702 are not inserted in this test, so its line carries their codes
        ' with empty names.
        Executar("INSERT INTO DBO.TBL_CONTABIL_LANCAMENTOS_CTB (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CONTA_DEBITO, CD_CONTA_CREDITO, DT_LANCAMENTO, NR_DOCUMENTO, VL_LANCAMENTO) VALUES (?, 1, 1, 9701, 9702, '2025-10-31 10:30', 13, 5)", 9703)

        ' Same folder as the previous test; Exportar empties it first.
        Dim linhas = Exportar(8, Path.Combine(Path.GetTempPath(), "jalneMex_lancamentos"))
        Executar("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO = ?", 9703)

        Assert.Contains("|1|31/10/2025", linhas)
        ' Only this entry, 5 at 10:30, forms the day's block.
        Assert.Equal({"|2|13|9701||9702||5,0000|"}, linhas.Where(Function(l) l.StartsWith("|2|")))
        ' The day's total is the 5 of its one entry.
        Assert.Equal("|3|5,0000", linhas.Last())
    End Sub

    ' A purchase of 10 and a sale of 4 of one product in the period give two movement lines, the
    ' sale's balance following the purchase's from the kardex's opening line of 100 (no movement),
    ' and the product's totals line; a note not yet invoiced (status 1) moves nothing. Each line's
    ' average cost is the cost kardex's last line on or before its day (the purchase's own, not a
    ' later one), its final cost that cost times the quantity. On the final day, a till receipt of 2
    ' (with its time of day) and an other note of 6 of the entry document type 5, issued normally
    ' (emission type 1), follow in the kardex's order: the receipt an exit, the note an entry.
    <Fact>
    Public Sub MovimentacaoProduto_GravaEntradaESaidaComSaldo()
        Conectar()
        Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE WHERE CD_MATERIAL = ?", 9711)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO WHERE CD_MATERIAL = ?", 9711)
        ' Kardex: an opening row of 100 on 2000-01-01 with origin 0, then two rows on 31/10 tied
        ' to launch 9711, origin 44 with −2 (counter 4) and origin 2 with +6 (counter 5).
        Executar("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_ESTOQUE (CD_CONTADOR, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, DT_LANCAMENTO, NR_QUANTIDADE, NR_SALDO) VALUES (1, 1, 1, ?, 0, 0, 0, '2000-01-01', 100, 100), (4, 1, 1, ?, 44, ?, 1, '2025-10-31', -2, 104), (5, 1, 1, ?, 2, ?, 1, '2025-10-31', 6, 110)", 9711, 9711, 9711, 9711, 9711)
        ' Cost kardex: 1.9 from 2000, 2 on 05/10, 5 on 25/10. The purchase and the sale take 2;
        ' the two 31/10 lines take 5.
        Executar("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_CUSTO (CD_CONTADOR, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DT_LANCAMENTO, VL_CUSTO_MEDIO) VALUES (1, 1, 1, ?, '2000-01-01', 1.9), (2, 1, 1, ?, '2025-10-05', 2), (3, 1, 1, ?, '2025-10-25', 5)", 9711, 9711, 9711)
        ' Purchase and sales rows are cleared before seeding; the emitted note and till receipt
        ' are cleared through limpar.
        Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = ?", 9711)
        Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = ?", 9711)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO IN (?, ?)", 9711, 9712)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO IN (?, ?)", 9711, 9712)
        ' Purchase 501 from supplier 5 on 05/10, status 2; its item of 10 at unit 2.5 with final
        ' cost 3 gives the 2,5000 and 3,0000 of its line.
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_STATUS, CD_FORNECEDOR, DT_ENTRADA, NR_DOCUMENTO) VALUES (?, 1, 1, 2, 5, '2025-10-05', 501)", 9711)
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (CD_ENTRADA, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_CUSTO_FINAL) VALUES (?, 1, 9711, 10, 2.5, 3)", 9711)
        ' Note 702 (status 2, 20/10) of 4 appears. Note 703 (status 1, 21/10) of 3 does not, so
        ' the balance after the sale is 110 − 4 = 106, not 103.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_STATUS, CD_CLIENTE, DT_EMISSAO, NR_DOCUMENTO) VALUES (?, 1, 1, 2, 6, '2025-10-20', 702), (?, 1, 1, 1, 6, '2025-10-21', 703)", 9711, 9712)
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO) VALUES (?, 1, 9711, 4, 7), (?, 1, 9711, 3, 7)", 9711, 9712)
        ' Emitted note and till receipt rows, items first; run before seeding and again after the
        ' export.
        Dim limpar = Sub()
                         Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = ?", 9711)
                         Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = ?", 9711)
                         Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = ?", 9711)
                         Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = ?", 9711)
                     End Sub
        limpar()
        ' Note 704 to entity 20, document type 5 and emission type 1, dated on the final day.
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_STATUS, CD_TIPODOCUMENTO, NR_TIPO_NFE, CD_ENTIDADE, DT_EMISSAO, NR_DOCUMENTO) VALUES (?, 1, 1, 2, 5, 1, 20, '2025-10-31', 704)", 9711)
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_ID, CD_NOTA, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO) VALUES (?, ?, 1, 9711, 6, 5)", 9711, 9711)
        ' Till receipt 705 to customer 1 at 14:30 on the final day.
        Executar("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_EMPRESA, CD_FILIAL, CD_STATUS, CD_CLIENTE, DT_CUPOM_FISCAL, NR_CUPOM_FISCAL) VALUES (?, 1, 1, 2, 1, '2025-10-31 14:30', 705)", 9711)
        Executar("INSERT INTO DBO.TBL_PDV_ITENS (CD_ID, CD_PDV, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO) VALUES (?, ?, 1, 9711, 2, 4.5)", 9711, 9711)

        ' Type 1 over all of October.
        Dim linhas = Exportar(1, Path.Combine(Path.GetTempPath(), "jalneMex_kardex"), "01/10/2025")
        ' TMP_KARDEX is read before the cleanup, for user 1, in counter order; its first two rows
        ' are the purchase's and the sale's.
        Dim custos As New ADODB.Recordset
        custos.Open("SELECT VL_CUSTO_FINAL FROM DBO.TMP_KARDEX WHERE CD_USUARIO = 1 AND CD_MATERIAL = 9711 ORDER BY CD_CONTADOR", Variaveis.CnBanco)
        ' Needs at least two rows: the first value fills finais(0), and MoveNext reaches the
        ' second.
        Dim finais = New Decimal() {custos.Fields(0).Value, 0} : custos.MoveNext() : finais(1) = custos.Fields(0).Value : custos.Close()
        Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE WHERE CD_MATERIAL = ?", 9711)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO WHERE CD_MATERIAL = ?", 9711)
        Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = ?", 9711)
        Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = ?", 9711)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO IN (?, ?)", 9711, 9712)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO IN (?, ?)", 9711, 9712)
        limpar()

        ' IndexOf the first product line marks the block's start; the four movement lines and the
        ' totals follow it in order.
        Dim produto = Array.IndexOf(linhas, linhas.First(Function(l) l.StartsWith("|1|1|1|9711|")))
        ' Running balance from the opening 100: +10 = 110, −4 = 106, −2 = 104, +6 = 110. Totals:
        ' 10 + 6 = 16 in and 4 + 2 = 6 out.
        Assert.Equal({"|1|1|1|9711|NF ENTRADA||5|501|05/10/2025|2,5000|3,0000|2,0000|10,0000|0,0000|110,0000|",
                      "|1|1|1|9711|NF VENDA||6|702|20/10/2025|7,0000|7,0000|2,0000|0,0000|4,0000|106,0000|",
                      "|1|1|1|9711|PDV||1|705|31/10/2025|4,5000|4,5000|5,0000|0,0000|2,0000|104,0000|",
                      "|1|1|1|9711|NF EMITIDA||20|704|31/10/2025|5,0000|0,0000|5,0000|6,0000|0,0000|110,0000|",
                      "|2|16,0000|6,0000|110,0000|"}, linhas.Skip(produto).Take(5))
        ' 10 × 2 = 20 and 4 × 2 = 8: both take the cost kardex's 2 of 05/10, and the sale of 20/10
        ' does not reach the later 5 of 25/10.
        Assert.Equal({20D, 8D}, finais)
    End Sub

    ' A sales note of the period with two items gives a line per item with quantity, price, taxes
    ' and total, and the note's totals line.
    <Fact>
    Public Sub FaturamentoDocumentoItem_GravaCadaItemDaNotaEOsTotais()
        Conectar()
        ' Items before their note.
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 9741)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9741)
        ' Note 741 to customer 6, status 2, on 15/10.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_STATUS, DT_EMISSAO, NR_DOCUMENTO) VALUES (?, 1, 1, 6, 2, '2025-10-15', 741)", 9741)
        ' Item 1 is 2 × 10 = 20 with ICMS 3.6 at 18% and freight 1; item 2 is 1 × 5 = 5 with no
        ' tax.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_ICMS, AL_ICMS, VL_FRETE) VALUES (?, 1, 9741, 'ARRUELA 97', 2, 10, 20, 3.6, 18, 1), (?, 2, 9742, 'BUCHA 97', 1, 5, 5, 0, 0, 0)", 9741, 9741)

        ' Type 2 over October.
        Dim linhas = Exportar(2, Path.Combine(Path.GetTempPath(), "jalneMex_faturamento"), "01/10/2025")
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 9741)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9741)

        ' FindIndex on the note's prefix finds its first item line.
        Dim nota = Array.FindIndex(linhas, Function(l) l.StartsWith("|1|741|"))
        ' An item's total adds its freight: 20 + 1 = 21. Totals: quantity 3, products 25, ICMS
        ' 3.6, freight 1, grand 26. The two items are sorted ordinally and the totals line taken
        ' after them.
        Assert.Equal({"|1|741|6|1|9741|ARRUELA 97|NFV||2,0000|10,0000|3,6000|18,0000|0,0000|0,0000|1,0000|21,0000|",
                      "|1|741|6|1|9742|BUCHA 97|NFV||1,0000|5,0000|0,0000|0,0000|0,0000|0,0000|0,0000|5,0000|",
                      "|2|3,0000|25,0000|3,6000|0,0000|0,0000|1,0000|26,0000|"},
                     linhas.Skip(nota).Take(2).OrderBy(Function(l) l, StringComparer.Ordinal).Concat(linhas.Skip(nota + 2).Take(1)))
    End Sub

    ' A supplier's two instalments due in the period, one partly paid, give a line each with what
    ' was paid and what is left, and the supplier's totals.
    <Fact>
    Public Sub ContasAPagar_GravaParcelasDoFornecedorComPagamentoESaldo()
        Conectar()
        ' Payments, parcels, title, then supplier: each child table before the one above it.
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS WHERE CD_LANCAMENTO = ?", 9721)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS WHERE CD_LANCAMENTO = ?", 9721)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE CD_LANCAMENTO = ?", 9721)
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9721)
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE) VALUES (?, 'FORNECEDOR 97')", 9721)
        ' Title 9721 issued 01/10 in 2 parcels, document 97, reference MERCADORIAS.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_APAGAR (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, DT_EMISSAO, NR_DOCUMENTO, NR_PARCELAS, DS_REFERENTE) VALUES (?, 1, 1, 9721, '2025-10-01', 97, 2, 'MERCADORIAS')", 9721)
        ' Parcel 1 of 100 due 10/10 and parcel 2 of 50 due 20/10, both inside the period.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS (CD_LANCAMENTO, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA) VALUES (?, 1, '2025-10-10', 100), (?, 2, '2025-10-20', 50)", 9721, 9721)
        ' A payment of 40 on parcel 1 only.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS (CD_LANCAMENTO, NR_PARCELA, CD_ITEM, VL_PAGAMENTO) VALUES (?, 1, 1, 40)", 9721)

        ' Type 3 over October.
        Dim linhas = Exportar(3, Path.Combine(Path.GetTempPath(), "jalneMex_apagar"), "01/10/2025")
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS WHERE CD_LANCAMENTO = ?", 9721)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS WHERE CD_LANCAMENTO = ?", 9721)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE CD_LANCAMENTO = ?", 9721)
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9721)

        ' IndexOf needs the supplier line exactly, trailing pipe included.
        Dim fornecedor = Array.IndexOf(linhas, "|1|9721|FORNECEDOR 97|")
        ' The file orders the lines by supplier only, so the two instalments are compared in parcel order.
        Dim parcelas = linhas.Skip(fornecedor + 1).Take(2).Select(Function(l) l.Split("|"c)).OrderBy(Function(p) p(5)).Append(linhas(fornecedor + 3).Split("|"c)).ToArray()
        ' Fields 3 to 6 and 9 to 12 of parcel 1: 100 − 40 = 60 left; the due date field ends with
        ' a space, as written.
        Assert.Equal({"9721", "97", "1/2", "MERCADORIAS", "10/10/2025 ", "100,0000", "40,0000", "60,0000"}, parcelas(0).Skip(3).Take(4).Concat(parcelas(0).Skip(9).Take(4)))
        ' Parcel 2 has no payment, so all 50 remain.
        Assert.Equal({"2/2", "20/10/2025 ", "50,0000", "0,0000", "50,0000"}, parcelas(1).Skip(5).Take(1).Concat(parcelas(1).Skip(9).Take(4)))
        ' 100 + 50 = 150 due, 40 paid, 110 left.
        Assert.Equal("|3|150,0000|40,0000|110,0000|", String.Join("|", parcelas(2)))
    End Sub

    ' Another user's rows left in the shared temporary table, for the same supplier, stay out of
    ' this user's file and totals.
    <Fact>
    Public Sub ContasAPagar_DeixaForaAsLinhasDeOutroUsuario()
        Conectar()
        Dim limpar = Sub()
                         ' User 97's temporary rows go first.
                         Executar("DELETE FROM DBO.TMP_FINANCEIRO_CONTAS_APAGAR WHERE CD_USUARIO = ?", 97)
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS WHERE CD_LANCAMENTO = ?", 9722)
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE CD_LANCAMENTO = ?", 9722)
                         Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9722)
                     End Sub
        limpar()
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE) VALUES (?, 'FORNECEDOR 98')", 9722)
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_APAGAR (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, DT_EMISSAO, NR_DOCUMENTO, NR_PARCELAS, DS_REFERENTE) VALUES (?, 1, 1, 9722, '2025-10-01', 98, 1, 'SERVICOS')", 9722)
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS (CD_LANCAMENTO, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA) VALUES (?, 1, '2025-10-10', 100)", 9722)
        ' A temporary row for user 97 under launch 9799 and the same supplier, 30 due 20/10.
        Executar("INSERT INTO DBO.TMP_FINANCEIRO_CONTAS_APAGAR (CD_USUARIO, CD_LANCAMENTO, NR_PARCELA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, DT_EMISSAO, DT_VENCIMENTO, NR_DOCUMENTO, NR_PARCELAS, VL_PARCELA, VL_SALDO) " &
                 "VALUES (97, ?, 1, 1, 1, 9722, '2025-10-01', '2025-10-20', '99', 1, 30, 30)", 9799)

        ' Exported as user 1, set by Conectar.
        Dim linhas = Exportar(3, Path.Combine(Path.GetTempPath(), "jalneMex_apagar_usuario"), "01/10/2025")
        limpar()

        Dim fornecedor = Array.IndexOf(linhas, "|1|9722|FORNECEDOR 98|")
        ' The supplier line, then its one parcel, then the totals at +2: 100 alone; with user 97's
        ' row the totals would read 130.
        Assert.Equal("|3|100,0000|0,0000|100,0000|", linhas(fornecedor + 2))
    End Sub

    ' A customer's two instalments due in the period, one partly received, give a line each with
    ' what was received and what is left, and the customer's totals.
    <Fact>
    Public Sub ContasAReceber_GravaParcelasDoClienteComRecebimentoESaldo()
        Conectar()
        ' Receipts, parcels, title, then customer.
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = ?", 9731)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = ?", 9731)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = ?", 9731)
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9731)
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE) VALUES (?, 'CLIENTE 97')", 9731)
        ' Title 9731 in 2 parcels to customer 9731.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, DT_EMISSAO, NR_DOCUMENTO, NR_PARCELAS, DS_REFERENTE) VALUES (?, 1, 1, 9731, '2025-10-01', 98, 2, 'VENDA 98')", 9731)
        ' 80 due 10/10 and 20 due 25/10.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (CD_LANCAMENTO, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA) VALUES (?, 1, '2025-10-10', 80), (?, 2, '2025-10-25', 20)", 9731, 9731)
        ' 30 received on parcel 1.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS (CD_LANCAMENTO, NR_PARCELA, CD_ITEM, VL_PAGAMENTO) VALUES (?, 1, 1, 30)", 9731)

        ' Type 4 over October.
        Dim linhas = Exportar(4, Path.Combine(Path.GetTempPath(), "jalneMex_areceber"), "01/10/2025")
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = ?", 9731)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = ?", 9731)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = ?", 9731)
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9731)

        Dim cliente = Array.IndexOf(linhas, "|1|9731|CLIENTE 97|")
        ' The file orders the lines by customer only, so the two instalments are compared in parcel order.
        Dim parcelas = linhas.Skip(cliente + 1).Take(2).Select(Function(l) l.Split("|"c)).OrderBy(Function(p) p(5)).Append(linhas(cliente + 3).Split("|"c)).ToArray()
        ' 80 − 30 = 50 left on parcel 1.
        Assert.Equal({"9731", "98", "1/2", "VENDA 98", "10/10/2025 ", "80,0000", "30,0000", "50,0000"}, parcelas(0).Skip(3).Take(4).Concat(parcelas(0).Skip(9).Take(4)))
        ' Parcel 2, unpaid, stays at 20.
        Assert.Equal({"2/2", "25/10/2025 ", "20,0000", "0,0000", "20,0000"}, parcelas(1).Skip(5).Take(1).Concat(parcelas(1).Skip(9).Take(4)))
        ' 80 + 20 = 100 due, 30 received, 70 left.
        Assert.Equal("|3|100,0000|30,0000|70,0000|", String.Join("|", parcelas(2)))
    End Sub

    ' A purchase of 10 and a sale of 4 of one lot of a product give the product's line, the lot's
    ' line with its name, a line per movement and the lot's entries, exits and balance.
    <Fact>
    Public Sub KardexLote_GravaMovimentosDoLoteComSaldo()
        Conectar()
        ' Items before their documents, then material and lot.
        Dim limpar = Sub()
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = ?", 9761)
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = ?", 9761)
                         Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 9761)
                         Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9761)
                         Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = ?", 9761)
                         Executar("DELETE FROM DBO.TBL_LOTES WHERE CD_LOTE = ?", 9761)
                     End Sub
        limpar()
        ' Lot 9761 named LOTE 97A, the name on the lot line.
        Executar("INSERT INTO DBO.TBL_LOTES (CD_LOTE, DS_LOTE) VALUES (?, 'LOTE 97A')", 9761)
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, X_ATIVO) VALUES (?, 'VACINA 97', 1)", 9761)
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_STATUS, CD_FORNECEDOR, DT_ENTRADA, NR_DOCUMENTO) VALUES (?, 1, 1, 2, 4, '2025-10-05', 561)", 9761)
        ' 10 at 2.5 into lot 9761.
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (CD_ENTRADA, CD_ITEM, CD_MATERIAL, CD_LOTE, NR_QUANTIDADE, VL_UNITARIO) VALUES (?, 1, 9761, 9761, 10, 2.5)", 9761)
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_STATUS, CD_CLIENTE, DT_EMISSAO, NR_DOCUMENTO) VALUES (?, 1, 1, 2, 1, '2025-10-20', 762)", 9761)
        ' 4 at 7 out of lot 9761.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, CD_LOTE, NR_QUANTIDADE, VL_UNITARIO) VALUES (?, 1, 9761, 9761, 4, 7)", 9761)

        ' Type 18 over October.
        Dim linhas = Exportar(18, Path.Combine(Path.GetTempPath(), "jalneMex_lotes"), "01/10/2025")
        limpar()

        ' The exact product line, trailing pipe included.
        Dim produto = Array.IndexOf(linhas, "|1|9761|VACINA 97|")
        ' Movement lines take entity names from seed entities 4 and 1; lot totals are 10 in, 4
        ' out, 10 − 4 = 6.
        Assert.Equal({"|2|9761|LOTE 97A|",
                      "|3|1|1|NF ENTRADA||561|05/10/2025|N|2,5000|4|ESCRITORIO CONTABIL PADRAO|10,0000|0,0000|",
                      "|3|1|1|NF VENDA||762|20/10/2025|N|7,0000|1|EMPRESA PADRAO LTDA|0,0000|4,0000|",
                      "|9|9761|9761|10,0000|4,0000|6,0000|"}, linhas.Skip(produto + 1).Take(4))
    End Sub

    ' With the branch box empty, another company's purchase of the lot at a branch of the same
    ' code stays out: the lot holds only this company's entry of 10.
    <Fact>
    Public Sub KardexLote_DeixaForaOutraEmpresaDeMesmaFilial()
        Conectar()
        Dim limpar = Sub()
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA IN (?, ?)", 9762, 9763)
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA IN (?, ?)", 9762, 9763)
                         Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = ?", 9762)
                         Executar("DELETE FROM DBO.TBL_LOTES WHERE CD_LOTE = ?", 9762)
                     End Sub
        limpar()
        Executar("INSERT INTO DBO.TBL_LOTES (CD_LOTE, DS_LOTE) VALUES (?, 'LOTE 97B')", 9762)
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, X_ATIVO) VALUES (?, 'SORO 97', 1)", 9762)
        ' Entry 9762 of company 1 and 9763 of company 2, both at branch 1.
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_STATUS, CD_FORNECEDOR, DT_ENTRADA, NR_DOCUMENTO) VALUES " &
                 "(?, 1, 1, 2, 4, '2025-10-05', 562), (?, 2, 1, 2, 4, '2025-10-06', 563)", 9762, 9763)
        ' 10 for company 1 and 3 for company 2, in the same lot.
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (CD_ENTRADA, CD_ITEM, CD_MATERIAL, CD_LOTE, NR_QUANTIDADE, VL_UNITARIO) VALUES (?, 1, 9762, 9762, 10, 2.5), (?, 1, 9762, 9762, 3, 2.5)", 9762, 9763)

        ' An empty filial leaves the branch box blank.
        Dim linhas = Exportar(18, Path.Combine(Path.GetTempPath(), "jalneMex_lotes"), "01/10/2025", "")
        limpar()

        ' 10 in and a balance of 10; counting company 2's 3 would give 13.
        Assert.Equal("|9|9762|9762|10,0000|0,0000|10,0000|", linhas.Single(Function(l) l.StartsWith("|9|9762|")))
    End Sub

    ' Two purchase notes of a supplier in the period give the supplier's line, a line per note item
    ' with its wallet, payment form, dates and quantity, the supplier's totals and the grand total.
    <Fact>
    Public Sub ComprasFornecedor_GravaNotasDoFornecedorComTotais()
        Conectar()
        Dim limpar = Sub()
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA IN (?, ?)", 9771, 9772)
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA IN (?, ?)", 9771, 9772)
                         Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9771)
                     End Sub
        limpar()
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE) VALUES (?, 'ATACADISTA 97')", 9771)
        ' Notes 571 and 572 with wallet 1, payment form 1 and status 2, emitted 02/10 and 10/10
        ' and each entered a day later.
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_STATUS, DT_EMISSAO, DT_ENTRADA, NR_DOCUMENTO) VALUES " &
                 "(?, 1, 1, 9771, 1, 1, 2, '2025-10-02', '2025-10-03', 571), (?, 1, 1, 9771, 1, 1, 2, '2025-10-10', '2025-10-11', 572)", 9771, 9772)
        ' 10 × 2.5 = 25 and 4 × 5 = 20.
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (CD_ENTRADA, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL) VALUES (?, 1, 9771, 10, 2.5, 25), (?, 1, 9771, 4, 5, 20)", 9771, 9772)

        ' Type 6 over October.
        Dim linhas = Exportar(6, Path.Combine(Path.GetTempPath(), "jalneMex_compras"), "01/10/2025")
        limpar()

        ' The supplier line has no trailing pipe.
        Dim fornecedor = Array.IndexOf(linhas, "|1|9771|ATACADISTA 97")
        ' Wallet and payment form print as the seed's names for code 1; totals are 10 + 4 = 14 and
        ' 25 + 20 = 45.
        Assert.Equal({"|2|1|9771|571|CARTEIRA|DINHEIRO|02/10/2025|03/10/2025|10,0000|",
                      "|2|1|9772|572|CARTEIRA|DINHEIRO|10/10/2025|11/10/2025|4,0000|",
                      "|3|14,0000|45,0000"}, linhas.Skip(fornecedor + 1).Take(3))
        ' The grand total equals this supplier's 45, so no other purchase is expected in the file.
        Assert.Equal("|9|45,0000|", linhas.Last())
    End Sub

    ' Another user's purchase rows left in the shared temporary table, for the same supplier, stay
    ' out of this user's file and totals.
    <Fact>
    Public Sub ComprasFornecedor_DeixaForaAsLinhasDeOutroUsuario()
        Conectar()
        Dim limpar = Sub()
                         ' User 97's temporary rows go first.
                         Executar("DELETE FROM DBO.TMP_COMPRAS WHERE CD_USUARIO = ?", 97)
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = ?", 9773)
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = ?", 9773)
                         Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9773)
                     End Sub
        limpar()
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE) VALUES (?, 'ATACADISTA 98')", 9773)
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_STATUS, DT_EMISSAO, DT_ENTRADA, NR_DOCUMENTO) VALUES (?, 1, 1, 9773, 1, 1, 2, '2025-10-02', '2025-10-03', 573)", 9773)
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (CD_ENTRADA, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL) VALUES (?, 1, 9771, 10, 2.5, 25)", 9773)
        ' A TMP_COMPRAS row for user 97 with quantity 3 and 30, for the same supplier.
        Executar("INSERT INTO DBO.TMP_COMPRAS (CD_USUARIO, CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, NR_DOCUMENTO, NR_QUANTIDADE, VL_TOTAL_PRODUTOS) VALUES (97, ?, 1, 1, 9773, 1, 1, 599, 3, 30)", 9799)

        Dim linhas = Exportar(6, Path.Combine(Path.GetTempPath(), "jalneMex_compras_usuario"), "01/10/2025")
        limpar()

        Dim fornecedor = Array.IndexOf(linhas, "|1|9773|ATACADISTA 98")
        ' 10 and 25 alone; with user 97's row they would read 13 and 55.
        Assert.Equal("|3|10,0000|25,0000", linhas(fornecedor + 2))
    End Sub

    ' A purchase of 10 into a warehouse and a sale of 4 from it give the product's line, the
    ' warehouse's line with its name, a line per movement and the warehouse's entries, exits and balance.
    <Fact>
    Public Sub KardexAlmoxarifado_GravaMovimentosDoAlmoxarifadoComSaldo()
        Conectar()
        ' Items before their documents, then material and warehouse.
        Dim limpar = Sub()
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = ?", 9781)
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = ?", 9781)
                         Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 9781)
                         Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9781)
                         Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = ?", 9781)
                         Executar("DELETE FROM DBO.TBL_MATERIAIS_ALMOXARIFADO WHERE CD_ALMOXARIFADO = ?", 9781)
                     End Sub
        limpar()
        ' Warehouse 9781 of company 1, branch 1, named on the warehouse line.
        Executar("INSERT INTO DBO.TBL_MATERIAIS_ALMOXARIFADO (CD_ALMOXARIFADO, CD_EMPRESA, CD_FILIAL, DS_ALMOXARIFADO) VALUES (?, 1, 1, 'DEPOSITO 97')", 9781)
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL) VALUES (?, 'CIMENTO 97')", 9781)
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_STATUS, CD_FORNECEDOR, DT_ENTRADA, NR_DOCUMENTO) VALUES (?, 1, 1, 2, 4, '2025-10-05', 581)", 9781)
        ' 10 into warehouse 9781.
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (CD_ENTRADA, CD_ITEM, CD_MATERIAL, CD_ALMOXARIFADO, NR_QUANTIDADE, VL_UNITARIO) VALUES (?, 1, 9781, 9781, 10, 2.5)", 9781)
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_STATUS, CD_CLIENTE, DT_EMISSAO, NR_DOCUMENTO) VALUES (?, 1, 1, 2, 1, '2025-10-20', 782)", 9781)
        ' 4 out of it.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, CD_ALMOXARIFADO, NR_QUANTIDADE, VL_UNITARIO) VALUES (?, 1, 9781, 9781, 4, 7)", 9781)

        ' Type 17 over October.
        Dim linhas = Exportar(17, Path.Combine(Path.GetTempPath(), "jalneMex_almoxarifado"), "01/10/2025")
        limpar()

        Dim produto = Array.IndexOf(linhas, "|1|9781|CIMENTO 97")
        ' Movement lines are sorted ordinally since their order is not fixed; balance 10 − 4 = 6.
        Assert.Equal({"|2|9781|DEPOSITO 97",
                      "|3|1|1|NF ENTRADA|9781|05/10/2025|10,0000|0,0000|",
                      "|3|1|1|NF VENDA|9781|20/10/2025|0,0000|4,0000|",
                      "|9|9781|9781|10,0000|4,0000|6,0000|"},
                     linhas.Skip(produto + 1).Take(1).Concat(linhas.Skip(produto + 2).Take(2).OrderBy(Function(l) l, StringComparer.Ordinal)).Concat(linhas.Skip(produto + 4).Take(1)))
    End Sub

    ' A finished production order making 5 of a product from 10 and 2 of two materials gives the
    ' product's line with its cost, a line per material consumed, and the consumed and produced totals.
    <Fact>
    Public Sub OrdemProducao_GravaProdutoEOQueConsumiu()
        Conectar()
        Dim limpar = Sub()
                         ' Consumption and produced rows before the order.
                         Executar("DELETE FROM DBO.TBL_ORDEM_PRODUCAO_CONSUMO WHERE CD_ENTRADA = ?", 9791)
                         Executar("DELETE FROM DBO.TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO WHERE CD_ENTRADA = ?", 9791)
                         Executar("DELETE FROM DBO.TBL_ORDEM_PRODUCAO WHERE CD_ENTRADA = ?", 9791)
                     End Sub
        limpar()
        ' Order 9791, status 1, dated 08/10.
        Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_STATUS, DT_ENTRADA) VALUES (?, 1, 1, 1, '2025-10-08')", 9791)
        ' 5 units of product 9791.
        Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO (CD_ENTRADA, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE_PRODUZIDA) VALUES (?, 1, 9791, 'BOLO 97', 'UN', 5)", 9791)
        ' 10 KG at a total cost of 30 and 2 DZ at 12.5, both against produced item 1.
        Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO_CONSUMO (CD_ENTRADA, CD_ITEM, CD_ITEM_PRODUZIDO, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE_APONTADA, VL_CUSTO_TOTAL_QUANTIDADE_APONTADA) VALUES " &
                 "(?, 1, 1, 9792, 'FARINHA 97', 'KG', 10, 30), (?, 2, 1, 9793, 'OVOS 97', 'DZ', 2, 12.5)", 9791, 9791)

        ' Type 13 over October.
        Dim linhas = Exportar(13, Path.Combine(Path.GetTempPath(), "jalneMex_producao"), "01/10/2025")
        limpar()

        ' The product line's cost is 30 + 12.5 = 42.5.
        Dim produto = Array.IndexOf(linhas, "|1|9791|BOLO 97|UN|5,0000|42,5000|")
        ' Consumed totals add quantities across units, 10 + 2 = 12; produced totals are 5 at 42.5.
        Assert.Equal({"|2|9792|FARINHA 97|KG|10,0000|30,0000|",
                      "|2|9793|OVOS 97|DZ|2,0000|12,5000|",
                      "|3|12,0000|42,5000|",
                      "|4|5,0000|42,5000|"}, linhas.Skip(produto + 1).Take(4))
    End Sub

    ' Two coupons of a printer under one reduction Z give the printer's line, the reduction's line
    ' with its net sale, the product's line, a line per coupon with its values and the totals, and
    ' what the reduction's net sale differs from the coupons'.
    <Fact>
    Public Sub ReducaoZ_GravaCuponsDaReducaoComDiferenca()
        Conectar()
        Dim limpar = Sub()
                         ' Coupon items, coupons, the Z, then the printer.
                         Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN (?, ?)", 9801, 9802)
                         Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV IN (?, ?)", 9801, 9802)
                         Executar("DELETE FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_LANCAMENTO = ?", 9801)
                         Executar("DELETE FROM DBO.TBL_PDV_IMPRESSORAS WHERE CD_IMPRESSORA = ?", 98)
                     End Sub
        limpar()
        Executar("INSERT INTO DBO.TBL_PDV_IMPRESSORAS (CD_IMPRESSORA, DS_IMPRESSORA) VALUES (?, 'ECF 98')", 98)
        ' Z 9801 of printer 98 on 15/10 with a net sale of 31.
        Executar("INSERT INTO DBO.TBL_PDV_REDUCAO_Z (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_IMPRESSORA, DT_MOVIMENTO, VL_VENDA_LIQUIDA) VALUES (?, 1, 1, 98, '2025-10-15', 31)", 9801)
        ' Coupons 801 and 802 to customer 2, under printer 98 and Z 9801.
        Executar("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_STATUS, CD_IMPRESSORA, CD_REDUCAO_Z, DT_CUPOM_FISCAL, NR_CUPOM_FISCAL) VALUES " &
                 "(?, 1, 1, 2, 2, 98, 9801, '2025-10-15', 801), (?, 1, 1, 2, 2, 98, 9801, '2025-10-15', 802)", 9801, 9802)
        ' 2 × 10 = 20 with ICMS 3.6, and 1 × 10 = 10 with 1.8, both at 18%.
        Executar("INSERT INTO DBO.TBL_PDV_ITENS (CD_PDV, CD_ITEM, CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, AL_ICMS, VL_ICMS) VALUES " &
                 "(?, 1, 9801, 'SABAO 98', 2, 10, 20, 18, 3.6), (?, 1, 9801, 'SABAO 98', 1, 10, 10, 18, 1.8)", 9801, 9802)

        ' Type 15 over October.
        Dim linhas = Exportar(15, Path.Combine(Path.GetTempPath(), "jalneMex_reducaoz"), "01/10/2025")
        limpar()

        Dim impressora = Array.IndexOf(linhas, "|1|98|ECF 98|")
        ' Coupons total 3 units and 30, with ICMS 3.6 + 1.8 = 5.4. The |9| line adds the Z's 31,
        ' |10| the difference 31 − 30 = 1, and |7| the 30 at rate 18. The coupon lines are sorted.
        Assert.Equal({"|2|9801|15/10/2025|31,0000|",
                      "|3|9801|SABAO 98",
                      "|4|1|801|15/10/2025|2-CONSUMIDOR FINAL|2,0000|20,0000|18,0000|3,6000|0,0000|20,0000|",
                      "|4|1|802|15/10/2025|2-CONSUMIDOR FINAL|1,0000|10,0000|18,0000|1,8000|0,0000|10,0000|",
                      "|5|3,0000|30,0000|0|5,4000|0,0000|30,0000|",
                      "|9|3,0000|30,0000|5,4000|0,0000|30,0000|31,0000",
                      "|10|1,0000",
                      "|7|18,0000|30,0000|"},
                     linhas.Skip(impressora + 1).Take(2).Concat(linhas.Skip(impressora + 3).Take(2).OrderBy(Function(l) l, StringComparer.Ordinal)).Concat(linhas.Skip(impressora + 5).Take(4)))
    End Sub

    ' Two coupons of a product in the period give the product's line, a line per coupon with its
    ' value, ICMS base, rate and tax, and the product's and the file's totals; a return of it on
    ' another note (document type of return 7) gives the returns' section and what is left.
    <Fact>
    Public Sub CupomFiscalConferencia_GravaCuponsEDevolucoesDoProduto()
        Conectar()
        Dim limpar = Sub()
                         Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN (?, ?)", 9811, 9812)
                         Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV IN (?, ?)", 9811, 9812)
                         Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = ?", 9811)
                         Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = ?", 9811)
                         ' Document type 98 is removed along with the notes that use it.
                         Executar("DELETE FROM DBO.TBL_TIPO_DOCUMENTOS WHERE CD_TIPODOCUMENTO = ?", 98)
                         ' The file reads every user's run rows (SRE_TMP_FATURAMENTO), so those
                         ' other exports left (Michelin's, under another user) go first.
                         Executar("DELETE FROM DBO.TMP_FATURAMENTO")
                         ' The returns' temporary table is cleared whole as well, every user's
                         ' rows with it.
                         Executar("DELETE FROM DBO.TMP_FATURAMENTO_DEVOLUCOES")
                     End Sub
        limpar()
        ' Type 98 with return type 7 and NF-e finality 4.
        Executar("INSERT INTO DBO.TBL_TIPO_DOCUMENTOS (CD_TIPODOCUMENTO, DS_TIPODOCUMENTO, CD_TIPO_DEVOLUCAO, NR_FINALIDADE_NFE) VALUES (?, 'DEVOLUCAO DE VENDA', 7, 4)", 98)
        ' Note 813 of type 98 to customer 2 on 18/10.
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_STATUS, CD_TIPODOCUMENTO, NR_FINALIDADE_NFE, DT_EMISSAO, NR_DOCUMENTO) VALUES (?, 1, 1, 2, 2, 98, 4, '2025-10-18', 813)", 9811)
        ' 1 × 10 with base 10 and ICMS 1.8, CFOP 1.202.
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_NOTA, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_CFOP, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_BASE_ICMS, AL_ICMS, VL_ICMS) VALUES (?, 1, 9811, 'DETERGENTE 98', '1.202', 1, 10, 10, 10, 18, 1.8)", 9811)
        ' Coupons 811 on 16/10 and 812 on 17/10, both to customer 2.
        Executar("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_STATUS, DT_CUPOM_FISCAL, NR_CUPOM_FISCAL) VALUES " &
                 "(?, 1, 1, 2, 2, '2025-10-16', 811), (?, 1, 1, 2, 2, '2025-10-17', 812)", 9811, 9812)
        ' 2 × 10 = 20 (ICMS 3.6) and 1 × 10 = 10 (ICMS 1.8), CFOP 5.102.
        Executar("INSERT INTO DBO.TBL_PDV_ITENS (CD_PDV, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_CFOP, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_BASE_ICMS, AL_ICMS, VL_ICMS) VALUES " &
                 "(?, 1, 9811, 'DETERGENTE 98', '5.102', 2, 10, 20, 20, 18, 3.6), (?, 1, 9811, 'DETERGENTE 98', '5.102', 1, 10, 10, 10, 18, 1.8)", 9811, 9812)

        ' Type 16 over October.
        Dim linhas = Exportar(16, Path.Combine(Path.GetTempPath(), "jalneMex_cupons"), "01/10/2025")
        limpar()

        Dim produto = Array.IndexOf(linhas, "|1|9811|DETERGENTE 98")
        ' Product totals: value 30, base 30, rate 18, ICMS 5.4.
        Assert.Equal({"|2|9811|16/10/2025|811|2|CONSUMIDOR FINAL|5.102|20,0000|20,0000|18,0000|3,6000|0,0000|0,0000|",
                      "|2|9812|17/10/2025|812|2|CONSUMIDOR FINAL|5.102|10,0000|10,0000|18,0000|1,8000|0,0000|0,0000|",
                      "|3|30,0000|30,0000|18,0000|5,4000|0,0000|0,0000|"}, linhas.Skip(produto + 1).Take(3))
        ' The returns' section opens with its own product line, |11|.
        Dim devolucao = Array.IndexOf(linhas, "|11|9811|DETERGENTE 98")
        Assert.Equal({"|12|9811|18/10/2025|813|2|CONSUMIDOR FINAL|1.202|10,0000|10,0000|18,0000|1,8000|0,0000|0,0000|",
                      "|13|10,0000|10,0000|18,0000|1,8000|0,0000|0,0000|"}, linhas.Skip(devolucao + 1).Take(2))
        ' Second to last: the returns' totals for the file.
        Assert.Equal("|14|10,0000|10,0000|18,0000|1,8000|0,0000|0,0000|", linhas(linhas.Length - 2))
        ' Last: 30 sold, 10 returned, 30 − 10 = 20 left.
        Assert.Equal("|20|30,0000|10,0000|20,0000|", linhas.Last())
    End Sub

    ' A sales note of two items and a purchase note of the period give a line per document with its
    ' origin, date and entity, a line per item with its taxes, and the document's totals. An other
    ' note goes under ENO or OUS by its document type's operation, whatever its NF-e emission type
    ' (an entry, type 5, issued normally; an exit, type 1, in contingency), and is a document apart
    ' from a purchase of the same code and number. A till receipt of the final day, at its time, is in.
    <Fact>
    Public Sub RelatorioFiscal_GravaNotasDeSaidaEEntradaComImpostos()
        Conectar()
        Dim limpar = Sub()
                         Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 9821)
                         Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9821)
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = ?", 9821)
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = ?", 9821)
                         ' Both emitted notes, 9823 and 9821, with their items.
                         Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA IN (?, ?)", 9823, 9821)
                         Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA IN (?, ?)", 9823, 9821)
                         Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = ?", 9821)
                         Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = ?", 9821)
                     End Sub
        limpar()
        ' 9823 (entity 4, type 5, emission 1) is expected under ENO. 9821 (entity 2, type 1,
        ' emission 5) is expected under OUS and bears number 822, the same as the purchase.
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_STATUS, DT_EMISSAO, NR_DOCUMENTO, CD_TIPODOCUMENTO, NR_TIPO_NFE) VALUES " &
                 "(?, 1, 1, 4, 2, '2025-10-22', 823, 5, 1), (?, 1, 1, 2, 2, '2025-10-23', 822, 1, 5)", 9823, 9821)
        ' 10 × 5 = 50 and 4 × 3.5 = 14.
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_NOTA, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL) VALUES " &
                 "(?, 1, 9821, 'CANETA 98', 'UN', 10, 5, 50), (?, 1, 9822, 'LAPIS 98', 'UN', 4, 3.5, 14)", 9823, 9821)
        ' Sale 821 to customer 2 on 21/10.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_STATUS, DT_EMISSAO, NR_DOCUMENTO) VALUES (?, 1, 1, 2, 2, '2025-10-21', 821)", 9821)
        ' 4 × 5 = 20 with ICMS 3.6, PIS 0.33, COFINS 1.52 and IPI 1; 10 × 1 = 10 with ICMS 1.8.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_ICMS, VL_PIS, VL_COFINS, VL_IPI) VALUES " &
                 "(?, 1, 9821, 'CANETA 98', 'UN', 4, 5, 20, 3.6, 0.33, 1.52, 1), (?, 2, 9822, 'LAPIS 98', 'UN', 10, 1, 10, 1.8, 0, 0, 0)", 9821, 9821)
        ' Purchase 9821, number 822, from supplier 4, entered 03/10, the date its line carries.
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, CD_STATUS, DT_EMISSAO, DT_ENTRADA, NR_DOCUMENTO) VALUES (?, 1, 1, 4, 2, '2025-10-02', '2025-10-03', 822)", 9821)
        ' 2 CX at 30 = 60, with ICMS 7.2 and freight 5.
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (CD_ENTRADA, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_ICMS, VL_FRETENF) VALUES (?, 1, 9821, 'CANETA 98', 'CX', 2, 30, 60, 7.2, 5)", 9821)
        ' Till receipt 824 at 14:30 on 31/10.
        Executar("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_EMPRESA, CD_FILIAL, CD_STATUS, CD_CLIENTE, DT_CUPOM_FISCAL, NR_CUPOM_FISCAL) VALUES (?, 1, 1, 2, 2, '2025-10-31 14:30', 824)", 9821)
        Executar("INSERT INTO DBO.TBL_PDV_ITENS (CD_PDV, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL) VALUES (?, 1, 9821, 'CANETA 98', 'UN', 1, 5, 5)", 9821)

        ' Type 9 over October.
        Dim linhas = Exportar(9, Path.Combine(Path.GetTempPath(), "jalneMex_fiscal"), "01/10/2025")
        limpar()

        Dim venda = Array.FindIndex(linhas, Function(l) l.StartsWith("|1|1|821|"))
        ' The ENC prefix picks the purchase rather than the other note numbered 822. Sale totals:
        ' ICMS 3.6 + 1.8 = 5.4, PIS 0.33, COFINS 1.52, IPI 1, quantity 14, products 30, total 30 +
        ' 1 = 31.
        Dim compra = Array.FindIndex(linhas, Function(l) l.StartsWith("|1|1|822|ENC|"))
        ' The note's items come in no order of their own (the program's query has no ORDER BY).
        Assert.Equal({"|1|1|821|NFV|21/10/2025|CONSUMIDOR FINAL|",
                      "|2||9821|CANETA 98|UN|5,0000|4,0000|0,0000|3,6000|0,0000|0,3300|1,5200|0,0000|",
                      "|2||9822|LAPIS 98|UN|1,0000|10,0000|0,0000|1,8000|0,0000|0,0000|0,0000|0,0000|",
                      "|3|5,4000|0,0000|0,3300|1,5200|0,0000|0,0000|1,0000|0,0000|0,0000|14,0000|30,0000|0,0000|31,0000|"},
                     linhas.Skip(venda).Take(1).Concat(linhas.Skip(venda + 1).Take(2).OrderBy(Function(l) l, StringComparer.Ordinal)).Concat(linhas.Skip(venda + 3).Take(1)))
        ' Purchase totals: ICMS 7.2, freight 5, quantity 2, products 60, total 60 + 5 = 65.
        Assert.Equal({"|1|1|822|ENC|03/10/2025|ESCRITORIO CONTABIL PADRAO|",
                      "|2||9821|CANETA 98|CX|30,0000|2,0000|0,0000|7,2000|0,0000|0,0000|0,0000|0,0000|",
                      "|3|7,2000|0,0000|0,0000|0,0000|0,0000|5,0000|0,0000|0,0000|0,0000|2,0000|60,0000|0,0000|65,0000|"}, linhas.Skip(compra).Take(3))
        Assert.Contains("|1|1|823|ENO|22/10/2025|ESCRITORIO CONTABIL PADRAO|", linhas)
        Assert.Contains("|1|1|822|OUS|23/10/2025|CONSUMIDOR FINAL|", linhas)
        Assert.Contains("|1|1|824|PDV|31/10/2025|CONSUMIDOR FINAL|", linhas)
    End Sub

    ' An entry note whose entity is not registered is left out, and the file still ends with the
    ' grand totals.
    <Fact>
    Public Sub RelatorioFiscal_DeixaForaANotaSemEntidade()
        Conectar()
        Dim limpar = Sub()
                         Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = ?", 9825)
                         Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = ?", 9825)
                     End Sub
        limpar()
        ' Entity 9899 is never inserted, so the note has no registered entity.
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_STATUS, DT_EMISSAO, NR_DOCUMENTO, CD_TIPODOCUMENTO, NR_TIPO_NFE) VALUES (?, 1, 1, 9899, 2, '2025-10-22', 825, 5, 1)", 9825)
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_NOTA, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL) VALUES (?, 1, 9821, 'CANETA 98', 'UN', 10, 5, 50)", 9825)

        ' Type 9 over October.
        Dim linhas = Exportar(9, Path.Combine(Path.GetTempPath(), "jalneMex_fiscal_entidade"), "01/10/2025")
        limpar()

        ' No line for note 825 at all.
        Assert.DoesNotContain(linhas, Function(l) l.Contains("|825|ENO|"))
        ' The grand totals line still closes the file.
        Assert.StartsWith("|9|", linhas.Last())
    End Sub

    ' A sale of 3 of a product whose last purchase, before the period, paid ICMS ST on 10 gives the
    ' customer's state, the sale's line with that purchase and the ST to refund for the 3 sold.
    <Fact>
    Public Sub RessarcimentoIcms_GravaVendaComAUltimaCompraEOStARessarcir()
        Conectar()
        Dim limpar = Sub()
                         Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 9831)
                         Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9831)
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = ?", 9831)
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = ?", 9831)
                     End Sub
        limpar()
        ' Sale 831, series 1, to customer 4 on 22/10.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_STATUS, DT_EMISSAO, NR_DOCUMENTO, NR_SERIE_NF) VALUES (?, 1, 1, 4, 2, '2025-10-22', 831, '1')", 9831)
        ' 3 × 50 = 150 with ICMS 27.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_ICMS) VALUES (?, 1, 9831, 'TINTA 98', 'GL', 3, 50, 150, 27)", 9831)
        ' Purchase 832, series 2, from supplier 1, entered 10/09, before the period.
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, CD_STATUS, DT_EMISSAO, DT_ENTRADA, NR_DOCUMENTO, NR_SERIE_DANFE) VALUES (?, 1, 1, 1, 2, '2025-09-09', '2025-09-10', 832, '2')", 9831)
        ' 10 at 30 with ICMS 36, ST 20, margin 40 and IPI 15.
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (CD_ENTRADA, CD_ITEM, CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_ICMS, VL_ICMS_SUBST, AL_MARGEM_SUBST, VL_IPI) VALUES (?, 1, 9831, 'TINTA 98', 10, 30, 300, 36, 20, 40, 15)", 9831)

        ' Type 10 over October.
        Dim linhas = Exportar(10, Path.Combine(Path.GetTempPath(), "jalneMex_ressarcimento"), "01/10/2025")
        limpar()

        ' The sale line is found by its date and number/series prefix.
        Dim venda = Array.FindIndex(linhas, Function(l) l.StartsWith("|2|22/10/2025|831/1|"))
        ' The line before the sale names the customer's state. The sale line carries the
        ' purchase's 10/09 and 832/2, the supplier's CNPJ, unit 30, IPI 15, margin 40, ICMS 36 and
        ' ST 20, and ST to refund of 20 / 10 × 3 = 6.
        Assert.Equal({"|1| ----SP ----",
                      "|2|22/10/2025|831/1|9831|TINTA 98|3,0000|150,0000|-------|10/09/2025|832/2|11.222.333/0001-81|30,0000|15,0000|40,0000|36,0000|20,0000|6,0000|"},
                     linhas.Skip(venda - 1).Take(2))
    End Sub

    ' A purchase note's cost split and a receivable's split of the period under one management account
    ' and cost centre give the account's line, a line per split with its supplier or customer,
    ' percentage and value (the purchase going out, the receivable coming in), and the account's
    ' totals; the cost centres' file lists the same splits under the centre (which has no name here).
    <Fact>
    Public Sub CustosContaGerencial_GravaDesdobramentosDaConta()
        Conectar()
        Dim limpar = Sub()
                         ' Only splits of origins 1 and 4 under launch 9841.
                         Executar("DELETE FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE CD_LANCAMENTO = ? AND CD_ORIGEM IN (1, 4)", 9841)
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = ?", 9841)
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = ?", 9841)
                         Executar("DELETE FROM DBO.TBL_CONTABIL_PLANO_CONTAS_GERENCIAL WHERE CD_CONTA_GERENCIAL = ?", 9841)
                     End Sub
        limpar()
        ' Account 9841, classified 3.1.
        Executar("INSERT INTO DBO.TBL_CONTABIL_PLANO_CONTAS_GERENCIAL (CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO) VALUES (?, 'MANUTENCAO 98', '3.1')", 9841)
        ' Purchase 841 from supplier 4 on 06/10.
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_STATUS, CD_FORNECEDOR, DT_ENTRADA, NR_DOCUMENTO) VALUES (?, 1, 1, 2, 4, '2025-10-06', 841)", 9841)
        ' Receivable 842 to customer 1 on 07/10.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, DT_EMISSAO, NR_DOCUMENTO, DS_REFERENTE) VALUES (?, 1, 1, 1, '2025-10-07', 842, 'SERVICO')", 9841)
        ' Origin 1 splits 60% of purchase 841, worth 120; origin 4 splits 100% of receivable 842,
        ' worth 75.5.
        Executar("INSERT INTO DBO.TBL_CUSTOS_DESDOBRADOS (CD_LANCAMENTO, CD_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_CONTA_GERENCIAL, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_CUSTO) VALUES " &
                 "(?, 1, 1, 1, 1, 9841, '2025-10-06', 841, 60, 120), (?, 4, 1, 1, 1, 9841, '2025-10-07', 842, 100, 75.5)", 9841, 9841)
        ' Both splits are given centre 98, the one the second file groups them under.
        Executar("UPDATE DBO.TBL_CUSTOS_DESDOBRADOS SET CD_CENTRO_CUSTO = 98 WHERE CD_LANCAMENTO = ? AND CD_ORIGEM IN (1, 4)", 9841)

        ' Type 11, then type 12, each into its own folder.
        Dim linhas = Exportar(11, Path.Combine(Path.GetTempPath(), "jalneMex_custos"), "01/10/2025")
        Dim centros = Exportar(12, Path.Combine(Path.GetTempPath(), "jalneMex_centros"), "01/10/2025")
        limpar()

        ' The purchase's 120 goes in the outgoing column and the receivable's 75.5 in the
        ' incoming; totals are 75.5 in and 120 out.
        Dim movimentos = {"|2|1|841|06/10/2025||ESCRITORIO CONTABIL PADRAO|60,0000|0,0000|120,0000|",
                          "|2|1|842|07/10/2025||EMPRESA PADRAO LTDA|100,0000|75,5000|0,0000|",
                          "|3|75,5000|120,0000|"}
        ' +1 starts after each header; centre 98 has no name, so its header is |1|98||.
        Dim custo = Array.IndexOf(linhas, "|1|9841|MANUTENCAO 98") + 1, centro = Array.IndexOf(centros, "|1|98||") + 1
        ' Split lines are sorted, and the totals line is taken after them.
        Assert.Equal(movimentos, linhas.Skip(custo).Take(2).OrderBy(Function(l) l, StringComparer.Ordinal).Concat(linhas.Skip(custo + 2).Take(1)))
        Assert.Equal(movimentos, centros.Skip(centro).Take(2).OrderBy(Function(l) l, StringComparer.Ordinal).Concat(centros.Skip(centro + 2).Take(1)))
    End Sub

    ' An account that held 100 before the period, a receipt of 150,25 on the 10th and a payment of 40
    ' on the 20th give the account's line, each day's opening balance, its movement with its origin
    ' and sign, the day's total and closing balance, and the final balance.
    <Fact>
    Public Sub ExtratoContaCorrente_GravaMovimentosESaldosDaConta()
        Conectar()
        Dim limpar = Sub()
                         ' Settlements and titles, then the daily entry and the account.
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = ?", 9851)
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = ?", 9851)
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS WHERE CD_LANCAMENTO = ?", 9851)
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE CD_LANCAMENTO = ?", 9851)
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_LANCAMENTO = ?", 9851)
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE WHERE CD_CONTA_CORRENTE = ?", 9851)
                     End Sub
        limpar()
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE (CD_CONTA_CORRENTE, DS_CONTA_CORRENTE) VALUES (?, 'BANCO 98')", 9851)
        ' A daily entry of 100 on 15/09, before the period, gives the opening 100.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CONTA_CORRENTE, DT_LANCAMENTO, DS_REFERENTE, VL_ENTRADA, VL_SAIDA) VALUES (?, 1, 1, 9851, '2025-09-15', 'DEPOSITO', 100, 0)", 9851)
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, DT_EMISSAO, NR_DOCUMENTO, NR_PARCELAS, DS_REFERENTE) VALUES (?, 1, 1, 1, '2025-10-01', 851, 1, 'VENDA 851')", 9851)
        ' A receipt of 150.25 on 10/10 into account 9851, with accounting account 11.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS (CD_LANCAMENTO, NR_PARCELA, CD_EMPRESA, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, DT_PAGAMENTO, VL_PAGAMENTO) VALUES (?, 1, 1, 9851, 11, '2025-10-10', 150.25)", 9851)
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_APAGAR (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, DT_EMISSAO, NR_DOCUMENTO, NR_PARCELAS, DS_REFERENTE) VALUES (?, 1, 1, 4, '2025-10-02', 852, 1, 'ALUGUEL 852')", 9851)
        ' A payment of 40 on 20/10 from account 9851, with accounting account 22.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS (CD_LANCAMENTO, NR_PARCELA, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, DT_PAGAMENTO, VL_PAGAMENTO) VALUES (?, 1, 9851, 22, '2025-10-20', 40)", 9851)

        ' Type 5 over October.
        Dim linhas = Exportar(5, Path.Combine(Path.GetTempPath(), "jalneMex_extrato"), "01/10/2025")
        limpar()

        ' 10/10 opens at 100 and closes at 100 + 150.25 = 250.25; 20/10 opens at 250.25 and closes
        ' at 250.25 − 40 = 210.25, the final balance. The origins are CRB and CPB.
        Assert.Equal({"|1|9851|BANCO 98", "|2|100,0000|",
                      "|3|1|11|CRB|9851|10/10/2025|VENDA 851|150,2500|+|", "|4|150,2500||5|250,2500|",
                      "|2|250,2500|", "|3|1|22|CPB|9851|20/10/2025|ALUGUEL 852|-40,0000|-|", "|4|-40,0000||5|210,2500|",
                      "|9|210,2500"}, linhas.Skip(Array.IndexOf(linhas, "|1|9851|BANCO 98")).Take(8))
    End Sub

    ' Two suppliers' purchase orders of one product in the period give the product's line, a line
    ' per order with its supplier, quantity and value, and the product's and the file's totals.
    <Fact>
    Public Sub OrdemCompra_GravaOrdensDoProdutoPorFornecedor()
        Conectar()
        Dim limpar = Sub()
                         ' Items, orders, then suppliers.
                         Executar("DELETE FROM DBO.TBL_COMPRAS_ORDEM_COMPRA_ITENS WHERE CD_ORDEM_COMPRA IN (?, ?)", 9861, 9862)
                         Executar("DELETE FROM DBO.TBL_COMPRAS_ORDEM_COMPRA WHERE CD_ORDEM_COMPRA IN (?, ?)", 9861, 9862)
                         Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE IN (?, ?)", 9861, 9862)
                     End Sub
        limpar()
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE) VALUES (?, 'FORNECEDOR 9861'), (?, 'FORNECEDOR 9862')", 9861, 9862)
        ' Order 9861 on 06/10 and 9862 on 31/10, the last day.
        Executar("INSERT INTO DBO.TBL_COMPRAS_ORDEM_COMPRA (CD_ORDEM_COMPRA, CD_EMPRESA, CD_FILIAL, CD_STATUS, CD_ENTIDADE, DT_EMISSAO) VALUES " &
                 "(?, 1, 1, 1, 9861, '2025-10-06'), (?, 1, 1, 1, 9862, '2025-10-31')", 9861, 9862)
        ' 10 × 30 = 300 and 4 × 32.5 = 130.
        Executar("INSERT INTO DBO.TBL_COMPRAS_ORDEM_COMPRA_ITENS (CD_ORDEM_COMPRA, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL) VALUES " &
                 "(?, 1, 9861, 'CIMENTO 98', 'SC', 10, 30, 300), (?, 1, 9861, 'CIMENTO 98', 'SC', 4, 32.5, 130)", 9861, 9862)

        ' Type 7 over October.
        Dim linhas = Exportar(7, Path.Combine(Path.GetTempPath(), "jalneMex_ordem_compra"), "01/10/2025")
        limpar()

        Dim produto = Array.IndexOf(linhas, "|1|9861|CIMENTO 98")
        ' The two order lines are sorted by supplier.
        Assert.Equal({"|2|1|9861|9861|FORNECEDOR 9861|10,0000|300,0000|", "|2|1|9862|9862|FORNECEDOR 9862|4,0000|130,0000|"},
                     linhas.Skip(produto + 1).Take(2).OrderBy(Function(l) l))
        ' 10 + 4 = 14 and 300 + 130 = 430.
        Assert.Equal("|3|14,0000|430,0000", linhas(produto + 3))
    End Sub

    ' Two customers' requisitions of the period, one with a product and a service, give a line
    ' per customer, its requisition with date, status, quantity and value, the customer's totals
    ' and the file's.
    <Fact>
    Public Sub RequisicaoCliente_GravaRequisicoesDeCadaCliente()
        Conectar()
        Dim limpar = Sub()
                         ' Services and items before requisitions, then status and customers.
                         Executar("DELETE FROM DBO.TBL_REQUISICAO_SERVICOS WHERE CD_REQUISICAO IN (?, ?)", 9871, 9872)
                         Executar("DELETE FROM DBO.TBL_REQUISICAO_ITENS WHERE CD_REQUISICAO IN (?, ?)", 9871, 9872)
                         Executar("DELETE FROM DBO.TBL_REQUISICAO WHERE CD_REQUISICAO IN (?, ?)", 9871, 9872)
                         Executar("DELETE FROM DBO.TBL_STATUS_GLOBAL WHERE CD_STATUS = ?", 98)
                         Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE IN (?, ?)", 9871, 9872)
                     End Sub
        limpar()
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE) VALUES (?, 'CLIENTE 9871'), (?, 'CLIENTE 9872')", 9871, 9872)
        ' Status 98, named ABERTA, printed as 98-ABERTA.
        Executar("INSERT INTO DBO.TBL_STATUS_GLOBAL (CD_STATUS, DS_STATUS) VALUES (?, 'ABERTA')", 98)
        ' 9871 on 03/10, delivering 09/10; 9872 on 31/10, delivering 05/11.
        Executar("INSERT INTO DBO.TBL_REQUISICAO (CD_REQUISICAO, CD_EMPRESA, CD_FILIAL, CD_STATUS, CD_ENTIDADE, DT_EMISSAO, DT_ENTREGA) VALUES " &
                 "(?, 1, 1, 98, 9871, '2025-10-03', '2025-10-09'), (?, 1, 1, 98, 9872, '2025-10-31', '2025-11-05')", 9871, 9872)
        ' 3 × 20 = 60 and 1 × 20 = 20.
        Executar("INSERT INTO DBO.TBL_REQUISICAO_ITENS (CD_REQUISICAO, CD_ITEM, CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL) VALUES " &
                 "(?, 1, 9871, 'TINTA 98', 3, 20, 60), (?, 1, 9871, 'TINTA 98', 1, 20, 20)", 9871, 9872)
        ' A service of 2 × 45 = 90 on requisition 9871.
        Executar("INSERT INTO DBO.TBL_REQUISICAO_SERVICOS (CD_REQUISICAO, CD_ITEM, CD_SERVICO, DS_SERVICO, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL) VALUES (?, 1, 9872, 'PINTURA 98', 2, 45, 90)", 9871)

        Dim linhas = Exportar(14, Path.Combine(Path.GetTempPath(), "jalneMex_requisicao"), "01/10/2025")
        limpar()

        ' 9871 sums product and service, 3 + 2 = 5 and 60 + 90 = 150; the file totals are 5 + 1 =
        ' 6 and 150 + 20 = 170. Everything from the first customer to the end is compared, so
        ' these two customers must be the last written.
        Assert.Equal({"|1|9871|CLIENTE 9871", "|2|1|9871|03/10/2025|09/10/2025|98-ABERTA|5,0000|150,0000|", "|3|5,0000|150,0000|",
                      "|1|9872|CLIENTE 9872", "|2|1|9872|31/10/2025|05/11/2025|98-ABERTA|1,0000|20,0000|", "|3|1,0000|20,0000|",
                      "|9|6,0000|170,0000|"}, linhas.Skip(Array.IndexOf(linhas, "|1|9871|CLIENTE 9871")))
    End Sub

    ' Type 19 (validar estoque): each product whose stock differs from its kardex's last balance
    ' gives a line with both and the difference, one with stock and no kardex a line saying so, one
    ' that agrees no line (as the seed's products, with their opening balance); the last line
    ' counts those that agree and those that do not.
    <Fact>
    Public Sub ValidarEstoque_GravaProdutosComEstoqueDiferenteDoKardex()
        Conectar()
        ' Clears rows from an earlier run.
        Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE WHERE CD_MATERIAL IN (?, ?, ?)", 9941, 9942, 9943)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL IN (?, ?, ?)", 9941, 9942, 9943)
        ' Stock of 5, 7 and 2.
        Executar("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (1, 1, 9941, 5), (1, 1, 9942, 7), (1, 1, 9943, 2)")
        ' 9941 has a balance of 5; 9942 has 6, then 4 under counter 2; 9943 has no kardex row.
        Executar("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_ESTOQUE (CD_ID, CD_CONTADOR, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DT_LANCAMENTO, NR_SALDO) VALUES " &
                 "(99411, 1, 1, 1, 9941, '2025-10-10', 5), (99421, 1, 1, 1, 9942, '2025-10-10', 6), (99422, 2, 1, 1, 9942, '2025-10-11', 4)")

        ' Type 19 with the default date.
        Dim linhas = Exportar(19, Path.Combine(Path.GetTempPath(), "jalneMex_validar_estoque"))

        ' 9941 agrees (5 = 5), so it gives no line. 9942 has stock 7 against the last balance 4 of
        ' row 99422, 7 − 4 = 3. 9943 has stock 2 and no kardex.
        Assert.Equal({"|1|1|9942|7,0000|4,0000|99422|3,0000|", "|2|9943| MATERIAL NÃO ENCONTRADO NA TABELA DE KARDEX | QUANTIDADE NO ESTOQUE: 2,0000"},
                     linhas.Where(Function(l) l.Contains("|994")).OrderBy(Function(l) l, StringComparer.Ordinal).ToArray())
        ' Seed products 1, 2 and 20 appear in neither line shape.
        Assert.DoesNotContain(linhas, Function(l) {"1", "2", "20"}.Any(Function(m) l.StartsWith("|1|1|" & m & "|") OrElse l.StartsWith("|2|" & m & "|")))
        ' The counts line is last.
        Assert.StartsWith("|3|", linhas.Last())
    End Sub

End Class

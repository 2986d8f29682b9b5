Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' frm_Importar_SITEF with its default "Gera Taxas no Caixa Diário" (Sim): each card sale's
' operator fee goes to the cash book as an exit of the fees' account and is posted (origin 2); the
' exclusion of the sales' day then removes the titles (credited later), the fees' entries and their postings.
Public Class SitefTaxasTests

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Usuario = 1
    End Sub

    ' The screen as a user fills it for the file: company, branch, wallets, payment forms, cash
    ' accounts and history 1, the fees' account 3, customer 2, "Gera Taxas no Caixa Diário" Sim and
    ' "Agrupar Lançamentos" at the given index.
    Private Shared Function Preencher(arquivo As String, agrupar As Integer) As frm_Importar_SITEF
        Dim tela As New frm_Importar_SITEF
        For Each nome In {"txt_Empresa", "txt_Filial", "txt_Carteira", "txt_FormaPagamento", "txt_Carteira_Debito", "txt_Forma_Pagamento_Debito", "txt_Carteira_Diversos", "txt_Forma_Pagamento_Diversos",
                          "txt_Conta_Corrente", "txt_Conta_Corrente_Debito", "txt_Conta_Corrente_Diversos", "txt_Historico_Contabil"}
            Campo(Of TextBox)(tela, nome).Text = "1"
        Next
        Campo(Of TextBox)(tela, "txt_Conta_Contabil").Text = "3"
        Campo(Of TextBox)(tela, "txt_Cliente").Text = "2"
        Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = arquivo
        Campo(Of ComboBox)(tela, "cmb_AgruparLcto").SelectedIndex = agrupar
        Campo(Of ComboBox)(tela, "cmb_GeraTaxasCaixaDiario").SelectedIndex = 0
        Return tela
    End Function

    ' Runs one of the screen's buttons as its click does, answering Yes to each question it asks.
    Private Shared Sub Clicar(tela As Form, metodo As String)
        Dim respostas As New Timer With {.Interval = 50}
        AddHandler respostas.Tick, Sub()
                                       For Each janela As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           If janela.Modal Then janela.DialogResult = DialogResult.Yes
                                       Next
                                   End Sub
        respostas.Start()
        Try
            tela.GetType().GetMethod(metodo, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tela, {Nothing, EventArgs.Empty})
        Finally
            respostas.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub Importacao_GeraTaxas_LancaEContabilizaATaxaDeCadaVenda()
        Dim arquivo = Path.Combine(Path.GetTempPath(), "jalneMex_sitef_taxas.txt")
        File.WriteAllLines(arquivo, {"0;SITEF",
            "1;1;1;20251030;R1;X;98601;986001;10000;0;9800;20251130;1;C;0;0;0;0;0;0;200",
            "1;1;1;20251030;R1;X;98602;986002;5000;0;4900;20251031;1;D;0;0;0;0;0;0;100",
            "9"})
        Dim apagar = Sub()
                         Executar("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_ORIGEM = 2 AND CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE NR_DOCUMENTO IN (98601, 98602))")
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE NR_DOCUMENTO IN (98601, 98602)")
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE NR_SITEF_NSU IN (986001, 986002))")
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE NR_SITEF_NSU IN (986001, 986002)")
                     End Sub
        apagar()

        Dim tela = Preencher(arquivo, 0)
        Clicar(tela, "btn_Executar_Click")
        Dim taxas As New List(Of String)
        Dim gravados As New ADODB.Recordset
        gravados.Open("SELECT d.NR_DOCUMENTO, d.VL_SAIDA, c.CD_CONTA_DEBITO, c.CD_CONTA_CREDITO, c.VL_LANCAMENTO FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS d " &
                      "LEFT JOIN DBO.TBL_CONTABIL_LANCAMENTOS_CTB c ON c.CD_ORIGEM = 2 AND c.CD_LANCAMENTO = d.CD_LANCAMENTO WHERE d.NR_DOCUMENTO IN (98601, 98602) ORDER BY d.NR_DOCUMENTO", Variaveis.CnBanco)
        Do Until gravados.EOF
            taxas.Add(String.Join("|", Enumerable.Range(0, gravados.Fields.Count).Select(Function(i) CStr(gravados.Fields(i).Value & ""))))
            gravados.MoveNext()
        Loop
        Dim titulos = CInt(Variaveis.CnBanco.Execute("SELECT COUNT(*) FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE NR_SITEF_NSU IN (986001, 986002)").Fields(0).Value)

        ' Excluding the sales' day (Excluir Dados, Executar) leaves none of the import's rows.
        Dim caixa = Variaveis.CnBanco.Execute("SELECT MIN(CD_LANCAMENTO), MAX(CD_LANCAMENTO) FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE NR_DOCUMENTO IN (98601, 98602)")
        Dim lancamentos = caixa.Fields(0).Value & " AND " & caixa.Fields(1).Value
        Campo(Of TextBox)(tela, "txt_DtInicial").Text = "30/10/2025"
        Campo(Of TextBox)(tela, "txt_DtFinal").Text = "30/10/2025"
        Clicar(tela, "btn_ExecutarExclusao_Click")
        Dim restantes = CInt(Variaveis.CnBanco.Execute("SELECT (SELECT COUNT(*) FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE NR_SITEF_NSU IN (986001, 986002)) + " &
                                                        "(SELECT COUNT(*) FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE NR_DOCUMENTO IN (98601, 98602)) + " &
                                                        "(SELECT COUNT(*) FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_ORIGEM = 2 AND CD_LANCAMENTO BETWEEN " & lancamentos & ")").Fields(0).Value)
        apagar()

        Assert.Equal(2, titulos)
        Assert.Equal(0, restantes)
        ' The fee's account (3) is debited, the cash account's ledger account (1) credited.
        Assert.Equal({"98601|2,0000|3|1|2,0000", "98602|1,0000|3|1|1,0000"}, taxas)
    End Sub

    ' Grouped ("Agrupar Lançamentos" Sim), a day's fees go to the cash book once: the same file
    ' imported again, its sale launched a month after its emission, adds no second entry.
    <Fact>
    Public Sub ImportacaoAgrupada_Repetida_NaoDuplicaATaxaNoCaixa()
        Dim arquivo = Path.Combine(Path.GetTempPath(), "jalneMex_sitef_agrupado.txt")
        File.WriteAllLines(arquivo, {"0;SITEF", "1;1;1;20251029;R1;X;98701;987001;10000;0;9800;20251129;1;C;0;0;0;0;0;0;200", "9"})
        Dim importados = " WHERE DS_OBS LIKE 'Importacao Dados Via Arquivo SITEF (" & arquivo & ")%'"
        Dim apagar = Sub()
                         Executar("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_ORIGEM = 2 AND CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS" & importados & ")")
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS" & importados)
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER" & importados & ")")
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER" & importados)
                     End Sub
        apagar()

        Dim tela = Preencher(arquivo, 1)
        Clicar(tela, "btn_Executar_Click")
        Clicar(tela, "btn_Executar_Click")
        Dim caixa = CInt(Variaveis.CnBanco.Execute("SELECT COUNT(*) FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS" & importados).Fields(0).Value)
        Dim titulos = CInt(Variaveis.CnBanco.Execute("SELECT COUNT(*) FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER" & importados).Fields(0).Value)
        apagar()

        Assert.Equal(1, titulos)
        Assert.Equal(1, caixa)
    End Sub

End Class

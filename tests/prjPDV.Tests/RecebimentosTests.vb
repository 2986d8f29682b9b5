Imports Xunit

''' <summary>
''' The receivables window (frm_Financeiro_Baixa_Titulos) as the seed's ADMIN opens it from the main
''' window, behind the licence check (Programa): the seed's open titles of customer 6 listed with the
''' window's search key, the titles the search hands to the settling (TMP_FINANCEIRO_TITULOS_ABAIXAR),
''' and what a settlement wrote, read back from the database.
''' </summary>
Public Class RecebimentosTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Shared Sub Listar(Logon As Form)
        Programa.Principal().Show()
        Dim Titulos = ClientesTests.Janela("frm_Financeiro_Baixa_Titulos")
        ClientesTests.Abrir(Titulos)
        Application.DoEvents()
        ClientesTests.Tecla(Titulos, "Cd_Pesquisar")
        For Each Linha As DataGridViewRow In CType(Titulos.Controls.Find("dgv_Contas_AReceber", True).Single(), DataGridView).Rows
            Programa.Anotar(String.Format("Título: {0}/{1} {2} {3:0.00}", Linha.Cells("CD_LANCAMENTO").Value, Linha.Cells("NR_PARCELA").Value, Linha.Cells("DS_CLIENTE").Value, Linha.Cells("VL_SALDO").Value))
        Next
        Dim Linhas As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
        Linhas.Open("SELECT CD_LANCAMENTO, NR_PARCELA, CD_ENTIDADE, VL_SALDO FROM DBO.TMP_FINANCEIRO_TITULOS_ABAIXAR WHERE CD_USUARIO = 1 AND X_CONTAS_CP = false ORDER BY CD_LANCAMENTO", VendaTests.Banco())
        Do Until Linhas.EOF
            Programa.Anotar(String.Format("A baixar: {0}/{1} cliente {2} {3:0.00}", Linhas.Fields(0).Value, Linhas.Fields(1).Value, Linhas.Fields(2).Value, Linhas.Fields(3).Value))
            Linhas.MoveNext()
        Loop
        Linhas.Close()
    End Sub

    ' Answers the settling windows once their load, which lets messages through, is over: the
    ' settlement (the currency given typed, the amount typed, saved with F-key Salvar, closed) and
    ' its non-fiscal receipt (the amount due handed over in the first payment form, confirmed).
    Friend Shared Function Responder(Optional Moeda As String = "") As Timer
        Dim Vistas As New List(Of Form)
        Dim Relogio As New Timer With {.Interval = 200}
        AddHandler Relogio.Tick, Sub()
                                     For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso Not Vistas.Contains(x)).ToArray()
                                         If New Diagnostics.StackTrace().GetFrames().Any(Function(q) q.GetMethod().Name = f.Name & "_Load") Then Continue For
                                         If f.Name = "frm_Financeiro_Baixa_Titulos_Baixa" Then
                                             Vistas.Add(f)
                                             If Moeda <> "" Then ClientesTests.Digitar(f, "txt_Moeda", Moeda)
                                             ClientesTests.Digitar(f, "txt_VlRecebido", ClientesTests.Texto(f, "ed_VlSaldo"))
                                             ' Posted, so that the timer keeps ticking in the receipt window the saving opens.
                                             f.BeginInvoke(New MethodInvoker(Sub()
                                                                                 ClientesTests.Tecla(f, "Cd_Salvar")
                                                                                 ClientesTests.Tecla(f, "Cd_Sair")
                                                                             End Sub))
                                         ElseIf f.Name = "frm_Financeiro_Baixa_Titulos_Baixa_Documento_Nao_Fiscal" Then
                                             Vistas.Add(f)
                                             Programa.Anotar("Comprovante: " & ClientesTests.Texto(f, "lbl_Cliente") & " " & ClientesTests.Texto(f, "txt_VlPagamento"))
                                             CType(f.Controls.Find("cmb_FormaPagamento", True).Single(), ComboBox).SelectedIndex = 0
                                             ClientesTests.Digitar(f, "txt_VlRecebido", ClientesTests.Texto(f, "txt_VlPagamento"))
                                             f.BeginInvoke(New MethodInvoker(AddressOf CType(f.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick))
                                         End If
                                     Next
                                 End Sub
        Relogio.Start()
        Return Relogio
    End Function

    ' The seed's first title ticked and settled in full from the list.
    Private Shared Sub Baixar(Logon As Form)
        Listar(Logon)
        Dim Titulos = ClientesTests.Janela("frm_Financeiro_Baixa_Titulos")
        Dim Grade = CType(Titulos.Controls.Find("dgv_Contas_AReceber", True).Single(), DataGridView)
        ' The list is not sorted: the title is found by its code.
        Dim Linha = Grade.Rows.Cast(Of DataGridViewRow).Single(Function(l) CInt(l.Cells("CD_LANCAMENTO").Value) = 1)
        Linha.Cells("X_BAIXAR").Value = 1
        Grade.CurrentCell = Linha.Cells("CD_LANCAMENTO")
        Using Respostas = Responder()
            CType(Titulos.Controls.Find("nav_Bar", True).Single(), ToolStrip).Items("btn_Baixar").PerformClick()
        End Using
        Dim Linhas As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
        ' The settlement is deleted afterwards (the balance follows), as the other tests expect the seed.
        Linhas.Open("SELECT p.VL_SALDO, b.VL_PAGAMENTO, b.CD_CONTA_CORRENTE, c.CD_CONTA_DEBITO, c.CD_CONTA_CREDITO, c.VL_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS p " &
                    "LEFT JOIN DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS b ON b.CD_LANCAMENTO = p.CD_LANCAMENTO AND b.NR_PARCELA = p.NR_PARCELA " &
                    "LEFT JOIN DBO.TBL_CONTABIL_LANCAMENTOS_CTB c ON c.CD_ORIGEM = 6 AND c.CD_LANCAMENTO = p.CD_LANCAMENTO WHERE p.CD_LANCAMENTO = 1", VendaTests.Banco())
        Programa.Anotar(String.Format("Baixado: saldo {0:0.00}, recebido {1:0.00} na conta {2}, contabilizado D {3} C {4} {5:0.00}", Linhas.Fields(0).Value, Linhas.Fields(1).Value, Linhas.Fields(2).Value, Linhas.Fields(3).Value, Linhas.Fields(4).Value, Linhas.Fields(5).Value))
        Linhas.Close()
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = 1")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_ORIGEM = 6 AND CD_LANCAMENTO = 1")
    End Sub

    ' The settlement is written (its row, the installment's balance, its accounting entry) and its
    ' receipt issued for the amount received.
    <Fact>
    Public Sub Recebimentos_BaixaUmTituloPorInteiro()
        Dim Textos = Programa.Executar(AddressOf Baixar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("Comprovante: CLIENTE A PRAZO 100", Textos)
        Assert.Contains("Baixado: saldo 0,00, recebido 100,00 na conta 1, contabilizado D 1 C 3 100,00", Textos)
    End Sub

    ' The seed's third title settled in the seed's cheque currency: the settlement opens the cheque's
    ' window, which is given the bank's number, its place from the city search and the rest, and
    ' saved; the cheque is then reopened in its own window by its code, with its own registration
    ' date, not its customer's (set back to 2020 here).
    Private Shared Sub BaixarEmCheque(Logon As Form)
        VendaTests.Banco().Execute("UPDATE DBO.TBL_ENTIDADES SET DT_CADASTRO = '2020-01-02' WHERE CD_ENTIDADE = 6")
        Listar(Logon)
        Dim Titulos = ClientesTests.Janela("frm_Financeiro_Baixa_Titulos")
        Dim Grade = CType(Titulos.Controls.Find("dgv_Contas_AReceber", True).Single(), DataGridView)
        Dim Linha = Grade.Rows.Cast(Of DataGridViewRow).Single(Function(l) CInt(l.Cells("CD_LANCAMENTO").Value) = 3)
        Linha.Cells("X_BAIXAR").Value = 1
        Grade.CurrentCell = Linha.Cells("CD_LANCAMENTO")
        Try
            ClientesTests.NaJanela("frm_Financeiro_Cheques_Recebidos", Sub(Cheque)
                                                                           For Each Campo In {({"txt_Bacen", "237"}), ({"txt_Carteira", "1"}), ({"txt_VlCheque", "30"}), ({"txt_Documento", "555"})}
                                                                               ItensTests.Digitar(Cheque, Campo(0), Campo(1))
                                                                           Next
                                                                           ItensTests.Escolher("frm_PesqCidade")
                                                                           CType(Cheque.Controls.Find("btn_Praca", True).Single(), Button).PerformClick()
                                                                           ClientesTests.Tecla(Cheque, "Cd_Salvar")
                                                                           Programa.Anotar("Cheque fechado ao salvar: " & Not Cheque.Visible)
                                                                       End Sub)
            Using Respostas = Responder("2")
                CType(Titulos.Controls.Find("nav_Bar", True).Single(), ToolStrip).Items("btn_Baixar").PerformClick()
            End Using
            VendaTests.AnotarLinhas("Cheque: ", "SELECT c.CD_BACEN, c.CD_PRACA, c.VL_CHEQUE, b.NR_CHEQUE, b.VL_PAGAMENTO FROM DBO.TBL_FINANCEIRO_CHEQUES_RECEBIDOS c JOIN DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS b ON b.CD_LANCAMENTO = 3 AND b.NR_CHEQUE = c.NR_DOCUMENTO::varchar")
            Dim Cheques = ClientesTests.Janela("frm_Financeiro_Cheques_Recebidos")
            ClientesTests.Abrir(Cheques)
            ItensTests.Digitar(Cheques, "txt_Codigo", VendaTests.Banco().Execute("SELECT max(CD_LANCAMENTO) FROM DBO.TBL_FINANCEIRO_CHEQUES_RECEBIDOS").Fields(0).Value.ToString())
            Programa.Anotar("Reaberto: " & ClientesTests.Texto(Cheques, "lbl_Bacen") & " " & ClientesTests.Texto(Cheques, "lbl_Praca"))
            Programa.Anotar("Cadastrado hoje: " & (CDate(CType(Cheques.Controls.Find("stb_Usuarios", True).Single(), StatusStrip).Items("lbl_DtCadastro").Text).Date = Today))
            ClientesTests.Fechar(Cheques)
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = 3")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_ORIGEM = 6 AND CD_LANCAMENTO = 3")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_CHEQUES_RECEBIDOS")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_ENTIDADES SET DT_CADASTRO = now() WHERE CD_ENTIDADE = 6")
        End Try
    End Sub

    ' The cheque's place comes back from the first city search, the cheque window closes on its
    ' save and hands its number to the settlement; reopened, it shows its bank and place.
    <Fact>
    Public Sub Recebimentos_BaixaEmChequeGravaOChequeComPracaEBanco()
        Dim Textos = Programa.Executar(AddressOf BaixarEmCheque)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ")), String.Join(vbLf, Textos))
        Assert.Contains("Cheque fechado ao salvar: True", Textos)
        Assert.Equal({"Cheque: CD_BACEN 3,00, CD_PRACA 3550308,00, VL_CHEQUE 30,00, NR_CHEQUE 555, VL_PAGAMENTO 30,00"}, Textos.Where(Function(t) t.StartsWith("Cheque: ")))
        Assert.Contains("Reaberto: 237 - BANCO BRADESCO S.A. SAO PAULO/SP", Textos)
        Assert.Contains("Cadastrado hoje: True", Textos)
    End Sub

    ' A title's check box clicked with the mouse, as the window gets the click from the display (the
    ' list scrolled down with the wheel first where the row runs under its scroll bar).
    Private Shared Sub Clicar(Grade As DataGridView, Linha As Integer)
        Dim Celula = Grade.GetCellDisplayRectangle(Grade.Columns("X_BAIXAR").Index, Linha, False)
        If Celula.Bottom > Grade.ClientSize.Height - SystemInformation.HorizontalScrollBarHeight Then
            GetType(Control).GetMethod("OnMouseWheel", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grade, {New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120)})
            Celula = Grade.GetCellDisplayRectangle(Grade.Columns("X_BAIXAR").Index, Linha, False)
        End If
        Dim Ponto = New IntPtr((Celula.Y + Celula.Height \ 2) << 16 Or (Celula.X + Celula.Width \ 2))
        For Each Mensagem In {&H201, &H202}
            GetType(DataGridView).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grade, {Message.Create(Grade.Handle, Mensagem, New IntPtr(If(Mensagem = &H201, 1, 0)), Ponto)})
            Application.DoEvents()
        Next
    End Sub

    ' Two titles of the seed's credit customer (7: 40,00 and 8: 20,00 and 9,00 in two instalments,
    ' added here, as settling the seed's would reorder the unsorted lists the other tests read) ticked
    ' with the mouse and settled together (Baixa Coletiva: the seed's currency, history and bank account, today's date), confirmed
    ' and their receipt issued; the list searched again.
    Private Shared Sub BaixarJuntos(Logon As Form)
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_ESPECIE, DT_EMISSAO, DT_LANCAMENTO, NR_DOCUMENTO, NR_PARCELA, NR_PARCELAS, VL_TITULO, X_BOLETO_AGRUPADO, X_MOVIMENTA_LIMITE_CREDITO, CD_USUARIO) " &
                                   "VALUES (7, 1, 1, 6, 1, 1, 'DM', '2026-12-01', '2026-12-01', 107, 1, 1, 40, 0, 0, 1), (8, 1, 1, 6, 1, 1, 'DM', '2026-12-01', '2026-12-01', 108, 1, 2, 29, 0, 0, 1)")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (CD_LANCAMENTO, NR_PARCELA, CD_CARTEIRA, DT_VENCIMENTO, NR_DOCUMENTO, VL_PARCELA, VL_TITULO) VALUES (7, 1, 1, '2027-01-10', '107', 40, 40), (8, 1, 1, '2027-01-10', '108', 20, 29), (8, 2, 1, '2027-02-10', '108', 9, 29)")
        Try
            Listar(Logon)
            Dim Titulos = ClientesTests.Janela("frm_Financeiro_Baixa_Titulos")
            Dim Grade = CType(Titulos.Controls.Find("dgv_Contas_AReceber", True).Single(), DataGridView)
            ' 7 and 8/1 ticked, 7 unticked and ticked again, 8/2 ticked.
            For Each Titulo In {"7/1", "8/1", "7/1", "7/1", "8/2"}
                Clicar(Grade, Grade.Rows.Cast(Of DataGridViewRow).Single(Function(l) l.Cells("CD_LANCAMENTO").Value & "/" & l.Cells("NR_PARCELA").Value = Titulo).Index)
                Programa.Anotar("Clicado: " & ClientesTests.Texto(Titulos, "lbl_VlSaldo_Total_Selecionado"))
            Next
            Programa.Anotar("Selecionado: " & ClientesTests.Texto(Titulos, "lbl_VlSaldo_Total_Selecionado"))
            CType(Titulos.Controls.Find("nav_Bar", True).Single(), ToolStrip).Items("btn_Baixa_Coletiva").PerformClick()
            For Each Campo In {({"txt_Moeda", "1"}), ({"txt_Historico", "1"}), ({"txt_Conta_Corrente_Baixa", "1"}), ({"txt_DtRecebimento", Today.ToString("dd/MM/yyyy")})}
                ClientesTests.Digitar(Titulos, Campo(0), Campo(1))
            Next
            Programa.Sim.Add("Confirma Baixa do Valor Total Selecionado de : 69,00?")
            Using Respostas = Responder()
                CType(Titulos.Controls.Find("btn_Executa_Baixa", True).Single(), Button).PerformClick()
            End Using
            VendaTests.AnotarLinhas("Baixado: ", "SELECT p.CD_LANCAMENTO, p.NR_PARCELA, p.VL_SALDO, b.VL_PAGAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS p " &
                                    "LEFT JOIN DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS b ON b.CD_LANCAMENTO = p.CD_LANCAMENTO AND b.NR_PARCELA = p.NR_PARCELA WHERE p.CD_LANCAMENTO IN (7, 8) ORDER BY p.CD_LANCAMENTO, p.NR_PARCELA")
            Programa.Anotar("Depois: " & String.Join(" ", Grade.Rows.Cast(Of DataGridViewRow).Select(Function(l) CInt(l.Cells("CD_LANCAMENTO").Value)).OrderBy(Function(c) c)))
        Finally
            Programa.Sim.Clear()
            For Each Tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS", "TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "TBL_FINANCEIRO_TITULOS_ARECEBER"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_LANCAMENTO IN (7, 8)")
            Next
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_ORIGEM = 6 AND CD_LANCAMENTO IN (7, 8)")
        End Try
    End Sub

    ' The clicks select the titles' balances (69,00), each tick and untick counted once, which are settled together, both
    ' instalments of one title too; the search that follows lists the seed's titles left.
    <Fact>
    Public Sub Recebimentos_DoisTitulosMarcadosComOMouseBaixadosJuntos()
        Dim Textos = Programa.Executar(AddressOf BaixarJuntos)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t = "Nenhum Título a Baixar.")
        Assert.Equal({"Clicado: 40,00", "Clicado: 60,00", "Clicado: 20,00", "Clicado: 60,00", "Clicado: 69,00"}, Textos.Where(Function(t) t.StartsWith("Clicado: ")))
        Assert.Contains("Selecionado: 69,00", Textos)
        Assert.Contains("Titulos Selecionados Baixados com Sucesso.", Textos)
        Assert.Equal({"Baixado: CD_LANCAMENTO 7,00, NR_PARCELA 1,00, VL_SALDO 0,00, VL_PAGAMENTO 40,00", "Baixado: CD_LANCAMENTO 8,00, NR_PARCELA 1,00, VL_SALDO 0,00, VL_PAGAMENTO 20,00",
                      "Baixado: CD_LANCAMENTO 8,00, NR_PARCELA 2,00, VL_SALDO 0,00, VL_PAGAMENTO 9,00"}, Textos.Where(Function(t) t.StartsWith("Baixado: ")))
        Assert.Contains("Depois: 1 2 3", Textos)
    End Sub

    ' The seed's second and third titles ticked and grouped into one, the third's second installment
    ' (70,00, added here) not; the list searched again.
    Private Shared Sub Agrupar(Logon As Form)
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (CD_LANCAMENTO, NR_PARCELA, CD_CARTEIRA, DT_VENCIMENTO, NR_DOCUMENTO, VL_PARCELA, VL_TITULO) VALUES (3, 2, 1, '2027-01-10', '103', 70, 70)")
        Listar(Logon)
        Dim Titulos = ClientesTests.Janela("frm_Financeiro_Baixa_Titulos")
        Dim Grade = CType(Titulos.Controls.Find("dgv_Contas_AReceber", True).Single(), DataGridView)
        For Each Linha In Grade.Rows.Cast(Of DataGridViewRow).Where(Function(l) {2, 3}.Contains(CInt(l.Cells("CD_LANCAMENTO").Value)) AndAlso CInt(l.Cells("NR_PARCELA").Value) = 1)
            Linha.Cells("X_BAIXAR").Value = 1
        Next
        ' The titles there are before, earlier tests' included: the grouped one is the title not among them.
        Dim Antes = VendaTests.Banco().Execute("SELECT string_agg(CD_LANCAMENTO::text, ',') FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER").Fields(0).Value
        CType(Titulos.Controls.Find("nav_Bar", True).Single(), ToolStrip).Items("btn_GeraCR_Agrupado").PerformClick()
        Dim Agrupado = CLng(VendaTests.Banco().Execute("SELECT max(CD_LANCAMENTO) FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO NOT IN (" & Antes & ")").Fields(0).Value)
        For Each Linha As DataGridViewRow In Grade.Rows
            Dim Novo As Boolean = Linha.Cells("CD_LANCAMENTO").Value = Agrupado
            Programa.Anotar(String.Format("Depois: {0}/{1} {2:0.00}", If(Novo, "novo", Linha.Cells("CD_LANCAMENTO").Value), Linha.Cells("NR_PARCELA").Value, Linha.Cells("VL_SALDO").Value))
            If Novo Then Programa.Anotar(String.Format("Vence em {0} dias", (CDate(Linha.Cells("DT_VENCIMENTO").Value) - Date.Today).Days))
        Next
        Dim Linhas As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
        Linhas.Open("SELECT CD_CLIENTE, CD_FORMA_PAGAMENTO, VL_TITULO, DS_REFERENTE, (SELECT count(*) FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO_AGRUPADO = " & Agrupado & ") FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = " & Agrupado, VendaTests.Banco())
        Programa.Anotar(String.Format("Agrupado: cliente {0}, forma {1}, {2:0.00}, {3}; agrupados {4}", Linhas.Fields(0).Value, Linhas.Fields(1).Value, Linhas.Fields(2).Value, Linhas.Fields(3).Value, Linhas.Fields(4).Value))
        Linhas.Close()
        ' The seed's titles back as they were, for the other tests.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = " & Agrupado)
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = " & Agrupado)
        VendaTests.Banco().Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET CD_LANCAMENTO_AGRUPADO = NULL WHERE CD_LANCAMENTO IN (2, 3)")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = 3 AND NR_PARCELA = 2")
    End Sub

    ' btn_GeraCR_Agrupado: one title of 80,00 for the customer in the grouped payment form, one
    ' installment at 30 days; the two grouped installments leave the list, the one not grouped stays.
    <Fact>
    Public Sub Recebimentos_AgrupaDoisTitulosEmUm()
        Dim Textos = Programa.Executar(AddressOf Agrupar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains(Textos, Function(t) t Like "Lançamento Agrupado Nr. *# Gerado no Contas a Receber!")
        Assert.Equal({"Depois: 1/1 100,00", "Depois: 3/2 70,00", "Depois: novo/1 80,00"}, Textos.Where(Function(t) t.StartsWith("Depois: ")).OrderBy(Function(t) t, StringComparer.Ordinal))
        Assert.Contains("Vence em 30 dias", Textos)
        ' The titles in the list's order, which is not sorted.
        Assert.Contains(Textos, Function(t) t = "Agrupado: cliente 6, forma 4, 80,00, TÍTULOS AGRUPADOS: 2, 3; agrupados 2" OrElse t = "Agrupado: cliente 6, forma 4, 80,00, TÍTULOS AGRUPADOS: 3, 2; agrupados 2")
    End Sub

    ' The window's search (with ADMIN's right to search receivables) lists the three open titles
    ' with their balances and hands the same three to the settling.
    <Fact>
    Public Sub Recebimentos_ListaOsTitulosEmAberto()
        Dim Textos = Programa.Executar(AddressOf Listar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.StartsWith("Usuário sem Permissão"))
        Assert.Equal({"Título: 1/1 CLIENTE A PRAZO 100,00", "Título: 2/1 CLIENTE A PRAZO 50,00", "Título: 3/1 CLIENTE A PRAZO 30,00"}, Textos.Where(Function(t) t.StartsWith("Título: ")).OrderBy(Function(t) t))
        Assert.Equal({"A baixar: 1/1 cliente 6 100,00", "A baixar: 2/1 cliente 6 50,00", "A baixar: 3/1 cliente 6 30,00"}, Textos.Where(Function(t) t.StartsWith("A baixar: ")))
    End Sub

    ' A quote for the seed's credit customer given the grouped boleto, a credit payment form: its
    ' validation lists the customer's overdue titles (frm_Pendencias_Financeiras, each time it is
    ' validated again: the window is closed each time, its rows noted the first).
    Private Shared Sub Pendencias(Logon As Form)
        Programa.Principal().Show()
        Dim Orcamentos = ClientesTests.Janela("frm_Orcamentos")
        ClientesTests.Abrir(Orcamentos)
        Application.DoEvents()
        ClientesTests.Tecla(Orcamentos, "Cd_Novo")
        Dim Vistas = 0
        Dim Fechador As New Timer With {.Interval = 300}
        AddHandler Fechador.Tick, Sub()
                                      Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(j) j.Name = "frm_Pendencias_Financeiras" AndAlso j.Visible)
                                      If f Is Nothing Then Return
                                      Vistas += 1
                                      If Vistas = 3 Then
                                          For Each Linha As DataGridViewRow In CType(f.Controls.Find("dgv_Pendencias", True).Single(), DataGridView).Rows
                                              Programa.Anotar(String.Format("Pendência: {0}/{1} {2:dd/MM/yyyy} {3:0.00} {4}", Linha.Cells(0).Value, Linha.Cells(1).Value, Linha.Cells(2).Value, Linha.Cells(3).Value, Linha.Cells(4).Value))
                                          Next
                                      End If
                                      If Vistas >= 3 Then f.Close()
                                  End Sub
        Fechador.Start()
        ClientesTests.Digitar(Orcamentos, "txt_Cliente", "6")
        ClientesTests.Digitar(Orcamentos, "txt_FrPagto", "4")
    End Sub

    ' The three titles, due on the 1st, 5th and 10th of December, are overdue (the customer has no
    ' days of grace): the message names the limit and the window lists them with their balances.
    <Fact>
    Public Sub Pendencias_ListaOsTitulosVencidosDoCliente()
        Dim Textos = Programa.Executar(AddressOf Pendencias)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("A ENTIDADE POSSUI PENDÊNCIAS FINANCEIRAS." & vbNewLine & "LIMITE DE DIAS APÓS O VENCIMENTO DE DUPLICATAS: 0", Textos)
        Assert.Equal({"Pendência: 000000101/1 01/12/2026 100,00 CR", "Pendência: 000000102/1 05/12/2026 50,00 CR", "Pendência: 000000103/1 10/12/2026 30,00 CR"},
                     Textos.Where(Function(t) t.StartsWith("Pendência: ")).OrderBy(Function(t) t))
    End Sub

    ' A settlement in a company that splits its settlements over cost centres: the split window opens
    ' on the settled title, one split of the whole amount to the seed's cost centre and its management
    ' account, found with the account search, is saved with its payment date typed in.
    Private Shared Sub Desdobrar(Logon As Form)
        VendaTests.Banco().Execute("UPDATE DBO.TBL_EMPRESAS SET X_DESDOBRA_PLANO_GERENCIAL_BAIXAS = 1 WHERE CD_EMPRESA = 1")
        Try
            ClientesTests.NaJanela("frm_Custos_Desdobramentos", Sub(Custos)
                                                                   Programa.Anotar(String.Format("Título {0}: cliente {1}, {2}", ClientesTests.Texto(Custos, "ed_Lancamento"), ClientesTests.Texto(Custos, "ed_Entidade"), ClientesTests.Texto(Custos, "ed_VlTotal")))
                                                                   ClientesTests.Tecla(Custos, "Cd_Novo")
                                                                   ClientesTests.Digitar(Custos, "txt_Centro_Custo", "1")
                                                                   ClientesTests.NaJanela("frm_PesqContabil_Plano_Contas_Gerencial", Sub(Contas)
                                                                                                                                      ClientesTests.Menu(Contas, "btn_Pesquisar")
                                                                                                                                      ClientesTests.Menu(Contas, "btn_MultiSelecao")
                                                                                                                                  End Sub)
                                                                   CType(Custos.Controls.Find("btn_Conta_Gerencial", True).Single(), Button).PerformClick()
                                                                   Programa.Anotar("Conta: " & ClientesTests.Texto(Custos, "txt_Conta_Gerencial") & " " & ClientesTests.Texto(Custos, "lbl_Conta_Gerencial"))
                                                                   ClientesTests.Digitar(Custos, "txt_VlCusto", "100")
                                                                   ClientesTests.Digitar(Custos, "txt_DtPagamento", "10122026")
                                                                   ClientesTests.Tecla(Custos, "Cd_Salvar")
                                                                   For Each Linha As DataGridViewRow In CType(Custos.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView).Rows
                                                                       Programa.Anotar(String.Format("Na lista: {0} {1:0.00} {2:0.00}%", Linha.Cells("DS_CENTRO_CUSTO").Value, Linha.Cells("VL_CUSTO").Value, Linha.Cells("NR_PERCENTUAL").Value))
                                                                   Next
                                                               End Sub)
            Baixar(Logon)
            VendaTests.AnotarLinhas("Desdobrado: ", "SELECT CD_LANCAMENTO, CD_ORIGEM, CD_CENTRO_CUSTO, CD_CONTA_GERENCIAL, VL_CUSTO, to_char(DT_PAGAMENTO, 'DD/MM/YYYY') AS DT_PAGAMENTO FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE CD_ORIGEM = 4 AND CD_LANCAMENTO = 1")
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE CD_ORIGEM = 4 AND CD_LANCAMENTO = 1")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_EMPRESAS SET X_DESDOBRA_PLANO_GERENCIAL_BAIXAS = 0 WHERE CD_EMPRESA = 1")
        End Try
    End Sub

    <Fact>
    Public Sub Custos_DesdobraABaixaNoCentroDeCusto()
        Dim Textos = Programa.Executar(AddressOf Desdobrar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("Título 1: cliente 6, 100,0000", Textos)
        Assert.Contains("Na lista: ADMINISTRATIVO 100,00 100,00%", Textos)
        Assert.Contains("Conta: 1 DESPESAS ADMINISTRATIVAS", Textos)
        Assert.Equal({"Desdobrado: CD_LANCAMENTO 1,00, CD_ORIGEM 4,00, CD_CENTRO_CUSTO 1,00, CD_CONTA_GERENCIAL 1,00, VL_CUSTO 100,00, DT_PAGAMENTO 10/12/2026"}, Textos.Where(Function(t) t.StartsWith("Desdobrado: ")))
    End Sub

    ' Three splits of the settled title (20, 30 and 50) saved in the split window, the first one
    ' opened from the list and saved again, the second opened and deleted: the two left are
    ' numbered 1 and 2 again, in their order.
    Private Shared Sub ExcluirDesdobro(Logon As Form)
        VendaTests.Banco().Execute("UPDATE DBO.TBL_EMPRESAS SET X_DESDOBRA_PLANO_GERENCIAL_BAIXAS = 1 WHERE CD_EMPRESA = 1")
        Programa.Sim.Add("Confirma Exclusão do Item : ADMINISTRATIVO?")
        Try
            ClientesTests.NaJanela("frm_Custos_Desdobramentos", Sub(Custos)
                                                                   Dim Grade = CType(Custos.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView)
                                                                   For Each Valor In {"20", "30", "50"}
                                                                       ClientesTests.Tecla(Custos, "Cd_Novo")
                                                                       ClientesTests.Digitar(Custos, "txt_Centro_Custo", "1")
                                                                       ClientesTests.Digitar(Custos, "txt_VlCusto", Valor)
                                                                       ClientesTests.Tecla(Custos, "Cd_Salvar")
                                                                   Next
                                                                   For Each Item In {1, 2}
                                                                       Grade.CurrentCell = Grade.Rows.Cast(Of DataGridViewRow).Single(Function(l) CInt(l.Cells("CD_ITEM").Value) = Item).Cells("CD_ITEM")
                                                                       GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
                                                                       ClientesTests.Tecla(Custos, "Cd_Editar")
                                                                       ClientesTests.Tecla(Custos, If(Item = 1, "Cd_Salvar", "Cd_Excluir"))
                                                                   Next
                                                               End Sub)
            Baixar(Logon)
            VendaTests.AnotarLinhas("Desdobro: ", "SELECT CD_ITEM, VL_CUSTO FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE CD_ORIGEM = 4 AND CD_LANCAMENTO = 1 ORDER BY VL_CUSTO")
        Finally
            Programa.Sim.Clear()
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE CD_ORIGEM = 4 AND CD_LANCAMENTO = 1")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_EMPRESAS SET X_DESDOBRA_PLANO_GERENCIAL_BAIXAS = 0 WHERE CD_EMPRESA = 1")
        End Try
    End Sub

    <Fact>
    Public Sub Custos_ExcluirUmDesdobroRenumeraOsOutros()
        Dim Textos = Programa.Executar(AddressOf ExcluirDesdobro)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Equal({"Desdobro: CD_ITEM 1,00, VL_CUSTO 20,00", "Desdobro: CD_ITEM 2,00, VL_CUSTO 50,00"}, Textos.Where(Function(t) t.StartsWith("Desdobro: ")))
    End Sub

    ' A title of the seed's credit customer in two instalments, each settled twice (items 1 and 2,
    ' each with its accounting entry): the first settlement of the first instalment opened from the
    ' settling window's list and deleted; the three left are numbered again, with their entries.
    Private Shared Sub ExcluirBaixa(Logon As Form)
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_ESPECIE, DT_EMISSAO, DT_LANCAMENTO, NR_DOCUMENTO, NR_PARCELA, NR_PARCELAS, VL_TITULO, X_BOLETO_AGRUPADO, X_MOVIMENTA_LIMITE_CREDITO, CD_USUARIO) " &
                                   "VALUES (8, 1, 1, 6, 1, 1, 'DM', '2026-12-01', '2026-12-01', 108, 1, 2, 40, 0, 0, 1)")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (CD_LANCAMENTO, NR_PARCELA, CD_CARTEIRA, DT_VENCIMENTO, NR_DOCUMENTO, VL_PARCELA, VL_TITULO) VALUES (8, 1, 1, '2027-01-10', '108', 20, 40), (8, 2, 1, '2027-02-10', '108', 20, 40)")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS (CD_ID, CD_LANCAMENTO, NR_PARCELA, CD_ITEM, CD_EMPRESA, CD_MOEDA, CD_CONTA_CORRENTE, CD_HISTORICO, DT_PAGAMENTO, VL_PAGAMENTO, CD_USUARIO) " &
                                   "VALUES (9901, 8, 1, 1, 1, 1, 1, 1, '2026-12-10', 1, 1), (9902, 8, 1, 2, 1, 1, 1, 1, '2026-12-10', 2, 1), (9903, 8, 2, 1, 1, 1, 1, 1, '2026-12-10', 3, 1), (9904, 8, 2, 2, 1, 1, 1, 1, '2026-12-10', 4, 1)")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_CONTABIL_LANCAMENTOS_CTB (CD_ORIGEM, CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, NR_PARCELA, CD_ITEM_PARCELA, VL_LANCAMENTO) " &
                                   "VALUES (6, 8, 1, 1, 1, 1, 1), (6, 8, 1, 1, 1, 2, 2), (6, 8, 1, 1, 2, 1, 3), (6, 8, 1, 1, 2, 2, 4)")
        Programa.Sim.Add("Confirma Exclusão do Lançamento : 9901?")
        Try
            Listar(Logon)
            Dim Titulos = ClientesTests.Janela("frm_Financeiro_Baixa_Titulos")
            Dim Grade = CType(Titulos.Controls.Find("dgv_Contas_AReceber", True).Single(), DataGridView)
            Dim Linha = Grade.Rows.Cast(Of DataGridViewRow).Single(Function(l) l.Cells("CD_LANCAMENTO").Value & "/" & l.Cells("NR_PARCELA").Value = "8/1")
            Linha.Cells("X_BAIXAR").Value = 1
            Grade.CurrentCell = Linha.Cells("CD_LANCAMENTO")
            ClientesTests.NaJanela("frm_Financeiro_Baixa_Titulos_Baixa", Sub(Baixa)
                                                                            Dim Baixas = CType(Baixa.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView)
                                                                            Baixas.CurrentCell = Baixas.Rows.Cast(Of DataGridViewRow).Single(Function(l) CInt(l.Cells("CD_ITEM").Value) = 1).Cells("CD_ITEM")
                                                                            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Baixas, {EventArgs.Empty})
                                                                            ClientesTests.Tecla(Baixa, "Cd_Editar")
                                                                            ClientesTests.Tecla(Baixa, "Cd_Excluir")
                                                                        End Sub)
            CType(Titulos.Controls.Find("nav_Bar", True).Single(), ToolStrip).Items("btn_Baixar").PerformClick()
            VendaTests.AnotarLinhas("Baixa: ", "SELECT NR_PARCELA, CD_ITEM, VL_PAGAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = 8 ORDER BY VL_PAGAMENTO")
            VendaTests.AnotarLinhas("Contábil: ", "SELECT NR_PARCELA, CD_ITEM_PARCELA, VL_LANCAMENTO FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_ORIGEM = 6 AND CD_LANCAMENTO = 8 AND VL_LANCAMENTO > 1 ORDER BY VL_LANCAMENTO")
        Finally
            Programa.Sim.Clear()
            For Each Tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS", "TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "TBL_FINANCEIRO_TITULOS_ARECEBER"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_LANCAMENTO = 8")
            Next
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_ORIGEM = 6 AND CD_LANCAMENTO = 8")
        End Try
    End Sub

    ' Numbered in the order read, across the instalments (the counter is not reset per instalment),
    ' no two settlements or entries of one instalment end up with the same number.
    <Fact>
    Public Sub Recebimentos_ExcluirUmaBaixaRenumeraAsOutras()
        Dim Textos = Programa.Executar(AddressOf ExcluirBaixa)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ")), String.Join(vbLf, Textos))
        Assert.Equal({"Baixa: NR_PARCELA 1,00, CD_ITEM 1,00, VL_PAGAMENTO 2,00", "Baixa: NR_PARCELA 2,00, CD_ITEM 2,00, VL_PAGAMENTO 3,00", "Baixa: NR_PARCELA 2,00, CD_ITEM 3,00, VL_PAGAMENTO 4,00"}, Textos.Where(Function(t) t.StartsWith("Baixa: ")))
        Assert.Equal({"Contábil: NR_PARCELA 1,00, CD_ITEM_PARCELA 1,00, VL_LANCAMENTO 2,00", "Contábil: NR_PARCELA 2,00, CD_ITEM_PARCELA 2,00, VL_LANCAMENTO 3,00", "Contábil: NR_PARCELA 2,00, CD_ITEM_PARCELA 3,00, VL_LANCAMENTO 4,00"}, Textos.Where(Function(t) t.StartsWith("Contábil: ")))
    End Sub

    ' A title of the seed's credit customer sold in CREDIARIO (a form that prints booklets), in two
    ' installments: its booklet asked for from the main window's Fiscal menu (Imprimir Carnê) by its
    ' number. The title is added here, as updating the seed's titles would reorder the unsorted lists
    ' the other tests read.
    Private Shared Sub Carne(Logon As Form)
        Programa.Principal().Show()
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_ESPECIE, DT_EMISSAO, DT_LANCAMENTO, NR_DOCUMENTO, NR_PARCELA, NR_PARCELAS, VL_TITULO, X_BOLETO_AGRUPADO, X_MOVIMENTA_LIMITE_CREDITO, CD_USUARIO) " &
                                   "VALUES (9, 1, 1, 6, 1, 3, 'DM', '2026-12-01', '2026-12-01', 109, 1, 2, 60, 0, 0, 1)")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (CD_LANCAMENTO, NR_PARCELA, CD_CARTEIRA, DT_VENCIMENTO, NR_DOCUMENTO, VL_PARCELA, VL_TITULO) VALUES (9, 1, 1, '2027-01-01', '109', 30, 60), (9, 2, 1, '2027-02-01', '109', 30, 60)")
        Programa.Sim.Add("Confirma Impressão Do Carnê?" & vbCrLf & vbCrLf & "Forma De Pagamento: CREDIARIO" & vbCrLf & "Valor: 60,0000")
        Try
            ClientesTests.NaJanela("frm_Carne", Sub(Carnes)
                                                    Carnes.Controls.Find("ed_Lancamento", True).Single().Text = "9"
                                                    CType(Carnes.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                                                End Sub)
            ClientesTests.Menu(Programa.Principal(), "mnu_Fiscal_ImprimirCarne")
        Finally
            Programa.Sim.Clear()
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = 9")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = 9")
        End Try
    End Sub

    ' The title is found with its form and value, and on the NFC-e till the booklet goes to its
    ' report (the report stand-in draws nothing).
    <Fact>
    Public Sub Carne_ImprimeOCarneDoTitulo()
        Dim Textos = Programa.Executar(AddressOf Carne)
        ' Mono's ToolStripDropDown that builds its handle after the print dialog disposed itself is
        ' no error of the program (as in ParcelasTests).
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse (t.StartsWith("Exceção: ") AndAlso Not t.Contains("ToolStripDropDown.OnHandleCreated"))), String.Join(vbLf, Textos))
        Assert.Equal({"Aberta: REIMPRESSÃO DE CARNÊ"}, Textos.Where(Function(t) t.StartsWith("Aberta: ")))
        Assert.Contains("Confirma Impressão Do Carnê?" & vbCrLf & vbCrLf & "Forma De Pagamento: CREDIARIO" & vbCrLf & "Valor: 60,0000", Textos)
        Assert.Contains("Relatório: Impressão - Carnê.", Textos)
    End Sub

    ' A receipt of the NFC-e till sold to the seed's credit customer: its exchange voucher (by the
    ' receipt's code) and its delivery voucher (by the receipt's number) asked for from the Fiscal
    ' menu. The delivery window's search first picks that receipt while an earlier one's counter
    ' is the same number as its code.
    Private Shared Sub Comprovantes(Logon As Form)
        Programa.Principal().Show()
        For Each Valores In {"990006, 1, 1, 1, 79, 990005", "990005, 1, 1, 1, 78, 78"}
            VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, NR_CUPOM_FISCAL, NR_CONTADOR_CUPOM_FISCAL, CD_VENDEDOR, DT_LANCAMENTO, CD_CLIENTE, CD_STATUS, NR_SERIE, CD_FORMA_PAGAMENTO, VL_TOTAL_CUPOM) " &
                                       "VALUES (" & Valores & ", 2, now(), 6, 2, 'EMULADOR', 1, 20)")
        Next
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV_ITENS (CD_PDV, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, X_CANCELADO) VALUES (990005, 1, 1, 'PRODUTO PADRAO', 'UN', 2, 10, 20, false)")
        Programa.Sim.AddRange({"CONFIRMA IMPRESSÃO DO COMPROVANTE DE TROCA DE MERCADORIA?", "CONFIRMA IMPRESSÃO DO COMPROVANTE DE ENTREGA?"})
        Try
            For Each Par In {({"frm_Troca_Mercadoria", "mnu_Fiscal_ImprimirTrocaMercadoria", "990005"}), ({"frm_Comprovante_Entrega", "mnu_Fiscal_ImprimirComprovanteEntrega", "78"})}
                ClientesTests.NaJanela(Par(0), Sub(Comprovante)
                                                   If Par(0) = "frm_Comprovante_Entrega" Then
                                                       PesquisasTests.Buscar("frm_PesqCupomFiscal", "CD_PDV", "990005")
                                                       CType(Comprovante.Controls.Find("btn_Pesquisar", True).Single(), Button).PerformClick()
                                                       Programa.Anotar("Localizado: " & ClientesTests.Texto(Comprovante, "ed_Lancamento") & " " & ClientesTests.Texto(Comprovante, "lbl_Cod_PDV"))
                                                   End If
                                                   Comprovante.Controls.Find("ed_Lancamento", True).Single().Text = Par(2)
                                                   CType(Comprovante.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                                               End Sub)
                ClientesTests.Menu(Programa.Principal(), Par(1))
            Next
        Finally
            Programa.Sim.Clear()
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = 990005")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV IN (990005, 990006)")
        End Try
    End Sub

    ' Each finds the receipt, asks to print and, on the NFC-e till, sends the voucher to its report.
    <Fact>
    Public Sub Comprovantes_ImprimemTrocaEEntregaDoCupom()
        Dim Textos = Programa.Executar(AddressOf Comprovantes)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse (t.StartsWith("Exceção: ") AndAlso Not t.Contains("ToolStripDropDown.OnHandleCreated"))), String.Join(vbLf, Textos))
        Assert.Equal({"Aberta: REIMPRESSÃO DE TROCA DE MERCADORIA", "CONFIRMA IMPRESSÃO DO COMPROVANTE DE TROCA DE MERCADORIA?", "Relatório: Impressão - Comprovante Troca Mercadoria.",
                      "Aberta: IMPRESSÃO COMPROVANTE DE ENTREGA", "Aberta: Pesquisa Cupom Fiscal", "CONFIRMA IMPRESSÃO DO COMPROVANTE DE ENTREGA?", "Relatório: Impressão - Comprovante Entrega."},
                     Textos.Where(Function(t) t.StartsWith("Aberta: ") OrElse t.StartsWith("CONFIRMA ") OrElse t.StartsWith("Relatório: ")))
        Assert.Contains("Localizado: 78 990005", Textos)
    End Sub

End Class

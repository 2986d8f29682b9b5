' Drives the program's Cadastros and Financeiro sub-windows through xUnit facts, each run inside
' Programa.Executar, which hands back the lines logged with Programa.Anotar so the facts can
' assert on them. Documento seeds customer 91, opens a header window from its menu, saves the
' header and returns its code. The Acao passed to Documento then opens a sub-window (instalments,
' items, services, documents). Digitar and Escolher act on controls through reflection on
' protected Control handlers. After each run the rows the windows wrote are read back with
' VendaTests.AnotarLinhas and deleted, child tables before their header.
Imports System.Reflection
Imports Xunit

''' <summary>
''' The items', instalments' and finance sub-windows behind the licence check (Programa), on
''' documents made in the program's own windows from the Cadastros menu: a quote's instalments, an
''' order's service with its subdepartment, a received cheque with its place. What the windows wrote
''' is read back and then deleted.
''' </summary>
Public Class ItensTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    ' A box entered, typed into and left.
    Friend Shared Sub Digitar(Janela As Form, Nome As String, Texto As String)
        ' Control.OnGotFocus is protected, so it is reached by reflection. Invoking it raises the
        ' box's GotFocus handlers as a real entry would, before ClientesTests.Digitar puts the
        ' text in. Find searches nested containers (True), and Single throws when the name matches
        ' no control or more than one.
        GetType(Control).GetMethod("OnGotFocus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Janela.Controls.Find(Nome, True).Single(), {EventArgs.Empty})
        ClientesTests.Digitar(Janela, Nome, Texto)
    End Sub

    ' A search window's first row chosen with Enter, once it has listed its rows (its Pesquisar
    ' clicked where it lists none on opening).
    Friend Shared Sub Escolher(Nome As String)
        ' NaJanela takes the action before the search window exists. Every caller calls Escolher
        ' before clicking the button that opens the search (btn_TabelaPreco, btn_SubDepartamento,
        ' btn_Praca), so the action is in place when the window comes up.
        ClientesTests.NaJanela(Nome, Sub(Pesquisa)
                                         Dim Grade = CType(Pesquisa.Controls.Find("dgv_Pesquisa", True).Single(), DataGridView)
                                         ' The button is read as a property, with both visibility
                                         ' flags, and cast to ToolStripItem. It is clicked only
                                         ' when the grid came up empty, so a search that already
                                         ' lists its rows on opening is not queried twice.
                                         If Grade.RowCount = 0 Then CType(Pesquisa.GetType().GetProperty("btn_Pesquisar", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(Pesquisa), ToolStripItem).PerformClick()
                                         ' Each row is logged by its first two cells joined with a
                                         ' space. The service-order fact asserts one such line,
                                         ' "Listado: 1 COMPRAS NACIONAIS".
                                         Programa.Anotar("Listado: " & String.Join(", ", Grade.Rows.Cast(Of DataGridViewRow).Select(Function(l) String.Join(" ", l.Cells.Cast(Of DataGridViewCell).Take(2).Select(Function(c) c.Value)))))
                                         ' A DataGridView refuses a hidden cell as CurrentCell, so
                                         ' the first visible cell of row 0 is taken. If the grid
                                         ' is still empty after Pesquisar, Rows(0) throws here.
                                         Grade.CurrentCell = Grade.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                         ' OnKeyDown is protected and reached by reflection.
                                         ' Return on the grid is the key the search window handles
                                         ' to take its current row back to the calling window.
                                         GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Grade, {New KeyEventArgs(Keys.Return)})
                                     End Sub)
    End Sub

    ' A document's header typed in its window (Cadastros menu) and saved; Acao then works on it.
    Friend Shared Function Documento(Menu As String, Nome As String, Campos As String()(), Acao As Action(Of Form)) As String
        ' Customer 91 is deleted first, so a row left by an earlier run that stopped midway cannot
        ' collide with the insert below on its key.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = 91")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, DS_FANTASIA, NR_CPFCNPJ, NR_IE, DS_ENDERECO, NR_NUMERO, DS_BAIRRO, NR_CEP, CD_CIDADE, X_ATIVO, X_CLIENTE, X_FORNECEDOR, X_VENDEDOR, X_FUNCIONARIO, X_TRANSPORTADOR) " &
                                   "VALUES (91, 'CLIENTE ITENS', 'CLIENTE', '123.456.789-09', 'ISENTO', 'RUA UM', 5, 'CENTRO', '01001000', 3550308, 1, 1, 0, 0, 0, 0)")
        ' The main window must be showing before ClientesTests.Menu clicks one of its menu entries
        ' at the end.
        Programa.Principal().Show()
        Dim Codigo = ""
        ' The header window's action is registered here but runs only once the menu click below
        ' opens the window.
        ClientesTests.NaJanela(Nome, Sub(Janela)
                                         ClientesTests.Tecla(Janela, "Cd_Novo")
                                         For Each Campo In Campos
                                             Digitar(Janela, Campo(0), Campo(1))
                                         Next
                                         ClientesTests.Tecla(Janela, "Cd_Salvar")
                                         ' The code is read from lbl_Cod after Cd_Salvar. If the
                                         ' save is refused, this text is not a number and the
                                         ' callers' Val turns it into 0, so their deletes match no
                                         ' row.
                                         Codigo = ClientesTests.Texto(Janela, "lbl_Cod")
                                         Programa.Anotar("Código: " & Codigo)
                                         ' Acao runs while the header window is still open, so any
                                         ' sub-window it opens through that window's menu works on
                                         ' the header just saved.
                                         Acao(Janela)
                                     End Sub)
        ClientesTests.Menu(Programa.Principal(), Menu)
        ' Codigo is assigned inside the window's action, so it holds the saved code on return only
        ' because Menu runs that action before it returns.
        Return Codigo
    End Function

    ' A quote's instalments window (Detalhamento de Parcelas) takes two instalments in one opening,
    ' each saved with the window's keys New and Save.
    Private Shared Sub Parcelar(Logon As Form)
        ' The quote header needs a customer, salesperson, wallet, payment form and delivery term.
        ' The customer is the 91 that Documento seeds.
        Dim Codigo = Documento("mnu_Cadastros_Orcamentos", "frm_Orcamentos", {({"txt_Cliente", "91"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_PrEntrega", "1"})},
                               Sub(Janela)
                                   ClientesTests.NaJanela("frm_Orcamentos_Parcelas", Sub(Parcelas)
                                                                                        ' Each pair is a value and a due date in days from
                                                                                        ' today. With the program's comma decimals, "12,5"
                                                                                        ' is read back from the table as VL_PARCELA 12,50.
                                                                                        For Each Linha In {({"10", "30"}), ({"12,5", "60"})}
                                                                                            ClientesTests.Tecla(Parcelas, "Cd_Novo")
                                                                                            Digitar(Parcelas, "txt_VlParcela", Linha(0))
                                                                                            ' The date is typed in the dd/MM/yyyy form the box
                                                                                            ' takes. Today plus 30 days makes the first due date
                                                                                            ' and today plus 60 the second.
                                                                                            Digitar(Parcelas, "txt_DtVencimento", Date.Today.AddDays(CInt(Linha(1))).ToString("dd/MM/yyyy"))
                                                                                            ClientesTests.Tecla(Parcelas, "Cd_Salvar")
                                                                                            ' Logs the instalment number the window gave and
                                                                                            ' whether lbl_ID became numeric, i.e. the row got
                                                                                            ' its key. The fact expects "Parcela: 1 True", then
                                                                                            ' "Parcela: 2 True".
                                                                                            Programa.Anotar("Parcela: " & ClientesTests.Texto(Parcelas, "ed_NrParcela") & " " & IsNumeric(ClientesTests.Texto(Parcelas, "lbl_ID")))
                                                                                        Next
                                                                                    End Sub)
                                   ' This click opens frm_Orcamentos_Parcelas, whose action was
                                   ' registered just above.
                                   ClientesTests.Menu(Janela, "btn_Detalhamento_Parcelas")
                               End Sub)
        ' Val turns the label text into the number the SQL needs. Ordering by NR_PARCELA keeps the
        ' logged lines in the order the fact compares.
        VendaTests.AnotarLinhas("Gravada: ", "SELECT NR_PARCELA, VL_PARCELA FROM DBO.TBL_ORCAMENTOS_PARCELAS WHERE CD_ORCAMENTO = " & Val(Codigo) & " ORDER BY NR_PARCELA")
        ' Instalments are deleted before their quote, the order any foreign key from them to the
        ' header would need.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS_PARCELAS WHERE CD_ORCAMENTO = " & Val(Codigo))
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Codigo))
    End Sub

    ' A note's instalments window likewise, the note's header saved in its window (Emissão de NF-e).
    Private Shared Sub Parcelar_Nota(Logon As Form)
        ' Same steps as Parcelar, for a note. Customer 20 and the note's type, freight and series
        ' fields make its header savable.
        Dim Codigo = Documento("mnu_Cadastros_NFe", "frm_Notas_Faturamento", {({"txt_Cliente", "20"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_Tipo_NFe", "1"}), ({"txt_Frete", "9"}), ({"txt_SerieNF", "1"})},
                               Sub(Janela)
                                   ClientesTests.NaJanela("frm_Notas_Faturamento_Parcelas", Sub(Parcelas)
                                                                                               For Each Linha In {({"10", "30"}), ({"12,5", "60"})}
                                                                                                   ClientesTests.Tecla(Parcelas, "Cd_Novo")
                                                                                                   Digitar(Parcelas, "txt_VlParcela", Linha(0))
                                                                                                   Digitar(Parcelas, "txt_DtVencimento", Date.Today.AddDays(CInt(Linha(1))).ToString("dd/MM/yyyy"))
                                                                                                   ClientesTests.Tecla(Parcelas, "Cd_Salvar")
                                                                                                   ' Logs the same "Parcela:" line as in Parcelar, so
                                                                                                   ' the fact can compare both documents' lines side by
                                                                                                   ' side.
                                                                                                   Programa.Anotar("Parcela: " & ClientesTests.Texto(Parcelas, "ed_NrParcela") & " " & IsNumeric(ClientesTests.Texto(Parcelas, "lbl_ID")))
                                                                                               Next
                                                                                           End Sub)
                                   ClientesTests.Menu(Janela, "btn_Detalhamento_Parcelas")
                               End Sub)
        ' Reads the note's instalments in number order for the "Gravada:" assertions.
        VendaTests.AnotarLinhas("Gravada: ", "SELECT NR_PARCELA, VL_PARCELA FROM DBO.TBL_NOTAS_FATURAMENTO_PARCELAS WHERE CD_LANCAMENTO = " & Val(Codigo) & " ORDER BY NR_PARCELA")
        ' The note's instalments go before the note itself, as for the quote.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_PARCELAS WHERE CD_LANCAMENTO = " & Val(Codigo))
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Val(Codigo))
    End Sub

    ' Each instalments window (a quote's, a note's) keeps its two instalments saved in one opening.
    <Fact>
    Public Sub Parcelas_DuasGravadasNumaAberturaDoOrcamentoEDaNota()
        ' Both flows run in one Executar, so the log holds the quote's lines first and the note's
        ' after them. The assertions below depend on that order.
        Dim Textos = Programa.Executar(Sub(Logon)
                                           Parcelar(Logon)
                                           Parcelar_Nota(Logon)
                                       End Sub)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ")), String.Join(vbLf, Textos))
        ' Assert.Equal compares in order: the quote's two instalments, then the note's two.
        Assert.Equal({"Parcela: 1 True", "Parcela: 2 True", "Parcela: 1 True", "Parcela: 2 True"}, Textos.Where(Function(t) t.StartsWith("Parcela: ")))
        Assert.Equal({"Gravada: NR_PARCELA 1,00, VL_PARCELA 10,00", "Gravada: NR_PARCELA 2,00, VL_PARCELA 12,50",
                      "Gravada: NR_PARCELA 1,00, VL_PARCELA 10,00", "Gravada: NR_PARCELA 2,00, VL_PARCELA 12,50"}, Textos.Where(Function(t) t.StartsWith("Gravada: ")))
    End Sub

    ' A note's three instalments saved in its window, the first one's row then rewritten (as any
    ' change of it does, which puts it last in the table) and the second deleted, confirmed: the two
    ' left are numbered 1 and 2 again (the branch set to recalculation method 1).
    Private Shared Sub Renumerar_Nota(Logon As Form)
        ' Codigo is declared before the call because the instalments action below reads it. There
        ' it has the value set at the lbl_Cod read below, not Documento's return value, which only
        ' arrives after the window has closed.
        Dim Codigo = ""
        Codigo = Documento("mnu_Cadastros_NFe", "frm_Notas_Faturamento", {({"txt_Cliente", "20"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_Tipo_NFe", "1"}), ({"txt_Frete", "9"}), ({"txt_SerieNF", "1"})},
                           Sub(Janela)
                               ClientesTests.NaJanela("frm_Notas_Faturamento_Parcelas", Sub(Parcelas)
                                                                                           ' Three instalments (10, 12,5 and 15, due in 30, 60
                                                                                           ' and 90 days) are saved before the deletion, so two
                                                                                           ' remain to be renumbered.
                                                                                           For Each Linha In {({"10", "30"}), ({"12,5", "60"}), ({"15", "90"})}
                                                                                               ClientesTests.Tecla(Parcelas, "Cd_Novo")
                                                                                               Digitar(Parcelas, "txt_VlParcela", Linha(0))
                                                                                               Digitar(Parcelas, "txt_DtVencimento", Date.Today.AddDays(CInt(Linha(1))).ToString("dd/MM/yyyy"))
                                                                                               ClientesTests.Tecla(Parcelas, "Cd_Salvar")
                                                                                           Next
                                                                                           ' The UPDATE writes VL_PARCELA over itself, changing
                                                                                           ' no value but rewriting instalment 1's row.
                                                                                           ' Val(Codigo) works here only because Codigo was set
                                                                                           ' from lbl_Cod before the menu click.
                                                                                           VendaTests.Banco().Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = VL_PARCELA WHERE CD_LANCAMENTO = " & Val(Codigo) & " AND NR_PARCELA = 1")
                                                                                           Dim Grade = CType(Parcelas.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView)
                                                                                           ' Row 1 is the second row of the grid. Its first
                                                                                           ' visible cell becomes current, since a hidden cell
                                                                                           ' cannot be.
                                                                                           Grade.CurrentCell = Grade.Rows(1).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                                                                           ' The double-click, reached through the protected
                                                                                           ' OnDoubleClick, loads the chosen row into the
                                                                                           ' window's boxes, so ed_NrParcela below shows that
                                                                                           ' instalment's number.
                                                                                           GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
                                                                                           ' The exact confirmation text, built from the loaded
                                                                                           ' instalment's number, is queued in Programa.Sim
                                                                                           ' before the keys that ask it, so the question is
                                                                                           ' answered yes.
                                                                                           Programa.Sim.Add("Confirma Exclusão Parcela Nr. : " & ClientesTests.Texto(Parcelas, "ed_NrParcela") & "?")
                                                                                           ClientesTests.Tecla(Parcelas, "Cd_Editar")
                                                                                           ' Cd_Excluir follows Cd_Editar, the deletion being
                                                                                           ' taken from the row put into edit mode.
                                                                                           ClientesTests.Tecla(Parcelas, "Cd_Excluir")
                                                                                           ' Cleared at once, so the queued yes cannot answer a
                                                                                           ' later question.
                                                                                           Programa.Sim.Clear()
                                                                                       End Sub)
                               ' Read before the menu click, so the instalments action above sees
                               ' the note's code when it runs.
                               Codigo = ClientesTests.Texto(Janela, "lbl_Cod")
                               ClientesTests.Menu(Janela, "btn_Detalhamento_Parcelas")
                           End Sub)
        ' The fact expects exactly NR_PARCELA 1 and 2: the survivors renumbered with no gap where
        ' instalment 2 was deleted.
        VendaTests.AnotarLinhas("Restam: ", "SELECT NR_PARCELA FROM DBO.TBL_NOTAS_FATURAMENTO_PARCELAS WHERE CD_LANCAMENTO = " & Val(Codigo) & " ORDER BY NR_PARCELA")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_PARCELAS WHERE CD_LANCAMENTO = " & Val(Codigo))
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Val(Codigo))
    End Sub

    ''' <summary>
    ''' Passes when no error or exception was logged and the two instalments left read 1,00 and
    ''' 2,00.
    ''' </summary>
    <Fact>
    Public Sub Parcelas_ExcluidaNaNota_AsOutrasRenumeradas1e2()
        Dim Textos = Programa.Executar(AddressOf Renumerar_Nota)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ")), String.Join(vbLf, Textos))
        Assert.Equal({"Restam: NR_PARCELA 1,00", "Restam: NR_PARCELA 2,00"}, Textos.Where(Function(t) t.StartsWith("Restam: ")))
    End Sub

    ' A service order's service (Detalhamento Serviços): a service of 2 x 40,00 by the seed's
    ' employee, its subdepartment chosen in its search; saved, found again and in the order's total.
    Private Shared Sub Servir(Logon As Form)
        ' Material 91 is marked as a service (X_SERVICO 1) with sale value 40, so two units make
        ' the 80,00 the fact expects.
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, VL_VENDA, X_ATIVO, X_SERVICO, CD_SUBGRUPO) VALUES (91, 'MAO DE OBRA', 1, 40, 1, 1, 1)")
        ' txt_Cliente_Digitado is entered and left with empty text after the customer code, as
        ' Digitar does for each pair.
        Dim Codigo = Documento("mnu_Cadastros_DAV_OS", "frm_Ordem_Servico", {({"txt_Cliente", "91"}), ({"txt_Cliente_Digitado", ""}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})},
                               Sub(Janela)
                                   ClientesTests.NaJanela("frm_Ordem_Servico_Servicos", Sub(Servicos)
                                                                                           ClientesTests.Tecla(Servicos, "Cd_Novo")
                                                                                           Digitar(Servicos, "txt_Tecnico", "3")
                                                                                           Digitar(Servicos, "txt_Servico", "91")
                                                                                           Digitar(Servicos, "txt_NrQuantidade", "2")
                                                                                           ' The subdepartment search's action is registered
                                                                                           ' before the button below opens that search.
                                                                                           Escolher("frm_PesqSubDepartamentos")
                                                                                           CType(Servicos.Controls.Find("btn_SubDepartamento", True).Single(), Button).PerformClick()
                                                                                           ClientesTests.Tecla(Servicos, "Cd_Salvar")
                                                                                           ' After the save, typing item 1 into ed_Item and
                                                                                           ' leaving the box brings that item back into the
                                                                                           ' window, which is what the "Reaberto:" line
                                                                                           ' records.
                                                                                           Digitar(Servicos, "ed_Item", "1")
                                                                                           ' Logs service, total, subdepartment code and name.
                                                                                           ' Expected "91 80,00 1 COMPRAS NACIONAIS": 2 x 40,00
                                                                                           ' = 80,00, and subdepartment 1 as listed by the
                                                                                           ' search.
                                                                                           Programa.Anotar("Reaberto: " & String.Join(" ", {"txt_Servico", "ed_VlTotal", "txt_SubDepartamento", "lbl_SubDepartamento"}.Select(Function(c) ClientesTests.Texto(Servicos, c))))
                                                                                       End Sub)
                                   ClientesTests.Menu(Janela, "btn_Detalhamento_Itens")
                               End Sub)
        VendaTests.AnotarLinhas("Serviço: ", "SELECT CD_SERVICO, VL_TOTAL, CD_SUBDEPARTAMENTO FROM DBO.TBL_ORDEM_SERVICO_SERVICOS WHERE CD_ORDEM = " & Val(Codigo))
        ' The order's totals are read from the header. The fact expects VL_SERVICOS and VL_TOTAL
        ' both 80,00, the single service.
        VendaTests.AnotarLinhas("Ordem: ", "SELECT VL_SERVICOS, VL_TOTAL FROM DBO.TBL_ORDEM_SERVICO WHERE CD_ORDEM = " & Val(Codigo))
        ' Services first, then the order, then material 91, so nothing left points at a deleted
        ' row.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORDEM_SERVICO_SERVICOS WHERE CD_ORDEM = " & Val(Codigo))
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORDEM_SERVICO WHERE CD_ORDEM = " & Val(Codigo))
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = 91")
    End Sub

    ''' <summary>
    ''' Checks the search listing, the reloaded item, the saved service row and the order's totals,
    ''' each on its own line.
    ''' </summary>
    <Fact>
    Public Sub OrdemServico_ServicoComSubdepartamentoGravadoReabertoENoTotal()
        Dim Textos = Programa.Executar(AddressOf Servir)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ")), String.Join(vbLf, Textos))
        Assert.Contains("Listado: 1 COMPRAS NACIONAIS", Textos)
        Assert.Contains("Reaberto: 91 80,00 1 COMPRAS NACIONAIS", Textos)
        Assert.Equal({"Serviço: CD_SERVICO 91,00, VL_TOTAL 80,00, CD_SUBDEPARTAMENTO 1,00"}, Textos.Where(Function(t) t.StartsWith("Serviço: ")))
        Assert.Equal({"Ordem: VL_SERVICOS 80,00, VL_TOTAL 80,00"}, Textos.Where(Function(t) t.StartsWith("Ordem: ")))
    End Sub

    ' A received cheque typed in its window (Financeiro menu's Digitação de Cheques Recebidos), its
    ' place chosen in the city search, saved with the window's key.
    Private Shared Sub Cheque(Logon As Form)
        ' The bank row gives number '991', the value typed into txt_Bacen below. It is removed in
        ' the last step.
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE_BACEN (CD_BACEN, DS_BANCO, NR_BANCO) VALUES (91, 'BANCO DO TESTE', '991')")
        Programa.Principal().Show()
        ' Here the cheque window is taken and opened directly, not through the menu, so the steps
        ' that follow act on it with no NaJanela.
        Dim Cheques = ClientesTests.Janela("frm_Financeiro_Cheques_Recebidos")
        ClientesTests.Abrir(Cheques)
        ClientesTests.Tecla(Cheques, "Cd_Novo")
        ' Entity 2, branch 1, document 123, bank 991, value 150 and wallet 1, with the entry dated
        ' today and "good for" today plus 30 days.
        For Each Campo In {({"txt_Entidade", "2"}), ({"txt_Filial", "1"}), ({"txt_Documento", "123"}), ({"txt_Bacen", "991"}), ({"txt_VlCheque", "150"}), ({"txt_Carteira", "1"}),
                           ({"txt_DtLancamento", Date.Today.ToString("dd/MM/yyyy")}), ({"txt_DtBomPara", Date.Today.AddDays(30).ToString("dd/MM/yyyy")}), ({"txt_Emissor", "EMITENTE"})}
            Digitar(Cheques, Campo(0), Campo(1))
        Next
        ' Registered before btn_Praca opens the city search. The chosen city's code ends up in
        ' CD_PRACA.
        Escolher("frm_PesqCidade")
        CType(Cheques.Controls.Find("btn_Praca", True).Single(), Button).PerformClick()
        ClientesTests.Tecla(Cheques, "Cd_Salvar")
        ' Logs whether the saved cheque got a numeric code, and the place label. The fact expects
        ' "Cheque: True SAO PAULO/SP".
        Programa.Anotar("Cheque: " & IsNumeric(ClientesTests.Texto(Cheques, "lbl_Cod")) & " " & ClientesTests.Texto(Cheques, "lbl_Praca"))
        ClientesTests.Fechar(Cheques)
        ' The query has no WHERE, so the single expected "Gravado:" line holds only while the
        ' table has no other cheques. The boolean expression is logged as X_CODIGO True when the
        ' key was set.
        VendaTests.AnotarLinhas("Gravado: ", "SELECT NR_DOCUMENTO, CD_PRACA, VL_CHEQUE, (CD_LANCAMENTO IS NOT NULL) AS X_CODIGO FROM DBO.TBL_FINANCEIRO_CHEQUES_RECEBIDOS")
        ' Deletes every received cheque, leaving the table empty for the next run of this query.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_CHEQUES_RECEBIDOS")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_BACEN WHERE CD_BACEN = 91")
    End Sub

    <Fact>
    Public Sub Cheque_GravadoComCodigoEPraca()
        Dim Textos = Programa.Executar(AddressOf Cheque)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ")), String.Join(vbLf, Textos))
        Assert.Contains("Cheque: True SAO PAULO/SP", Textos)
        ' Besides the place, the row keeps the typed document number and value and a non-null
        ' CD_LANCAMENTO.
        Assert.Equal({"Gravado: NR_DOCUMENTO 123,00, CD_PRACA 3550308,00, VL_CHEQUE 150,00, X_CODIGO True"}, Textos.Where(Function(t) t.StartsWith("Gravado: ")))
    End Sub

    ' A price table's row of the seed's payment form 1 for product 1 (12,00, no minimum), chosen in
    ' a quote's item (Tabela de Preço) as its unit price, the item keeping the table's code.
    Private Shared Sub Tabelar(Logon As Form)
        ' Table 91 belongs to company 1, branch 1. Its one row prices product 1 at 12 for payment
        ' form 1, the form the quote header is given, with a minimum of 0.
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_TABELA_PRECOS (CD_TABELA_PRECO, CD_EMPRESA, CD_FILIAL, DS_TABELA_PRECO) VALUES (91, 1, 1, 'TABELA ITENS')")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_TABELA_PRECOS_ITENS (CD_TABELA_PRECO, CD_MATERIAL, CD_FORMA_PAGAMENTO, VL_UNITARIO, VL_MINIMO) VALUES (91, 1, 1, 12, 0)")
        Dim Codigo = Documento("mnu_Cadastros_Orcamentos", "frm_Orcamentos", {({"txt_Cliente", "91"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_PrEntrega", "1"})},
                               Sub(Janela)
                                   ClientesTests.NaJanela("frm_Orcamentos_Itens", Sub(Itens)
                                                                                     ClientesTests.Tecla(Itens, "Cd_Novo")
                                                                                     Digitar(Itens, "txt_Produto", "1")
                                                                                     Digitar(Itens, "txt_NrQuantidade", "1")
                                                                                     ' The price-table search's action is registered
                                                                                     ' before btn_TabelaPreco opens it. Its first row
                                                                                     ' carries the table's price into the item.
                                                                                     Escolher("frm_PesqTabela_Precos_Itens")
                                                                                     CType(Itens.Controls.Find("btn_TabelaPreco", True).Single(), Button).PerformClick()
                                                                                     ' Expected "Preço: 12,00 tabela 91": the unit price
                                                                                     ' from the table's row and the table's code in
                                                                                     ' lbl_Tabela_Preco.
                                                                                     Programa.Anotar("Preço: " & ClientesTests.Texto(Itens, "txt_VlUnitario") & " tabela " & ClientesTests.Texto(Itens, "lbl_Tabela_Preco"))
                                                                                 End Sub)
                                   ClientesTests.Menu(Janela, "btn_Detalhamento_Itens")
                               End Sub)
        ' The item is deleted even though this flow never presses Cd_Salvar. With no item the
        ' DELETE simply matches nothing.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Val(Codigo))
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Codigo))
        ' The price table's rows go before the table.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = 91")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_TABELA_PRECOS WHERE CD_TABELA_PRECO = 91")
    End Sub

    <Fact>
    Public Sub Orcamento_ItemTomaOPrecoDaTabelaDaSuaFormaDePagamento()
        Dim Textos = Programa.Executar(AddressOf Tabelar)
        ' Besides errors, fails if the "Forma de Pagamento é Diferente" message appears, which
        ' would mean the row's payment form was refused against the quote's.
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.StartsWith("Forma de Pagamento é Diferente")), String.Join(vbLf, Textos))
        Assert.True(Textos.Contains("Preço: 12,00 tabela 91"), String.Join(vbLf, Textos))
    End Sub

    ' A quote's item (product 1, 1 x 10,00) given 150 % of discount, its box left as its user leaves
    ' it (Tab): refused as the Enter key refuses it, the discount value back to 0.
    Private Shared Sub Descontar(Logon As Form)
        Dim Codigo = Documento("mnu_Cadastros_Orcamentos", "frm_Orcamentos", {({"txt_Cliente", "91"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_PrEntrega", "1"})},
                               Sub(Janela)
                                   ClientesTests.NaJanela("frm_Orcamentos_Itens", Sub(Itens)
                                                                                     ClientesTests.Tecla(Itens, "Cd_Novo")
                                                                                     ' The discount is typed last, after quantity 1 and
                                                                                     ' price 10. 150 % of 10,00 would be 15,00, more than
                                                                                     ' the item's total.
                                                                                     For Each Campo In {({"txt_Produto", "1"}), ({"txt_NrQuantidade", "1"}), ({"txt_VlUnitario", "10"}), ({"txt_PrDesconto", "150"})}
                                                                                         Digitar(Itens, Campo(0), Campo(1))
                                                                                     Next
                                                                                     ' Logs the discount value after leaving the box.
                                                                                     ' Expected "0,00" once the 150 % is refused.
                                                                                     Programa.Anotar("Desconto: " & ClientesTests.Texto(Itens, "txt_VlDesconto"))
                                                                                 End Sub)
                                   ClientesTests.Menu(Janela, "btn_Detalhamento_Itens")
                               End Sub)
        ' Only the header is deleted, as no item is saved in this flow.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Codigo))
    End Sub

    <Fact>
    Public Sub Orcamento_ItemRecusaDescontoAcimaDeCemPorCentoAoSairDaCaixa()
        Dim Textos = Programa.Executar(AddressOf Descontar)
        ' Passes only when both the refusal message and the zero discount are logged.
        Assert.True(Textos.Contains("Percentual do Desconto não pode ser Maior que o Valor Total") AndAlso Textos.Contains("Desconto: 0,00"), String.Join(vbLf, Textos))
    End Sub

    ' A quote's two items (product 1, 1 x 7,00, and product 20, 2 x 8,00) saved, the second still shown,
    ' repriced from the products' sale prices: the window shows that second item again, at 10,20.
    Private Shared Sub Reprecificar(Logon As Form)
        Dim Codigo = Documento("mnu_Cadastros_Orcamentos", "frm_Orcamentos", {({"txt_Cliente", "91"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_PrEntrega", "1"})},
                               Sub(Janela)
                                   ClientesTests.NaJanela("frm_Orcamentos_Itens", Sub(Itens)
                                                                                     ' Each triple is product, quantity and unit price:
                                                                                     ' product 1 at 1 x 7, then product 20 at 2 x 8. Each
                                                                                     ' is saved with Cd_Novo and Cd_Salvar.
                                                                                     For Each Linha In {({"1", "1", "7"}), ({"20", "2", "8"})}
                                                                                         ClientesTests.Tecla(Itens, "Cd_Novo")
                                                                                         For Each Campo In {({"txt_Produto", Linha(0)}), ({"txt_NrQuantidade", Linha(1)}), ({"txt_VlUnitario", Linha(2)})}
                                                                                             Digitar(Itens, Campo(0), Campo(1))
                                                                                         Next
                                                                                         ClientesTests.Tecla(Itens, "Cd_Salvar")
                                                                                     Next
                                                                                     ' The repricing item is read from its private
                                                                                     ' backing field, the underscore-named field of a
                                                                                     ' WithEvents member, and clicked as a ToolStripItem.
                                                                                     CType(Itens.GetType().GetField("_btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Itens), ToolStripItem).PerformClick()
                                                                                     ' Logs item number, quantity and unit price.
                                                                                     ' Expected "2 2,000 10,20": the window is back on
                                                                                     ' item 2, its quantity shown with three decimals and
                                                                                     ' its price replaced by product 20's sale price.
                                                                                     Programa.Anotar("Item: " & String.Join(" ", {"ed_Item", "txt_NrQuantidade", "txt_VlUnitario"}.Select(Function(c) ClientesTests.Texto(Itens, c))))
                                                                                 End Sub)
                                   ClientesTests.Menu(Janela, "btn_Detalhamento_Itens")
                               End Sub)
        ' Items before the quote, as elsewhere.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Val(Codigo))
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Codigo))
    End Sub

    <Fact>
    Public Sub Orcamento_ItensReprecificadosVoltamAoItemMostrado()
        Dim Textos = Programa.Executar(AddressOf Reprecificar)
        ' Only the one logged "Item:" line is checked. It must show item 2, not item 1, after the
        ' repricing.
        Assert.True(Textos.Contains("Item: 2 2,000 10,20"), String.Join(vbLf, Textos))
    End Sub

    ' The seed's product 1 set up only for branches 2 and 10 (CD_FILIAL_MATERIAL), typed in a
    ' quote's item on branch 1.
    Private Shared Sub Filiais(Logon As Form)
        ' The branch list is stored as text separated by ';'. Branch 1, the one the quote is made
        ' on, is not in it.
        VendaTests.Banco().Execute("UPDATE DBO.TBL_MATERIAIS SET CD_FILIAL_MATERIAL = '2;10' WHERE CD_MATERIAL = 1")
        ' The Finally puts CD_FILIAL_MATERIAL back to NULL even when the window work throws, so
        ' the changed product does not reach later facts.
        Try
            Dim Codigo = Documento("mnu_Cadastros_Orcamentos", "frm_Orcamentos", {({"txt_Cliente", "91"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_PrEntrega", "1"})},
                                   Sub(Janela)
                                       ClientesTests.NaJanela("frm_Orcamentos_Itens", Sub(Itens)
                                                                                         ClientesTests.Tecla(Itens, "Cd_Novo")
                                                                                         Digitar(Itens, "txt_Produto", "1")
                                                                                         ' The error provider is read from frm_Principal by
                                                                                         ' reflection. The item window's validation message
                                                                                         ' for txt_Produto is taken from it, not from a
                                                                                         ' message box.
                                                                                         Dim Provedor = CType(GetType(prj_PDV.frm_Principal).GetProperty("ErrorProvider", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(Programa.Principal()), ErrorProvider)
                                                                                         ' Expected text: "Nenhum Produto com este Código.",
                                                                                         ' logged after "Produto: ".
                                                                                         Programa.Anotar("Produto: " & Provedor.GetError(Itens.Controls.Find("txt_Produto", True).Single()))
                                                                                     End Sub)
                                       ClientesTests.Menu(Janela, "btn_Detalhamento_Itens")
                                   End Sub)
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Val(Codigo))
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Codigo))
        Finally
            VendaTests.Banco().Execute("UPDATE DBO.TBL_MATERIAIS SET CD_FILIAL_MATERIAL = NULL WHERE CD_MATERIAL = 1")
        End Try
    End Sub

    ' Branch 1 is not among "2;10": the product is no product of the branch.
    <Fact>
    Public Sub Orcamento_ProdutoDeOutrasFiliais_Recusado()
        Dim Textos = Programa.Executar(AddressOf Filiais)
        ' Passes when leaving txt_Produto left the no-such-product error on that box.
        Assert.True(Textos.Contains("Produto: Nenhum Produto com este Código."), String.Join(vbLf, Textos))
    End Sub

    ' The documents' window of a quote (Importar Documento): Ativar, with no camera on this machine.
    Private Shared Sub Fotografar(Logon As Form)
        Dim Codigo = Documento("mnu_Cadastros_Orcamentos", "frm_Orcamentos", {({"txt_Cliente", "91"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_PrEntrega", "1"})},
                               Sub(Janela)
                                   ' Clicking Ativar is the whole action. What the fact checks is
                                   ' only the error the program logs about the capture device.
                                   ClientesTests.NaJanela("frm_Importar_Arquivos", Sub(Documentos) CType(Documentos.Controls.Find("btn_Ativar", True).Single(), Button).PerformClick())
                                   ' btn_Importar_Doc opens frm_Importar_Arquivos for the saved
                                   ' quote.
                                   ClientesTests.Menu(Janela, "btn_Importar_Doc")
                               End Sub)
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Codigo))
    End Sub

    <Fact>
    Public Sub Camera_AtivarDizQueNaoHaCamera()
        Dim Textos = Programa.Executar(AddressOf Fotografar)
        ' Fails on any logged exception, or any line mentioning a COM object or a null argument.
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Exceção: ") OrElse t.Contains("Com object") OrElse t.Contains("cannot be null")), String.Join(vbLf, Textos))
        ' The capture library's own message must reach the log as an "Erro:" line.
        Assert.Contains(Textos, Function(t) t.StartsWith("Erro: No video capture device was detected."))
    End Sub

    ' A receipt sold at the till (the seed's product, paid in cash) is found for an other note's
    ' referenced coupons (frm_Importar_Cupom) by its customer and day, and listed for the user.
    Private Shared Sub Referenciar(Logon As Form)
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        ' Scans the seed's product by its barcode, which opens a sale. st_PDV then shows the
        ' sale's number.
        VendaCompletaTests.Ler(Principal, "7891234567895")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        ' Without a numeric sale number nothing was sold, so there is nothing to pay or delete,
        ' and the flow stops before the Finally.
        If Not IsNumeric(Cupom) Then Return
        Try
            ' F5 starts payment. 20,00 is typed and confirmed with Enter, closing the sale, which
            ' the search later lists at 10,00.
            VendaTests.Tecla(Principal, New KeyEventArgs(Keys.F5))
            CType(VendaTests.Membro(Principal, "txt_VlPagar"), TextBox).Text = "20,00"
            VendaTests.Tecla(CType(VendaTests.Membro(Principal, "txt_VlPagar"), TextBox), New KeyPressEventArgs(ChrW(Keys.Enter)))
            ' The action is registered before the coupon window is brought up below. It types
            ' customer 2 and a range from today to tomorrow, so today's sale falls inside it.
            ClientesTests.NaJanela("frm_Importar_Cupom", Sub(Cupons)
                                                            For Each Campo In {({"txt_Entidade", "2"}), ({"txt_DtInicial", Date.Today.ToString("dd/MM/yyyy")}), ({"txt_DtFinal", Date.Today.AddDays(1).ToString("dd/MM/yyyy")})}
                                                                Digitar(Cupons, Campo(0), Campo(1))
                                                            Next
                                                            ClientesTests.Tecla(Cupons, "Cd_Pesquisar")
                                                            Dim Grade = CType(Cupons.Controls.Find("dgv_Cupom", True).Single(), DataGridView)
                                                            ' Each row is logged as coupon number and total with
                                                            ' two decimals, e.g. "Cupons: <number> 10,00".
                                                            Programa.Anotar("Cupons: " & String.Join(", ", Grade.Rows.Cast(Of DataGridViewRow).Select(Function(l) l.Cells("CD_PDV").Value & " " & String.Format("{0:0.00}", l.Cells("VL_TOTAL_CUPOM").Value))))
                                                        End Sub)
            ' Procedures.Centra_Detalhamento is reached by reflection and given the coupon window
            ' and a Long 0. The action above is registered first so it is in place if the window
            ' opens through this call.
            GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Procedures").GetMethod("Centra_Detalhamento").Invoke(Nothing, {ClientesTests.Janela("frm_Importar_Cupom"), 0L})
            ' The sale number is logged so the fact can rebuild the expected "Cupons:" line.
            Programa.Anotar("Cupom: " & Cupom)
        Finally
            ' Cleanup runs even if the window steps throw: the referenced-coupon work table, then
            ' the sale's payments, items and header, children first.
            VendaTests.Banco().Execute("DELETE FROM DBO.TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS WHERE CD_PDV = " & Cupom)
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & Cupom)
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
        End Try
    End Sub

    <Fact>
    Public Sub CuponsReferenciados_ListaOCupomFechadoDoCliente()
        Dim Textos = Programa.Executar(AddressOf Referenciar)
        ' An exception whose text contains ToolStripDropDown.OnHandleCreated is not counted as an
        ' error. Every other "Exceção:" line and every "Erro:" line is.
        Dim Erros = Textos.Where(Function(t) t.StartsWith("Erro: ") OrElse (t.StartsWith("Exceção: ") AndAlso Not t.Contains("ToolStripDropDown.OnHandleCreated")))
        Assert.True(Not Erros.Any(), String.Join(vbLf, Textos))
        ' Substring(7) drops the seven characters of "Cupom: ", leaving the sale number.
        Dim Cupom = Textos.Single(Function(t) t.StartsWith("Cupom: ")).Substring(7)
        ' The closed sale must be listed with total 10,00.
        Assert.Contains("Cupons: " & Cupom & " 10,00", Textos)
    End Sub

    ' An authorised NFC-e (its sale keeping the nfeProc with SEFAZ's protocol, as the NFC-e's
    ' issue stores it) e-mailed from the NFC-e management window (E-mail): the window attaches it.
    Private Shared Sub Enviar(Logon As Form)
        Programa.Principal().Show()
        ' The access key doubles as the attachment's file name, which the fact checks with ".xml"
        ' appended.
        Const Chave As String = "35240300000000000000650010000000781000000780"
        ' Sale 990091 is inserted directly with the key and an nfeProc holding a protNFe, on the
        ' day the management window is searched for below.
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, NR_CUPOM_FISCAL, DT_LANCAMENTO, CD_CLIENTE, NR_CHAVE_NFE, IM_XML) VALUES (990091, 1, 1, 1, 78, '2024-03-05', 2, '" & Chave &
                                   "', '<nfeProc xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><NFe/><protNFe><infProt><nProt>135240000000078</nProt></infProt></protNFe></nfeProc>')")
        Try
            Dim Notas = ClientesTests.Janela("frm_NFCe_Gerenciamento")
            ' The window is shown directly, with no NaJanela. Its dates are then typed and
            ' Pesquisar clicked.
            Notas.Show()
            ' Start and end are the same day as the inserted sale's DT_LANCAMENTO, so the search
            ' brings that sale.
            ClientesTests.Digitar(Notas, "txt_DtInicial", "05/03/2024")
            ClientesTests.Digitar(Notas, "txt_DtFinal", "05/03/2024")
            CType(Notas.Controls.Find("btn_Pesquisar", True).Single(), Button).PerformClick()
            ' Registered before btn_Email opens frm_Email. It logs each attachment listed there.
            ClientesTests.NaJanela("frm_Email", Sub(Email)
                                                    For Each Anexo As String In CType(Email.Controls.Find("lst_Anexos", True).Single(), ListBox).Items
                                                        ' Backslashes become forward slashes before the name
                                                        ' is taken and the file read, so a path the program
                                                        ' built with "\" still resolves where "/" separates
                                                        ' folders. The logged flag says whether the file
                                                        ' holds the protocol element.
                                                        Programa.Anotar("Anexo: " & IO.Path.GetFileName(Anexo.Replace("\", "/")) & " " & IO.File.ReadAllText(Anexo.Replace("\", "/")).Contains("<nProt>135240000000078</nProt>"))
                                                    Next
                                                End Sub)
            ' The click that opens frm_Email and runs the action registered above.
            CType(Notas.Controls.Find("btn_Email", True).Single(), Button).PerformClick()
            ' Closed before the Finally deletes the sale the window listed.
            Notas.Close()
        Finally
            ' Removes the inserted sale whether or not the window steps threw.
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = 990091")
        End Try
    End Sub

    <Fact>
    Public Sub Email_NFCeLevaOSeuXmlComProtocolo()
        Dim Textos = Programa.Executar(AddressOf Enviar)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ")), String.Join(vbLf, Textos))
        ' Expects one attachment named after the access key, whose content holds the protocol
        ' number from the inserted nfeProc.
        Assert.Contains("Anexo: 35240300000000000000650010000000781000000780.xml True", Textos)
    End Sub
End Class

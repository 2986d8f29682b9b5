' Drives the program's service order, quote and counter quote windows end to end and checks what
' they wrote. Each test runs a body through Programa.Executar, which returns the texts the run
' noted. The body fills fields, sends keys and clicks items through reflection, then reads
' database rows back as prefixed texts for the assertions. A window is handled by a callback
' registered with NaJanela before the click or menu that opens it. A question is answered Yes only
' while its exact text sits in Programa.Sim, which is cleared once the step that asks it is done.
' Ordem and OrdemDeEmpresa build the two-item order and hand its reopened window to a callback;
' Notas and Nota_Lida share the Lancamento and Nota_Servicos fields, so Notas must run inside that
' callback before Nota_Lida reads the note it opened.
Imports Xunit

''' <summary>
''' The service order (frm_Ordem_Servico, Cadastros menu) behind the licence check, made in its window
''' with two items (1 x 10,00 and 2,5 x 5,00, 22,50 by hand) as DocumentosTests makes it, and the
''' toolbar's jobs run on it once it is found again; the quote (frm_Orcamentos) with a service and the
''' counter quote (frm_Orcamentos_Balcao) with its discounts and freight likewise. What the windows
''' wrote is read back from the database; the documents are deleted after.
''' </summary>
Public Class OrdemServicoTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    ' An order of the test's customer 90 saved with its two items, found again by its code, Reaberto
    ' run on its window.
    Private Shared Sub Ordem(Reaberto As Action(Of Form))
        ' Header fields go in as name and text pairs: customer 90, seller 3, wallet 1 and payment
        ' method 1, with txt_Cliente_Digitado typed empty. The arrays after them name the controls
        ' read back, the order table and its key, the item columns read back, and the items window
        ' and its button. Technician 3 is typed on each item line.
        DocumentosTests.Documento("mnu_Cadastros_DAV_OS", "frm_Ordem_Servico", {({"txt_Cliente", "90"}), ({"txt_Cliente_Digitado", ""}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})},
                                  {"lbl_Cod", "ed_VlTotalNF"}, "TBL_ORDEM_SERVICO", "CD_ORDEM", "CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL", "_Produtos", "btn_Detalhamento_Produtos", {({"txt_Tecnico", "3"})},
                                  Reaberto:=Reaberto)
    End Sub

    ''' <summary>
    ''' Reads the code the window shows after saving. Callers paste it straight into SQL WHERE
    ''' clauses, so it is only used once the order has been saved and shows a numeric code.
    ''' </summary>
    Private Shared Function Codigo(Janela As Form) As String
        Return ClientesTests.Texto(Janela, "lbl_Cod")
    End Function

    ' No error shown by the program; else all it noted, to tell where.
    Private Shared Sub SemErros(Textos As List(Of String))
        ' Only the start of each noted text is tested, so an error wording inside a longer text
        ' passes. When the check fails, its message is every noted text joined by line feeds, in
        ' the order noted.
        Assert.False(Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ")), String.Join(vbLf, Textos))
    End Sub

    ' A toolbar item of the window clicked.
    Private Shared Sub Clicar(Janela As Form, Nome As String)
        ' The item is reached through the private instance field named with a leading underscore
        ' before Nome, so Nome must match a field of the window's type exactly. An unknown name
        ' makes GetField return Nothing, and the call then fails with a NullReferenceException.
        ' PerformClick then runs the item's click as a user click would.
        CType(Janela.GetType().GetField("_" & Nome, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Janela), ToolStripItem).PerformClick()
    End Sub

    ' A saved order found again, edited (F2), its observations changed and saved again (F6); its
    ' customer's name, left blank, is the customer's.
    <Fact>
    Public Sub OrdemServico_Reaberta_GravadaDeNovo()
        ' Ordem saves the order and hands its reopened window to this callback. The typing comes
        ' between Cd_Editar and Cd_Salvar, and the row is read only after the save has written it.
        Dim Textos = Programa.Executar(Sub(Logon) Ordem(Sub(Janela)
                                                            ClientesTests.Tecla(Janela, "Cd_Editar")
                                                            DocumentosTests.Digitar(Janela, "txt_OBS", "REGRAVADA")
                                                            ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                            ' AnotarLinhas notes each row as the prefix followed
                                                            ' by column name and value pairs, with numbers in
                                                            ' two decimals and a comma, which is the shape the
                                                            ' assertion below matches.
                                                            VendaTests.AnotarLinhas("Regravada: ", "SELECT DS_OBS, DS_CLIENTE, VL_TOTAL FROM DBO.TBL_ORDEM_SERVICO WHERE CD_ORDEM = " & Codigo(Janela))
                                                        End Sub))
        SemErros(Textos)
        ' The total stays 1 x 10,00 + 2,5 x 5,00 = 10,00 + 12,50 = 22,50 after the second save, so
        ' saving the header again must leave the items as they were. DS_CLIENTE is the name the
        ' assertion expects for customer 90.
        Assert.Contains("Regravada: DS_OBS REGRAVADA, DS_CLIENTE CLIENTE DOCUMENTOS, VL_TOTAL 22,50", Textos)
    End Sub

    ' The toolbar's items are named; those whose handlers do nothing are hidden.
    <Fact>
    Public Sub OrdemServico_BarraDeMenu_MostraOsTextos()
        Dim Textos = Programa.Executar(Sub(Logon)
                                           ' The main window is shown first so its menu can be
                                           ' clicked. NaJanela registers the handler before the
                                           ' menu click at the end, so the handler is waiting when
                                           ' frm_Ordem_Servico opens.
                                           Programa.Principal().Show()
                                           ClientesTests.NaJanela("frm_Ordem_Servico", Sub(Janela)
                                                                                          ' The toolbar is found by its name or, failing that,
                                                                                          ' by holding a btn_Novo item. First throws if no
                                                                                          ' toolbar matches, which fails the test.
                                                                                          Dim Barra = Janela.Controls.OfType(Of ToolStrip)().First(Function(b) b.Name = "bar_Menu" OrElse b.Items.ContainsKey("btn_Novo"))
                                                                                          ' Separators carry no text and are skipped.
                                                                                          ' Available is False for items set hidden, so only
                                                                                          ' items a user could see are noted, each as its name
                                                                                          ' then its text.
                                                                                          For Each Item In Barra.Items.Cast(Of ToolStripItem)().Where(Function(i) Not TypeOf i Is ToolStripSeparator AndAlso i.Available)
                                                                                              Programa.Anotar("Item: " & Item.Name & " " & Item.Text)
                                                                                          Next
                                                                                      End Sub)
                                           ClientesTests.Menu(Programa.Principal(), "mnu_Cadastros_DAV_OS")
                                       End Sub)
        ' Only the noted toolbar lines are kept, so the checks below ignore every other text the
        ' run noted.
        Dim Itens = Textos.Where(Function(t) t.StartsWith("Item: ")).ToList()
        Assert.Contains("Item: btn_Custos Desdobramento de Custos", Itens)
        Assert.Contains("Item: btn_Orcamento Gerar Orçamento", Itens)
        Assert.DoesNotContain(Itens, Function(t) t.Split(" "c).Length < 3)
        ' These two items must be absent from the available ones, whatever their text.
        Assert.DoesNotContain(Itens, Function(t) t.StartsWith("Item: btn_Gerar_Pedido ") OrElse t.StartsWith("Item: btn_Nova_Anotacao_Agenda "))
    End Sub

    ' The order's equipment: a line typed in its window (Detalhamento de Equipamentos) and saved; the
    ' window opened again shows it in its grid, and a double click on it finds it again.
    <Fact>
    Public Sub OrdemServico_Equipamento_GravadoEReaberto()
        Dim Textos = Programa.Executar(Sub(Logon) Ordem(Sub(Janela)
                                                            ' This handler takes the opening caused by the click
                                                            ' at btn_Detalhamento_Equipamentos below. There a
                                                            ' new line is started with Cd_Novo, typed and saved
                                                            ' with Cd_Salvar.
                                                            ClientesTests.NaJanela("frm_Ordem_Servico_Equipamentos", Sub(Equipamentos)
                                                                                                                        ClientesTests.Tecla(Equipamentos, "Cd_Novo")
                                                                                                                        DocumentosTests.Digitar(Equipamentos, "txt_Equipamento", "1")
                                                                                                                        DocumentosTests.Digitar(Equipamentos, "txt_Quilometragem", "1500")
                                                                                                                        DocumentosTests.Digitar(Equipamentos, "txt_Peso", "80")
                                                                                                                        DocumentosTests.Digitar(Equipamentos, "txt_NrSerie", "SERIE-9")
                                                                                                                        ' Today's date in day/month/year form, typed as
                                                                                                                        ' text, so the delivery date moves with the day the
                                                                                                                        ' test runs.
                                                                                                                        DocumentosTests.Digitar(Equipamentos, "txt_DtEntrega", Date.Today.ToString("dd/MM/yyyy"))
                                                                                                                        ClientesTests.Tecla(Equipamentos, "Cd_Salvar")
                                                                                                                    End Sub)
                                                            ' The second handler below is registered only after
                                                            ' this click. It therefore takes the next opening of
                                                            ' the equipment window, the one caused by the click
                                                            ' further down.
                                                            Clicar(Janela, "btn_Detalhamento_Equipamentos")
                                                            ClientesTests.NaJanela("frm_Ordem_Servico_Equipamentos", Sub(Equipamentos)
                                                                                                                        ' Controls.Find searches nested containers too.
                                                                                                                        ' Single fails if the window holds no grid of this
                                                                                                                        ' name or more than one.
                                                                                                                        Dim Grade = CType(Equipamentos.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView)
                                                                                                                        ' Setting CurrentCell to a hidden cell throws, so
                                                                                                                        ' the first visible cell of the first row is chosen.
                                                                                                                        ' That row is the line just saved.
                                                                                                                        Grade.CurrentCell = Grade.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                                                                                                        ' OnDoubleClick is protected, so it is invoked
                                                                                                                        ' through reflection. It raises the grid's
                                                                                                                        ' DoubleClick handlers, which load the current line
                                                                                                                        ' back into the fields read next.
                                                                                                                        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
                                                                                                                        ' The four texts are joined with spaces: item
                                                                                                                        ' number, equipment code, the equipment's
                                                                                                                        ' description, and the serial number typed.
                                                                                                                        Programa.Anotar("Equipamento: " & String.Join(" ", {"ed_Item", "txt_Equipamento", "lbl_Equipamento", "txt_NrSerie"}.Select(Function(c) ClientesTests.Texto(Equipamentos, c))))
                                                                                                                    End Sub)
                                                            Clicar(Janela, "btn_Detalhamento_Equipamentos")
                                                            ' Read after the window is closed the second time,
                                                            ' so the row holds what was saved. The equipment
                                                            ' rows are deleted here because they belong to the
                                                            ' order, which is deleted after this callback
                                                            ' returns.
                                                            VendaTests.AnotarLinhas("Gravado: ", "SELECT CD_ITEM, CD_EQUIPAMENTO, NR_QUILOMETRAGEM, VL_PESO FROM DBO.TBL_ORDEM_SERVICO_EQUIPAMENTOS WHERE CD_ORDEM = " & Codigo(Janela))
                                                            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORDEM_SERVICO_EQUIPAMENTOS WHERE CD_ORDEM = " & Codigo(Janela))
                                                        End Sub))
        SemErros(Textos)
        ' Numbers come back with two decimals, so the integers typed read 1,00, 1500,00 and 80,00.
        Assert.Contains("Gravado: CD_ITEM 1,00, CD_EQUIPAMENTO 1,00, NR_QUILOMETRAGEM 1500,00, VL_PESO 80,00", Textos)
        ' The reloaded line shows item 1, equipment 1, its description PRODUTO PADRAO and the
        ' serial typed, proving the double click found the saved line.
        Assert.Contains("Equipamento: 1 1 PRODUTO PADRAO SERIE-9", Textos)
    End Sub

    ' "Orçamento": the order's items make a quote (DAV) of their own, its total summed from them; the
    ' quote and its items are read back and deleted.
    <Fact>
    Public Sub OrdemServico_Orcamento_GeradoComOsItens()
        Dim Textos = Programa.Executar(Sub(Logon) Ordem(Sub(Janela)
                                                            ' The exact question text must be queued before the
                                                            ' click so the program's confirmation is answered
                                                            ' Yes. Clearing it right after keeps later questions
                                                            ' from being answered.
                                                            Programa.Sim.Add("Confirma Geração para Orçamento-Dav do pedido atual?")
                                                            Clicar(Janela, "btn_Orcamento")
                                                            Programa.Sim.Clear()
                                                            ' The new quote is taken as customer 90's highest
                                                            ' quote code. The check relies on no other quote for
                                                            ' customer 90 being written after it during the run.
                                                            Dim Orcamento = "(SELECT MAX(CD_ORCAMENTO) FROM DBO.TBL_ORCAMENTOS WHERE CD_ENTIDADE = 90)"
                                                            VendaTests.AnotarLinhas("Orçamento: ", "SELECT CD_ENTIDADE, NR_ITENS, VL_TOTAL FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Orcamento)
                                                            ' Items are ordered by CD_ITEM so their lines come
                                                            ' in the order the assertion lists them.
                                                            VendaTests.AnotarLinhas("Item do orçamento: ", "SELECT CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Orcamento & " ORDER BY CD_ITEM")
                                                            ' Child rows go first (log, then items, then
                                                            ' header), so no item row is left pointing at a
                                                            ' deleted quote. Every quote of customer 90 is
                                                            ' deleted, not only the one made here.
                                                            For Each Tabela In {"TBL_ORCAMENTOS_ITENS_LOG", "TBL_ORCAMENTOS_ITENS", "TBL_ORCAMENTOS"}
                                                                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_ORCAMENTO IN (SELECT CD_ORCAMENTO FROM DBO.TBL_ORCAMENTOS WHERE CD_ENTIDADE = 90)")
                                                            Next
                                                        End Sub))
        SemErros(Textos)
        ' Assert.Equal compares the filtered lines in order. The quote has 2 items and 10,00 +
        ' 12,50 = 22,50, each item copied with the order's material, quantity and total.
        Assert.Equal({"Orçamento: CD_ENTIDADE 90,00, NR_ITENS 2,00, VL_TOTAL 22,50", "Item do orçamento: CD_MATERIAL 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00",
                      "Item do orçamento: CD_MATERIAL 2,00, NR_QUANTIDADE 2,50, VL_TOTAL 12,50"}, Textos.Where(Function(t) t.StartsWith("Orçamento: ") OrElse t.StartsWith("Item do orçamento: ")))
    End Sub

    ' "Atualizar Valor Última Cotação": an order in currency 90, quoted 5,00 when its items were typed
    ' (the items window gives each the quote as its price in the currency: 5,00 and 2,5 x 5,00), takes
    ' the quote of 5,20 that comes after in its items: 5,00 x 5,20 = 26,00 and 12,50 x 5,20 = 65,00.
    <Fact>
    Public Sub OrdemServico_Cotacao_AtualizaOsItens()
        Dim Textos = Programa.Executar(Sub(Logon)
                                           ' Currency 90 and its first quote are written before
                                           ' the order is made. The quote is dated yesterday by
                                           ' CURRENT_DATE - 1, so the items take 5 as the quote
                                           ' when typed.
                                           VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_MOEDAS (CD_MOEDA, DS_MOEDA, DS_MOEDA_SINGULAR, CD_USUARIO, DT_CADASTRO, DT_ATUALIZACAO) VALUES (90, 'DOLARES', 'DOLAR', 1, GETDATE(), GETDATE())")
                                           VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_MOEDAS_COTACAO (CD_MOEDA, CD_ITEM, DT_COTACAO, VL_COTACAO, CD_USUARIO, DT_CADASTRO) VALUES (90, 1, CURRENT_DATE - 1, 5, 1, GETDATE())")
                                           Try
                                               ' The same order as Ordem makes, with currency 90
                                               ' added to its header.
                                               DocumentosTests.Documento("mnu_Cadastros_DAV_OS", "frm_Ordem_Servico", {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_Moeda", "90"})},
                                                                         {"lbl_Cod", "ed_VlTotalNF"}, "TBL_ORDEM_SERVICO", "CD_ORDEM", "CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL", "_Produtos", "btn_Detalhamento_Produtos", {({"txt_Tecnico", "3"})},
                                                                         Reaberto:=Sub(Janela)
                                                         ' The second quote, item 2 of currency 90, is dated
                                                         ' today. It is written only after the order and its
                                                         ' items are saved, so it is the later quote the
                                                         ' button must find. The SQL literal uses a dot, 5.2.
                                                         VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_MOEDAS_COTACAO (CD_MOEDA, CD_ITEM, DT_COTACAO, VL_COTACAO, CD_USUARIO, DT_CADASTRO) VALUES (90, 2, CURRENT_DATE, 5.2, 1, GETDATE())")
                                                         ' The expected question carries today's date and the
                                                         ' quote with four decimals, 5,2000. It matches only
                                                         ' if the program picked today's quote.
                                                         Programa.Sim.Add("Confirma Atualizar o Valor da Cotação da Ordem de Serviço?" & vbNewLine &
                                                                          "Data Última Cotação: " & Date.Today.ToString("dd/MM/yyyy") & vbNewLine & "Valor Última Cotação: 5,2000")
                                                         Clicar(Janela, "btn_Atualizar_Valor_Ultima_Cotacao")
                                                         Programa.Sim.Clear()
                                                         ' Items are ordered by CD_ITEM. Item 1 is 5,00 x
                                                         ' 5,20 = 26,00 a unit at quantity 1, so its total is
                                                         ' 26,00. Item 2 is 26,00 a unit at quantity 2,5, so
                                                         ' its total is 65,00.
                                                         VendaTests.AnotarLinhas("Atualizado: ", "SELECT VL_UNITARIO, VL_TOTAL FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = " & Codigo(Janela) & " ORDER BY CD_ITEM")
                                                         VendaTests.AnotarLinhas("Cotação: ", "SELECT VL_COTACAO FROM DBO.TBL_ORDEM_SERVICO WHERE CD_ORDEM = " & Codigo(Janela))
                                                     End Sub)
                                           Finally
                                               ' Quotes are deleted before the currency they belong
                                               ' to. The Finally block runs even if making the
                                               ' order fails, so currency 90 does not outlive the
                                               ' test.
                                               VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_MOEDAS_COTACAO WHERE CD_MOEDA = 90")
                                               VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_MOEDAS WHERE CD_MOEDA = 90")
                                           End Try
                                       End Sub)
        SemErros(Textos)
        ' Both items' unit prices become 26,00, and the header's VL_COTACAO becomes the new 5,20.
        Assert.Equal({"Atualizado: VL_UNITARIO 26,00, VL_TOTAL 26,00", "Atualizado: VL_UNITARIO 26,00, VL_TOTAL 65,00", "Cotação: VL_COTACAO 5,20"},
                     Textos.Where(Function(t) t.StartsWith("Atualizado: ") OrElse t.StartsWith("Cotação: ")))
    End Sub

    ' An item's price in the currency typed by hand (7,00; the order quoted 5,00) is what the items
    ' window shows when the item is found again (a double click on its line), not the order's quote.
    <Fact>
    Public Sub OrdemServico_ItemEmMoeda_ReabertoComSeuPreco()
        Dim Textos = Programa.Executar(Sub(Logon)
                                           VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_MOEDAS (CD_MOEDA, DS_MOEDA, DS_MOEDA_SINGULAR, CD_USUARIO, DT_CADASTRO, DT_ATUALIZACAO) VALUES (90, 'DOLARES', 'DOLAR', 1, GETDATE(), GETDATE())")
                                           ' Here the only quote is dated today, at 5. A price of
                                           ' 5,00 shown on the item would therefore come from the
                                           ' order's quote rather than the 7 typed.
                                           VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_MOEDAS_COTACAO (CD_MOEDA, CD_ITEM, DT_COTACAO, VL_COTACAO, CD_USUARIO, DT_CADASTRO) VALUES (90, 1, CURRENT_DATE, 5, 1, GETDATE())")
                                           Try
                                               ' Only lbl_Cod is read from the order, and
                                               ' VL_UNITARIO_MOEDA is the item column read back.
                                               ' Each item line is typed with txt_Vl_Unitario_Moeda
                                               ' 7 besides technician 3.
                                               DocumentosTests.Documento("mnu_Cadastros_DAV_OS", "frm_Ordem_Servico", {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_Moeda", "90"})},
                                                                         {"lbl_Cod"}, "TBL_ORDEM_SERVICO", "CD_ORDEM", "VL_UNITARIO_MOEDA", "_Produtos", "btn_Detalhamento_Produtos", {({"txt_Tecnico", "3"}), ({"txt_Vl_Unitario_Moeda", "7"})},
                                                                         Reaberto:=Sub(Janela)
                                                                                       ' Handles the opening caused by the click below. A
                                                                                       ' double click on the first visible cell of the
                                                                                       ' first row loads that item back into the window's
                                                                                       ' fields.
                                                                                       ClientesTests.NaJanela("frm_Ordem_Servico_Produtos", Sub(Produtos)
                                                                                                                                               Dim Grade = CType(Produtos.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView)
                                                                                                                                               Grade.CurrentCell = Grade.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                                                                                                                               GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
                                                                                                                                               ' Noted as the window shows it after the line is
                                                                                                                                               ' reloaded, with two decimals.
                                                                                                                                               Programa.Anotar("Moeda: " & ClientesTests.Texto(Produtos, "txt_Vl_Unitario_Moeda"))
                                                                                                                                           End Sub)
                                                                                       Clicar(Janela, "btn_Detalhamento_Produtos")
                                                                                   End Sub)
                                           Finally
                                               VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_MOEDAS_COTACAO WHERE CD_MOEDA = 90")
                                               VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_MOEDAS WHERE CD_MOEDA = 90")
                                           End Try
                                       End Sub)
        SemErros(Textos)
        ' Both items were typed at 7, so their read-back rows are equal. Distinct folds them into
        ' one, leaving one window line and one row line.
        Assert.Equal({"Moeda: 7,00", "Item: VL_UNITARIO_MOEDA 7,00"}, Textos.Where(Function(t) t.StartsWith("Moeda: ") OrElse t.StartsWith("Item: ")).Distinct())
    End Sub

    ' A service's hours from its horimeter (Yes to the window's question): 100 to 100,65 is 65 / 60 =
    ' 1,08 hours, taken as 1 hour and 0,08 x 60 = 4,8 minutes, 1,048; saved as 1,05, not 1,48.
    <Fact>
    Public Sub OrdemServico_ServicoPeloHorimetro_MinutosDaFracao()
        Dim Textos = Programa.Executar(Sub(Logon)
                                           ' Service 91, MAO DE OBRA, sold at 40 and marked as a
                                           ' service, is written for the run and deleted at the
                                           ' end of the body.
                                           VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, VL_VENDA, X_ATIVO, X_SERVICO, CD_SUBGRUPO) VALUES (91, 'MAO DE OBRA', 1, 40, 1, 1, 1)")
                                           ' ItensTests.Documento makes the order, runs the
                                           ' callback on it and returns its code as text. Val
                                           ' turns that text into a number for the queries below.
                                           Dim Codigo = ItensTests.Documento("mnu_Cadastros_DAV_OS", "frm_Ordem_Servico", {({"txt_Cliente", "91"}), ({"txt_Cliente_Digitado", ""}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})},
                                                                  Sub(Janela)
                                                                      ClientesTests.NaJanela("frm_Ordem_Servico_Servicos", Sub(Servicos)
                                                                                                                              ClientesTests.Tecla(Servicos, "Cd_Novo")
                                                                                                                              ' The question is asked while the horimeter fields
                                                                                                                              ' are typed, so it is queued before the loop and
                                                                                                                              ' cleared before the save.
                                                                                                                              Programa.Sim.Add("Calcular Valor Total de Acordo com Horimetro?")
                                                                                                                              ' Each pair is a field and its text, typed in this
                                                                                                                              ' order: technician, service, then the start and end
                                                                                                                              ' horimeter readings. 100,65 uses the comma as the
                                                                                                                              ' decimal separator.
                                                                                                                              For Each Caixa In {({"txt_Tecnico", "3"}), ({"txt_Servico", "91"}), ({"txt_Horimetro_Inicial", "100"}), ({"txt_Horimetro_Final", "100,65"})}
                                                                                                                                  ItensTests.Digitar(Servicos, Caixa(0), Caixa(1))
                                                                                                                              Next
                                                                                                                              Programa.Sim.Clear()
                                                                                                                              ClientesTests.Tecla(Servicos, "Cd_Salvar")
                                                                                                                          End Sub)
                                                                      ' Opens the services window handled above.
                                                                      ClientesTests.Menu(Janela, "btn_Detalhamento_Itens")
                                                                  End Sub)
                                           VendaTests.AnotarLinhas("Serviço: ", "SELECT NR_QUANTIDADE FROM DBO.TBL_ORDEM_SERVICO_SERVICOS WHERE CD_ORDEM = " & Val(Codigo))
                                           ' The order's service rows are deleted before the order
                                           ' they belong to, then the material 91 the run added.
                                           For Each Tabela In {"TBL_ORDEM_SERVICO_SERVICOS", "TBL_ORDEM_SERVICO"}
                                               VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_ORDEM = " & Val(Codigo))
                                           Next
                                           VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = 91")
                                       End Sub)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ")), String.Join(vbLf, Textos))
        ' Exactly one service row is expected, holding the quantity worked out from the horimeter.
        Assert.Equal({"Serviço: NR_QUANTIDADE 1,05"}, Textos.Where(Function(t) t.StartsWith("Serviço: ")))
    End Sub

    ' "Custos": the costs' window opens on the order (its code, customer and total) and closes.
    <Fact>
    Public Sub OrdemServico_Custos_AbreNaOrdemEFecha()
        Dim Textos = Programa.Executar(Sub(Logon) Ordem(Sub(Janela)
                                                            ' Handler for the costs window, registered before
                                                            ' the click below opens it. It notes the launch,
                                                            ' entity and total fields, with the total in four
                                                            ' decimals: 22,5000 for 22,50.
                                                            ClientesTests.NaJanela("frm_Custos_Desdobramentos", Sub(Custos) Programa.Anotar("Custos: " & String.Join(" ", {"ed_Lancamento", "ed_Entidade", "ed_VlTotal"}.Select(Function(c) ClientesTests.Texto(Custos, c)))))
                                                            Clicar(Janela, "btn_Custos")
                                                            ' Checked after the costs window has closed, so True
                                                            ' shows the order window is enabled again.
                                                            Programa.Anotar("Habilitada: " & Janela.Enabled)
                                                        End Sub))
        SemErros(Textos)
        ' The code line noted while the order was made. Substring(8) drops the eight characters of
        ' 'Código: ', so 'Código: 57' gives '57'. Single fails unless exactly one such line was
        ' noted.
        Dim Codigo = Textos.Single(Function(t) t.StartsWith("Código: ")).Substring(8)
        ' The costs window must open on this very order: its code, customer 90 and 22,5000.
        Assert.Contains("Custos: " & Codigo & " 90 22,5000", Textos)
        Assert.Contains("Habilitada: True", Textos)
    End Sub

    ' The counter quote (frm_Orcamentos_Balcao, the Cadastros menu's quote window when the quotes'
    ' setting NR_TELA_ORCAMENTO_ABRIR is 1) for the test's customer: product 1, 10 x 10,00 with a
    ' cascade discount of 10+5 (14,50), product 2, 5 x 10,20 (51,00), service 90, 2 x 40,00 (80,00), and a
    ' header discount of 6,50 and freight of 7,50 typed once the items are in: 151,00 + 80,00 - 14,50 -
    ' 6,50 + 7,50 = 217,50 by hand. Reopened, the window, the quote list's view and the quote window
    ' (frm_Orcamentos) show that total, the first item, opened from the grid, its cascade, and the
    ' service, opened likewise, its date, user, name and total.
    Private Shared Sub OrcarComDescontos(Logon As Form)
        ' With 1, the Cadastros quote menu opens frm_Orcamentos_Balcao. It is set back to 0 before
        ' the second menu click below and again in Finally.
        VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 1")
        ' User 1's X_ALTERA_VALOR_ORCAMENTO is set for the run and cleared in Finally.
        VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_ALTERA_VALOR_ORCAMENTO = 1 WHERE CD_CODUSUARIO = 1")
        ' The branch's stock of the two products, which the window shows as each is typed.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 2)")
        ' 100 of each product is available at company 1, branch 1. The delete above removed any
        ' earlier rows first, so the insert cannot clash on the key.
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (1, 1, 1, 100), (1, 1, 2, 100)")
        ' Service 90, INSTALACAO, priced 40 with 5 % ISS and item type '09', is written for the
        ' run with its CME row for company 1. Both are deleted in Finally.
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, DS_MATERIAL_NF, CD_UNIDADE, CD_TIPO_ITEM, VL_VENDA, AL_ISS, X_ATIVO, X_SERVICO, CD_SUBGRUPO) VALUES (90, 'INSTALACAO', 'INSTALACAO', 1, '09', 40, 5, 1, 1, 1)")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_CME_EMPRESA (CD_EMPRESA, CD_CME_DUF, CD_MATERIAL) VALUES (1, 1, 90)")
        DocumentosTests.Cliente()
        ' Numero is set once the header is saved. The Finally deletes use it, so they delete by
        ' the quote this run made.
        Dim Numero = ""
        Try
            Programa.Principal().Show()
            ClientesTests.NaJanela("frm_Orcamentos_Balcao", Sub(Janela)
                                                                ' Cd_Novo, the four header fields, then Cd_Salvar:
                                                                ' the header is saved first so the quote has a code
                                                                ' before any item is typed.
                                                                ClientesTests.Tecla(Janela, "Cd_Novo")
                                                                For Each Campo In {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})}
                                                                    DocumentosTests.Digitar(Janela, Campo(0), Campo(1))
                                                                Next
                                                                ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                                Numero = Codigo(Janela)
                                                                ' The first item's discount: "+" in its box opens the cascade window.
                                                                DocumentosTests.Digitar(Janela, "txt_Produto", "1")
                                                                DocumentosTests.Digitar(Janela, "txt_NrQuantidade", "10")
                                                                ' 10 x 10,00 = 100,00 is the line value on which the
                                                                ' cascade below is taken.
                                                                DocumentosTests.Digitar(Janela, "txt_VlUnitario", "10")
                                                                ClientesTests.NaJanela("frm_Pedidos_Desconto_Cascata", Sub(Cascata)
                                                                                                                           ' 10+5 takes 10 % and then 5 % of what is left:
                                                                                                                           ' 100,00 x 0,90 = 90,00, then 90,00 x 0,95 = 85,50.
                                                                                                                           ' The discount is therefore 14,50, not the 15,00 a
                                                                                                                           ' plain 15 % would give. cmd_Calcular applies it.
                                                                                                                           DocumentosTests.Digitar(Cascata, "txt_PrDescontoCascata", "10+5")
                                                                                                                           CType(Cascata.Controls.Find("cmd_Calcular", True).Single(), Button).PerformClick()
                                                                                                                       End Sub)
                                                                Try
                                                                    ' The '+' key press opens the cascade window handled
                                                                    ' above. An exception raised inside the key handler
                                                                    ' arrives wrapped as a TargetInvocationException and
                                                                    ' is ignored; the Enter below is what saves the
                                                                    ' line.
                                                                    VendaTests.Tecla(Janela.Controls.Find("txt_PrDesconto_Item", True).Single(), New KeyPressEventArgs("+"c))
                                                                Catch ex As Reflection.TargetInvocationException
                                                                End Try
                                                                Programa.Sim.Add("Confirma Gravar o Item?")
                                                                ' Enter on the item's discount box saves the line
                                                                ' once its question is answered Yes.
                                                                VendaTests.Tecla(Janela.Controls.Find("txt_PrDesconto_Item", True).Single(), New KeyEventArgs(Keys.Enter))
                                                                Programa.Sim.Clear()
                                                                ' Product 2 (5 x 10,20 = 51,00) and service 90 (2 x
                                                                ' 40,00 = 80,00) are added as field triples. The
                                                                ' products then sum to 100,00 + 51,00 = 151,00.
                                                                DocumentosTests.ItensNaJanela(Janela, {"2", "5", "10,20"}, {"90", "2", "40"})
                                                                ' The header is edited only after the items, so its
                                                                ' discount of 6,50 and freight of 7,50 are taken on
                                                                ' the full item total.
                                                                ClientesTests.Tecla(Janela, "Cd_Editar")
                                                                DocumentosTests.Digitar(Janela, "txt_VlDesconto", "6,50")
                                                                DocumentosTests.Digitar(Janela, "txt_VlFrete", "7,50")
                                                                ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                                ' Noted while the window still holds what it has
                                                                ' just saved.
                                                                Programa.Anotar("Na janela: " & ClientesTests.Texto(Janela, "ed_VlTotalNF"))
                                                                ' Cancel, then the code typed into txt_Codigo,
                                                                ' reloads the quote. 'Reaberto' therefore shows the
                                                                ' stored total, not the one left in the fields.
                                                                ClientesTests.Tecla(Janela, "Cd_Cancelar")
                                                                DocumentosTests.Digitar(Janela, "txt_Codigo", Numero)
                                                                Programa.Anotar("Reaberto: " & ClientesTests.Texto(Janela, "ed_VlTotalNF"))
                                                                Dim Grade = CType(Janela.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView)
                                                                ' The line is found by its CD_MATERIAL cell, not by
                                                                ' its position. Single fails unless exactly one line
                                                                ' holds product 1.
                                                                Grade.CurrentCell = Grade.Rows.Cast(Of DataGridViewRow).Single(Function(l) CStr(l.Cells("CD_MATERIAL").Value) = "1").Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                                                GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
                                                                ' Product code, discount value and the cascade text
                                                                ' shown for the reloaded line: 1, 14,50 and 10+5.
                                                                Programa.Anotar("Item: " & String.Join(" ", {"txt_Produto", "txt_VlDesconto_Item", "lbl_PrDesconto_Cascata_Item"}.Select(Function(c) ClientesTests.Texto(Janela, c))))
                                                                Grade.CurrentCell = Grade.Rows.Cast(Of DataGridViewRow).Single(Function(l) CStr(l.Cells("CD_MATERIAL").Value) = "90").Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                                                GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
                                                                ' The date is only checked to be a date, since it
                                                                ' changes each day. The user, code, name and total
                                                                ' are compared as text: ADMIN, 90, INSTALACAO,
                                                                ' 80,00.
                                                                Programa.Anotar("Serviço: " & IsDate(NotasTests.Botao(Janela, "lbl_DtCadastro").Text) & " " & NotasTests.Botao(Janela, "lbl_Usuario").Text & " " & String.Join(" ", {"txt_Produto", "lbl_Produto", "ed_VlTotal"}.Select(Function(c) ClientesTests.Texto(Janela, c))))
                                                            End Sub)
            ' This menu click opens the counter window handled above, which the setting of 1
            ' selects.
            ClientesTests.Menu(Programa.Principal(), "mnu_Cadastros_Orcamentos")
            ' SEL_ORCAMENTOS is the list's view. Its VL_TOTAL must equal the window's 217,50.
            VendaTests.AnotarLinhas("Lista: ", "SELECT VL_TOTAL FROM DBO.SEL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Numero))
            VendaTests.AnotarLinhas("Cascata: ", "SELECT CD_ITEM, DS_DESCONTO_CASCATA, VL_DESCONTO FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Val(Numero) & " ORDER BY CD_ITEM")
            ' Set back to 0 before the second menu click, so that click opens frm_Orcamentos,
            ' handled next, instead of the counter window.
            VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 0")
            ' Loading the quote by its code in frm_Orcamentos must show the same 217,50.
            ClientesTests.NaJanela("frm_Orcamentos", Sub(Janela)
                                                         DocumentosTests.Digitar(Janela, "txt_Codigo", Numero)
                                                         Programa.Anotar("Orçamento: " & ClientesTests.Texto(Janela, "ed_VlTotal"))
                                                     End Sub)
            ClientesTests.Menu(Programa.Principal(), "mnu_Cadastros_Orcamentos")
        Finally
            ' Runs whether or not the window steps fail. The two settings go back to 0, the stock
            ' rows and service 90 are removed, and the quote's rows are deleted child tables
            ' first.
            VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 0")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_ALTERA_VALOR_ORCAMENTO = 0 WHERE CD_CODUSUARIO = 1")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 2)")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_CME_EMPRESA WHERE CD_MATERIAL = 90")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = 90")
            For Each Tabela In {"TBL_ORCAMENTOS_ITENS_LOG", "TBL_ORCAMENTOS_ITENS", "TBL_ORCAMENTOS_SERVICOS", "TBL_ORCAMENTOS"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_ORCAMENTO = " & Val(Numero))
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Runs OrcarComDescontos and checks the six totals and texts it notes, in the order they were
    ''' noted.
    ''' </summary>
    <Fact>
    Public Sub OrcamentoBalcao_DescontosDoItemEDoCabecalho_NoTotal()
        Dim Textos = Programa.Executar(AddressOf OrcarComDescontos)
        SemErros(Textos)
        ' The six checks come in the order they were noted: the window, the reloaded window, the
        ' first item, the service, the list view and the quote window.
        Assert.Equal({"Na janela: 217,50", "Reaberto: 217,50", "Item: 1 14,50 10+5", "Serviço: True ADMIN 90 INSTALACAO 80,00", "Lista: VL_TOTAL 217,50", "Orçamento: 217,50"},
                     Textos.Where(Function(t) {"Na janela: ", "Reaberto: ", "Item: ", "Serviço: ", "Lista: ", "Orçamento: "}.Any(Function(r) t.StartsWith(r))))
    End Sub

    ' The counter quote's cascade discount when payment method 1 caps discounts at 20 % and at 10,00:
    ' 10+5 on the item's 100,00 (14,50, 14,5 %) is within the percentage but above the amount, so the
    ' window refuses it and asks for an authorisation (not given); 5 (5,00) is within both. With the
    ' amount cap alone (percentage 0), 10+5 is refused too.
    <Fact>
    Public Sub OrcamentoBalcao_DescontoAcimaDoValorMaximoDaForma_Recusado()
        Dim Textos = Programa.Executar(Sub(Logon)
                                           Dim Numero = ""
                                           ' The counter window is selected as in
                                           ' OrcarComDescontos, and it is set back to 0 in
                                           ' Finally.
                                           VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 1")
                                           ' Payment method 1 is capped at 20 % and at 10,00 of
                                           ' discount. Both caps go back to 0 in Finally.
                                           VendaTests.Banco().Execute("UPDATE DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO SET PR_MAXIMO_DESCONTO = 20, VL_MAXIMO_DESCONTO = 10 WHERE CD_FORMA_PAGAMENTO = 1")
                                           DocumentosTests.Cliente()
                                           Try
                                               Programa.Principal().Show()
                                               ClientesTests.NaJanela("frm_Orcamentos_Balcao", Sub(Janela)
                                                                                                   ClientesTests.Tecla(Janela, "Cd_Novo")
                                                                                                   For Each Campo In {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})}
                                                                                                       DocumentosTests.Digitar(Janela, Campo(0), Campo(1))
                                                                                                   Next
                                                                                                   ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                                                                   Numero = Codigo(Janela)
                                                                                                   ' 10 x 10,00 = 100,00 again, so 10+5 is a discount
                                                                                                   ' of 14,50. That is 14,5 %, under the 20 % cap, but
                                                                                                   ' 14,50 is over the 10,00 cap.
                                                                                                   DocumentosTests.Digitar(Janela, "txt_Produto", "1")
                                                                                                   DocumentosTests.Digitar(Janela, "txt_NrQuantidade", "10")
                                                                                                   DocumentosTests.Digitar(Janela, "txt_VlUnitario", "10")
                                                                                                   ClientesTests.NaJanela("frm_Pedidos_Desconto_Cascata", Sub(Cascata)
                                                                                                                                                              ' A handler that does nothing is registered for the
                                                                                                                                                              ' authorisation window a refusal opens, so no
                                                                                                                                                              ' authorisation is given. One such handler is
                                                                                                                                                              ' registered before each refusal expected.
                                                                                                                                                              ClientesTests.NaJanela("frm_Autoriza_Credito", Sub(f)
                                                                                                                                                                                                             End Sub)
                                                                                                                                                              DocumentosTests.Digitar(Cascata, "txt_PrDescontoCascata", "10+5")
                                                                                                                                                              ' Noted right after the refusal. The percentage box
                                                                                                                                                              ' has been emptied, so the line reads 'Recusado: '
                                                                                                                                                              ' with nothing after it.
                                                                                                                                                              Programa.Anotar("Recusado: " & ClientesTests.Texto(Cascata, "txt_PrDescontoCascata"))
                                                                                                                                                              ' 5 gives 100,00 x 5 % = 5,00, within both 20 % and
                                                                                                                                                              ' 10,00, so it is kept and txt_VlDesconto shows
                                                                                                                                                              ' 5,00.
                                                                                                                                                              DocumentosTests.Digitar(Cascata, "txt_PrDescontoCascata", "5")
                                                                                                                                                              Programa.Anotar("Aceito: " & ClientesTests.Texto(Cascata, "txt_VlDesconto"))
                                                                                                                                                              ClientesTests.NaJanela("frm_Autoriza_Credito", Sub(f)
                                                                                                                                                                                                              End Sub)
                                                                                                                                                              ' The percentage cap is set to 0 in the database
                                                                                                                                                              ' while the cascade window is open. The 10,00 cap
                                                                                                                                                              ' alone must still refuse the 14,50 that 10+5 gives.
                                                                                                                                                              VendaTests.Banco().Execute("UPDATE DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO SET PR_MAXIMO_DESCONTO = 0 WHERE CD_FORMA_PAGAMENTO = 1")
                                                                                                                                                              DocumentosTests.Digitar(Cascata, "txt_PrDescontoCascata", "10+5")
                                                                                                                                                              Programa.Anotar("Só valor: " & ClientesTests.Texto(Cascata, "txt_PrDescontoCascata"))
                                                                                                                                                          End Sub)
                                                                                                   Try
                                                                                                       ' The '+' key opens the cascade window with its
                                                                                                       ' handler above. No item is saved in this test.
                                                                                                       VendaTests.Tecla(Janela.Controls.Find("txt_PrDesconto_Item", True).Single(), New KeyPressEventArgs("+"c))
                                                                                                   Catch ex As Reflection.TargetInvocationException
                                                                                                   End Try
                                                                                               End Sub)
                                               ClientesTests.Menu(Programa.Principal(), "mnu_Cadastros_Orcamentos")
                                           Finally
                                               ' Settings are reset and the quote's rows deleted
                                               ' even if a window step failed.
                                               VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 0")
                                               VendaTests.Banco().Execute("UPDATE DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO SET PR_MAXIMO_DESCONTO = 0, VL_MAXIMO_DESCONTO = 0 WHERE CD_FORMA_PAGAMENTO = 1")
                                               For Each Tabela In {"TBL_ORCAMENTOS_ITENS_LOG", "TBL_ORCAMENTOS_ITENS", "TBL_ORCAMENTOS"}
                                                   VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_ORCAMENTO = " & Val(Numero))
                                               Next
                                           End Try
                                       End Sub)
        SemErros(Textos)
        ' Both refusal messages must be among the noted texts, each two lines joined by vbNewLine.
        Assert.Contains("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbNewLine & "Percentual Máximo de Desconto Configurado: 20,00%.", Textos)
        Assert.Contains("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbNewLine & "Valor Máximo de Desconto Configurado: R$ 10,00", Textos)
        ' The three noted lines, in order: empty after the first refusal, 5,00 accepted, empty
        ' after the amount-only refusal.
        Assert.Equal({"Recusado: ", "Aceito: 5,00", "Só valor: "}, Textos.Where(Function(t) {"Recusado: ", "Aceito: ", "Só valor: "}.Any(Function(r) t.StartsWith(r))))
    End Sub

    ' The counter quote when payment method 1 suggests 10 % off: of its two items (100,00 and 51,00)
    ' the second is cancelled by its Excluir button in the grid, and the quote's discount is taken
    ' again on what is left: 10,00.
    <Fact>
    Public Sub OrcamentoBalcao_ItemCancelado_DescontoDaFormaRefeito()
        Dim Textos = Programa.Executar(Sub(Logon)
                                           Dim Numero = ""
                                           VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 1")
                                           ' A suggested discount of 10 % for payment method 1 on
                                           ' sales from 0 to 100000. In Finally this row is
                                           ' deleted, together with any other discount row of
                                           ' payment method 1.
                                           VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS (CD_FORMA_PAGAMENTO, PR_DESCONTO_SUGERIDO, VL_INICIAL, VL_FINAL) VALUES (1, 10, 0, 100000)")
                                           DocumentosTests.Cliente()
                                           Try
                                               Programa.Principal().Show()
                                               ClientesTests.NaJanela("frm_Orcamentos_Balcao", Sub(Janela)
                                                                                                   ClientesTests.Tecla(Janela, "Cd_Novo")
                                                                                                   For Each Campo In {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})}
                                                                                                       DocumentosTests.Digitar(Janela, Campo(0), Campo(1))
                                                                                                   Next
                                                                                                   ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                                                                   Numero = Codigo(Janela)
                                                                                                   ' Product 1 (10 x 10,00 = 100,00) and product 2 (5 x
                                                                                                   ' 10,20 = 51,00). With both on the quote, 10 % would
                                                                                                   ' be 15,10.
                                                                                                   DocumentosTests.ItensNaJanela(Janela, {"1", "10", "10"}, {"2", "5", "10,20"})
                                                                                                   Dim Grade = CType(Janela.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView)
                                                                                                   ' The line of product 2 is found by its CD_MATERIAL
                                                                                                   ' cell, whatever its position.
                                                                                                   Dim Linha = Grade.Rows.Cast(Of DataGridViewRow).Single(Function(l) CStr(l.Cells("CD_MATERIAL").Value) = "2")
                                                                                                   Grade.CurrentCell = Linha.Cells("BTN_EXCLUIR_PRODUTO")
                                                                                                   ' The expected question carries the value of the
                                                                                                   ' line's third cell, read from the same row, so it
                                                                                                   ' matches whatever that cell shows.
                                                                                                   Programa.Sim.Add("Confirma Cancelamento do Item " & CStr(Linha.Cells(2).Value) & " ?")
                                                                                                   ' OnCellContentClick is protected, so it is invoked
                                                                                                   ' through reflection. It is given the button column
                                                                                                   ' and the row's index, as a click on the Excluir
                                                                                                   ' button would raise CellContentClick.
                                                                                                   GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grade, {New DataGridViewCellEventArgs(Linha.Cells("BTN_EXCLUIR_PRODUTO").ColumnIndex, Linha.Index)})
                                                                                                   Programa.Sim.Clear()
                                                                                               End Sub)
                                               ClientesTests.Menu(Programa.Principal(), "mnu_Cadastros_Orcamentos")
                                               ' Read after the window is closed: 10 % of the
                                               ' 100,00 left is 10,00.
                                               VendaTests.AnotarLinhas("Orçamento: ", "SELECT VL_DESCONTO FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Numero))
                                           Finally
                                               VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 0")
                                               VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS WHERE CD_FORMA_PAGAMENTO = 1")
                                               For Each Tabela In {"TBL_ORCAMENTOS_ITENS_LOG", "TBL_ORCAMENTOS_ITENS", "TBL_ORCAMENTOS"}
                                                   VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_ORCAMENTO = " & Val(Numero))
                                               Next
                                           End Try
                                       End Sub)
        SemErros(Textos)
        Assert.Contains("Orçamento: VL_DESCONTO 10,00", Textos)
    End Sub

    ' The counter quote's item of 100,00 saved with 5 % off (Enter on the percentage), opened again
    ' from the grid and saved with 10 %: its discount is 10,00.
    <Fact>
    Public Sub OrcamentoBalcao_ItemReaberto_NovoPercentualNoDesconto()
        Dim Textos = Programa.Executar(Sub(Logon)
                                           Dim Numero = ""
                                           VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 1")
                                           DocumentosTests.Cliente()
                                           Try
                                               Programa.Principal().Show()
                                               ClientesTests.NaJanela("frm_Orcamentos_Balcao", Sub(Janela)
                                                                                                   ClientesTests.Tecla(Janela, "Cd_Novo")
                                                                                                   For Each Campo In {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})}
                                                                                                       DocumentosTests.Digitar(Janela, Campo(0), Campo(1))
                                                                                                   Next
                                                                                                   ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                                                                   Numero = Codigo(Janela)
                                                                                                   DocumentosTests.Digitar(Janela, "txt_Produto", "1")
                                                                                                   DocumentosTests.Digitar(Janela, "txt_NrQuantidade", "10")
                                                                                                   DocumentosTests.Digitar(Janela, "txt_VlUnitario", "10")
                                                                                                   Dim Grade = CType(Janela.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView)
                                                                                                   Programa.Sim.Add("Confirma Gravar o Item?")
                                                                                                   ' Two rounds on the same line, 5 % then 10 %, each
                                                                                                   ' saved by Enter. 'Confirma Gravar o Item?' stays
                                                                                                   ' queued across both rounds and is cleared after the
                                                                                                   ' loop.
                                                                                                   For Each Percentual In {"5", "10"}
                                                                                                       Dim Caixa = Janela.Controls.Find("txt_PrDesconto_Item", True).Single()
                                                                                                       ' OnGotFocus is raised through reflection before the
                                                                                                       ' text is set, so the box's focus handling runs as
                                                                                                       ' it would when a user enters the box.
                                                                                                       GetType(Control).GetMethod("OnGotFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Caixa, {EventArgs.Empty})
                                                                                                       Caixa.Text = Percentual
                                                                                                       VendaTests.Tecla(Caixa, New KeyEventArgs(Keys.Enter))
                                                                                                       ' After each save, the first line is double-clicked
                                                                                                       ' to load it back. The second round therefore edits
                                                                                                       ' the saved line instead of adding another; the last
                                                                                                       ' reload is left unsaved.
                                                                                                       Grade.CurrentCell = Grade.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                                                                                       GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
                                                                                                   Next
                                                                                                   Programa.Sim.Clear()
                                                                                               End Sub)
                                               ClientesTests.Menu(Programa.Principal(), "mnu_Cadastros_Orcamentos")
                                               ' Rows are read after the window has closed, so they
                                               ' hold what both saves left.
                                               VendaTests.AnotarLinhas("Item: ", "SELECT NR_QUANTIDADE, VL_DESCONTO FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Val(Numero))
                                           Finally
                                               VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 0")
                                               For Each Tabela In {"TBL_ORCAMENTOS_ITENS_LOG", "TBL_ORCAMENTOS_ITENS", "TBL_ORCAMENTOS"}
                                                   VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_ORCAMENTO = " & Val(Numero))
                                               Next
                                           End Try
                                       End Sub)
        SemErros(Textos)
        ' One row only: quantity 10 with 10 % of 100,00 = 10,00. The first discount of 5,00 was
        ' replaced, not added to.
        Assert.Equal({"Item: NR_QUANTIDADE 10,00, VL_DESCONTO 10,00"}, Textos.Where(Function(t) t.StartsWith("Item: ")))
    End Sub

    ' A header discount of 5,00 on the counter quote's 100,00 when payment method 1 allows discounts
    ' from a sale of 1.000,00: the window refuses it and clears it, and shows no error.
    <Fact>
    Public Sub OrcamentoBalcao_DescontoAbaixoDoMinimoDaForma_Zerado()
        Dim Textos = Programa.Executar(Sub(Logon)
                                           Dim Numero = ""
                                           VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 1")
                                           ' Payment method 1 allows discounts only from a sale of
                                           ' 1000. The setting is reset to 0 in Finally.
                                           VendaTests.Banco().Execute("UPDATE DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO SET VL_MINIMO_VENDA_PERMITIR_DESCONTO = 1000 WHERE CD_FORMA_PAGAMENTO = 1")
                                           DocumentosTests.Cliente()
                                           Try
                                               Programa.Principal().Show()
                                               ClientesTests.NaJanela("frm_Orcamentos_Balcao", Sub(Janela)
                                                                                                   ClientesTests.Tecla(Janela, "Cd_Novo")
                                                                                                   For Each Campo In {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})}
                                                                                                       DocumentosTests.Digitar(Janela, Campo(0), Campo(1))
                                                                                                   Next
                                                                                                   ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                                                                   Numero = Codigo(Janela)
                                                                                                   ' A single item, 10 x 10,00 = 100,00, well below the
                                                                                                   ' 1000 the payment method needs.
                                                                                                   DocumentosTests.ItensNaJanela(Janela, {"1", "10", "10"})
                                                                                                   ClientesTests.Tecla(Janela, "Cd_Editar")
                                                                                                   ' Typed after Cd_Editar. The text noted next shows
                                                                                                   ' what the box holds once the window has refused the
                                                                                                   ' discount: 0,00.
                                                                                                   DocumentosTests.Digitar(Janela, "txt_VlDesconto", "5")
                                                                                                   Programa.Anotar("Desconto: " & ClientesTests.Texto(Janela, "txt_VlDesconto"))
                                                                                               End Sub)
                                               ClientesTests.Menu(Programa.Principal(), "mnu_Cadastros_Orcamentos")
                                           Finally
                                               VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 0")
                                               VendaTests.Banco().Execute("UPDATE DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO SET VL_MINIMO_VENDA_PERMITIR_DESCONTO = 0 WHERE CD_FORMA_PAGAMENTO = 1")
                                               For Each Tabela In {"TBL_ORCAMENTOS_ITENS_LOG", "TBL_ORCAMENTOS_ITENS", "TBL_ORCAMENTOS"}
                                                   VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_ORCAMENTO = " & Val(Numero))
                                               Next
                                           End Try
                                       End Sub)
        SemErros(Textos)
        ' The refusal message only needs to start with this text.
        Assert.Contains(Textos, Function(t) t.StartsWith("DESCONTO NÃO PERMITIDO!"))
        Assert.Contains("Desconto: 0,00", Textos)
    End Sub

    ' The quote (frm_Orcamentos) of the two items (22,50) with a service typed in its services window
    ' (Detalhamento Serviços): service 90, 2 x 40,00 at 5 % ISS, department 1; the window shows the ISS,
    ' 4,00, and reopens the line (double-click) with its date, user and names; the quote totals 102,50,
    ' its services 80,00 apart.
    <Fact>
    Public Sub Orcamento_Servico_NoTotalComSeuIss()
        Dim Textos = Programa.Executar(Sub(Logon)
                                           ' Service 90 with 5 % ISS, and its CME row for company
                                           ' 1. Both are deleted in Finally, after the quote's own
                                           ' rows.
                                           VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, DS_MATERIAL_NF, CD_UNIDADE, VL_VENDA, AL_ISS, X_ATIVO, X_SERVICO, CD_SUBGRUPO) VALUES (90, 'INSTALACAO', 'INSTALACAO', 1, 40, 5, 1, 1, 1)")
                                           VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_CME_EMPRESA (CD_EMPRESA, CD_CME_DUF, CD_MATERIAL) VALUES (1, 1, 90)")
                                           Try
                                               ' The quote is made the same way as the order, with
                                               ' txt_PrEntrega 1 added and no items window named.
                                               ' Its total is read from ed_VlTotal.
                                               DocumentosTests.Documento("mnu_Cadastros_Orcamentos", "frm_Orcamentos", {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_PrEntrega", "1"})},
                                                                         {"lbl_Cod", "ed_VlTotal"}, "TBL_ORCAMENTOS", "CD_ORCAMENTO", "CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL",
                                                                         Reaberto:=Sub(Janela)
                                                                                       ' Handles the services window that the menu item
                                                                                       ' below opens.
                                                                                       ClientesTests.NaJanela("frm_Orcamentos_Servicos", Sub(Servicos)
                                                                                                                                            ClientesTests.Tecla(Servicos, "Cd_Novo")
                                                                                                                                            DocumentosTests.Digitar(Servicos, "txt_Servico", "90")
                                                                                                                                            DocumentosTests.Digitar(Servicos, "txt_NrQuantidade", "2")
                                                                                                                                            DocumentosTests.Digitar(Servicos, "txt_VlUnitario", "40")
                                                                                                                                            ' 2 x 40,00 = 80,00 at 5 % gives an ISS of 80,00 x
                                                                                                                                            ' 0,05 = 4,00.
                                                                                                                                            DocumentosTests.Digitar(Servicos, "txt_AliquotaISS", "5")
                                                                                                                                            DocumentosTests.Digitar(Servicos, "txt_Departamento", "1")
                                                                                                                                            ClientesTests.Tecla(Servicos, "Cd_Salvar")
                                                                                                                                            Programa.Anotar("Serviços: " & ClientesTests.Texto(Servicos, "ed_TotalVl_Servicos") & " ISS " & ClientesTests.Texto(Servicos, "ed_TotalVl_ISS"))
                                                                                                                                            ' Cd_Novo clears the fields first, so the values
                                                                                                                                            ' noted next come only from the line the double
                                                                                                                                            ' click loads.
                                                                                                                                            ClientesTests.Tecla(Servicos, "Cd_Novo")
                                                                                                                                            Dim Grade = CType(Servicos.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView)
                                                                                                                                            Grade.CurrentCell = Grade.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                                                                                                                            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
                                                                                                                                            ' The date is checked only as a date. The user,
                                                                                                                                            ' service name, department name and total are
                                                                                                                                            ' compared as text.
                                                                                                                                            Programa.Anotar("Linha reaberta: " & IsDate(NotasTests.Botao(Servicos, "lbl_DtCadastro").Text) & " " & String.Join(" ", {NotasTests.Botao(Servicos, "lbl_Usuario").Text, ClientesTests.Texto(Servicos, "lbl_Servico"), ClientesTests.Texto(Servicos, "lbl_Departamento"), ClientesTests.Texto(Servicos, "ed_VlTotal")}))
                                                                                                                                        End Sub)
                                                                                       ClientesTests.Menu(Janela, "btn_Detalhamento_Servicos")
                                                                                       ' The quote's total after the services window
                                                                                       ' closes: 22,50 of items + 80,00 of services =
                                                                                       ' 102,50.
                                                                                       Programa.Anotar("Orçamento: " & ClientesTests.Texto(Janela, "ed_VlTotal"))
                                                                                       VendaTests.AnotarLinhas("Totais: ", "SELECT VL_MATERIAIS, VL_SERVICOS, VL_TOTAL FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Codigo(Janela))
                                                                                       ' Service rows are deleted here, before the quote
                                                                                       ' itself is deleted after this callback.
                                                                                       VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS_SERVICOS WHERE CD_ORCAMENTO = " & Codigo(Janela))
                                                                                   End Sub)
                                           Finally
                                               VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_CME_EMPRESA WHERE CD_MATERIAL = 90")
                                               VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = 90")
                                           End Try
                                       End Sub)
        SemErros(Textos)
        ' The ISS is shown in the window but is not added to the total: VL_SERVICOS 80,00 and
        ' VL_TOTAL 22,50 + 80,00 = 102,50.
        Assert.Equal({"Serviços: 80,00 ISS 4,00", "Linha reaberta: True ADMIN INSTALACAO COMPRAS 80,00", "Orçamento: 102,50", "Totais: VL_MATERIAIS 22,50, VL_SERVICOS 80,00, VL_TOTAL 102,50"},
                     Textos.Where(Function(t) {"Serviços: ", "Linha reaberta: ", "Orçamento: ", "Totais: "}.Any(Function(r) t.StartsWith(r))))
    End Sub

    ' An order of the two items for a customer with CNPJ and IE (91), as Ordem makes it.
    Private Shared Sub OrdemDeEmpresa(Reaberto As Action(Of Form))
        ' Any customer 91 left by an earlier run is deleted first, so the insert cannot clash on
        ' the key.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = 91")
        ' Customer 91 is a company with CNPJ, IE and a full address, flagged active and as a
        ' customer only.
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, DS_FANTASIA, NR_CPFCNPJ, NR_IE, DS_ENDERECO, NR_NUMERO, DS_BAIRRO, NR_CEP, CD_CIDADE, X_ATIVO, X_CLIENTE, X_FORNECEDOR, X_VENDEDOR, X_FUNCIONARIO, X_TRANSPORTADOR) " &
                                   "VALUES (91, 'CLIENTE EMPRESA', 'EMPRESA', '45.997.418/0001-53', '110042490114', 'RUA DOIS', 7, 'CENTRO', '01001000', 3550308, 1, 1, 0, 0, 0, 0)")
        ' The same order as Ordem makes, for customer 91 and without the blank typed name.
        DocumentosTests.Documento("mnu_Cadastros_DAV_OS", "frm_Ordem_Servico", {({"txt_Cliente", "91"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})},
                                  {"lbl_Cod", "ed_VlTotalNF"}, "TBL_ORDEM_SERVICO", "CD_ORDEM", "CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL", "_Produtos", "btn_Detalhamento_Produtos", {({"txt_Tecnico", "3"})},
                                  Reaberto:=Reaberto)
    End Sub

    ' "Nota": the order's items make a sale's note (TBL_NOTAS_FATURAMENTO, the order's code on it) with
    ' their quantities and totals; the note is read back and deleted.
    <Fact>
    Public Sub OrdemServico_Nota_GeradaComOsItens()
        Dim Textos = Programa.Executar(Sub(Logon) OrdemDeEmpresa(Sub(Janela)
                                                                     ' The question names the order's code, read before
                                                                     ' the click.
                                                                     Programa.Sim.Add("Confirma Gerar Nota Fiscal da Ordem de Serviço Nr: " & Codigo(Janela) & "?")
                                                                     Clicar(Janela, "btn_Nota")
                                                                     Programa.Sim.Clear()
                                                                     ' The note is taken as the highest launch whose
                                                                     ' CD_ORDEM_SERVICO is this order.
                                                                     Dim Nota = "(SELECT MAX(CD_LANCAMENTO) FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_ORDEM_SERVICO = " & Codigo(Janela) & ")"
                                                                     VendaTests.AnotarLinhas("Nota: ", "SELECT CD_CLIENTE, VL_PRODUTOS, VL_TOTAL FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Nota)
                                                                     VendaTests.AnotarLinhas("Item da nota: ", "SELECT CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Nota & " ORDER BY CD_ITEM")
                                                                     ' Serial-number rows and items go before the note
                                                                     ' header, and every note of this order is deleted.
                                                                     For Each Tabela In {"TBL_NOTAS_FATURAMENTO_ITENS_NUMEROS_SERIE", "TBL_NOTAS_FATURAMENTO_ITENS", "TBL_NOTAS_FATURAMENTO"}
                                                                         VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_ORDEM_SERVICO = " & Codigo(Janela) & ")")
                                                                     Next
                                                                 End Sub))
        SemErros(Textos)
        ' The note is for customer 91, with products 10,00 + 12,50 = 22,50 and a total of 22,50,
        ' and its two items as on the order.
        Assert.Equal({"Nota: CD_CLIENTE 91,00, VL_PRODUTOS 22,50, VL_TOTAL 22,50", "Item da nota: CD_MATERIAL 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00",
                      "Item da nota: CD_MATERIAL 2,00, NR_QUANTIDADE 2,50, VL_TOTAL 12,50"}, Textos.Where(Function(t) t.StartsWith("Nota: ") OrElse t.StartsWith("Item da nota: ")))
    End Sub

    ' "Gerar Nota Fiscal de Entrada - Outras NF": the order's items make an other note of the order's
    ' entry document type (5) with their quantities and total (22,50); the other notes' window opens on
    ' it, showing its code and total, with no error window. The note is read back and deleted.
    <Fact>
    Public Sub OrdemServico_OutrasNotas_EntradaGeradaComOsItens()
        Dim Textos = Programa.Executar(Sub(Logon) OrdemDeEmpresa(Sub(Janela)
                                                                     Programa.Sim.Add("Confirma Gerar Nota Fiscal de Entrada da Ordem de Serviço Nr: " & Codigo(Janela) & "?")
                                                                     Clicar(Janela, "btn_Gerar_Nota_Fiscal_Entrada_Outras_NF")
                                                                     Programa.Sim.Clear()
                                                                     ' Its Shown (Localizar) runs as the loop goes on.
                                                                     Application.DoEvents()
                                                                     ' Single fails unless exactly one other notes'
                                                                     ' window is open once the messages have been pumped.
                                                                     Dim Outras = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Name = "frm_Outras_Notas")
                                                                     Programa.Anotar("Janela da nota: " & ClientesTests.Texto(Outras, "lbl_Cod") & " " & ClientesTests.Texto(Outras, "ed_VlTotalNF"))
                                                                     ' The note is taken as this order's highest CD_NOTA
                                                                     ' in TBL_NOTAS_EMITIDAS.
                                                                     Dim Nota = "(SELECT MAX(CD_NOTA) FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_ORDEM_SERVICO = " & Codigo(Janela) & ")"
                                                                     VendaTests.AnotarLinhas("Nota: ", "SELECT CD_NOTA, CD_ENTIDADE, CD_TIPODOCUMENTO, VL_TOTAL FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Nota)
                                                                     VendaTests.AnotarLinhas("Item da nota: ", "SELECT CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = " & Nota & " ORDER BY CD_ITEM")
                                                                     For Each Tabela In {"TBL_NOTAS_EMITIDAS_ITENS_NUMEROS_SERIE", "TBL_NOTAS_EMITIDAS_ITENS", "TBL_NOTAS_EMITIDAS"}
                                                                         VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_NOTA IN (SELECT CD_NOTA FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_ORDEM_SERVICO = " & Codigo(Janela) & ")")
                                                                     Next
                                                                 End Sub))
        SemErros(Textos)
        ' The code is cut from the noted row. 'Nota: CD_NOTA 123,00, ...' split on commas gives
        ' 'Nota: CD_NOTA 123', and Substring(14) skips the 14 characters of 'Nota: CD_NOTA ',
        ' leaving 123.
        Dim Gerada = Textos.Single(Function(t) t.StartsWith("Nota: ")).Split(","c)(0).Substring(14)
        ' The window shows the same code and 22,50. The note is for customer 91 with document type
        ' 5, and its items are as on the order.
        Assert.Equal({"Janela da nota: " & Gerada & " 22,50", "Nota: CD_NOTA " & Gerada & ",00, CD_ENTIDADE 91,00, CD_TIPODOCUMENTO 5,00, VL_TOTAL 22,50", "Item da nota: CD_MATERIAL 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00",
                      "Item da nota: CD_MATERIAL 2,00, NR_QUANTIDADE 2,50, VL_TOTAL 12,50"}, Textos.Where(Function(t) t.StartsWith("Janela da nota: ") OrElse t.StartsWith("Nota: ") OrElse t.StartsWith("Item da nota: ")))
    End Sub

    ' "Gerar Nota Fiscal de Devolução" of an order already in an other note (its entry note): the warning
    ' names that note and no return note is asked for or made.
    <Fact>
    Public Sub OrdemServico_OutrasNotas_DevolucaoDeOrdemJaLancada_Recusada()
        Dim Textos = Programa.Executar(Sub(Logon) OrdemDeEmpresa(Sub(Janela)
                                                                     Programa.Sim.Add("Confirma Gerar Nota Fiscal de Entrada da Ordem de Serviço Nr: " & Codigo(Janela) & "?")
                                                                     ' Both questions are queued before either click.
                                                                     ' Only the first may be asked, which the last
                                                                     ' assertion checks.
                                                                     Programa.Sim.Add("Confirma Gerar Nota Fiscal de Devolução da Ordem de Serviço Nr: " & Codigo(Janela) & "?")
                                                                     Clicar(Janela, "btn_Gerar_Nota_Fiscal_Entrada_Outras_NF")
                                                                     ' Lets the other notes' window opened by the first
                                                                     ' click run its Shown handling before the second
                                                                     ' click.
                                                                     Application.DoEvents()
                                                                     Clicar(Janela, "btn_Gerar_Nota_Fiscal_Devolucao_Outras_NF")
                                                                     Programa.Sim.Clear()
                                                                     ' The count is noted under N, its alias in the
                                                                     ' query.
                                                                     VendaTests.AnotarLinhas("Notas: ", "SELECT COUNT(*) AS N FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_ORDEM_SERVICO = " & Codigo(Janela))
                                                                     For Each Tabela In {"TBL_NOTAS_EMITIDAS_ITENS_NUMEROS_SERIE", "TBL_NOTAS_EMITIDAS_ITENS", "TBL_NOTAS_EMITIDAS"}
                                                                         VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_NOTA IN (SELECT CD_NOTA FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_ORDEM_SERVICO = " & Codigo(Janela) & ")")
                                                                     Next
                                                                 End Sub))
        SemErros(Textos)
        ' Still only the entry note, so the return note was not made.
        Assert.Contains("Notas: N 1,00", Textos)
        ' The warning is noted exactly once and begins with this text; the note's number follows
        ' it.
        Assert.Single(Textos.Where(Function(t) t.StartsWith("Ordem de Serviço já Lançada no Lançamento de Outras Notas Nr: ")))
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Confirma Gerar Nota Fiscal de Devolução"))
    End Sub

    ' The service 90 (5 % ISS in its register, its in-state nature 20) typed in the order's services window
    ' (Detalhamento Serviços): 2 x 40,00 by the technician 3, less Desconto.
    Private Shared Sub Servico(Janela As Form, Desconto As String)
        ' Material 90 is replaced on each call, so an earlier row cannot make the insert clash.
        ' CD_CME_DUF 20 links it to nature 20, whose flags the copy test sets.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = 90")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, DS_MATERIAL_NF, CD_UNIDADE, VL_VENDA, AL_ISS, X_ATIVO, X_SERVICO, CD_SUBGRUPO, CD_CME_DUF) VALUES (90, 'INSTALACAO', 'INSTALACAO', 1, 40, 5, 1, 1, 1, 20)")
        ClientesTests.NaJanela("frm_Ordem_Servico_Servicos", Sub(Servicos)
                                                                ClientesTests.Tecla(Servicos, "Cd_Novo")
                                                                ' Fields are typed in this order: technician,
                                                                ' service, quantity 2, the discount given, then
                                                                ' department and subdepartment 1. The unit price is
                                                                ' not typed, and the note reads 2 x 40,00 = 80,00
                                                                ' from the register's 40.
                                                                For Each Caixa In {({"txt_Tecnico", "3"}), ({"txt_Servico", "90"}), ({"txt_NrQuantidade", "2"}), ({"txt_VlDesconto", Desconto}), ({"txt_Departamento", "1"}), ({"txt_SubDepartamento", "1"})}
                                                                    DocumentosTests.Digitar(Servicos, Caixa(0), Caixa(1))
                                                                Next
                                                                ClientesTests.Tecla(Servicos, "Cd_Salvar")
                                                            End Sub)
        ' Opens the services window handled above; NaJanela was registered first, so it is
        ' waiting.
        ClientesTests.Menu(Janela, "btn_Detalhamento_Itens")
    End Sub

    ' "Nota" on the order: the note window it opens (once the order's is closed) is read and closed;
    ' Emitir, if given, then runs on the note found again in the notes' window (Cadastros, NF-e), as
    ' NotasTests issues a note; the note's rows are read and deleted.
    Private Shared Lancamento As String

    Private Shared Sub Notas(Janela As Form)
        ' Cleared before each use, so Nota_Lida waits for this run's note and not a code left by
        ' an earlier test.
        Lancamento = ""
        ' Registered before the click below. It notes the series, products, services and total,
        ' and stores the note's code for Nota_Lida.
        ClientesTests.NaJanela("frm_Notas_Faturamento", Sub(Nota)
                                                           Programa.Anotar("Janela da nota: " & String.Join(" ", {"txt_SerieNF", "ed_VlProdutos", "ed_VlServicos", "ed_VlTotalNF"}.Select(Function(c) ClientesTests.Texto(Nota, c))))
                                                           Lancamento = ClientesTests.Texto(Nota, "lbl_Cod")
                                                       End Sub)
        ' The question carries the order's code and is cleared right after the click.
        Programa.Sim.Add("Confirma Gerar Nota Fiscal da Ordem de Serviço Nr: " & Codigo(Janela) & "?")
        Clicar(Janela, "btn_Nota")
        Programa.Sim.Clear()
    End Sub

    Private Shared Sub Nota_Lida(Emitir As Action(Of Form))
        ' The highest payment line id before the note is read, or 0 if the table is empty. Only
        ' lines written after it are taken below.
        Dim Antes = VendaTests.Banco().Execute("SELECT COALESCE(MAX(CD_ID), 0) FROM DBO.TBL_PDV_MEIO_PAGAMENTO").Fields(0).Value
        ' Waits up to 30 seconds, pumping messages, until the note window's handler has stored the
        ' code. If it never does, the loop ends at the deadline.
        Dim Ate = Now.AddSeconds(30)
        While Lancamento = "" AndAlso Now < Ate
            Application.DoEvents()
        End While
        ' The action runs only when given. It is handed the note window reopened from the notes'
        ' list, which NotasTests.AbrirNotas opens after Quando has registered the handler.
        If Emitir IsNot Nothing Then
            NotasTests.Quando("frm_Notas_Faturamento", Sub(Nota)
                                                            ' The code is typed, focus is moved to the customer
                                                            ' box and messages are pumped, so the window loads
                                                            ' the note before the action runs on it.
                                                            NotasTests.Digitar(Nota, "txt_Codigo", Lancamento)
                                                            NotasTests.Campo(Nota, "txt_Cliente").Focus()
                                                            Application.DoEvents()
                                                            Emitir(Nota)
                                                            NotasTests.Fechar(Nota)
                                                        End Sub)
            ' The branch holds the order's product 2 (its seed stock, which the counter quote's test takes away).
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL = 2")
            ' 100 of product 2 at an average cost of 3 for company 1, branch 1, replacing any row
            ' left earlier.
            VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL, VL_CUSTO_MEDIO) VALUES (1, 1, 2, 100, 3)")
            ' Opens the notes' window that the handler registered above acts on.
            NotasTests.AbrirNotas()
            NotasTests.Relogio.Dispose()
        End If
        ' Val turns the code text into the number used in every query below.
        Dim Codigo = Val(Lancamento)
        VendaTests.AnotarLinhas("Nota: ", "SELECT CD_SERIE_NF, VL_PRODUTOS, VL_DESCONTO_ITENS, VL_SERVICOS, VL_DESCONTO_SERVICOS, VL_TOTAL FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo)
        VendaTests.AnotarLinhas("Serviço da nota: ", "SELECT CD_SERVICO, VL_TOTAL, VL_DESCONTO_ITEM, AL_ISS, VL_BASE_ISS, VL_ISS FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = " & Codigo)
        ' The cash book's entries for this note, summed into one value.
        VendaTests.AnotarLinhas("Caixa: ", "SELECT SUM(VL_ENTRADA) FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_NOTA_FATURAMENTO = " & Codigo)
        ' The payment lines the issue wrote for the PAF-ECF (TBL_PDV_MEIO_PAGAMENTO), and those whose hash the PAF check finds altered.
        Dim Meios = "SELECT * FROM DBO.TBL_PDV_MEIO_PAGAMENTO WHERE CD_ID > " & Antes & " ORDER BY CD_ID"
        ' Only VL_LANCAMENTO is noted, by replacing the * of the shared query; the full rows are
        ' passed to the check below.
        VendaTests.AnotarLinhas("Meios: ", Meios.Replace("*", "VL_LANCAMENTO"))
        ' The check is given the id column, the query of the new payment lines and the database,
        ' and returns the ids it finds altered. They are joined with commas, so none leaves 'Meios
        ' alterados: ' with nothing after it.
        Programa.Anotar("Meios alterados: " & String.Join(",", Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_ID", Meios, VendaTests.Banco())))
        ' The note and any copy made of it after.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_NOTA_FATURAMENTO >= " & Codigo)
        ' The order's service rows are found through the note's CD_ORDEM_SERVICO, so they are
        ' deleted before the note itself.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORDEM_SERVICO_SERVICOS WHERE CD_ORDEM IN (SELECT CD_ORDEM_SERVICO FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo & ")")
        For Each Tabela In {"TBL_NOTAS_FATURAMENTO_ITENS_NUMEROS_SERIE", "TBL_NOTAS_FATURAMENTO_ITENS", "TBL_NOTAS_FATURAMENTO_SERVICOS", "TBL_NOTAS_FATURAMENTO"}
            VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_LANCAMENTO >= " & Codigo)
        Next
        ' Service 90, written by Servico, is removed last.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = 90")
    End Sub

    ' F2's NF-e button on the note: its XML's items, ISSQN and totals, payment and DANFE are read.
    Private Shared Sub Emitir(Nota As Form)
        ' Behind the licence check: its NF-e part granted, as frm_Logon's licence would leave it.
        Dim Licenca = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Nfe_Licenca")
        ' Preparar_Sefaz here and Desfazer_Sefaz in Finally bracket the issue, so the second runs
        ' even if the issue fails.
        NotasTests.Preparar_Sefaz()
        ' The licence field is static, so SetValue takes Nothing as its target. It is set to the
        ' text 'True' for the issue and back to empty in Finally.
        Licenca.SetValue(Nothing, "True")
        Try
            Dim Codigo = ClientesTests.Texto(Nota, "lbl_Cod")
            ' Both questions the issue asks are queued before the click: the warning that the
            ' payment method makes no instalments, and the billing confirmation naming the note's
            ' code.
            Programa.Sim.Add("Atenção!!! A Forma de Pagamento Utilizada não Configurada para Gerar Parcelas Financeiras." & vbCrLf & vbCrLf & "Confirma Continuar Emissão da Nota?")
            Programa.Sim.Add("Confirma FATURAR o Lançamento Cód.: " & Codigo & "?")
            NotasTests.Botao(Nota, "btn_NFE").PerformClick()
            ' The NF-e key stored on the note names the XML file written in the NFe folder under
            ' NotasTests.Pasta, as the key followed by -nfe.xml.
            Dim Chave = CStr(VendaTests.Banco().Execute("SELECT NR_CHAVE_NFE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo).Fields(0).Value)
            Dim Xml As New Xml.XmlDocument
            Xml.Load(IO.Path.Combine(NotasTests.Pasta, "NFe", Chave & "-nfe.xml"))
            Dim Nomes As New Xml.XmlNamespaceManager(Xml.NameTable)
            ' NF-e elements sit in the NF-e namespace, so every path below uses the 'n' prefix
            ' bound here.
            Nomes.AddNamespace("n", "http://www.portalfiscal.inf.br/nfe")
            ' Each path reads one part of the XML: the item NCM and product values, each item's
            ' first tax group, and the ISSQN base and value. It also reads the ICMS totals of
            ' products and discount, the ISSQN totals of services and ISS, the note's total and
            ' the payment.
            For Each Caminho In {"//n:det/n:prod/n:NCM", "//n:det/n:prod/n:vProd", "//n:det/n:imposto/*[1]", "//n:ISSQN/n:vBC", "//n:ISSQN/n:vISSQN", "//n:ICMSTot/n:vProd", "//n:ICMSTot/n:vDesc", "//n:ISSQNtot/n:vServ", "//n:ISSQNtot/n:vISS", "//n:ICMSTot/n:vNF", "//n:detPag/n:vPag"}
                ' The label is the path's last step with 'n:' removed, so '//n:ISSQN/n:vBC' is
                ' noted as 'vBC'. For the first tax group, the element name is noted instead of
                ' its text, giving 'ICMS ICMS ISSQN' for two products and one service.
                Programa.Anotar("Xml: " & Caminho.Substring(Caminho.LastIndexOf("/") + 1).Replace("n:", "") & " " & String.Join(" ", Xml.SelectNodes(Caminho, Nomes).Cast(Of Xml.XmlNode).Select(Function(x) If(x.Name = "ICMS" OrElse x.Name = "ISSQN", x.Name, x.InnerText))))
            Next
            ' The NF-e return status stored on the note, and the DANFE table's total for the same
            ' launch.
            VendaTests.AnotarLinhas("Danfe: ", "SELECT N.CD_STATUS_NFE_RETORNO, D.VL_TOTAL FROM DBO.TMP_NFE_DANFE D JOIN DBO.TBL_NOTAS_FATURAMENTO N ON N.CD_LANCAMENTO = D.CD_LANCAMENTO WHERE D.CD_LANCAMENTO = " & Codigo)
        Finally
            Licenca.SetValue(Nothing, "")
            Programa.Sim.Clear()
            NotasTests.Desfazer_Sefaz()
        End Try
    End Sub

    ' "Nota" on an order of the two items (22,50) and the service (80,00 less 5,00): one note of
    ' both, its service at the register's rate with its ISS, 97,50 in all as the window shows it and
    ' the cash book takes it; issued (F2's NF-e button), its NF-e has the service as an ISSQN item and
    ' ISSQNtot, vNF = vPag = the note's total = the DANFE's.
    <Fact>
    Public Sub OrdemServico_NotaComServico_TotalIssENfe()
        Dim Textos = Programa.Executar(Sub(Logon)
                                           OrdemDeEmpresa(Sub(Janela)
                                                              ' The service with 5,00 off, then Notas clicks Nota.
                                                              ' Both run inside the order's callback, while the
                                                              ' order window is still open.
                                                              Servico(Janela, "5")
                                                              Notas(Janela)
                                                          End Sub)
                                           ' Nota_Lida waits for the note, issues it through
                                           ' Emitir, then reads and deletes its rows.
                                           Nota_Lida(AddressOf Emitir)
                                       End Sub)
        SemErros(Textos)
        ' The window shows series 1, products 22,50, services 80,00 and a total of 22,50 + 80,00 -
        ' 5,00 = 97,50. The ISS is 5 % of the full 80,00, that is 4,00. The two payment lines
        ' split 22,50 and 97,50 - 22,50 = 75,00, and no payment line is found altered.
        Assert.Equal({"Janela da nota: 1 22,50 80,00 97,50", "Nota: CD_SERIE_NF 1,00, VL_PRODUTOS 22,50, VL_DESCONTO_ITENS 0,00, VL_SERVICOS 80,00, VL_DESCONTO_SERVICOS 5,00, VL_TOTAL 97,50",
                      "Serviço da nota: CD_SERVICO 90,00, VL_TOTAL 80,00, VL_DESCONTO_ITEM 5,00, AL_ISS 5,00, VL_BASE_ISS 80,00, VL_ISS 4,00", "Caixa: SUM 97,50",
                      "Meios: VL_LANCAMENTO 22,50", "Meios: VL_LANCAMENTO 75,00", "Meios alterados: "},
                     Textos.Where(Function(t) {"Janela da nota: ", "Nota: ", "Serviço da nota: ", "Caixa: ", "Meios"}.Any(Function(r) t.StartsWith(r))))
        ' The XML writes 10.00, 12.50 and 80.00 with a dot, with ICMS on the two products and
        ' ISSQN on the service. vDesc is the 5,00 discount, and vNF = vPag = 97.50, the DANFE's
        ' total, with status 100.
        Assert.Equal({"Xml: NCM 21069090 21069090 00", "Xml: vProd 10.00 12.50 80.00", "Xml: *[1] ICMS ICMS ISSQN", "Xml: vBC 80.00", "Xml: vISSQN 4.00", "Xml: vProd 22.50", "Xml: vDesc 5.00",
                      "Xml: vServ 80.00", "Xml: vISS 4.00", "Xml: vNF 97.50", "Xml: vPag 97.50", "Danfe: CD_STATUS_NFE_RETORNO 100,00, VL_TOTAL 97,50"},
                     Textos.Where(Function(t) t.StartsWith("Xml: ") OrElse t.StartsWith("Danfe: ")))
    End Sub

    ' With the branch's setting to bill an order's services apart (NR_FORMA_FATURAMENTO_ORDEM_SERVICO 1,
    ' which no window sets), "Nota" on the order of the two items (22,50) and the service (80,00 less
    ' 5,00) gives two notes: the items' on the NF-e series (1), 22,50, the service's on the NFS-e series
    ' (4), 75,00 with its ISS at 5 % of 80,00, 4,00; the order points to the items' note. The services'
    ' note is then edited and deleted in the notes' window (Excluir).
    <Fact>
    Public Sub OrdemServico_ServicosEmNotaPropria_DuasNotas()
        Dim Textos = Programa.Executar(Sub(Logon)
                                           ' Services are billed apart for every branch row; the
                                           ' setting is reset to 0 in Finally.
                                           VendaTests.Banco().Execute("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET NR_FORMA_FATURAMENTO_ORDEM_SERVICO = 1")
                                           Try
                                               OrdemDeEmpresa(Sub(Janela)
                                                                  Servico(Janela, "5")
                                                                  Notas(Janela)
                                                                  Dim Notas_Da_Ordem = "DBO.TBL_NOTAS_FATURAMENTO WHERE CD_ORDEM_SERVICO = " & Codigo(Janela)
                                                                  VendaTests.AnotarLinhas("Notas: ", "SELECT CD_LANCAMENTO, CD_SERIE_NF, VL_PRODUTOS, VL_SERVICOS, VL_DESCONTO_SERVICOS, VL_TOTAL FROM " & Notas_Da_Ordem & " ORDER BY CD_LANCAMENTO")
                                                                  VendaTests.AnotarLinhas("Serviço: ", "SELECT VL_BASE_ISS, VL_ISS FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM " & Notas_Da_Ordem & ")")
                                                                  VendaTests.AnotarLinhas("Ordem: ", "SELECT CD_LANCAMENTO_NF FROM DBO.TBL_ORDEM_SERVICO WHERE CD_ORDEM = " & Codigo(Janela))
                                                                  ' The series-4 note's code is stored for Excluir,
                                                                  ' which runs later through Nota_Lida.
                                                                  Nota_Servicos = CStr(VendaTests.Banco().Execute("SELECT CD_LANCAMENTO FROM " & Notas_Da_Ordem & " AND CD_SERIE_NF = 4").Fields(0).Value)
                                                              End Sub)
                                               ' Nota_Lida reopens the note window on the code its
                                               ' handler stored. Excluir then types Nota_Servicos
                                               ' into that window to reach the services' note.
                                               Nota_Lida(AddressOf Excluir)
                                           Finally
                                               VendaTests.Banco().Execute("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET NR_FORMA_FATURAMENTO_ORDEM_SERVICO = 0")
                                           End Try
                                       End Sub)
        SemErros(Textos)
        ' Each code is cut from its row. 'Notas: CD_LANCAMENTO 123,00, ...' split on commas gives
        ' 'Notas: CD_LANCAMENTO 123', and Substring(21) skips the 21 characters of 'Notas:
        ' CD_LANCAMENTO '. Rows are ordered by code, so the items' note comes first.
        Dim Codigos = Textos.Where(Function(t) t.StartsWith("Notas: ")).Select(Function(t) t.Split(","c)(0).Substring(21)).ToArray()
        ' The items' note holds 22,50 on series 1. The services' note holds 80,00 - 5,00 = 75,00
        ' on series 4, with an ISS of 4,00 on 80,00. The order points to the first note, and the
        ' note window opened on it.
        Assert.Equal({"Notas: CD_LANCAMENTO " & Codigos(0) & ",00, CD_SERIE_NF 1,00, VL_PRODUTOS 22,50, VL_SERVICOS 0,00, VL_DESCONTO_SERVICOS 0,00, VL_TOTAL 22,50",
                      "Notas: CD_LANCAMENTO " & Codigos(1) & ",00, CD_SERIE_NF 4,00, VL_PRODUTOS 0,00, VL_SERVICOS 80,00, VL_DESCONTO_SERVICOS 5,00, VL_TOTAL 75,00",
                      "Serviço: VL_BASE_ISS 80,00, VL_ISS 4,00", "Ordem: CD_LANCAMENTO_NF " & Codigos(0) & ",00", "Janela da nota: 1 22,50 0,00 22,50"},
                     Textos.Where(Function(t) {"Notas: ", "Serviço: ", "Ordem: ", "Janela da nota: "}.Any(Function(r) t.StartsWith(r))))
        ' The success message lists both launch codes, the items' note first.
        Assert.Contains("LANÇAMENTO DE VENDA GERADO COM SUCESSO!" & vbNewLine & "Códigos de Lançamento Números: " & Codigos(0) & " e " & Codigos(1), Textos)
        ' The count from Excluir: no header or service row is left for the services' note.
        Assert.Contains("Excluída: COUNT 0,00", Textos)
    End Sub

    ' The services' note (NFS-e series 4) found again in the notes' window, edited (F2: its NFS-e not
    ' cancelled) and deleted: its header and service rows are gone.
    Private Shared Nota_Servicos As String

    Private Shared Sub Excluir(Nota As Form)
        ' The services' note is loaded by typing its code into the notes' window handed in.
        ClientesTests.Digitar(Nota, "txt_Codigo", Nota_Servicos)
        Programa.Sim.Add("Confirma Exclusão do Lançamento de Venda Número : " & Nota_Servicos & "?")
        ' Cd_Editar comes before Cd_Excluir, and the deletion question naming the code is queued
        ' before both.
        ClientesTests.Tecla(Nota, "Cd_Editar")
        ClientesTests.Tecla(Nota, "Cd_Excluir")
        Programa.Sim.Clear()
        ' A FULL JOIN counts rows in either table for the code, so 0 means the header and the
        ' service rows are both gone. A header left without services would still count.
        VendaTests.AnotarLinhas("Excluída: ", "SELECT COUNT(*) FROM DBO.TBL_NOTAS_FATURAMENTO N FULL JOIN DBO.TBL_NOTAS_FATURAMENTO_SERVICOS S ON S.CD_LANCAMENTO = N.CD_LANCAMENTO WHERE " & Nota_Servicos & " IN (N.CD_LANCAMENTO, S.CD_LANCAMENTO)")
    End Sub

    ' The note of the order with the two items and the service (80,00 less 6,00) whose nature (20) retains ISS and IRRF,
    ' the company's IRRF on services 1,5 %: copied with the note window's copy button by a user with the copy right, the
    ' copy's items, service line (nature, CFOP, bases, ISS 4,00 and IRRF 1,20 on 80,00, both retained) and totals equal
    ' the original's, its "Retenções" 5,20; the copy issued, its NF-e's ISSQN and totals are its stored ones.
    Private Shared Sub Copiar_E_Emitir(Nota As Form)
        ' The code shown before the copy. The copy button loads the copy into the window, so
        ' lbl_Cod read after it gives the copy's code.
        Dim Original = ClientesTests.Texto(Nota, "lbl_Cod")
        Programa.Sim.Add("Confirma Copiar Registro Atual?")
        NotasTests.Botao(Nota, "btn_Copiar").PerformClick()
        Programa.Sim.Clear()
        Dim Copia = ClientesTests.Texto(Nota, "lbl_Cod")
        ' The retentions shown for the copy, 4,00 ISS + 1,20 IRRF = 5,20, then True when the code
        ' changed.
        Programa.Anotar("Retenções: " & ClientesTests.Texto(Nota, "ed_VlRetencoes") & " " & (Copia <> Original))
        ' The same three queries run for both notes, each under its own prefix, so the test can
        ' compare them line by line.
        For Each Numero In {Original, Copia}
            Dim Qual = If(Numero = Original, "Original ", "Copiada ")
            VendaTests.AnotarLinhas(Qual & "nota: ", "SELECT VL_PRODUTOS, VL_SERVICOS, VL_DESCONTO_SERVICOS, VL_IMPOSTO_RETIDO_SERVICOS, VL_TOTAL FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Numero)
            VendaTests.AnotarLinhas(Qual & "item: ", "SELECT CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL, DS_CFOP FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Numero & " ORDER BY CD_ITEM")
            VendaTests.AnotarLinhas(Qual & "serviço: ", "SELECT DS_NATUREZA, DS_CFOP, VL_BASE_ISS, VL_ISS, VL_ISS_RETIDO, VL_BASE_IRRF, VL_IRRF, VL_IRRF_RETIDO, VL_INSS_RETIDO, VL_SOMATORIO_PIS_COFINS_CSLL FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = " & Numero)
        Next
        ' The copy, now in the window, is the note issued here.
        Emitir(Nota)
    End Sub

    ''' <summary>
    ''' Copies and issues the note of an order whose service nature retains ISS and IRRF;
    ''' Copiar_E_Emitir holds the figures.
    ''' </summary>
    <Fact>
    Public Sub OrdemServico_NotaComServico_CopiadaComRetencoesEEmitida()
        Dim Textos = Programa.Executar(Sub(Logon)
                                           ' Nature 20 is set to have IRRF and to retain ISS and
                                           ' IRRF, company 1's IRRF on services is set to 1,5 %,
                                           ' and user 1 is allowed to copy sale notes. All three
                                           ' are reset in Finally.
                                           VendaTests.Banco().Execute("UPDATE DBO.TBL_CME SET X_IRRF = true, X_RETEM_ISS = true, X_RETEM_IRRF = true WHERE CD_CME = 20")
                                           VendaTests.Banco().Execute("UPDATE DBO.TBL_IMPOSTOS SET PR_IRRF_SERVICO = 1.5 WHERE CD_EMPRESA = 1")
                                           VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_PERMITIR_COPIAR_NF_VENDA = true WHERE CD_CODUSUARIO = 1")
                                           Try
                                               OrdemDeEmpresa(Sub(Janela)
                                                                  ' 6,00 off the service this time, so the note totals
                                                                  ' 22,50 + 80,00 - 6,00 = 96,50.
                                                                  Servico(Janela, "6")
                                                                  Notas(Janela)
                                                              End Sub)
                                               Nota_Lida(AddressOf Copiar_E_Emitir)
                                           Finally
                                               VendaTests.Banco().Execute("UPDATE DBO.TBL_CME SET X_IRRF = false, X_RETEM_ISS = false, X_RETEM_IRRF = false WHERE CD_CME = 20")
                                               VendaTests.Banco().Execute("UPDATE DBO.TBL_IMPOSTOS SET PR_IRRF_SERVICO = NULL WHERE CD_EMPRESA = 1")
                                               VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_PERMITIR_COPIAR_NF_VENDA = false WHERE CD_CODUSUARIO = 1")
                                           End Try
                                       End Sub)
        SemErros(Textos)
        Dim Copia = Textos.Where(Function(t) t.StartsWith("Copiada ")).ToList()
        ' Each Original line, with its 9-character prefix replaced by 'Copiada ', must equal the
        ' Copiada lines in order.
        Assert.Equal(Textos.Where(Function(t) t.StartsWith("Original ")).Select(Function(t) "Copiada " & t.Substring(9)), Copia)
        ' The retentions, 4,00 ISS (5 % of 80,00) + 1,20 IRRF (1,5 % of 80,00) = 5,20, are stored
        ' apart and not taken off VL_TOTAL, which stays 96,50. Products are on CFOP 5405 and the
        ' service on 5102.
        Assert.Equal({"Copiada nota: VL_PRODUTOS 22,50, VL_SERVICOS 80,00, VL_DESCONTO_SERVICOS 6,00, VL_IMPOSTO_RETIDO_SERVICOS 5,20, VL_TOTAL 96,50",
                      "Copiada item: CD_MATERIAL 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00, DS_CFOP 5405", "Copiada item: CD_MATERIAL 2,00, NR_QUANTIDADE 2,50, VL_TOTAL 12,50, DS_CFOP 5405",
                      "Copiada serviço: DS_NATUREZA VENDA DE MERCADORIA, DS_CFOP 5102, VL_BASE_ISS 80,00, VL_ISS 4,00, VL_ISS_RETIDO 4,00, VL_BASE_IRRF 80,00, VL_IRRF 1,20, VL_IRRF_RETIDO 1,20, VL_INSS_RETIDO 0,00, VL_SOMATORIO_PIS_COFINS_CSLL 0,00"}, Copia)
        ' The copy's success message, then the retentions of 5,20 and True for a new code.
        Assert.Equal({"Cópia Efetuada com Sucesso!", "Retenções: 5,20 True"}, Textos.Where(Function(t) t.StartsWith("Cópia Efetuada") OrElse t.StartsWith("Retenções: ")))
        ' The issued copy's NF-e has vDesc 6.00 and vNF = vPag = 96.50, equal to the DANFE's
        ' total, with the ISSQN figures of 80.00 and 4.00.
        Assert.Equal({"Xml: NCM 21069090 21069090 00", "Xml: vProd 10.00 12.50 80.00", "Xml: *[1] ICMS ICMS ISSQN", "Xml: vBC 80.00", "Xml: vISSQN 4.00", "Xml: vProd 22.50", "Xml: vDesc 6.00",
                      "Xml: vServ 80.00", "Xml: vISS 4.00", "Xml: vNF 96.50", "Xml: vPag 96.50", "Danfe: CD_STATUS_NFE_RETORNO 100,00, VL_TOTAL 96,50"},
                     Textos.Where(Function(t) t.StartsWith("Xml: ") OrElse t.StartsWith("Danfe: ")))
    End Sub

    ' "Nota" on an order of the service alone (80,00): its note is made on the branch's NFS-e series
    ' (4) with its total and ISS, as its window shows them; its NF-e button (the series' NFS-e) stops at
    ' the licence's NFS-e module, which the licence doesn't grant; F2 opens it for editing.
    <Fact>
    Public Sub OrdemServico_NotaSoDeServico_NaSerieNfse()
        Dim Textos = Programa.Executar(Sub(Logon)
                                           ' The order for customer 91 is made by
                                           ' ItensTests.Documento, with only the service and no
                                           ' discount.
                                           ItensTests.Documento("mnu_Cadastros_DAV_OS", "frm_Ordem_Servico", {({"txt_Cliente", "91"}), ({"txt_Cliente_Digitado", ""}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})},
                                                                       Sub(Janela)
                                                                           Servico(Janela, "0")
                                                                           Notas(Janela)
                                                                       End Sub)
                                           ' The action presses the note's NF-e button, which
                                           ' stops at the licence message, then Cd_Editar.
                                           ' btn_Salvar's Enabled state shows whether the note
                                           ' opened for editing.
                                           Nota_Lida(Sub(Nota)
                                                         NotasTests.Botao(Nota, "btn_NFE").PerformClick()
                                                         ClientesTests.Tecla(Nota, "Cd_Editar")
                                                         Programa.Anotar("Editada: " & NotasTests.Botao(Nota, "btn_Salvar").Enabled)
                                                     End Sub)
                                       End Sub)
        SemErros(Textos)
        ' Series 4, no products, services 80,00 and a total of 80,00, with an ISS of 4,00 at 5 %.
        ' The licence message is noted before the edit check.
        Assert.Equal({"Janela da nota: 4 0,00 80,00 80,00", "Módulo [ NFS-e ] não Habilitado na Licença da Aplicação!", "Editada: True", "Nota: CD_SERIE_NF 4,00, VL_PRODUTOS 0,00, VL_DESCONTO_ITENS 0,00, VL_SERVICOS 80,00, VL_DESCONTO_SERVICOS 0,00, VL_TOTAL 80,00",
                      "Serviço da nota: CD_SERVICO 90,00, VL_TOTAL 80,00, VL_DESCONTO_ITEM 0,00, AL_ISS 5,00, VL_BASE_ISS 80,00, VL_ISS 4,00"},
                     Textos.Where(Function(t) {"Janela da nota: ", "Nota: ", "Serviço da nota: ", "Módulo ", "Editada: "}.Any(Function(r) t.StartsWith(r))))
    End Sub

End Class

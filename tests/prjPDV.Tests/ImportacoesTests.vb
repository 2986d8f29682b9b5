Imports System.Reflection
Imports Xunit

''' <summary>
''' Pre-sales, quotes (DAV) and service orders (DAV-OS) of two items of the seed's product, written
''' to the database as their windows write them, then, behind the licence check: printed from their
''' windows into the Crystal stand-in (the report file, selection formula and logon its viewer is
''' given, noted by Programa), and two pre-sales saved in their window merged (frm_Mesclar_PreVenda) into one that is
''' imported into a sale with Ctrl+F3. The pre-sale, DAV and DAV-OS imports by their keys and the
''' menu are DocumentosTests'. Everything written is deleted.
''' </summary>
Public Class ImportacoesTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Shared Function Valor(Sql As String) As Object
        Dim Rs As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
        Rs.Open(Sql, VendaTests.Banco())
        Valor = If(Rs.EOF, Nothing, Rs.Fields(0).Value)
        Rs.Close()
    End Function

    Private Shared Sub Executar(Sql As String)
        VendaTests.Banco().Execute(Sql)
    End Sub

    ' Each step runs once the window it names is shown and its Load is over (Loads let messages
    ' through), posted so that the timer keeps ticking in the dialogs the step opens.
    Private Shared Relogio As Timer
    Private Shared ReadOnly Passos As New Queue(Of KeyValuePair(Of String, Action(Of Form)))

    Private Shared Sub Quando(Nome As String, Passo As Action(Of Form))
        Passos.Enqueue(New KeyValuePair(Of String, Action(Of Form))(Nome, Passo))
        If Relogio IsNot Nothing Then Return
        Relogio = New Timer With {.Interval = 200}
        AddHandler Relogio.Tick, Sub()
                                     If Passos.Count = 0 Then Return
                                     Dim Janela = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = Passos.Peek().Key AndAlso f.Visible)
                                     If Janela Is Nothing Then Return
                                     If New Diagnostics.StackTrace().GetFrames().Any(Function(q) {Janela.Name & "_Load", Janela.Name & "_Shown"}.Contains(q.GetMethod()?.Name)) Then Return
                                     Dim Proximo = Passos.Dequeue().Value
                                     Janela.BeginInvoke(New MethodInvoker(Sub()
                                                                              Try
                                                                                  Proximo(Janela)
                                                                              Catch Ex As Exception
                                                                                  Programa.Anotar("Falha: " & Ex.ToString())
                                                                              End Try
                                                                          End Sub))
                                 End Sub
        Relogio.Start()
    End Sub

    Private Shared Sub Clicar(Janela As Form, Nome As String)
        Dim Botao = Janela.GetType().GetProperty(Nome, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Janela)
        If TypeOf Botao Is ToolStripItem Then CType(Botao, ToolStripItem).PerformClick() Else CType(Botao, Button).PerformClick()
    End Sub

    ' The seed's seller 3 sold the seed's product 1 to customer 20 (the seed's): item 1 of 1 at
    ' 10,00 and item 2 of 2,5 at 10,20.
    Private Shared Function PreVenda(Quantidade As String, Unitario As String) As Long
        Executar("INSERT INTO DBO.TBL_PDV_PRE_VENDA (CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_VENDEDOR, CD_FORMA_PAGAMENTO, CD_CARTEIRA, CD_STATUS, CD_USUARIO, DT_CADASTRO, DT_EMISSAO, VL_TOTAL, VL_DESCONTO, VL_ACRESCIMO) " &
                 "VALUES (1, 1, 20, 3, 1, 1, 1, 1, GETDATE(), GETDATE(), " & Quantidade & " * " & Unitario & ", 0, 0)")
        Dim Codigo = CLng(Valor("SELECT MAX(CD_PRE_VENDA) FROM DBO.TBL_PDV_PRE_VENDA"))
        Executar("INSERT INTO DBO.TBL_PDV_PRE_VENDA_ITENS (CD_PRE_VENDA, CD_ITEM, CD_PRODUTO, NR_QUANTIDADE, VL_UNITARIO, VL_PRODUTOS, VL_TOTAL, VL_DESCONTO, VL_ACRESCIMO, PR_DESCONTO, PR_ACRESCIMO, X_PROMOCAO, X_CANCELADO, CD_USUARIO, DT_CADASTRO) VALUES " &
                 "(" & Codigo & ", 1, 1, " & Quantidade & ", " & Unitario & ", " & Quantidade & " * " & Unitario & ", " & Quantidade & " * " & Unitario & ", 0, 0, 0, 0, 0, 0, 1, GETDATE())")
        Return Codigo
    End Function

    Private Shared Sub ApagarPreVendas(Codigos As String)
        Executar("DELETE FROM DBO.TBL_PDV_PRE_VENDA_ITENS WHERE CD_PRE_VENDA IN (" & Codigos & ")")
        Executar("DELETE FROM DBO.TBL_PDV_PRE_VENDA WHERE CD_PRE_VENDA IN (" & Codigos & ")")
    End Sub

    ' Two pre-sales of DocumentosTests' customer 90 saved in their window, merged from the import
    ' window's Mesclar: the customer typed, searched, each pre-sale double-clicked and Ratear clicked;
    ' the new pre-sale's code comes back in the import window, confirmed, and its items sold on a
    ' receipt, which is paid and deleted.
    Private Shared Sub Mesclar(Logon As Form)
        DocumentosTests.PreVendaNaJanela(Sub(Primeira) DocumentosTests.PreVendaNaJanela(Sub(Segunda) Mesclar(Primeira, Segunda, False)))
    End Sub

    ' The same, with both pre-sales first chosen and cleared with Limpar, then searched and chosen again.
    Private Shared Sub MesclarDepoisDeLimpar(Logon As Form)
        DocumentosTests.PreVendaNaJanela(Sub(Primeira) DocumentosTests.PreVendaNaJanela(Sub(Segunda) Mesclar(Primeira, Segunda, True)))
    End Sub

    Private Shared Sub Mesclar(Primeira As Long, Segunda As Long, Limpar As Boolean)
        Dim Nova As Object = Nothing
        Try
            Quando("frm_Importar_Pre_Venda", Sub(Importar)
                                                 Clicar(Importar, "btn_Mesclar")
                                                 Nova = ClientesTests.Texto(Importar, "txt_Codigo")
                                                 Programa.Anotar("Nova: " & CStr(Nova))
                                                 Clicar(Importar, "btn_Confirmar")
                                                 If Importar.Visible Then Importar.Close()
                                             End Sub)
            Quando("frm_Mesclar_PreVenda", Sub(Mesclagem)
                                               ClientesTests.Digitar(Mesclagem, "txt_Entidade", "90")
                                               Clicar(Mesclagem, "btn_Pesquisar")
                                               Dim Grade = CType(Mesclagem.Controls.Find("dgv_PreVenda", True).Single(), DataGridView)
                                               Programa.Anotar("Listadas: " & String.Join(", ", Grade.Rows.Cast(Of DataGridViewRow).Select(Function(l) l.Cells("VL_TOTAL_GERAL").FormattedValue)))
                                               For Vez = If(Limpar, 1, 2) To 2
                                                   If Vez = 2 AndAlso Limpar Then
                                                       Clicar(Mesclagem, "btn_Limpar")
                                                       ClientesTests.Digitar(Mesclagem, "txt_Entidade", "90")
                                                       Clicar(Mesclagem, "btn_Pesquisar")
                                                   End If
                                                   For Each Linha As DataGridViewRow In Grade.Rows
                                                       Grade.CurrentCell = Linha.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                                       GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
                                                   Next
                                               Next
                                               Clicar(Mesclagem, "btn_Ratear")
                                               If Mesclagem.Visible Then Mesclagem.Close()
                                           End Sub)
            Dim Principal = Programa.Principal()
            Principal.Show()
            VendaTests.Tecla(Principal, New KeyEventArgs(Keys.Control Or Keys.F3))
            Application.DoEvents()
            If Not IsNumeric(Nova) Then Return
            VendaTests.AnotarLinhas("Mesclada: ", "SELECT CD_PRE_VENDA, X_PRE_VENDA_MESCLADA, CD_STATUS FROM DBO.TBL_PDV_PRE_VENDA WHERE CD_PRE_VENDA IN (" & Primeira & ", " & Segunda & ") ORDER BY CD_PRE_VENDA")
            VendaTests.AnotarLinhas("Aberto: ", "SELECT CD_PRE_VENDA FROM DBO.TBL_PDV WHERE CD_STATUS = 1 AND CD_PRE_VENDA <> " & CStr(Nova))
            Dim Cupom = Valor("SELECT MAX(CD_PDV) FROM DBO.TBL_PDV WHERE CD_PRE_VENDA = " & CStr(Nova))
            If Cupom Is Nothing OrElse IsDBNull(Cupom) Then Return
            VendaTests.AnotarLinhas("Vendido: ", "SELECT CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & CStr(Cupom) & " ORDER BY CD_ITEM")
            VendaTests.Tecla(Principal, New KeyEventArgs(Keys.F5))
            Dim Pagar = CType(VendaTests.Membro(Principal, "txt_VlPagar"), TextBox)
            Pagar.Text = "100,00"
            VendaTests.Tecla(Pagar, New KeyPressEventArgs(ChrW(Keys.Enter)))
            VendaTests.AnotarLinhas("Fechado: ", "SELECT CD_STATUS, VL_TOTAL_CUPOM FROM DBO.TBL_PDV WHERE CD_PDV = " & CStr(Cupom))
        Finally
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                Executar("DELETE FROM DBO." & Tabela & " WHERE CD_PDV IN (SELECT CD_PDV FROM DBO.TBL_PDV WHERE CD_PRE_VENDA IN (" & Primeira & ", " & Segunda & If(IsNumeric(Nova), ", " & CStr(Nova), "") & "))")
            Next
            Relogio?.Dispose() : Relogio = Nothing
            Passos.Clear()
            If IsNumeric(Nova) Then ApagarPreVendas(CStr(Nova))
        End Try
    End Sub

    ' The merged pre-sale holds both pre-sales' items; the originals are marked merged, and Ctrl+F3
    ' registers and cancels them (status 4) before it sells the merged one. Pre-sales chosen and then
    ' cleared with Limpar can be chosen again, and are merged once.
    <Fact>
    Public Sub PreVendas_Mescladas_ImportadasComCtrlF3()
        For Each Acao As Programa.AcaoLogon In New Programa.AcaoLogon() {AddressOf Mesclar, AddressOf MesclarDepoisDeLimpar}
            Conferir(Programa.Executar(Acao))
        Next
    End Sub

    Private Shared Sub Conferir(Textos As List(Of String))
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Falha: "))
        Assert.Contains(Textos, Function(t) t.StartsWith("Nova Pré-Venda Gerada Com Sucesso. Código Gerado: "))
        ' The merge window lists each pre-sale with its total.
        Assert.Contains("Listadas: 22,5000, 22,5000", Textos)
        Assert.Equal({"Mesclada: X_PRE_VENDA_MESCLADA True, CD_STATUS 4,00", "Mesclada: X_PRE_VENDA_MESCLADA True, CD_STATUS 4,00"}, Textos.Where(Function(t) t.StartsWith("Mesclada: ")).Select(Function(t) "Mesclada: " & t.Substring(t.IndexOf("X_"))))
        Assert.Equal({"Vendido: CD_MATERIAL 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00", "Vendido: CD_MATERIAL 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00",
                      "Vendido: CD_MATERIAL 2,00, NR_QUANTIDADE 2,50, VL_TOTAL 12,50", "Vendido: CD_MATERIAL 2,00, NR_QUANTIDADE 2,50, VL_TOTAL 12,50"},
                     Textos.Where(Function(t) t.StartsWith("Vendido: ")).OrderBy(Function(t) t))
        Assert.Contains("Fechado: CD_STATUS 2,00, VL_TOTAL_CUPOM 45,00", Textos)
        ' The merged ones, imported and cancelled as the till registers them, leave no receipt open.
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Aberto: ") OrElse t.StartsWith("CUPOM FISCAL ABERTO"))
    End Sub

    ' A quote (DAV) and a service order (DAV-OS) of the same two items, as DocumentosTests writes them.
    Private Shared Function Orcamento() As Long
        Executar("INSERT INTO DBO.TBL_ORCAMENTOS (CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VENDEDOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_STATUS, CD_USUARIO, DT_CADASTRO, DT_EMISSAO, VL_MATERIAIS, VL_TOTAL, VL_DESCONTO, VL_FRETE, DS_OBS) " &
                 "VALUES (1, 1, 20, 3, 1, 1, 1, 1, GETDATE(), GETDATE(), 35.5, 35.5, 0, 0, '')")
        Dim Codigo = CLng(Valor("SELECT MAX(CD_ORCAMENTO) FROM DBO.TBL_ORCAMENTOS"))
        Executar("INSERT INTO DBO.TBL_ORCAMENTOS_ITENS (CD_ORCAMENTO, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_PRODUTOS, VL_TOTAL, VL_DESCONTO, VL_DESCONTO_RATEADO, VL_ACRESCIMO, X_PROMOCAO, X_CANCELADO, CD_USUARIO, DT_CADASTRO) VALUES " &
                 "(" & Codigo & ", 1, 1, 'PRODUTO PADRAO', 'UN', 1, 10, 10, 10, 0, 0, 0, 0, 0, 1, GETDATE()), (" & Codigo & ", 2, 1, 'PRODUTO PADRAO', 'UN', 2.5, 10.2, 25.5, 25.5, 0, 0, 0, 0, 0, 1, GETDATE())")
        Return Codigo
    End Function

    Private Shared Function OrdemServico() As Long
        Executar("INSERT INTO DBO.TBL_ORDEM_SERVICO (CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_VENDEDOR, CD_FORMA_PAGAMENTO, CD_STATUS, CD_USUARIO, DT_CADASTRO, DT_EMISSAO, VL_PRODUTOS, VL_SERVICOS, VL_TOTAL, VL_DESCONTO, VL_FRETE, DS_OBS) " &
                 "VALUES (1, 1, 20, 3, 1, 1, 1, GETDATE(), GETDATE(), 35.5, 0, 35.5, 0, 0, '')")
        Dim Codigo = CLng(Valor("SELECT MAX(CD_ORDEM) FROM DBO.TBL_ORDEM_SERVICO"))
        Executar("INSERT INTO DBO.TBL_ORDEM_SERVICO_ITENS (CD_ORDEM, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_PRODUTOS, VL_TOTAL, VL_LIQUIDO, VL_DESCONTO, VL_DESCONTO_RATEADO, VL_ACRESCIMO, X_PROMOCAO, X_CANCELADO, CD_USUARIO, DT_CADASTRO) VALUES " &
                 "(" & Codigo & ", 1, 1, 'PRODUTO PADRAO', 'UN', 1, 10, 10, 10, 10, 0, 0, 0, 0, 0, 1, GETDATE()), (" & Codigo & ", 2, 1, 'PRODUTO PADRAO', 'UN', 2.5, 10.2, 25.5, 25.5, 25.5, 0, 0, 0, 0, 0, 1, GETDATE())")
        Return Codigo
    End Function

    ' The print settings answered: graphic layout, on screen.
    Private Shared Sub Configurar()
        Quando("frm_Configuracoes_Impressao", Sub(Configuracao)
                                                  CType(Configuracao.Controls.Find("X_Grafica", True).Single(), RadioButton).Checked = True
                                                  CType(Configuracao.Controls.Find("X_Video", True).Single(), RadioButton).Checked = True
                                                  Clicar(Configuracao, "btn_Imprimir")
                                              End Sub)
    End Sub

    ' The document's window, opened as the user opens it, reopens it by its code; each print runs, its
    ' print settings answered (graphic layout, on screen), and the window is closed.
    Private Shared Sub Imprimir(Abrir As Action, Nome As String, Codigo As Long, ParamArray Impressoes As Action(Of Form)())
        Programa.Anotar("Código: " & Codigo)
        Try
            Quando(Nome, Sub(Janela)
                             ClientesTests.Digitar(Janela, "txt_Codigo", CStr(Codigo))
                             For Each Impressao In Impressoes
                                 Configurar()
                                 Impressao(Janela)
                             Next
                             ClientesTests.Fechar(Janela)
                             ' Closed as the user closes it; one still open is dropped, as NotasTests does.
                             If Not Janela.IsDisposed AndAlso Janela.Visible Then Janela.Dispose()
                         End Sub)
            Programa.Principal().Show()
            ' The user's profile asks for the print settings: with the seed's, which chooses without
            ' asking, Mono keeps the settings window that disposed itself as the thread's dialog
            ' context, and the document's window, dropped above, never ends its dialog (README).
            GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Configurar_Impressao").SetValue(Nothing, True)
            Abrir()
        Finally
            Relogio?.Dispose() : Relogio = Nothing
            Passos.Clear()
        End Try
    End Sub

    ' A pre-sale printed with F11 in frm_Pre_Venda, opened as the menu opens it where PAF-ECF lets
    ' pre-sales be registered (requirement V: the seed's SC till, with its device, refuses Shift+F4).

    Private Shared Sub Tecla(Tecla As Keys)
        VendaTests.Tecla(Programa.Principal(), New KeyEventArgs(Tecla))
    End Sub

    Private Shared Sub ImprimirPreVenda(Logon As Form)
        Dim Codigo = PreVenda("1", "10")
        Imprimir(Sub() GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Procedures").GetMethod("CentraMDIFilho_Modal").Invoke(Nothing, {ClientesTests.Janela("frm_Pre_Venda"), 0L}), "frm_Pre_Venda", Codigo, Sub(Janela) ClientesTests.Tecla(Janela, "Cd_Imprimir"))
        ApagarPreVendas(CStr(Codigo))
    End Sub

    <Fact>
    Public Sub PreVenda_F11_ImprimeNoCrystal()
        Dim Textos = Programa.Executar(AddressOf ImprimirPreVenda)
        Dim Codigo = Textos.Single(Function(t) t.StartsWith("Código: ")).Substring(8)
        Assert.Equal({"Impresso: rpt\Grafico\rel_Pre_Venda.lay; {SEL_PDV_PRE_VENDA.CD_PRE_VENDA} = " & Codigo & "; pdv@localhost/pdv"}, Textos.Where(Function(t) t.StartsWith("Impresso: ")))
        Assert.Contains("Relatório: Impressão - Dados Da Pré-Venda.", Textos)
    End Sub

    ' A quote printed with F11 in frm_Orcamentos (Shift+F5) and as a DAV with its DAV button.
    Private Shared Sub ImprimirOrcamento(Logon As Form)
        Dim Codigo = Orcamento()
        Imprimir(Sub() Tecla(Keys.Shift Or Keys.F5), "frm_Orcamentos", Codigo, Sub(Janela) ClientesTests.Tecla(Janela, "Cd_Imprimir"), Sub(Janela) Clicar(Janela, "btn_Imprimir_DAV"))
        Executar("DELETE FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Codigo)
        Executar("DELETE FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Codigo)
    End Sub

    <Fact>
    Public Sub Orcamento_F11EDav_ImprimemNoCrystal()
        Dim Textos = Programa.Executar(AddressOf ImprimirOrcamento)
        Dim Codigo = Textos.Single(Function(t) t.StartsWith("Código: ")).Substring(8)
        Assert.Equal({"Impresso: rpt\Grafico\rel_Orcamento.lay; {SEL_ORCAMENTOS.CD_ORCAMENTO} = " & Codigo & "; pdv@localhost/pdv",
                      "Impresso: rpt\Grafico\rel_DAV.lay; {SEL_ORCAMENTOS.CD_ORCAMENTO} = " & Codigo & "; pdv@localhost/pdv"}, Textos.Where(Function(t) t.StartsWith("Impresso: ")))
    End Sub

    ' A quote printed likewise in the counter quote's window (frm_Orcamentos_Balcao, what the Cadastros
    ' menu opens for quotes when NR_TELA_ORCAMENTO_ABRIR is 1).
    Private Shared Sub ImprimirOrcamentoBalcao(Logon As Form)
        Dim Codigo = Orcamento()
        Executar("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 1")
        Try
            Imprimir(Sub() ClientesTests.Menu(Programa.Principal(), "mnu_Cadastros_Orcamentos"), "frm_Orcamentos_Balcao", Codigo, Sub(Janela) ClientesTests.Tecla(Janela, "Cd_Imprimir"), Sub(Janela) Clicar(Janela, "btn_Imprimir_DAV"))
        Finally
            Executar("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 0")
            Executar("DELETE FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Codigo)
            Executar("DELETE FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Codigo)
        End Try
    End Sub

    <Fact>
    Public Sub OrcamentoBalcao_F11EDav_ImprimemNoCrystal()
        Dim Textos = Programa.Executar(AddressOf ImprimirOrcamentoBalcao)
        Dim Codigo = Textos.Single(Function(t) t.StartsWith("Código: ")).Substring(8)
        Assert.Equal({"Impresso: rpt\Grafico\rel_Orcamento.lay; {SEL_ORCAMENTOS.CD_ORCAMENTO} = " & Codigo & "; pdv@localhost/pdv",
                      "Impresso: rpt\Grafico\rel_DAV.lay; {SEL_ORCAMENTOS.CD_ORCAMENTO} = " & Codigo & "; pdv@localhost/pdv"}, Textos.Where(Function(t) t.StartsWith("Impresso: ")))
    End Sub

    ' A service order printed in frm_Ordem_Servico (Shift+F6) with its print button and as a DAV-OS.
    Private Shared Sub ImprimirOrdemServico(Logon As Form)
        Dim Codigo = OrdemServico()
        Imprimir(Sub() Tecla(Keys.Shift Or Keys.F6), "frm_Ordem_Servico", Codigo, Sub(Janela) Clicar(Janela, "btn_ImprimirOrdemDeServico"), Sub(Janela) Clicar(Janela, "btn_Imprimir_DAV"))
        Executar("DELETE FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = " & Codigo)
        Executar("DELETE FROM DBO.TBL_ORDEM_SERVICO WHERE CD_ORDEM = " & Codigo)
    End Sub

    <Fact>
    Public Sub OrdemServico_EDavOs_ImprimemNoCrystal()
        Dim Textos = Programa.Executar(AddressOf ImprimirOrdemServico)
        Dim Codigo = Textos.Single(Function(t) t.StartsWith("Código: ")).Substring(8)
        Assert.Equal({"Impresso: rpt\Grafico\rel_Ordem_Servico.lay; {SEL_ORDEM_SERVICO.CD_ORDEM} = " & Codigo & "; pdv@localhost/pdv",
                      "Impresso: rpt\Grafico\rel_DAV_OS.lay; {SEL_ORDEM_SERVICO.CD_ORDEM} = " & Codigo & "; pdv@localhost/pdv"}, Textos.Where(Function(t) t.StartsWith("Impresso: ")))
    End Sub

    ' A note's header saved in frm_Notas_Faturamento (Cadastros, Emissão de NF-e) as NotasTests
    ' types it, then printed from its print menu: the check copy and the bill.
    Private Shared Sub ImprimirNota(Logon As Form)
        Dim Codigo As String = ""
        Try
            Quando("frm_Notas_Faturamento", Sub(Nota)
                                                 ClientesTests.Tecla(Nota, "Cd_Novo")
                                                 For Each Campo In {"txt_Cliente=20", "txt_Carteira=1", "txt_FrPagto=1", "txt_Tipo_NFe=1", "txt_Frete=9", "txt_SerieNF=1"}
                                                     Dim Caixa = Nota.Controls.Find(Campo.Split("="c)(0), True).Single()
                                                     Caixa.Focus()
                                                     Caixa.Text = Campo.Split("="c)(1)
                                                     VendaTests.Tecla(Caixa, New KeyEventArgs(Keys.Enter))
                                                     Application.DoEvents()
                                                 Next
                                                 ClientesTests.Tecla(Nota, "Cd_Salvar")
                                                 Codigo = ClientesTests.Texto(Nota, "lbl_Cod")
                                                 Programa.Anotar("Código: " & Codigo)
                                                 For Each Botao In {"btn_ImprimirLancamentoAtual", "btn_ImprimirFatura"}
                                                     Configurar()
                                                     Clicar(Nota, Botao)
                                                 Next
                                                 ClientesTests.Fechar(Nota)
                                                 If Not Nota.IsDisposed AndAlso Nota.Visible Then Nota.Dispose()
                                             End Sub)
            Dim Principal = Programa.Principal()
            Principal.Show()
            ' The profile asks for the print settings, as in Imprimir.
            GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Configurar_Impressao").SetValue(Nothing, True)
            CType(GetType(prj_PDV.frm_Principal).GetProperty("mnu_Cadastros_NFe", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Principal), ToolStripItem).PerformClick()
        Finally
            Relogio?.Dispose() : Relogio = Nothing
            Passos.Clear()
            If IsNumeric(Codigo) Then Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo)
        End Try
    End Sub

    <Fact>
    Public Sub Nota_ImpressoesNoCrystal()
        Dim Textos = Programa.Executar(AddressOf ImprimirNota)
        Dim Codigo = Textos.Single(Function(t) t.StartsWith("Código: ")).Substring(8)
        Assert.Equal({"Impresso: rpt\Grafico\rel_Notas_Faturamento_Conferencia.lay; {SEL_NOTAS_FATURAMENTO.CD_LANCAMENTO} = " & Codigo & "; pdv@localhost/pdv",
                      "Impresso: rpt\Grafico\rel_Notas_Faturamento_Fatura.lay; {SEL_NOTAS_FATURAMENTO.CD_LANCAMENTO} = " & Codigo & "; pdv@localhost/pdv"}, Textos.Where(Function(t) t.StartsWith("Impresso: ")))
    End Sub

End Class

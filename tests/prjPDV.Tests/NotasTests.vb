Imports System.Reflection
Imports Xunit

''' <summary>
''' Notes (NF-e) typed in frm_Notas_Faturamento behind the licence check, opened from frm_Principal's
''' menu as a user opens it: the header is typed and saved, two items added through
''' frm_Notas_Faturamento_Itens, and what the program wrote is read back.
''' </summary>
Public Class NotasTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Const Todos As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    Private Shared Function Campo(Janela As Form, Nome As String) As Control
        Return Janela.Controls.Find(Nome, True).Single()
    End Function

    ' A button of the window's tool or menu strip.
    Private Shared Function Botao(Janela As Form, Nome As String) As ToolStripItem
        Return CType(Janela.GetType().GetProperty(Nome, Todos).GetValue(Janela), ToolStripItem)
    End Function

    ' A code typed into a field and Enter pressed on it, as the user fills a code field.
    Private Shared Sub Digitar(Janela As Form, Nome As String, Texto As String)
        Dim Caixa = Campo(Janela, Nome)
        Caixa.Focus()
        Caixa.Text = Texto
        GetType(Control).GetMethod("OnKeyDown", Todos).Invoke(Caixa, {New KeyEventArgs(Keys.Enter)})
        Application.DoEvents()
    End Sub

    ' The fields the main window's error provider flags, with their texts.
    Private Shared Sub AnotarErros(Janela As Form)
        Dim Provedor = CType(GetType(prj_PDV.frm_Principal).GetField("ErrorProvider", Todos)?.GetValue(Programa.Principal()) _
                             , ErrorProvider)
        If Provedor Is Nothing Then Provedor = CType(GetType(prj_PDV.frm_Principal).GetProperty("ErrorProvider", Todos).GetValue(Programa.Principal()), ErrorProvider)
        Dim Pilha As New Stack(Of Control)({Janela})
        Do While Pilha.Count > 0
            Dim c = Pilha.Pop()
            If Provedor.GetError(c) <> "" Then Programa.Anotar("Campo: " & c.Name & " " & Provedor.GetError(c))
            For Each f As Control In c.Controls
                Pilha.Push(f)
            Next
        Loop
    End Sub

    ' The window closed as the user closes it; one left unsaved by a failure is dropped.
    Private Shared Sub Fechar(Janela As Form)
        Janela.Close()
        If Not Janela.IsDisposed AndAlso Janela.Visible Then Janela.Dispose()
    End Sub

    ' Each step runs once the window it names is shown and its Load is over (Loads let messages
    ' through), posted so that the timer keeps ticking in the dialogs the step opens.
    Private Shared Relogio As Timer
    Private Shared ReadOnly Passos As New Queue(Of KeyValuePair(Of String, Action(Of Form)))

    Private Shared ReadOnly Esperadas As New List(Of String)({"frm_Logon", "frm_Principal", "frm_Empresa_Selecao"})

    Private Shared Sub Quando(Nome As String, Passo As Action(Of Form))
        Esperadas.Add(Nome)
        Passos.Enqueue(New KeyValuePair(Of String, Action(Of Form))(Nome, Passo))
    End Sub

    Private Shared Sub Seguir()
        Relogio = New Timer With {.Interval = 200}
        AddHandler Relogio.Tick, Sub()
                                     ' A window no step expects (a search, an authorisation) is noted and closed.
                                     For Each Outra In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal AndAlso Not Esperadas.Contains(f.Name) AndAlso f.Name.StartsWith("frm_") AndAlso f.Name <> "frm_Erros").ToArray()
                                         Programa.Anotar("Janela: " & Outra.Name)
                                         Outra.Close()
                                     Next
                                     If Passos.Count = 0 Then Return
                                     Dim Janela = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = Passos.Peek().Key AndAlso f.Visible)
                                     If Janela Is Nothing Then Return
                                     If New Diagnostics.StackTrace().GetFrames().Any(Function(q) {Janela.Name & "_Load", Janela.Name & "_Shown"}.Contains(q.GetMethod().Name)) Then Return
                                     Dim Passo = Passos.Dequeue().Value
                                     Janela.BeginInvoke(New MethodInvoker(Sub()
                                                                                          Try
                                                                                              Passo(Janela)
                                                                                          Catch Ex As Exception
                                                                                              Programa.Anotar("Falha: " & Ex.ToString())
                                                                                              Fechar(Janela)
                                                                                          End Try
                                                                                      End Sub))
                                 End Sub
        Relogio.Start()
    End Sub

    ' An item typed in frm_Notas_Faturamento_Itens and saved: product, nature of operation 20,
    ' the seed's seller, quantity and unit price.
    Private Shared Sub Item(Itens As Form, Produto As String, Quantidade As String, Unitario As String)
        ClientesTests.Tecla(Itens, "Cd_Novo")
        Digitar(Itens, "txt_Produto", Produto)
        Digitar(Itens, "txt_CME", "20")
        Digitar(Itens, "txt_Vendedor", "3")
        Digitar(Itens, "txt_NrQuantidade", Quantidade)
        Digitar(Itens, "txt_VlUnitario", Unitario)
        ClientesTests.Tecla(Itens, "Cd_Salvar")
        AnotarErros(Itens)
    End Sub

    ' The note's header typed in a new record (customer 20, wallet 1, cash, NF-e type 1, no freight,
    ' series 1) and saved, then its two items added through the items window; its code is returned.
    Private Shared Function NotaComDoisItens(Nota As Form) As String
        ClientesTests.Tecla(Nota, "Cd_Novo")
        Digitar(Nota, "txt_Cliente", "20")
        Digitar(Nota, "txt_Carteira", "1")
        Digitar(Nota, "txt_FrPagto", "1")
        Digitar(Nota, "txt_Tipo_NFe", "1")
        Digitar(Nota, "txt_Frete", "9")
        Digitar(Nota, "txt_SerieNF", "1")
        ClientesTests.Tecla(Nota, "Cd_Salvar")
        AnotarErros(Nota)
        Dim Codigo = Campo(Nota, "lbl_Cod").Text
        Quando("frm_Notas_Faturamento_Itens", Sub(Itens)
                                                 Item(Itens, "1", "2", "10,00")
                                                 Item(Itens, "20", "2,5", "10,20")
                                                 Fechar(Itens)
                                             End Sub)
        Botao(Nota, "btn_Detalhamento_Itens").PerformClick()
        Return Codigo
    End Function

    ' The note's window opened from the main window's menu (Cadastros, Emissão de NF-e), with both
    ' products in stock in the branch (a nature that moves stock checks it) while it is open.
    Private Shared Sub AbrirNotas()
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 20)")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (1, 1, 1, 100), (1, 1, 20, 100)")
        Dim Principal = Programa.Principal()
        Principal.Show()
        Seguir()
        CType(GetType(prj_PDV.frm_Principal).GetProperty("mnu_Cadastros_NFe", Todos).GetValue(Principal), ToolStripItem).PerformClick()
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 20)")
    End Sub

    ' A note saved with two items, then reopened in the window by typing its code.
    Private Shared Sub Salvar(Logon As Form)
        Dim Codigo As String = ""
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             Codigo = NotaComDoisItens(Nota)
                                             VendaTests.AnotarLinhas("Item: ", "SELECT CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Codigo & " ORDER BY CD_ITEM")
                                             VendaTests.AnotarLinhas("Total: ", "SELECT NR_ITENS, VL_PRODUTOS, VL_TOTAL FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo)
                                             Fechar(Nota)
                                         End Sub)
        AbrirNotas()
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             Digitar(Nota, "txt_Codigo", Codigo)
                                             Campo(Nota, "txt_Cliente").Focus()
                                             Application.DoEvents()
                                             Programa.Anotar("Reaberta: " & Campo(Nota, "lbl_Cod").Text & ", cliente " & Campo(Nota, "txt_Cliente").Text & ", total " & Campo(Nota, "ed_VlTotalNF").Text)
                                             Programa.Anotar("Código: " & Codigo)
                                             Fechar(Nota)
                                         End Sub)
        AbrirNotas()
        Relogio.Dispose()
    End Sub

    ' frm_Notas_Faturamento saves the header and the items window two items of two products; the
    ' database gives the note its count and totals, and the note comes back by its code.
    <Fact>
    Public Sub Nota_DoisItens_SalvaEReabre()
        Dim Textos = Programa.Executar(AddressOf Salvar)
        Assert.Equal({"Item: CD_MATERIAL 1,00, NR_QUANTIDADE 2,00, VL_UNITARIO 10,00, VL_TOTAL 20,00",
                      "Item: CD_MATERIAL 20,00, NR_QUANTIDADE 2,50, VL_UNITARIO 10,20, VL_TOTAL 25,50"}, Textos.Where(Function(t) t.StartsWith("Item: ")))
        Assert.Contains("Total: NR_ITENS 2,00, VL_PRODUTOS 45,50, VL_TOTAL 45,50", Textos)
        Dim Codigo = Textos.Single(Function(t) t.StartsWith("Código: ")).Substring(8)
        Assert.Contains("Reaberta: " & Codigo & ", cliente 20, total 45,50", Textos)
    End Sub

    ' F2's NF-e button invoices the note (its number and access key) and writes its XML; the XML's
    ' recipient, items and totals are read back.
    Private Shared Sub Emitir(Logon As Form)
        Programa.Sim.Add("Atenção!!! A Forma de Pagamento Utilizada não Configurada para Gerar Parcelas Financeiras." & vbCrLf & vbCrLf & "Confirma Continuar Emissão da Nota?")
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             Dim Codigo = NotaComDoisItens(Nota)
                                             Programa.Sim.Add("Confirma FATURAR o Lançamento Cód.: " & Codigo & "?")
                                             Botao(Nota, "btn_NFE").PerformClick()
                                             VendaTests.AnotarLinhas("Nfe: ", "SELECT CD_STATUS, LENGTH(NR_CHAVE_NFE) FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo)
                                             Dim Nota_Faturada = VendaTests.Banco().Execute("SELECT NR_CHAVE_NFE, NR_DOCUMENTO FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo)
                                             Dim Chave = CStr(Nota_Faturada.Fields(0).Value)
                                             Programa.Anotar("Número: " & Nota_Faturada.Fields(1).Value)
                                             Dim Xml As New Xml.XmlDocument
                                             Xml.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NFe", Chave & "-nfe.xml"))
                                             Dim Nomes As New Xml.XmlNamespaceManager(Xml.NameTable)
                                             Nomes.AddNamespace("n", "http://www.portalfiscal.inf.br/nfe")
                                             For Each Caminho In {"//n:dest/n:CPF", "//n:dest/n:xNome", "//n:ide/n:nNF", "//n:det/n:prod/n:cProd", "//n:det/n:prod/n:CFOP", "//n:det/n:prod/n:qCom", "//n:det/n:prod/n:vProd", "//n:ICMSTot/n:vProd", "//n:ICMSTot/n:vNF"}
                                                 Programa.Anotar("Xml: " & Caminho.Substring(Caminho.LastIndexOf(":") + 1) & " " & String.Join(" ", Xml.SelectNodes(Caminho, Nomes).Cast(Of Xml.XmlNode).Select(Function(x) x.InnerText)))
                                             Next
                                             Fechar(Nota)
                                         End Sub)
        AbrirNotas()
        Relogio.Dispose()
        Programa.Sim.Clear()
    End Sub

    <Fact>
    Public Sub Nota_Nfe_FaturaEEscreveOXml()
        Dim Textos = Programa.Executar(AddressOf Emitir)
        Assert.Contains("Nfe: CD_STATUS 2,00, LENGTH 44,00", Textos)
        Assert.Matches("^Número: [1-9][0-9]*$", Textos.Single(Function(t) t.StartsWith("Número: ")))
        Assert.Equal({"Xml: CPF 12345678909", "Xml: xNome CLIENTE NOTA FISCAL", "Xml: nNF " & Textos.Single(Function(t) t.StartsWith("Número: ")).Substring(8), "Xml: cProd 1 20", "Xml: CFOP 5102 5102",
                      "Xml: qCom 2.0000 2.5000", "Xml: vProd 20.00 25.50", "Xml: vProd 45.50", "Xml: vNF 45.50"}, Textos.Where(Function(t) t.StartsWith("Xml: ")))
    End Sub

End Class

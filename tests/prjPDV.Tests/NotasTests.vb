Imports System.Reflection
Imports System.Security.Cryptography.Xml
Imports Xunit

''' <summary>
''' Notes (NF-e) typed in frm_Notas_Faturamento behind the licence check, opened from frm_Principal's
''' menu as a user opens it: the header is typed and saved, two items added through
''' frm_Notas_Faturamento_Itens, and what the program wrote is read back.
''' </summary>
Public Class NotasTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Const Todos As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    Friend Shared Function Campo(Janela As Form, Nome As String) As Control
        Return Janela.Controls.Find(Nome, True).Single()
    End Function

    ' A button of the window's tool or menu strip.
    Friend Shared Function Botao(Janela As Form, Nome As String) As ToolStripItem
        Return CType(Janela.GetType().GetProperty(Nome, Todos).GetValue(Janela), ToolStripItem)
    End Function

    ' A code typed into a field and Enter pressed on it, as the user fills a code field.
    Friend Shared Sub Digitar(Janela As Form, Nome As String, Texto As String)
        Dim Caixa = Campo(Janela, Nome)
        Caixa.Focus()
        Caixa.Text = Texto
        GetType(Control).GetMethod("OnKeyDown", Todos).Invoke(Caixa, {New KeyEventArgs(Keys.Enter)})
        Application.DoEvents()
    End Sub

    ' The fields the main window's error provider flags, with their texts.
    Friend Shared Sub AnotarErros(Janela As Form)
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
    Friend Shared Sub Fechar(Janela As Form)
        Janela.Close()
        If Not Janela.IsDisposed AndAlso Janela.Visible Then Janela.Dispose()
    End Sub

    ' Each step runs once the window it names is shown and its Load is over (Loads let messages
    ' through), posted so that the timer keeps ticking in the dialogs the step opens.
    Friend Shared Relogio As Timer
    Private Shared ReadOnly Passos As New Queue(Of KeyValuePair(Of String, Action(Of Form)))

    Private Shared ReadOnly Esperadas As New List(Of String)({"frm_Logon", "frm_Principal", "frm_Empresa_Selecao"})

    Friend Shared Sub Quando(Nome As String, Passo As Action(Of Form))
        Esperadas.Add(Nome)
        Passos.Enqueue(New KeyValuePair(Of String, Action(Of Form))(Nome, Passo))
    End Sub

    Private Shared Sub Seguir()
        Relogio?.Dispose()
        Relogio = New Timer With {.Interval = 200}
        AddHandler Relogio.Tick, Sub()
                                     ' The print settings a print asks for answered: graphic layout, on screen.
                                     Dim Impressao = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frm_Configuracoes_Impressao" AndAlso f.Visible)
                                     If Impressao IsNot Nothing AndAlso Not New Diagnostics.StackTrace().GetFrames().Any(Function(q) q.GetMethod().Name = "frm_Configuracoes_Impressao_Load") Then
                                         Relogio.Stop()
                                         CType(Campo(Impressao, "X_Grafica"), RadioButton).Checked = True
                                         CType(Campo(Impressao, "X_Video"), RadioButton).Checked = True
                                         CType(Campo(Impressao, "btn_Imprimir"), Button).PerformClick()
                                         Relogio.Start()
                                     End If
                                     ' A window no step expects (a search, an authorisation, the e-mail) is noted and closed once
                                     ' its Load is over (closed inside it, Mono's dialog of the window never ends).
                                     Dim Pilha = New Diagnostics.StackTrace().GetFrames().Select(Function(q) q.GetMethod().Name).ToList()
                                     For Each Outra In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal AndAlso Not Esperadas.Contains(f.Name) AndAlso f.Name.StartsWith("frm_") AndAlso f.Name <> "frm_Erros" AndAlso Not Pilha.Contains(f.Name & "_Load")).ToArray()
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

    ' An item typed in frm_Notas_Faturamento_Itens and saved: product, nature of operation (20 or
    ' the one given), the seed's seller, quantity and unit price.
    Private Shared Sub Item(Itens As Form, Produto As String, Quantidade As String, Unitario As String, Optional Natureza As String = "20")
        ClientesTests.Tecla(Itens, "Cd_Novo")
        Digitar(Itens, "txt_Produto", Produto)
        Digitar(Itens, "txt_CME", Natureza)
        Digitar(Itens, "txt_Vendedor", "3")
        Digitar(Itens, "txt_NrQuantidade", Quantidade)
        Digitar(Itens, "txt_VlUnitario", Unitario)
        ClientesTests.Tecla(Itens, "Cd_Salvar")
        AnotarErros(Itens)
    End Sub

    ' The note's header typed in a new record (customer 20, wallet 1, by default cash, NF-e type 1, no
    ' freight, series 1) and saved, then its two items added through the items window (nature 20 or the
    ' one given typed on each); its code is returned.
    Friend Shared Function NotaComDoisItens(Nota As Form, Optional Forma As String = "1", Optional Natureza As String = "20") As String
        ClientesTests.Tecla(Nota, "Cd_Novo")
        Digitar(Nota, "txt_Cliente", "20")
        Digitar(Nota, "txt_Carteira", "1")
        Digitar(Nota, "txt_FrPagto", Forma)
        Digitar(Nota, "txt_Tipo_NFe", "1")
        Digitar(Nota, "txt_Frete", "9")
        Digitar(Nota, "txt_SerieNF", "1")
        ClientesTests.Tecla(Nota, "Cd_Salvar")
        AnotarErros(Nota)
        Dim Codigo = Campo(Nota, "lbl_Cod").Text
        Quando("frm_Notas_Faturamento_Itens", Sub(Itens)
                                                 Item(Itens, "1", "2", "10,00", Natureza)
                                                 Item(Itens, "20", "2,5", "10,20", Natureza)
                                                 Fechar(Itens)
                                             End Sub)
        Botao(Nota, "btn_Detalhamento_Itens").PerformClick()
        Return Codigo
    End Function

    ' The note's window opened from the main window's menu (Cadastros, Emissão de NF-e), with both
    ' products in stock in the branch (a nature that moves stock checks it) while it is open.
    Friend Shared Sub AbrirNotas()
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 20)")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (1, 1, 1, 100), (1, 1, 20, 100)")
        Dim Principal = Programa.Principal()
        Principal.Show()
        ' The user's profile asks for the print settings (with the seed's, Mono's dialog of the note's
        ' window can't end after a print: README).
        GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Configurar_Impressao").SetValue(Nothing, True)
        Seguir()
        CType(GetType(prj_PDV.frm_Principal).GetProperty("mnu_Cadastros_NFe", Todos).GetValue(Principal), ToolStripItem).PerformClick()
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 20)")
    End Sub

    ' The note's status strip: whether "Cadastrado em" is today's date, and the user who made it.
    Private Shared Function Cadastro(Nota As Form) As String
        Dim Data = Botao(Nota, "lbl_DtCadastro").Text
        Return (IsDate(Data) AndAlso CDate(Data).Date = Date.Today) & " por " & Botao(Nota, "lbl_Usuario").Text
    End Function

    ' A note saved with two items, then reopened in the window by typing its code; with the user's
    ' limit of 1 day to change a note and a login 2 days later, its Editar is refused.
    Private Shared Sub Salvar(Logon As Form)
        Dim Codigo As String = ""
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             Codigo = NotaComDoisItens(Nota)
                                             Programa.Anotar("Cadastrada: " & Cadastro(Nota))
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
                                             Programa.Anotar("Reaberta cadastrada: " & Cadastro(Nota))
                                             Dim Variaveis = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("Dt_Servidor_Login")
                                             Dim Login = Variaveis.GetValue(Nothing)
                                             Dim Limite = Sub(Dias As String)
                                                              For Each Tabela In {"TBL_USUARIOS_PERMISSOES", "TBL_USUARIOS_PERMISSOES_FILIAIS"}
                                                                  VendaTests.Banco().Execute("UPDATE DBO." & Tabela & " SET NR_DIAS_ALTERAR_DADOS = " & Dias & " WHERE CD_CODUSUARIO = 1 AND CD_FORMULARIO = (SELECT CD_FORMULARIO FROM DBO.TBL_FORMULARIOS WHERE DS_NOMEFORM = 'frm_Notas_Faturamento')")
                                                              Next
                                                          End Sub
                                             Limite("1")
                                             Variaveis.SetValue(Nothing, Date.Today.AddDays(2).ToString("dd/MM/yyyy"))
                                             Try
                                                 ClientesTests.Tecla(Nota, "Cd_Editar")
                                             Finally
                                                 Variaveis.SetValue(Nothing, Login)
                                                 Limite("NULL")
                                             End Try
                                             Fechar(Nota)
                                         End Sub)
        AbrirNotas()
        Relogio.Dispose()
    End Sub

    ' frm_Notas_Faturamento saves the header and the items window two items of two products; the
    ' database gives the note its count and totals, and the note comes back by its code, with its own
    ' "Cadastrado em" and user, so that the days-limit on changing it applies.
    <Fact>
    Public Sub Nota_DoisItens_SalvaEReabre()
        Dim Textos = Programa.Executar(AddressOf Salvar)
        Assert.Equal({"Item: CD_MATERIAL 1,00, NR_QUANTIDADE 2,00, VL_UNITARIO 10,00, VL_TOTAL 20,00",
                      "Item: CD_MATERIAL 20,00, NR_QUANTIDADE 2,50, VL_UNITARIO 10,20, VL_TOTAL 25,50"}, Textos.Where(Function(t) t.StartsWith("Item: ")))
        Assert.Contains("Total: NR_ITENS 2,00, VL_PRODUTOS 45,50, VL_TOTAL 45,50", Textos)
        Dim Codigo = Textos.Single(Function(t) t.StartsWith("Código: ")).Substring(8)
        Assert.Contains("Reaberta: " & Codigo & ", cliente 20, total 45,50", Textos)
        Assert.Contains("Cadastrada: True por ADMIN", Textos)
        Assert.Contains("Reaberta cadastrada: True por ADMIN", Textos)
        Assert.Contains("DIAS PARA ALTERAR/INSERIR DADOS ULTRAPASSOU O LIMITE!" & vbNewLine & "Prazo Permitido: 1 Dias." & vbNewLine & "Prazo Calculado: 2 Dias.", Textos)
    End Sub

    ' A user who may change an item's nature (the user's right X_ALTERAR_CME) types the seed's in-state
    ' nature 1 on both items, product 20's own being 20; the flagged fields and the items are read back.
    Private Shared Sub Natureza_Digitada(Logon As Form)
        VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_ALTERAR_CME = true WHERE CD_CODUSUARIO = 1")
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             Dim Codigo = NotaComDoisItens(Nota, Natureza:="1")
                                             VendaTests.AnotarLinhas("Item: ", "SELECT CD_MATERIAL, CD_CME, DS_CFOP FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Codigo & " ORDER BY CD_ITEM")
                                             Fechar(Nota)
                                         End Sub)
        Try
            AbrirNotas()
        Finally
            Relogio.Dispose()
            VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_ALTERAR_CME = false WHERE CD_CODUSUARIO = 1")
        End Try
    End Sub

    ' Nature 1 is a sale (transaction 2) of the company, active and billing: the items window takes it
    ' typed, and both items are saved under it (CFOP 5405).
    <Fact>
    Public Sub Nota_NaturezaDigitadaPeloUsuarioComDireito_Tomada()
        Dim Textos = Programa.Executar(AddressOf Natureza_Digitada)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Campo: ") OrElse t.StartsWith("Erro: ") OrElse t.StartsWith("Falha: "))
        Assert.Equal({"Item: CD_MATERIAL 1,00, CD_CME 1,00, DS_CFOP 5405", "Item: CD_MATERIAL 20,00, CD_CME 1,00, DS_CFOP 5405"}, Textos.Where(Function(t) t.StartsWith("Item: ")))
    End Sub

    ' Commission by target: a tier of 3 % for group 1, product 20 moved to a subgroup 2 of that
    ' group; both items of a note are saved and their commissions read back.
    Private Shared Sub Comissao_Meta(Logon As Form)
        Dim Meta = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Usa_Comissao_Meta")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_SUBGRUPO (CD_SUBGRUPO, CD_GRUPO, DS_SUBGRUPO) VALUES (2, 1, 'FIXACAO')")
        VendaTests.Banco().Execute("UPDATE DBO.TBL_MATERIAIS SET CD_SUBGRUPO = 2 WHERE CD_MATERIAL = 20")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_EMPRESAS_FILIAIS_METAS_COMISSAO (CD_GRUPO, PR_DESCONTO, PR_COMISSAO) VALUES (1, 100, 3)")
        Meta.SetValue(Nothing, True)
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             Dim Codigo = NotaComDoisItens(Nota)
                                             VendaTests.AnotarLinhas("Item: ", "SELECT CD_MATERIAL, PR_COMISSAO FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Codigo & " ORDER BY CD_ITEM")
                                             Fechar(Nota)
                                         End Sub)
        Try
            AbrirNotas()
        Finally
            Relogio.Dispose()
            Meta.SetValue(Nothing, False)
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_EMPRESAS_FILIAIS_METAS_COMISSAO")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_MATERIAIS SET CD_SUBGRUPO = 1 WHERE CD_MATERIAL = 20")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_SUBGRUPO WHERE CD_SUBGRUPO = 2")
        End Try
    End Sub

    ' The tier is looked up by the product's group (its subgroup's CD_GRUPO), so both items take it.
    <Fact>
    Public Sub Nota_ComissaoPorMeta_PeloGrupoDoProduto()
        Dim Textos = Programa.Executar(AddressOf Comissao_Meta)
        Assert.Equal({"Item: CD_MATERIAL 1,00, PR_COMISSAO 3,00", "Item: CD_MATERIAL 20,00, PR_COMISSAO 3,00"}, Textos.Where(Function(t) t.StartsWith("Item: ")))
    End Sub

    ' The NFC-e settings (Fiscal > NFC-e > Configurações): the seed's branch configuration opened by
    ' its code, its token typed and saved; "Cadastrado em" and the token read back.
    Private Shared Sub ConfiguracaoNFCe(Logon As Form)
        Quando("frm_NFCe_Configuracoes", Sub(Janela)
                                              GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("Codigo_Pesquisado").SetValue(Nothing, 1L)
                                              Janela.GetType().GetMethod("Localizar", Todos).Invoke(Janela, Nothing)
                                              ClientesTests.Tecla(Janela, "Cd_Editar")
                                              Campo(Janela, "txt_Token_NFCe").Text = "42"
                                              ClientesTests.Tecla(Janela, "Cd_Salvar")
                                              Programa.Anotar("Configuração: " & IsDate(Botao(Janela, "lbl_DtCadastro").Text) & ", token " & Campo(Janela, "txt_Token_NFCe").Text)
                                              Fechar(Janela)
                                              VendaTests.Banco().Execute("UPDATE DBO.TBL_NFCE_CONFIGURACOES SET NR_TOKEN = NULL")
                                          End Sub)
        Dim Principal = Programa.Principal()
        Principal.Show()
        Seguir()
        CType(GetType(prj_PDV.frm_Principal).GetProperty("mnu_Fiscal_NFCe_Configuracoes", Todos).GetValue(Principal), ToolStripItem).PerformClick()
        Relogio.Dispose()
    End Sub

    <Fact>
    Public Sub ConfiguracaoNFCe_AbertaEGravada()
        Dim Textos = Programa.Executar(AddressOf ConfiguracaoNFCe)
        Assert.Contains("Configuração: True, token 000042", Textos)
    End Sub


    ' A note of two items saved, its check copy (Imprimir Lançamento Atual) and its bill (Imprimir
    ' Fatura) printed to the viewer; then in its items window a new item's product is chosen in the
    ' product search (by its name, Enter on its row).
    Private Shared Sub Imprimir_E_Pesquisar(Logon As Form)
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             NotaComDoisItens(Nota)
                                             Botao(Nota, "btn_ImprimirLancamentoAtual").PerformClick()
                                             Botao(Nota, "btn_ImprimirFatura").PerformClick()
                                             Quando("frm_Notas_Faturamento_Itens", Sub(Itens)
                                                                                      ClientesTests.Tecla(Itens, "Cd_Novo")
                                                                                      Quando("frm_PesqMateriais", Sub(Pesquisa)
                                                                                                                     CType(Campo(Pesquisa, "cmb_Campos"), ComboBox).SelectedIndex = 1
                                                                                                                     Campo(Pesquisa, "txt_Texto").Text = "PRODUTO PADRAO"
                                                                                                                     CType(Pesquisa.GetType().GetProperty("btn_Pesquisar", Todos).GetValue(Pesquisa), ToolStripItem).PerformClick()
                                                                                                                     Dim Grade = CType(Campo(Pesquisa, "dgv_Pesquisa"), DataGridView)
                                                                                                                     Grade.CurrentCell = Grade.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                                                                                                     GetType(Control).GetMethod("OnKeyDown", Todos).Invoke(Grade, {New KeyEventArgs(Keys.Enter)})
                                                                                                                     Fechar(Pesquisa)
                                                                                                                 End Sub)
                                                                                      CType(Campo(Itens, "btn_Produto"), Button).PerformClick()
                                                                                      Programa.Anotar("Produto: " & Campo(Itens, "txt_Produto").Text & " | " & Campo(Itens, "lbl_Produto").Text)
                                                                                      Fechar(Itens)
                                                                                  End Sub)
                                             Botao(Nota, "btn_Detalhamento_Itens").PerformClick()
                                             Fechar(Nota)
                                         End Sub)
        AbrirNotas()
        Relogio.Dispose()
    End Sub

    ' Each print shows its layout and gives the key it set back (frm_Chamou), so the search hands
    ' the product back to the items window that opened it.
    <Fact>
    Public Sub Nota_AposImprimirConferenciaEFatura_PesquisaDevolveOProduto()
        Dim Textos = Programa.Executar(AddressOf Imprimir_E_Pesquisar)
        Assert.Equal({"Impresso: rpt\Grafico\rel_Notas_Faturamento_Conferencia.lay", "Impresso: rpt\Grafico\rel_Notas_Faturamento_Fatura.lay"}, Textos.Where(Function(t) t.StartsWith("Impresso: ")).Select(Function(t) t.Substring(0, t.IndexOf(";"))))
        Assert.Contains("Produto: 1 | PRODUTO PADRAO", Textos)
    End Sub

    ' The note of two items (45,50) reopened: its freight (5,00), insurance (1,00), other costs (0,70)
    ' and discount (2,30) typed in the header, its seals typed and then typed again with one more (the
    ' box entered and left each time), and the note saved; then its freight and discount changed and
    ' saved again. Each time the window's total, the rows and the tax integration's CFOP rows are read.
    Private Shared Sub Frete_E_Lacres(Logon As Form)
        Dim Codigo As String = ""
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             Codigo = NotaComDoisItens(Nota)
                                             Fechar(Nota)
                                         End Sub)
        AbrirNotas()
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             Digitar(Nota, "txt_Codigo", Codigo)
                                             Campo(Nota, "txt_Cliente").Focus()
                                             Application.DoEvents()
                                             For Each Caixas In {({({"txt_VlFrete_NF", "5,00"}), ({"txt_VlSeguro", "1,00"}), ({"txt_VlOutras", "0,70"}), ({"txt_VlDesconto", "2,30"}), ({"txt_Lacres", "L1"}), ({"txt_Lacres", "L1, L2"})}),
                                                                 ({({"txt_VlFrete_NF", "3,00"}), ({"txt_VlDesconto", "1,50"})})}
                                                 ClientesTests.Tecla(Nota, "Cd_Editar")
                                                 For Each Caixa In Caixas
                                                     GetType(Control).GetMethod("OnGotFocus", Todos).Invoke(Campo(Nota, Caixa(0)), {EventArgs.Empty})
                                                     ClientesTests.Digitar(Nota, Caixa(0), Caixa(1))
                                                 Next
                                                 ClientesTests.Tecla(Nota, "Cd_Salvar")
                                                 AnotarErros(Nota)
                                                 Programa.Anotar("Tela: " & Campo(Nota, "ed_VlTotalNF").Text)
                                                 VendaTests.AnotarLinhas("Nota: ", "SELECT VL_PRODUTOS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_BASE_ICMS, VL_TOTAL, DS_LACRES, DS_OBS FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo)
                                                 VendaTests.AnotarLinhas("Rateio: ", "SELECT VL_TOTAL, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO, VL_BASE_ICMS FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Codigo & " ORDER BY CD_ITEM")
                                                 VendaTests.AnotarLinhas("Cfop: ", "SELECT SUM(VL_CONTABIL) AS VL_CONTABIL FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CFOP WHERE CD_LANCAMENTO = " & Codigo)
                                             Next
                                             Fechar(Nota)
                                         End Sub)
        AbrirNotas()
        Relogio.Dispose()
    End Sub

    ' The header's charges and discount enter the note's total, and the seals typed again leave one
    ' line of seals in the observations; they are shared over the items by their value (summing to
    ' the header's, and following the change), into the ICMS base of the item whose nature computes
    ' it (product 20's; product 1's is ST), and the CFOP rows sum to the note's total.
    <Fact>
    Public Sub Nota_FreteESeguroNoTotal_LacresNumaLinha()
        Dim Textos = Programa.Executar(AddressOf Frete_E_Lacres)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Campo: ") OrElse t.StartsWith("Falha: "))
        Assert.Equal({"Tela: 49,90", "Nota: VL_PRODUTOS 45,50, VL_FRETE 5,00, VL_SEGURO 1,00, VL_OUTRAS 0,70, VL_DESCONTO 2,30, VL_BASE_ICMS 27,96, VL_TOTAL 49,90, DS_LACRES L1, L2, DS_OBS L1, L2",
                      "Rateio: VL_TOTAL 20,00, VL_FRETE 2,20, VL_SEGURO 0,44, VL_OUTRAS 0,31, VL_DESCONTO_RATEADO 1,01, VL_BASE_ICMS 0,00",
                      "Rateio: VL_TOTAL 25,50, VL_FRETE 2,80, VL_SEGURO 0,56, VL_OUTRAS 0,39, VL_DESCONTO_RATEADO 1,29, VL_BASE_ICMS 27,96", "Cfop: VL_CONTABIL 49,90",
                      "Tela: 48,70", "Nota: VL_PRODUTOS 45,50, VL_FRETE 3,00, VL_SEGURO 1,00, VL_OUTRAS 0,70, VL_DESCONTO 1,50, VL_BASE_ICMS 27,29, VL_TOTAL 48,70, DS_LACRES L1, L2, DS_OBS L1, L2",
                      "Rateio: VL_TOTAL 20,00, VL_FRETE 1,32, VL_SEGURO 0,44, VL_OUTRAS 0,31, VL_DESCONTO_RATEADO 0,66, VL_BASE_ICMS 0,00",
                      "Rateio: VL_TOTAL 25,50, VL_FRETE 1,68, VL_SEGURO 0,56, VL_OUTRAS 0,39, VL_DESCONTO_RATEADO 0,84, VL_BASE_ICMS 27,29", "Cfop: VL_CONTABIL 48,70"},
                     Textos.Where(Function(t) {"Tela: ", "Nota: ", "Rateio: ", "Cfop: "}.Any(Function(p) t.StartsWith(p))))
    End Sub

    ' ----- The NF-e's outside world, as a user's machine has it: a signing certificate in the
    ' user's store, the official schemas in NFe\Schemas (not to be had here: the test writes lax
    ' ones under their names), and SEFAZ's web services at the addresses the branch configured.

    Friend Shared ReadOnly Pasta As String = IO.Path.GetDirectoryName(New Uri(GetType(NotasTests).Assembly.CodeBase).LocalPath)

    ' A schema of the portal's namespace that takes the named root elements with any content.
    Private Shared Sub Esquema(Arquivo As String, ParamArray Raizes() As String)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Arquivo))
        IO.File.WriteAllText(Arquivo, "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"" targetNamespace=""http://www.portalfiscal.inf.br/nfe"" elementFormDefault=""qualified"">" &
            String.Concat(Raizes.Select(Function(r) "<xs:element name=""" & r & """><xs:complexType><xs:sequence><xs:any processContents=""lax"" minOccurs=""0"" maxOccurs=""unbounded""/></xs:sequence><xs:anyAttribute processContents=""lax""/></xs:complexType></xs:element>")) & "</xs:schema>")
    End Sub

    ' SEFAZ's services on this machine: each request is kept, and answered as SEFAZ answers it
    ' (lot received, then the note authorised with a protocol; events registered with theirs; the
    ' situation of a key, cancelled once its cancellation is registered).
    Friend Shared ReadOnly Pedidos As New List(Of String)
    Private Shared Protocolos As Integer
    Private Shared ReadOnly Canceladas As New HashSet(Of String)
    Private Shared Ultima_Chave As String = ""

    Private Shared Sub Responder(Resultado As IAsyncResult)
        Dim Servico = CType(Resultado.AsyncState, Net.HttpListener)
        If Not Servico.IsListening Then Return
        Dim Contexto = Servico.EndGetContext(Resultado)
        Servico.BeginGetContext(AddressOf Responder, Servico)
        Dim Pedido = New IO.StreamReader(Contexto.Request.InputStream).ReadToEnd()
        SyncLock Pedidos
            Pedidos.Add(Pedido)
        End SyncLock
        Dim Campo = Function(Tag As String) Text.RegularExpressions.Regex.Match(Pedido, "<" & Tag & "[^>]*>([^<]*)</" & Tag & ">").Groups(1).Value
        Dim Chave = Text.RegularExpressions.Regex.Match(Pedido, "(?:Id=""NFe|<chNFe>)([0-9]{44})").Groups(1).Value
        If Chave = "" Then Chave = Ultima_Chave Else Ultima_Chave = Chave
        Dim Protocolo = Function() "1" & Chave.Substring(0, 2) & Now.ToString("yy") & (Threading.Interlocked.Increment(Protocolos)).ToString("0000000000")
        Dim Retorno As String
        If Pedido.Contains("<enviNFe") Then
            Retorno = "<retEnviNFe versao=""4.00""><tpAmb>2</tpAmb><cStat>103</cStat><xMotivo>Lote recebido com sucesso</xMotivo><infRec><nRec>" & Chave.Substring(0, 2) & "0000000000001</nRec></infRec></retEnviNFe>"
        ElseIf Pedido.Contains("<consReciNFe") Then
            Retorno = "<retConsReciNFe versao=""4.00""><tpAmb>2</tpAmb><nRec>" & Campo("nRec") & "</nRec><cStat>104</cStat><xMotivo>Lote processado</xMotivo><protNFe versao=""4.00""><infProt><tpAmb>2</tpAmb><verAplic>SP_NFE_PL009_V4</verAplic><chNFe>" & Chave & "</chNFe><dhRecbto>" & Now.ToString("yyyy-MM-ddTHH:mm:ss") & "-03:00</dhRecbto><nProt>" & Protocolo() & "</nProt><digVal>" & Digest(Chave) & "</digVal><cStat>100</cStat><xMotivo>Autorizado o uso da NF-e</xMotivo></infProt></protNFe></retConsReciNFe>"
        ElseIf Pedido.Contains("<envEvento") Then
            If Campo("tpEvento") = "110111" Then Canceladas.Add(Chave)
            Retorno = "<retEnvEvento versao=""1.00""><cStat>128</cStat><xMotivo>Lote de Evento Processado</xMotivo><retEvento versao=""1.00""><infEvento><tpAmb>2</tpAmb><verAplic>SP_EVENTOS_1</verAplic><chNFe>" & Chave & "</chNFe><tpEvento>" & Campo("tpEvento") & "</tpEvento><cStat>135</cStat><xMotivo>Evento registrado e vinculado a NF-e</xMotivo><dhRegEvento>" & Now.ToString("yyyy-MM-ddTHH:mm:ss") & "-03:00</dhRegEvento><nProt>" & Protocolo() & "</nProt></infEvento></retEvento></retEnvEvento>"
        Else
            Retorno = "<retConsSitNFe versao=""4.00""><tpAmb>2</tpAmb><cStat>" & If(Canceladas.Contains(Chave), "101</cStat><xMotivo>Cancelamento de NF-e homologado", "100</cStat><xMotivo>Autorizado o uso da NF-e") & "</xMotivo><chNFe>" & Chave & "</chNFe></retConsSitNFe>"
        End If
        Dim Corpo = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://www.w3.org/2003/05/soap-envelope""><soap:Body><nfeResultMsg xmlns=""http://www.portalfiscal.inf.br/nfe/wsdl/"">" &
                                                Retorno.Replace("versao=", "xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=") & "</nfeResultMsg></soap:Body></soap:Envelope>")
        Contexto.Response.ContentType = "application/soap+xml; charset=utf-8"
        Contexto.Response.OutputStream.Write(Corpo, 0, Corpo.Length)
        Contexto.Response.Close()
    End Sub

    ' The DigestValue of the note of the key as it was sent, which SEFAZ's protocol carries.
    Private Shared Function Digest(Chave As String) As String
        SyncLock Pedidos
            Return Text.RegularExpressions.Regex.Match(If(Pedidos.LastOrDefault(Function(p) p.Contains("<enviNFe") AndAlso p.Contains("Id=""NFe" & Chave & """")), ""), "<DigestValue>([^<]*)</DigestValue>").Groups(1).Value
        End SyncLock
    End Function

    ' The certificate, the schemas and SEFAZ put in place inside the program's domain, with the
    ' branch's web-service rows pointing at the listener on this machine; Desfazer takes them away.
    Private Shared Servico As Net.HttpListener
    Private Shared Cert As CertificadoNoUsuario

    Friend Shared Sub Preparar_Sefaz(Optional Esquemas As Boolean = True)
        Cert = New CertificadoNoUsuario("NFE TESTE PDV")
        If Esquemas Then
            Esquema(IO.Path.Combine(Pasta, "NFe", "Schemas", "nfe_v4.00.xsd"), "NFe")
            Esquema(IO.Path.Combine(Pasta, "NFe", "Schemas", "eventoCancNFe_v1.00.xsd"), "envEvento")
            Esquema(IO.Path.Combine(Pasta, "CCe", "Schemas", "CCe_v1.00.xsd"), "envEvento")
        End If
        Servico = New Net.HttpListener()
        Servico.Prefixes.Add("http://localhost:18766/")
        Servico.Start()
        Servico.BeginGetContext(AddressOf Responder, Servico)
        Pedidos.Clear()
        Canceladas.Clear()
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE (CD_EMPRESA, CD_FILIAL, DS_URL) VALUES " &
                                   String.Join(", ", {"NFeAutorizacao4", "NFeRetAutorizacao4", "NFeRecepcaoEvento4", "NFeConsultaProtocolo4"}.Select(Function(w) "(1, 1, 'http://localhost:18766/ws/" & w & ".asmx')")))
    End Sub

    Friend Shared Sub Desfazer_Sefaz()
        Servico.Stop()
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
        For Each Esquemas In {IO.Path.Combine(Pasta, "NFe", "Schemas"), IO.Path.Combine(Pasta, "CCe", "Schemas")}
            If IO.Directory.Exists(Esquemas) Then IO.Directory.Delete(Esquemas, True)
        Next
        Cert.Dispose()
    End Sub

    ' The signed NF-e of the key as the program keeps it (NFe\Assinadas), its signature checked
    ' with the certificate's public key.
    Friend Shared Function Assinatura_Confere(Chave As String) As Boolean
        Dim Assinado As New Xml.XmlDocument With {.PreserveWhitespace = True}
        Assinado.Load(IO.Path.Combine(Pasta, "NFe", "Assinadas", Chave & "-nfe_sign.xml"))
        Dim Verificacao As New SignedXml(Assinado)
        Verificacao.LoadXml(CType(Assinado.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)(0), Xml.XmlElement))
        Return Verificacao.SignedInfo.References(0).Uri = "#NFe" & Chave AndAlso Verificacao.CheckSignature()
    End Function

    ' F2's NF-e button invoices the note (its number and access key), writes its XML, signs it with
    ' the certificate of the user's store and sends it to SEFAZ, whose protocol the note keeps; the
    ' XML's issuer, recipient, items and totals are read back.
    ' The branch and the customer are both in SP: products 1 and 2 take their company's in-state nature
    ' (1, tax substitution: CFOP 5405).
    Private Shared Sub Emitir(Logon As Form)
        Preparar_Sefaz()
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             VendaTests.Banco().Execute("UPDATE DBO.TBL_CME SET X_GERA_C197_AUTOMATICO = true, CD_OPERACAO_FISCAL = 51 WHERE CD_CME = 20")
                                             ' Branch 2 already holds the series' next number, with a key of its own.
                                             VendaTests.Banco().Execute("INSERT INTO DBO.TBL_LANCAMENTOS_SERIE (CD_EMPRESA, CD_FILIAL, CD_SERIE, NR_DOCUMENTO, NR_CHAVE_NFE, CD_STATUS_NFE) SELECT 1, 2, 1, NR_ULTIMA_NOTA + 1, 'FILIAL 2', 0 FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_SERIE = 1")
                                             Dim Codigo = Faturar(Nota, "1,50")
                                             VendaTests.AnotarLinhas("Série: ", "SELECT S.CD_FILIAL, LEFT(S.NR_CHAVE_NFE, 8) AS NR_CHAVE_NFE, S.CD_STATUS_NFE FROM DBO.TBL_LANCAMENTOS_SERIE S JOIN DBO.TBL_NOTAS_FATURAMENTO N ON N.NR_DOCUMENTO = S.NR_DOCUMENTO AND S.CD_SERIE = 1 WHERE N.CD_LANCAMENTO = " & Codigo & " ORDER BY S.CD_FILIAL")
                                             VendaTests.AnotarLinhas("Complementar: ", "SELECT CD_ITEM, CD_OPERACAO, AL_COMPLEMENTAR, VL_BASE_COMPLEMENTAR, VL_COMPLEMENTAR FROM DBO.TBL_NOTAS_FATURAMENTO_COMPLEMENTARES WHERE CD_LANCAMENTO = " & Codigo)
                                             Dim Chave = CStr(VendaTests.Banco().Execute("SELECT NR_CHAVE_NFE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo).Fields(0).Value)
                                             Dim Xml As New Xml.XmlDocument
                                             Xml.Load(IO.Path.Combine(Pasta, "NFe", Chave & "-nfe.xml"))
                                             Dim Nomes As New Xml.XmlNamespaceManager(Xml.NameTable)
                                             Nomes.AddNamespace("n", "http://www.portalfiscal.inf.br/nfe")
                                             For Each Caminho In {"//n:ide/n:cUF", "//n:emit/n:xNome", "//n:enderEmit", "//n:emit/n:IE", "//n:dest/n:CPF", "//n:dest/n:xNome", "//n:ide/n:nNF", "//n:det/n:prod/n:cProd", "//n:det/n:prod/n:CFOP", "//n:det/n:prod/n:qCom", "//n:det/n:prod/n:vProd", "//n:det/n:prod/n:vFrete", "//n:det/n:prod/n:vSeg", "//n:det/n:prod/n:vDesc", "//n:det/n:prod/n:vOutro", "//n:ICMSTot/n:vProd", "//n:ICMSTot/n:vDesc", "//n:ICMSTot/n:vNF", "//n:enderDest", "//n:detPag",
                                                                 "//n:orig", "//n:CSOSN", "//n:IPINT/n:CST", "//n:PISOutr/n:CST", "//n:COFINSOutr/n:CST"}
                                                 Programa.Anotar("Xml: " & Caminho.Substring(Caminho.LastIndexOf(":") + 1) & " " & String.Join(" ", Xml.SelectNodes(Caminho, Nomes).Cast(Of Xml.XmlNode).Select(Function(x) x.InnerText)))
                                             Next
                                             Programa.Anotar("Assinada: " & Assinatura_Confere(Chave))
                                             Programa.Anotar("Enviada: " & Pedidos.Any(Function(p) p.Contains("<enviNFe") AndAlso p.Contains("Id=""NFe" & Chave & """") AndAlso p.Contains("<Signature")))
                                             Programa.Anotar("Tela: " & Campo(Nota, "ed_Status_NFE").Text & " / " & Campo(Nota, "ed_NrProtocoloNFE").Text)
                                             VendaTests.AnotarLinhas("Danfe: ", "SELECT D.NR_DOCUMENTO, D.DS_CLIENTE, D.NR_CPFCNPJ_CLIENTE, D.DS_UF_EMITENTE, D.NR_CHAVE_NFE = N.NR_CHAVE_NFE AS X_CHAVE, D.NR_PROTOCOLO_NFE = N.NR_PROTOCOLO_NFE AS X_PROTOCOLO, D.VL_PRODUTOS, D.VL_TOTAL FROM DBO.TMP_NFE_DANFE D JOIN DBO.TBL_NOTAS_FATURAMENTO N ON N.CD_LANCAMENTO = D.CD_LANCAMENTO WHERE D.CD_LANCAMENTO = " & Codigo)
                                             VendaTests.AnotarLinhas("Danfe: ", "SELECT CD_MATERIAL, DS_CFOP, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL FROM DBO.TMP_NFE_DANFE_PRODUTOS_SERVICOS WHERE CD_LANCAMENTO = " & Codigo & " ORDER BY CD_ITEM")
                                             Fechar(Nota)
                                         End Sub)
        Try
            AbrirNotas()
        Finally
            Relogio.Dispose()
            Programa.Sim.Clear()
            VendaTests.Banco().Execute("UPDATE DBO.TBL_CME SET X_GERA_C197_AUTOMATICO = false, CD_OPERACAO_FISCAL = NULL WHERE CD_CME = 20")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_LANCAMENTOS_SERIE WHERE CD_FILIAL = 2")
            Desfazer_Sefaz()
        End Try
    End Sub

    ' A note with two items (with a header discount given, a third item of 3 x 3,00 of product 2 or the one given, and the discount, freight 5,00, insurance 1,00
    ' and other costs 0,70 saved, the items' shares noted) invoiced with F2's NF-e button, its code returned; the note's
    ' number, key length and SEFAZ's answer (status, text, protocol) are noted, and the stock rows the PAF check finds altered.
    Private Shared Function Faturar(Nota As Form, Optional Desconto As String = "", Optional Produto As String = "2") As String
        Programa.Sim.Add("Atenção!!! A Forma de Pagamento Utilizada não Configurada para Gerar Parcelas Financeiras." & vbCrLf & vbCrLf & "Confirma Continuar Emissão da Nota?")
        Dim Codigo = NotaComDoisItens(Nota)
        If Desconto <> "" Then
            Quando("frm_Notas_Faturamento_Itens", Sub(Itens)
                                                     Item(Itens, Produto, "3", "3,00")
                                                     Fechar(Itens)
                                                 End Sub)
            Botao(Nota, "btn_Detalhamento_Itens").PerformClick()
            ClientesTests.Tecla(Nota, "Cd_Editar")
            For Each Caixa In {({"txt_VlDesconto", Desconto}), ({"txt_VlFrete_NF", "5,00"}), ({"txt_VlSeguro", "1,00"}), ({"txt_VlOutras", "0,70"})}
                GetType(Control).GetMethod("OnGotFocus", Todos).Invoke(Campo(Nota, Caixa(0)), {EventArgs.Empty})
                ClientesTests.Digitar(Nota, Caixa(0), Caixa(1))
            Next
            ClientesTests.Tecla(Nota, "Cd_Salvar")
            AnotarErros(Nota)
            VendaTests.AnotarLinhas("Rateio: ", "SELECT VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Codigo & " ORDER BY CD_ITEM")
        End If
        Programa.Sim.Add("Confirma FATURAR o Lançamento Cód.: " & Codigo & "?")
        Botao(Nota, "btn_NFE").PerformClick()
        VendaTests.AnotarLinhas("Nfe: ", "SELECT CD_STATUS, LENGTH(NR_CHAVE_NFE), CD_STATUS_NFE_RETORNO, DS_STATUS_NFE_RETORNO, LENGTH(NR_PROTOCOLO_NFE) FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo)
        VendaTests.AnotarLinhas("Caixa: ", "SELECT CD_CONTA_CORRENTE, CD_HISTORICO, VL_ENTRADA FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_NOTA_FATURAMENTO = " & Codigo)
        Programa.Anotar("Número: " & VendaTests.Banco().Execute("SELECT NR_DOCUMENTO FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo).Fields(0).Value)
        AnotarAlterados()
        Return Codigo
    End Function

    ' The branch's stock rows of products 1 and 20 whose hash does not match them, by the program's PAF check.
    Friend Shared Sub AnotarAlterados()
        Programa.Anotar("Alterados: " & String.Join(",", Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_MATERIAL", "SELECT * FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 20)", VendaTests.Banco())))
    End Sub

    <Fact>
    Public Sub Nota_Nfe_FaturaAssinaEEnviaASefaz()
        Dim Textos = Programa.Executar(AddressOf Emitir)
        ' Saving the items (their taxes' rules, commissions, margin) and invoicing shows no error.
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("ERRO DESCONHECIDO"))
        Assert.Contains("Nfe: CD_STATUS 2,00, LENGTH 44,00, CD_STATUS_NFE_RETORNO 100,00, DS_STATUS_NFE_RETORNO Autorizado o uso da NF-e, LENGTH 15,00", Textos)
        ' Paid in cash (DINHEIRO, type 0): the invoice posts its total (54,50 less the header's discount of 1,50, with freight 5,00, insurance 1,00
        ' and other costs 0,70) to the branch's cash account.
        Assert.Contains("Caixa: CD_CONTA_CORRENTE 1,00, CD_HISTORICO 1,00, VL_ENTRADA 59,70", Textos)
        ' The header's charges and discount shared over the three items by their value, each summing to the header's.
        Assert.Equal({"Rateio: VL_FRETE 1,83, VL_SEGURO 0,37, VL_OUTRAS 0,26, VL_DESCONTO_RATEADO 0,55", "Rateio: VL_FRETE 2,34, VL_SEGURO 0,46, VL_OUTRAS 0,32, VL_DESCONTO_RATEADO 0,70",
                      "Rateio: VL_FRETE 0,83, VL_SEGURO 0,17, VL_OUTRAS 0,12, VL_DESCONTO_RATEADO 0,25"}, Textos.Where(Function(t) t.StartsWith("Rateio: ")))
        ' Its nature (20) set to make the ST complement: the invoice writes one adjustment for the
        ' nature's fiscal operation, of the items' ST (none: the ST columns the window leaves are 0).
        Assert.Equal({"Complementar: CD_ITEM 1,00, CD_OPERACAO 51,00, AL_COMPLEMENTAR 0,00, VL_BASE_COMPLEMENTAR 0,00, VL_COMPLEMENTAR 0,00"}, Textos.Where(Function(t) t.StartsWith("Complementar: ")))
        Assert.Matches("^Número: [1-9][0-9]*$", Textos.Single(Function(t) t.StartsWith("Número: ")))
        ' The key and status go to this branch's row of the series and number; branch 2's keeps its own.
        Assert.Equal({"Série: CD_FILIAL 1,00, NR_CHAVE_NFE 35" & Today.ToString("yyMM") & "11, CD_STATUS_NFE 100,00", "Série: CD_FILIAL 2,00, NR_CHAVE_NFE FILIAL 2, CD_STATUS_NFE 0,00"}, Textos.Where(Function(t) t.StartsWith("Série: ")))
        ' The issuer by the company's name, with its address and exempt IE; the customer's address; paid in cash;
        ' the items' freight, insurance, discount and other costs their stored shares (not spread again, which parts the insurance by a cent);
        ' the items' origin, CSOSN (the company is in the Simples Nacional), IPI and PIS/COFINS CSTs of their natures (1, 20).
        Assert.Equal({"Xml: cUF 35", "Xml: xNome EMPRESA PADRAO LTDA", "Xml: enderEmit PRACA DA SE1SE3550308SAO PAULOSP01001000", "Xml: IE ISENTO", "Xml: CPF 12345678909", "Xml: xNome CLIENTE NOTA FISCAL", "Xml: nNF " & Textos.Single(Function(t) t.StartsWith("Número: ")).Substring(8), "Xml: cProd 1 20 2", "Xml: CFOP 5405 5102 5405",
                      "Xml: qCom 2.0000 2.5000 3.0000", "Xml: vProd 20.00 25.50 9.00", "Xml: vFrete 1.83 2.34 0.83", "Xml: vSeg 0.37 0.46 0.17", "Xml: vDesc 0.55 0.70 0.25", "Xml: vOutro 0.26 0.32 0.12",
                      "Xml: vProd 54.50", "Xml: vDesc 1.50", "Xml: vNF 59.70", "Xml: enderDest RUA UM5CENTRO3550308SAO PAULOSP01001000", "Xml: detPag 0159.70",
                      "Xml: orig 0 0 0", "Xml: CSOSN 500 102 500", "Xml: CST 53", "Xml: CST 49 49 49", "Xml: CST 49 49 49"}, Textos.Where(Function(t) t.StartsWith("Xml: ")))
        Assert.Contains("Assinada: True", Textos)
        Assert.Contains("Enviada: True", Textos)
        Assert.Matches("^Tela: 100 : Autorizado o uso da NF-e / 1[0-9]{14}$", Textos.Single(Function(t) t.StartsWith("Tela: ")))
        ' The authorised note's DANFE, printed into the Crystal stand-in from what the program copied.
        Assert.Matches("^Impresso: rpt\\Grafico\\rel_DanfeRetrato\.lay; \{TMP_NFE_DANFE\.CD_LANCAMENTO\} = [0-9]+ AND \{TMP_NFE_DANFE\.CD_USUARIO\} = 1; pdv@localhost/pdv$", Textos.Single(Function(t) t.StartsWith("Impresso: ")))
        Assert.Equal({"Danfe: NR_DOCUMENTO " & Textos.Single(Function(t) t.StartsWith("Número: ")).Substring(8) & ",00, DS_CLIENTE CLIENTE NOTA FISCAL, NR_CPFCNPJ_CLIENTE 123.456.789-09, DS_UF_EMITENTE SP, X_CHAVE True, X_PROTOCOLO True, VL_PRODUTOS 54,50, VL_TOTAL 59,70",
                      "Danfe: CD_MATERIAL 1,00, DS_CFOP 5405, NR_QUANTIDADE 2,00, VL_UNITARIO 10,00, VL_TOTAL 20,00",
                      "Danfe: CD_MATERIAL 20,00, DS_CFOP 5102, NR_QUANTIDADE 2,50, VL_UNITARIO 10,20, VL_TOTAL 25,50",
                      "Danfe: CD_MATERIAL 2,00, DS_CFOP 5405, NR_QUANTIDADE 3,00, VL_UNITARIO 3,00, VL_TOTAL 9,00"}, Textos.Where(Function(t) t.StartsWith("Danfe: ")))
    End Sub

    ' A note paid in CREDIARIO (3, instalments at the form's days) invoiced with F2's NF-e button:
    ' the customer's credit use is booked with its instalments' total.
    Private Shared Sub Faturar_Crediario(Logon As Form)
        Preparar_Sefaz()
        Dim Codigo As String = ""
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             Codigo = NotaComDoisItens(Nota, "3")
                                             Programa.Sim.Add("Confirma FATURAR o Lançamento Cód.: " & Codigo & "?")
                                             Botao(Nota, "btn_NFE").PerformClick()
                                             VendaTests.AnotarLinhas("Nfe: ", "SELECT CD_STATUS, LENGTH(NR_CHAVE_NFE), CD_STATUS_NFE_RETORNO, DS_STATUS_NFE_RETORNO, LENGTH(NR_PROTOCOLO_NFE) FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo)
                                             VendaTests.AnotarLinhas("Limite: ", "SELECT L.CD_ENTIDADE, L.CD_ORIGEM, L.VL_DEBITO, L.VL_DEBITO = (SELECT SUM(VL_PARCELA) FROM DBO.TBL_NOTAS_FATURAMENTO_PARCELAS P WHERE P.CD_LANCAMENTO = N.CD_LANCAMENTO) AS X_PARCELAS, L.NR_DOCUMENTO = N.NR_DOCUMENTO AS X_NUMERO FROM DBO.TBL_ENTIDADES_LIMITE_CREDITO L JOIN DBO.TBL_NOTAS_FATURAMENTO N ON N.CD_LANCAMENTO = L.CD_LANCAMENTO_FATURAMENTO WHERE N.CD_LANCAMENTO = " & Codigo)
                                             Fechar(Nota)
                                         End Sub)
        Try
            AbrirNotas()
        Finally
            Relogio.Dispose()
            Programa.Sim.Clear()
            Desfazer_Sefaz()
            ' Its receivable and credit use are taken away (the receivables' and credit tests read customer 20's).
            If IsNumeric(Codigo) Then
                VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_NOTA_FATURAMENTO = " & Codigo & ")")
                VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_NOTA_FATURAMENTO = " & Codigo)
                VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ENTIDADES_LIMITE_CREDITO WHERE CD_LANCAMENTO_FATURAMENTO = " & Codigo)
            End If
        End Try
    End Sub

    <Fact>
    Public Sub Nota_Crediario_FaturadaComOLimiteDeCreditoUsado()
        Dim Textos = Programa.Executar(AddressOf Faturar_Crediario)
        Assert.False(Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Falha: ")), String.Join(vbLf, Textos))
        Assert.Contains("Nfe: CD_STATUS 2,00, LENGTH 44,00, CD_STATUS_NFE_RETORNO 100,00, DS_STATUS_NFE_RETORNO Autorizado o uso da NF-e, LENGTH 15,00", Textos)
        Assert.Contains("Limite: CD_ENTIDADE 20,00, CD_ORIGEM 1,00, VL_DEBITO 45,50, X_PARCELAS True, X_NUMERO True", Textos)
    End Sub

    ' Without the NF-e schema in NFe\Schemas the signed XML can't be validated: the program says so
    ' and sends nothing; the note stays invoiced with no answer from SEFAZ.
    Private Shared Sub Emitir_Sem_Esquema(Logon As Form)
        Preparar_Sefaz(False)
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             Faturar(Nota)
                                             Programa.Anotar("Pedidos: " & Pedidos.Count)
                                             Fechar(Nota)
                                         End Sub)
        Try
            AbrirNotas()
        Finally
            Relogio.Dispose()
            Programa.Sim.Clear()
            Desfazer_Sefaz()
        End Try
    End Sub

    <Fact>
    Public Sub Nota_Nfe_SemEsquemaNaoEnvia()
        Dim Textos = Programa.Executar(AddressOf Emitir_Sem_Esquema)
        Assert.Contains(Textos, Function(t) t.StartsWith("Erro na Validação do Arquivo XML:"))
        Assert.Contains("Pedidos: 0", Textos)
        Assert.Contains("Nfe: CD_STATUS 2,00, LENGTH 44,00, CD_STATUS_NFE_RETORNO , DS_STATUS_NFE_RETORNO , LENGTH ", Textos)
    End Sub

    ' A note being edited, its NF-e button pressed and the offer to save it first answered No: nothing
    ' is invoiced, and the button is there again to issue it later.
    Private Shared Sub Emitir_Sem_Salvar(Logon As Form)
        Programa.Nao.Add("Salvar Registro?")
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             Dim Codigo = NotaComDoisItens(Nota)
                                             ClientesTests.Tecla(Nota, "Cd_Editar")
                                             Botao(Nota, "btn_NFE").PerformClick()
                                             Programa.Anotar("Botão NF-e: " & Botao(Nota, "btn_NFE").Available)
                                             VendaTests.AnotarLinhas("Nfe: ", "SELECT CD_STATUS FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo)
                                             Fechar(Nota)
                                         End Sub)
        Try
            AbrirNotas()
        Finally
            Relogio.Dispose()
            Programa.Nao.Remove("Salvar Registro?")
        End Try
    End Sub

    <Fact>
    Public Sub Nota_Nfe_SemSalvarNaoEmiteEOBotaoVolta()
        Dim Textos = Programa.Executar(AddressOf Emitir_Sem_Salvar)
        Assert.Contains("Salvar Registro?", Textos)
        Assert.Contains("Nfe: CD_STATUS 1,00", Textos)
        Assert.Contains("Botão NF-e: True", Textos)
    End Sub

    ' The authorised note cancelled with the cancel button: the signed cancellation event goes to
    ' SEFAZ, the note's situation is asked again, and the note keeps the cancellation's protocol; the
    ' e-mail to the customer the program then offers carries the cancellation's XML, from the company.
    ' With the company's cumulative PIS/COFINS/CSLL rule on, the cancel and a second note deleted
    ' with its button clear its retentions' rows with no error. Product 1 stands on two items (the
    ' settings allow an item twice).
    Private Shared Sub Cancelar(Logon As Form)
        VendaTests.Banco().Execute("UPDATE DBO.TBL_IMPOSTOS SET X_REGRA_PIS_COFINS_CSLL_CUMULATIVA = 1 WHERE CD_EMPRESA = 1")
        Dim Duplicado = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Permitir_Item_Duplicado")
        Duplicado.SetValue(Nothing, True)
        Preparar_Sefaz()
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             VendaTests.AnotarLinhas("Estoque: ", "SELECT CD_MATERIAL, NR_ESTOQUE_DISPONIVEL FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 20) ORDER BY CD_MATERIAL")
                                             Dim Codigo = Faturar(Nota, "0,00", "1")
                                             Dim Chave = Campo(Nota, "ed_NFE").Text
                                             Programa.Sim.Add("A NF-e também será Cancelada sendo Impossível Desfazer o Processo! Confirma? " & Campo(Nota, "ed_Documento").Text & "?")
                                             Dim Numero = Campo(Nota, "ed_Documento").Text
                                             Programa.Sim.Add("Enviar Email com o Protocolo de Cancelamento para o Destinatário? " & Numero & "?")
                                             Quando("frm_Email", Sub(Email)
                                                                     For Each Anexo As String In CType(Campo(Email, "lst_Anexos"), ListBox).Items
                                                                         Dim Xml As New Xml.XmlDocument
                                                                         Xml.Load(Anexo.Replace("\", IO.Path.DirectorySeparatorChar))
                                                                         Programa.Anotar("Anexo: " & IO.Path.GetFileName(Anexo.Replace("\", "/")).Replace(Chave, "<chave>") & " " & Xml.DocumentElement.Name & " " &
                                                                                         String.Join(" ", {"envEvento", "Signature", "retCancNFe"}.Where(Function(n) Xml.GetElementsByTagName(n).Count > 0)))
                                                                     Next
                                                                     Programa.Anotar("Mensagem: " & Campo(Email, "txt_Mensagem").Text.Replace("nr. " & Numero, "nr. <nota>"))
                                                                     Fechar(Email)
                                                                 End Sub)
                                             Botao(Nota, "btn_CancelaNF").PerformClick()
                                             VendaTests.AnotarLinhas("Estoque: ", "SELECT CD_MATERIAL, NR_ESTOQUE_DISPONIVEL FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 20) ORDER BY CD_MATERIAL")
                                             AnotarAlterados()
                                             VendaTests.AnotarLinhas("Cancelada: ", "SELECT CD_STATUS, CD_STATUS_NFE_RETORNO, DS_STATUS_NFE_RETORNO, LENGTH(NR_PROTOCOLO_NFE_CANCELAMENTO), DS_MOTIVO_CANCELAMENTO FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo)
                                             Programa.Anotar("Evento: " & Pedidos.Any(Function(p) p.Contains("<envEvento") AndAlso p.Contains("<tpEvento>110111</tpEvento>") AndAlso p.Contains("Id=""ID110111" & Chave & "01""") AndAlso p.Contains("<Signature")))
                                             Programa.Anotar("Tela: " & Campo(Nota, "ed_Status_NFE").Text)
                                             Dim Outra = NotaComDoisItens(Nota)
                                             Programa.Sim.Add("Confirma Exclusão do Lançamento de Venda Número : " & Outra & "?")
                                             ClientesTests.Tecla(Nota, "Cd_Editar")
                                             ClientesTests.Tecla(Nota, "Cd_Excluir")
                                             VendaTests.AnotarLinhas("Excluída: ", "SELECT COUNT(*) FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Outra)
                                             Programa.Anotar("Aguarde: " & Application.OpenForms.Cast(Of Form).Any(Function(f) f.Name = "frm_Aguarde_Processamento" AndAlso f.Visible))
                                             Fechar(Nota)
                                         End Sub)
        Try
            AbrirNotas()
        Finally
            VendaTests.Banco().Execute("UPDATE DBO.TBL_IMPOSTOS SET X_REGRA_PIS_COFINS_CSLL_CUMULATIVA = NULL WHERE CD_EMPRESA = 1")
            Duplicado.SetValue(Nothing, False)
            Relogio.Dispose()
            Programa.Sim.Clear()
            Desfazer_Sefaz()
        End Try
    End Sub

    <Fact>
    Public Sub Nota_Nfe_CanceladaNaSefaz()
        Dim Textos = Programa.Executar(AddressOf Cancelar)
        Assert.Contains("Evento: True", Textos)
        ' Both products' stock is back where it stood before the note, and its rows' hashes match them after the invoice and the cancel.
        Assert.Equal({"Alterados: ", "Alterados: "}, Textos.Where(Function(t) t.StartsWith("Alterados: ")))
        Dim Estoque = Textos.Where(Function(t) t.StartsWith("Estoque: ")).ToList()
        Assert.Equal(4, Estoque.Count)
        Assert.Equal(Estoque.Take(2), Estoque.Skip(2))
        Assert.Contains("Cancelada: CD_STATUS 4,00, CD_STATUS_NFE_RETORNO 101,00, DS_STATUS_NFE_RETORNO Cancelamento de NF-e homologado, LENGTH 15,00, DS_MOTIVO_CANCELAMENTO Cancelamento do documento fiscal a pedido do emitente", Textos)
        Assert.StartsWith("Tela: 101 : Cancelamento de NF-e homologado", Textos.Single(Function(t) t.StartsWith("Tela: ")))
        Assert.Equal({"Anexo: <chave>-ped-can.xml procCancNFe envEvento Signature retCancNFe"}, Textos.Where(Function(t) t.StartsWith("Anexo: ")))
        Assert.Contains(Textos, Function(t) t.StartsWith("Mensagem: Segue em Anexo Arquivo XML de Cancelamento da NF-e / Nota Fiscal nr. <nota>" & vbCrLf & " Emitido por EMPRESA PADRAO LTDA."))
        Assert.Contains("Excluída: COUNT 0,00", Textos)
        ' The deletion's wait window is closed once the note is gone.
        Assert.Contains("Aguarde: False", Textos)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: "))
    End Sub

    ' A correction letter typed for the authorised note in frm_Notas_Faturamento_Carta_Correcao,
    ' saved and transmitted: its signed event carries the typed text, and SEFAZ's answer is kept.
    ' Its e-mail then rebuilds SEFAZ's answer around the signed XML from what the letter's row keeps
    ' (the XML as sent, environment, version, time, the branch's state, the customer's document) and
    ' attaches it.
    Private Const Correcao As String = "ENDERECO DE ENTREGA: RUA DAS FLORES, 100 - FUNDOS"

    ' The letter's window (a note's or an other note's) steps: new letter typed, saved, transmitted
    ' and e-mailed; the signed event and the e-mail's file (CCe\Assinadas) are read back.
    Private Shared Sub Carta_Transmitida(Carta As Form, Chave As String)
        ClientesTests.Tecla(Carta, "Cd_Novo")
        Campo(Carta, "txt_DtEmissao").Text = Today.ToString("dd/MM/yyyy")
        Campo(Carta, "txt_Motivo_VlUnitario").Text = Correcao
        ClientesTests.Tecla(Carta, "Cd_Salvar")
        AnotarErros(Carta)
        Programa.Sim.Add("Deseja Transmitir a Carta de Correção Eletrônica CC-e?")
        Programa.Sim.Add("Enviar Informações Carta Correção para o Destinatário/Cliente?")
        Quando("frm_Email", Sub(Email)
                                Programa.Anotar("Anexos: " & String.Join(" ", CType(Campo(Email, "lst_Anexos"), ListBox).Items.Cast(Of Object).Select(Function(a) a.ToString().Replace(Chave, "chave").Substring(a.ToString().IndexOf("CCe")))) & "; " & Campo(Email, "txt_Assunto").Text)
                                Fechar(Email)
                            End Sub)
        Botao(Carta, "btn_Transmitir").PerformClick()
        Dim Xml As New Xml.XmlDocument With {.PreserveWhitespace = True}
        Xml.Load(IO.Path.Combine(Pasta, "CCe", "Assinadas", "ID110110" & Chave & "01.xml"))
        Dim Verificacao As New SignedXml(Xml)
        Verificacao.LoadXml(CType(Xml.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)(0), Xml.XmlElement))
        Programa.Anotar("Assinada: " & Verificacao.SignedInfo.References(0).Uri & " " & Verificacao.CheckSignature())
        For Each Tag In {"chNFe", "tpEvento", "nSeqEvento", "xCorrecao"}
            Programa.Anotar("Xml: " & Tag & " " & Xml.GetElementsByTagName(Tag)(0).InnerText.Replace(Chave, "chave"))
        Next
        Programa.Anotar("Enviada: " & Pedidos.Any(Function(p) p.Contains("<xCorrecao>" & Correcao & "</xCorrecao>") AndAlso p.Contains("<Signature")))
        ' The e-mail's file: the stored event with SEFAZ's answer rebuilt from the letter's row.
        Programa.Anotar("E-mail: " & Xml.DocumentElement.Name & String.Concat({"tpAmb", "verAplic", "cOrgao", "cStat", "CNPJDest", "dhRegEvento", "nProt"}.Select(Function(Tag) " " & Xml.GetElementsByTagName(Tag).Cast(Of Xml.XmlNode).LastOrDefault()?.InnerText)))
        Programa.Anotar("Tela: " & Campo(Carta, "ed_Status_CCE").Text & " / " & Campo(Carta, "ed_NrProtocoloCCE").Text)
        Fechar(Carta)
    End Sub

    Private Shared Sub Corrigir(Logon As Form)
        Preparar_Sefaz()
        Quando("frm_Notas_Faturamento", Sub(Nota)
                                             Dim Codigo = Faturar(Nota)
                                             Dim Chave = Campo(Nota, "ed_NFE").Text
                                             Quando("frm_Notas_Faturamento_Carta_Correcao", Sub(Carta) Carta_Transmitida(Carta, Chave))
                                             Botao(Nota, "btn_Carta_Correcao_Eletronica").PerformClick()
                                             VendaTests.AnotarLinhas("Carta: ", "SELECT C.CD_ITEM, C.DS_CORRECAO, C.CD_STATUS_RETORNO_CCE, C.DS_STATUS_RETORNO_CCE, LENGTH(C.NR_PROTOCOLO_CCE), N.CD_STATUS_NFE_RETORNO, N.NR_PROTOCOLO_CCE = C.NR_PROTOCOLO_CCE AS X_PROTOCOLO_NA_NOTA FROM DBO.TBL_NOTAS_FATURAMENTO_CARTA_CORRECAO C JOIN DBO.TBL_NOTAS_FATURAMENTO N ON N.CD_LANCAMENTO = C.CD_LANCAMENTO WHERE C.CD_LANCAMENTO = " & Codigo)
                                             Fechar(Nota)
                                         End Sub)
        ' Behind the licence check: its NF-e part granted, as frm_Logon's licence would leave it.
        Dim Licenca = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Nfe_Licenca")
        Try
            Licenca.SetValue(Nothing, "True")
            AbrirNotas()
        Finally
            Licenca.SetValue(Nothing, "")
            Relogio.Dispose()
            Programa.Sim.Clear()
            Desfazer_Sefaz()
        End Try
    End Sub

    <Fact>
    Public Sub Nota_Nfe_CartaDeCorrecaoEnviada()
        Dim Textos = Programa.Executar(AddressOf Corrigir)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: "))
        Assert.Matches("^Assinada: #ID110110[0-9]{44}01 True$", Textos.Single(Function(t) t.StartsWith("Assinada: ")))
        Assert.Equal({"Xml: chNFe chave", "Xml: tpEvento 110110", "Xml: nSeqEvento 1", "Xml: xCorrecao " & Correcao}, Textos.Where(Function(t) t.StartsWith("Xml: ")))
        Assert.Contains("Enviada: True", Textos)
        Assert.Contains("Carta: CD_ITEM 1,00, DS_CORRECAO " & Correcao & ", CD_STATUS_RETORNO_CCE 135,00, DS_STATUS_RETORNO_CCE Evento registrado e vinculado a NF-e, LENGTH 15,00, CD_STATUS_NFE_RETORNO 100,00, X_PROTOCOLO_NA_NOTA True", Textos)
        Assert.Matches("^Tela: 135 : Evento registrado e vinculado a NF-e / 1[0-9]{14}$", Textos.Single(Function(t) t.StartsWith("Tela: ")))
        Assert.Contains("Anexos: CCe\Assinadas\ID110110chave01.xml; Arquivo XML da Carta de Correção NF-e / Nota Fiscal Nr.: " & Textos.Single(Function(t) t.StartsWith("Número: ")).Substring(8), Textos)
        Assert.Matches("^E-mail: procEventoNFe 2 SP_EVENTOS_1 35 135 12345678909 [0-9-]{10}T[0-9:]{8}-03:00 1[0-9]{14}$", Textos.Single(Function(t) t.StartsWith("E-mail: ")))
    End Sub

    ' frm_Outras_Notas (Cadastros, NF-e Outras Notas) saves a note's header: document type 1, the
    ' customer, wallet, cash, NF-e type and purpose 1, no freight, series 1; it comes back by its code.
    Private Shared Function OutraNotaSalva(Nota As Form) As String
        ClientesTests.Tecla(Nota, "Cd_Novo")
        Digitar(Nota, "txt_TipoDoc", "1")
        Digitar(Nota, "txt_Entidade", "20")
        Digitar(Nota, "txt_Carteira", "1")
        Digitar(Nota, "txt_FrPagto", "1")
        Digitar(Nota, "txt_Tipo_NFe", "1")
        Digitar(Nota, "txt_Finalidade_NFe", "1")
        Digitar(Nota, "txt_Frete", "9")
        Digitar(Nota, "txt_SerieNF", "1")
        ClientesTests.Tecla(Nota, "Cd_Salvar")
        AnotarErros(Nota)
        Return Campo(Nota, "lbl_Cod").Text
    End Function

    ' The note typed into the window's code and left, as the user reopens it.
    Private Shared Sub Reabrir(Nota As Form, Codigo As String)
        Digitar(Nota, "txt_Codigo", Codigo)
        Campo(Nota, "txt_Entidade").Focus()
        Application.DoEvents()
    End Sub

    Friend Shared Sub AbrirOutrasNotas()
        Programa.Principal().Show()
        Seguir()
        CType(GetType(prj_PDV.frm_Principal).GetProperty("mnu_Cadastros_NFe_Outras", Todos).GetValue(Programa.Principal()), ToolStripItem).PerformClick()
    End Sub

    Private Shared Sub Outra_Nota(Logon As Form)
        Dim Codigo As String = ""
        Quando("frm_Outras_Notas", Sub(Nota)
                                        Codigo = OutraNotaSalva(Nota)
                                        VendaTests.AnotarLinhas("Nota: ", "SELECT CD_TIPODOCUMENTO, CD_ENTIDADE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_STATUS, CD_FILIAL FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Codigo))
                                        Fechar(Nota)
                                    End Sub)
        AbrirOutrasNotas()
        Quando("frm_Outras_Notas", Sub(Nota)
                                        Reabrir(Nota, Codigo)
                                        Programa.Anotar("Reaberta: " & (Campo(Nota, "lbl_Cod").Text = Codigo) & ", entidade " & Campo(Nota, "txt_Entidade").Text & ", tipo " & Campo(Nota, "txt_TipoDoc").Text)
                                        Fechar(Nota)
                                    End Sub)
        AbrirOutrasNotas()
        Relogio.Dispose()
    End Sub

    <Fact>
    Public Sub OutraNota_SalvaEReabre()
        Dim Textos = Programa.Executar(AddressOf Outra_Nota)
        Assert.Contains("Nota: CD_TIPODOCUMENTO 1,00, CD_ENTIDADE 20,00, CD_CARTEIRA 1,00, CD_FORMA_PAGAMENTO 1,00, CD_STATUS 1,00, CD_FILIAL 1,00", Textos)
        Assert.Contains("Reaberta: True, entidade 20, tipo 1", Textos)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: "))
    End Sub

    ' An other note's letter, as the note's: the saved note authorised (its number, key and SEFAZ's
    ' answer, its XML stored by the key, as its sending leaves them) and reopened, its letter
    ' transmitted from frm_Outras_Notas_Carta_Correcao; the signed letter is kept on the letter's row
    ' and the note's own XML stays.
    Private Const Chave_Outra As String = "35261200000000000191550010000000071000000072"

    Private Shared Sub Corrigir_Outra(Logon As Form)
        Preparar_Sefaz()
        Dim Codigo As String = ""
        Quando("frm_Outras_Notas", Sub(Nota)
                                        Codigo = OutraNotaSalva(Nota)
                                        ' The key is this note's alone: an earlier run's note gives it up.
                                        VendaTests.Banco().Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET NR_CHAVE_NFE = NULL WHERE NR_CHAVE_NFE = '" & Chave_Outra & "'")
                                        VendaTests.Banco().Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET NR_DOCUMENTO = 7, NR_CHAVE_NFE = '" & Chave_Outra & "', CD_STATUS_NFE_RETORNO = 100, DS_STATUS_NFE_RETORNO = 'Autorizado o uso da NF-e' WHERE CD_NOTA = " & Val(Codigo))
                                        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ARMAZENAMENTO_ARQUIVOS WHERE NR_CHAVE_ACESSO = '" & Chave_Outra & "'")
                                        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ARMAZENAMENTO_ARQUIVOS (NR_CHAVE_ACESSO, IM_XML) VALUES ('" & Chave_Outra & "', convert_to('<NFe/>', 'UTF8'))")
                                        Fechar(Nota)
                                    End Sub)
        ' Behind the licence check: its NF-e part granted, as frm_Logon's licence would leave it.
        Dim Licenca = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Nfe_Licenca")
        Try
            AbrirOutrasNotas()
            Licenca.SetValue(Nothing, "True")
            Quando("frm_Outras_Notas", Sub(Nota)
                                            Reabrir(Nota, Codigo)
                                            Quando("frm_Outras_Notas_Carta_Correcao", Sub(Carta) Carta_Transmitida(Carta, Chave_Outra))
                                            Botao(Nota, "btn_Carta_Correcao_Eletronica").PerformClick()
                                            VendaTests.AnotarLinhas("Carta: ", "SELECT C.CD_STATUS_RETORNO_CCE, POSITION(C.DS_CORRECAO IN convert_from(C.IM_XML, 'UTF8')) > 0 AS X_XML, N.NR_PROTOCOLO_CCE = C.NR_PROTOCOLO_CCE AS X_PROTOCOLO_NA_NOTA, convert_from(A.IM_XML, 'UTF8') AS DS_XML_NOTA FROM DBO.TBL_NOTAS_EMITIDAS_CARTA_CORRECAO C JOIN DBO.TBL_NOTAS_EMITIDAS N ON N.CD_NOTA = C.CD_NOTA JOIN DBO.TBL_ARMAZENAMENTO_ARQUIVOS A ON A.NR_CHAVE_ACESSO = N.NR_CHAVE_NFE WHERE C.CD_NOTA = " & Val(Codigo))
                                            Fechar(Nota)
                                        End Sub)
            AbrirOutrasNotas()
        Finally
            Licenca.SetValue(Nothing, "")
            Relogio.Dispose()
            Programa.Sim.Clear()
            Desfazer_Sefaz()
        End Try
    End Sub

    <Fact>
    Public Sub OutraNota_CartaDeCorrecaoGuardadaNaCarta()
        Dim Textos = Programa.Executar(AddressOf Corrigir_Outra)
        Assert.Contains("Enviada: True", Textos)
        Assert.Contains("Carta: CD_STATUS_RETORNO_CCE 135,00, X_XML True, X_PROTOCOLO_NA_NOTA True, DS_XML_NOTA <NFe/>", Textos)
        Assert.Contains("Anexos: CCe\Assinadas\ID110110chave01.xml; Arquivo XML da Carta de Correção NF-e / Nota Fiscal Nr.: 7", Textos)
        Assert.Matches("^E-mail: procEventoNFe 2 SP_EVENTOS_1 35 135 12345678909 [0-9-]{10}T[0-9:]{8}-03:00 1[0-9]{14}$", Textos.Single(Function(t) t.StartsWith("E-mail: ")))
    End Sub

End Class

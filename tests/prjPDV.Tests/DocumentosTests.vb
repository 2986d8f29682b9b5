Imports Xunit

''' <summary>
''' Documents brought into a sale on the NFC-e till, begun behind the licence check as VendaTests
''' begins: a pre-sale, a DAV (quote) and a DAV-OS (service order) of two items of the seed's
''' product are written to the database, then imported through frm_Principal's keys and menu,
''' with the code typed into the import window the program opens; the receipt's items are read
''' back and everything written is deleted.
''' </summary>
Public Class DocumentosTests
    Implements IClassFixture(Of ImpressoraNoStandIn), IClassFixture(Of CertificadoNoUsuario)

    Private Shared Function Valor(Sql As String) As Object
        Dim Rs As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
        Rs.Open(Sql, VendaTests.Banco())
        Valor = If(Rs.EOF, Nothing, Rs.Fields(0).Value)
        Rs.Close()
    End Function

    ' A key pressed on frm_Principal, raised through its own KeyDown.
    Private Shared Sub Tecla(Controle As Control, Tecla As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Controle, {New KeyEventArgs(Tecla)})
    End Sub

    ' When the window Nome shows, the code is typed into it and confirmed, as the operator does;
    ' any other window the program opens over frm_Principal is noted and closed,
    ' and so is Nome if it is still open a few seconds after.
    Private Shared Relogio As Timer
    Private Shared ReadOnly Vistas As New List(Of Form)

    Private Shared Sub Responder(Nome As String, Codigo As Long)
        Relogio = New Timer With {.Interval = 100}
        AddHandler Relogio.Tick, Sub()
                                     For Each Janela In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal).ToArray()
                                         If {"MessageBoxForm", "LoginView"}.Contains(Janela.GetType().Name) OrElse {"frm_Erros", "frm_Empresa_Selecao"}.Contains(Janela.Name) Then Continue For
                                         ' A window still open a few seconds after its answer is closed.
                                         If Vistas.Contains(Janela) Then
                                             If Vistas.Where(Function(v) v Is Janela).Count() > 30 Then Janela.Close() Else Vistas.Add(Janela)
                                             Continue For
                                         End If
                                         Vistas.Add(Janela)
                                         Programa.Anotar("Janela: " & Janela.Name)
                                         If Janela.Name = Nome Then
                                             Janela.Controls.Find("txt_Codigo", True).Single().Text = CStr(Codigo)
                                             CType(Janela.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                                         Else
                                             Janela.Close()
                                         End If
                                     Next
                                 End Sub
        Relogio.Start()
    End Sub

    ' The sale's receipt and items, read back; the receipt is then paid in cash with F5 and Enter
    ' on the amount, as the operator closes it, and deleted with what the document left.
    Private Shared Sub AnotarCupom(Principal As Form, Filtro As String)
        Application.DoEvents()
        Dim Cupom = Valor("SELECT MAX(CD_PDV) FROM DBO.TBL_PDV WHERE " & Filtro)
        Programa.Anotar("Cupom: " & If(Cupom, "nenhum").ToString())
        If Cupom Is Nothing OrElse IsDBNull(Cupom) Then Relogio.Dispose() : Return
        VendaTests.AnotarLinhas("Item: ", "SELECT CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & Cupom & " ORDER BY CD_ITEM")
        Tecla(Principal, Keys.F5)
        Dim Pagar = CType(GetType(prj_PDV.frm_Principal).GetProperty("txt_VlPagar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(Principal), TextBox)
        Pagar.Text = "100,00"
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Pagar, {New KeyPressEventArgs(ChrW(Keys.Enter))})
        Relogio.Dispose()
        ' With the document's discount, the items' shares of it, and its NFC-e's and DANFE's totals.
        VendaTests.AnotarLinhas("Fechado: ", "SELECT CD_STATUS, VL_TOTAL_CUPOM, VL_DESCONTO, (SELECT SUM(VL_DESCONTO_RATEADO) FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & Cupom & ") AS RATEADO FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
        VendaTests.AnotarLinhas("NFC-e: ", "SELECT substring(IM_XML from '<vDesc>([^<]*)</vDesc><vII>') AS VL_DESC, substring(IM_XML from '<vNF>([^<]*)<') AS VL_NF, substring(IM_XML from '<vPag>([^<]*)<') AS VL_PAG, " &
                                "substring(IM_XML from '<vTroco>([^<]*)<') AS VL_TROCO, (SELECT VL_TOTAL FROM DBO.TMP_NFE_DANFE WHERE CD_LANCAMENTO = " & Cupom & ") AS DANFE FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS WHERE CD_PDV = " & Cupom)
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & Cupom)
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
    End Sub

    ' A customer of the test's own, with the CPF and address a document's customer carries.
    Friend Shared Sub Cliente()
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = 90")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, DS_FANTASIA, NR_CPFCNPJ, NR_IE, DS_ENDERECO, NR_NUMERO, DS_BAIRRO, NR_CEP, CD_CIDADE, X_ATIVO, X_CLIENTE, X_FORNECEDOR, X_VENDEDOR, X_FUNCIONARIO, X_TRANSPORTADOR) " &
                        "VALUES (90, 'CLIENTE DOCUMENTOS', 'CLIENTE', '123.456.789-09', 'ISENTO', 'RUA UM', 5, 'CENTRO', '01001000', 3550308, 1, 1, 0, 0, 0, 0)")
    End Sub

    Private Shared Function PreVenda() As Long
        Cliente()
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV_PRE_VENDA (CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_VENDEDOR, CD_FORMA_PAGAMENTO, CD_STATUS, CD_USUARIO, DT_CADASTRO, VL_TOTAL, VL_DESCONTO, VL_ACRESCIMO) VALUES (1, 1, 90, 3, 1, 1, 1, GETDATE(), 35.5, 0, 0)")
        Dim Codigo = CLng(Valor("SELECT MAX(CD_PRE_VENDA) FROM DBO.TBL_PDV_PRE_VENDA"))
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV_PRE_VENDA_ITENS (CD_PRE_VENDA, CD_ITEM, CD_PRODUTO, NR_QUANTIDADE, VL_UNITARIO, VL_PRODUTOS, VL_TOTAL, VL_DESCONTO, VL_ACRESCIMO, X_PROMOCAO, X_CANCELADO, CD_USUARIO, DT_CADASTRO) VALUES " &
                        "(" & Codigo & ", 1, 1, 1, 10, 10, 10, 0, 0, 0, 0, 1, GETDATE()), (" & Codigo & ", 2, 1, 2.5, 10.2, 25.5, 25.5, 0, 0, 0, 0, 1, GETDATE())")
        Return Codigo
    End Function

    ' A menu item of the main window clicked.
    Private Shared Sub Menu(Principal As Form, Nome As String)
        CType(GetType(prj_PDV.frm_Principal).GetProperty(Nome, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(Principal), ToolStripItem).PerformClick()
    End Sub

    ' The pre-sale is imported through frm_Importar_Pre_Venda, opened by Ctrl+F3 or the Fiscal menu's item.
    Private Shared Sub ImportarPreVendaPeloMenu(Logon As Form)
        ImportarPreVenda(Logon, True)
    End Sub

    Private Shared Sub ImportarPreVenda(Logon As Form)
        ImportarPreVenda(Logon, False)
    End Sub

    Private Shared Sub ImportarPreVenda(Logon As Form, Pelo_Menu As Boolean)
        Dim Codigo = PreVenda()
        Try
            Dim Principal = Programa.Principal()
            Principal.Show()
            Responder("frm_Importar_Pre_Venda", Codigo)
            If Pelo_Menu Then Menu(Principal, "mnu_Fiscal_PreVenda") Else Tecla(Principal, Keys.Control Or Keys.F3)
            AnotarCupom(Principal, "CD_PRE_VENDA = " & Codigo)
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_PRE_VENDA_ITENS WHERE CD_PRE_VENDA = " & Codigo)
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_PRE_VENDA WHERE CD_PRE_VENDA = " & Codigo)
        End Try
    End Sub

    ' Ctrl+F3 and the menu item open frm_Importar_Pre_Venda; the pre-sale's code is typed and its two
    ' items are sold on a new receipt that keeps the pre-sale's code.
    <Fact>
    Public Sub PreVenda_CtrlF3EMenu_ImportamOsDoisItens()
        For Each Acao As Programa.AcaoLogon In New Programa.AcaoLogon() {AddressOf ImportarPreVenda, AddressOf ImportarPreVendaPeloMenu}
            Dim Textos = Programa.Executar(Acao)
            Assert.Contains("Janela: frm_Importar_Pre_Venda", Textos)
            Assert.Equal({"Item: CD_MATERIAL 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00", "Item: CD_MATERIAL 1,00, NR_QUANTIDADE 2,50, VL_TOTAL 25,50"},
                         Textos.Where(Function(t) t.StartsWith("Item: ")))
        Next
    End Sub

    ' A quote (DAV) of the same two items.
    Private Shared Function Orcamento() As Long
        Cliente()
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ORCAMENTOS (CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VENDEDOR, CD_FORMA_PAGAMENTO, CD_STATUS, CD_USUARIO, DT_CADASTRO, DT_EMISSAO, VL_MATERIAIS, VL_TOTAL, VL_DESCONTO, VL_FRETE, DS_OBS) " &
                        "VALUES (1, 1, 90, 3, 1, 1, 1, GETDATE(), GETDATE(), 35.5, 35.5, 0, 0, '')")
        Dim Codigo = CLng(Valor("SELECT MAX(CD_ORCAMENTO) FROM DBO.TBL_ORCAMENTOS"))
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ORCAMENTOS_ITENS (CD_ORCAMENTO, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_PRODUTOS, VL_TOTAL, VL_DESCONTO, VL_DESCONTO_RATEADO, VL_ACRESCIMO, X_PROMOCAO, X_CANCELADO, CD_USUARIO, DT_CADASTRO) VALUES " &
                        "(" & Codigo & ", 1, 1, 'PRODUTO PADRAO', 'UN', 1, 10, 10, 10, 0, 0, 0, 0, 0, 1, GETDATE()), (" & Codigo & ", 2, 1, 'PRODUTO PADRAO', 'UN', 2.5, 10.2, 25.5, 25.5, 0, 0, 0, 0, 0, 1, GETDATE())")
        Return Codigo
    End Function

    ' The DAV is imported through frm_Importar_DAV, opened by Ctrl+F8 or by the Fiscal menu's item.
    Private Shared Sub ImportarDav(Pelo_Menu As Boolean)
        Dim Codigo = Orcamento()
        Try
            Dim Principal = Programa.Principal()
            Principal.Show()
            Responder("frm_Importar_DAV", Codigo)
            If Pelo_Menu Then
                CType(GetType(prj_PDV.frm_Principal).GetProperty("mnu_Fiscal_AbrirDAV", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(Principal), ToolStripItem).PerformClick()
            Else
                Tecla(Principal, Keys.Control Or Keys.F8)
            End If
            AnotarCupom(Principal, "CD_DAV = " & Codigo)
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Codigo)
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Codigo)
        End Try
    End Sub

    Private Shared Sub ImportarDavPelaTecla(Logon As Form)
        ImportarDav(False)
    End Sub

    Private Shared Sub ImportarDavPeloMenu(Logon As Form)
        ImportarDav(True)
    End Sub

    ' Ctrl+F8 and the menu item both sell the DAV's two items on a receipt that keeps its code.
    <Fact>
    Public Sub Dav_CtrlF8EMenu_ImportamOsDoisItens()
        For Each Acao As Programa.AcaoLogon In New Programa.AcaoLogon() {AddressOf ImportarDavPelaTecla, AddressOf ImportarDavPeloMenu}
            Dim Textos = Programa.Executar(Acao)
            Assert.Contains("Janela: frm_Importar_DAV", Textos)
            Assert.Equal({"Item: CD_MATERIAL 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00", "Item: CD_MATERIAL 1,00, NR_QUANTIDADE 2,50, VL_TOTAL 25,50"},
                         Textos.Where(Function(t) t.StartsWith("Item: ")))
        Next
    End Sub

    ' A service order (DAV-OS) of the same two items.
    Private Shared Function OrdemServico() As Long
        Cliente()
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO (CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_VENDEDOR, CD_FORMA_PAGAMENTO, CD_STATUS, CD_USUARIO, DT_CADASTRO, DT_EMISSAO, VL_PRODUTOS, VL_SERVICOS, VL_TOTAL, VL_DESCONTO, VL_FRETE, DS_OBS) " &
                        "VALUES (1, 1, 90, 3, 1, 1, 1, GETDATE(), GETDATE(), 35.5, 0, 35.5, 0, 0, '')")
        Dim Codigo = CLng(Valor("SELECT MAX(CD_ORDEM) FROM DBO.TBL_ORDEM_SERVICO"))
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO_ITENS (CD_ORDEM, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_PRODUTOS, VL_TOTAL, VL_LIQUIDO, VL_DESCONTO, VL_DESCONTO_RATEADO, VL_ACRESCIMO, X_PROMOCAO, X_CANCELADO, CD_USUARIO, DT_CADASTRO) VALUES " &
                        "(" & Codigo & ", 1, 1, 'PRODUTO PADRAO', 'UN', 1, 10, 10, 10, 10, 0, 0, 0, 0, 0, 1, GETDATE()), (" & Codigo & ", 2, 1, 'PRODUTO PADRAO', 'UN', 2.5, 10.2, 25.5, 25.5, 25.5, 0, 0, 0, 0, 0, 1, GETDATE())")
        Return Codigo
    End Function

    Private Shared Sub ImportarDavOsPeloMenu(Logon As Form)
        ImportarDavOs(Logon, True)
    End Sub

    Private Shared Sub ImportarDavOs(Logon As Form)
        ImportarDavOs(Logon, False)
    End Sub

    Private Shared Sub ImportarDavOs(Logon As Form, Pelo_Menu As Boolean)
        Dim Codigo = OrdemServico()
        Try
            Dim Principal = Programa.Principal()
            Principal.Show()
            ' DAV-OS are imported on a till that searches products by their code.
            Dim Tipo = GetType(prj_PDV.frm_Principal)
            Tipo.Assembly.GetType("prj_PDV.Variaveis").GetField("Ds_Pesquisa_Produto").SetValue(Nothing, "2")
            Tipo.GetMethod("DefinirLabelPesquisa", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Principal, Nothing)
            Responder("frm_Importar_DAV_OS", Codigo)
            If Pelo_Menu Then Menu(Principal, "mnu_Fiscal_AbrirDAVOS") Else Tecla(Principal, Keys.Control Or Keys.F9)
            AnotarCupom(Principal, "CD_DAV_OS = " & Codigo)
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = " & Codigo)
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORDEM_SERVICO WHERE CD_ORDEM = " & Codigo)
        End Try
    End Sub

    ' Ctrl+F9 and the menu item open frm_Importar_DAV_OS; the order's two items are sold on a receipt
    ' that keeps its code.
    <Fact>
    Public Sub DavOs_CtrlF9EMenu_ImportamOsDoisItens()
        For Each Acao As Programa.AcaoLogon In New Programa.AcaoLogon() {AddressOf ImportarDavOs, AddressOf ImportarDavOsPeloMenu}
            Dim Textos = Programa.Executar(Acao)
            Assert.Contains("Janela: frm_Importar_DAV_OS", Textos)
            Assert.Equal({"Item: CD_MATERIAL 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00", "Item: CD_MATERIAL 1,00, NR_QUANTIDADE 2,50, VL_TOTAL 25,50"},
                         Textos.Where(Function(t) t.StartsWith("Item: ")))
        Next
    End Sub

    ' A DAV-OS already sold on a receipt, its 13-digit bar code typed in the import window instead
    ' of its code: the window refuses it, and no second receipt takes it.
    Private Shared Sub ImportarDavOsVendidoPeloCodigoDeBarras(Logon As Form)
        Dim Codigo = OrdemServico()
        Dim Barras = CStr(2000000000000 + Codigo)
        Dim Tipo = GetType(prj_PDV.frm_Principal)
        Try
            VendaTests.Banco().Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_ORDEM_CODBARRA = '" & CStr(Tipo.Assembly.GetType("prj_PDV.Funcoes").GetMethod("EAN13").Invoke(Nothing, {Barras})) & "' WHERE CD_ORDEM = " & Codigo)
            VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV (CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, NR_CUPOM_FISCAL, DT_LANCAMENTO, CD_CLIENTE, CD_STATUS, CD_DAV_OS) VALUES (1, 1, 1, 79, GETDATE(), 90, 2, " & Codigo & ")")
            Dim Principal = Programa.Principal()
            Principal.Show()
            Tipo.Assembly.GetType("prj_PDV.Variaveis").GetField("Ds_Pesquisa_Produto").SetValue(Nothing, "2")
            Tipo.GetMethod("DefinirLabelPesquisa", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Principal, Nothing)
            Responder("frm_Importar_DAV_OS", CLng(Barras))
            Tecla(Principal, Keys.Control Or Keys.F9)
            Application.DoEvents()
            VendaTests.AnotarLinhas("Recibos: ", "SELECT COUNT(*) AS N FROM DBO.TBL_PDV WHERE CD_DAV_OS = " & Codigo)
        Finally
            Relogio?.Dispose()
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN (SELECT CD_PDV FROM DBO.TBL_PDV WHERE CD_DAV_OS = " & Codigo & ")")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV WHERE CD_DAV_OS = " & Codigo)
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = " & Codigo)
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORDEM_SERVICO WHERE CD_ORDEM = " & Codigo)
        End Try
    End Sub

    <Fact>
    Public Sub DavOs_JaVendido_PeloCodigoDeBarras_Recusado()
        Dim Textos = Programa.Executar(AddressOf ImportarDavOsVendidoPeloCodigoDeBarras)
        Assert.Contains("DAV-OS já Importado Anteriormente!", Textos)
        Assert.Contains("Recibos: N 1,00", Textos)
    End Sub

    ' A box entered, as the user enters it (its GotFocus keeps the text it had, which its Validating
    ' compares), typed into and left.
    Friend Shared Sub Digitar(Janela As Form, Nome As String, Texto As String)
        GetType(Control).GetMethod("OnGotFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Janela.Controls.Find(Nome, True).Single(), {EventArgs.Empty})
        ClientesTests.Digitar(Janela, Nome, Texto)
    End Sub

    ' Items typed in a document's items window, each with the user's keys New and Save: product,
    ' quantity and unit price, and the boxes Outros (name, text) the window asks of each item.
    Private Shared Sub Itens(Nome As String, Outros As String()(), ParamArray Linhas As String()())
        ClientesTests.NaJanela(Nome, Sub(Janela)
                                         For Each Linha In Linhas
                                             ClientesTests.Tecla(Janela, "Cd_Novo")
                                             Digitar(Janela, "txt_Produto", Linha(0))
                                             Digitar(Janela, "txt_NrQuantidade", Linha(1))
                                             Digitar(Janela, "txt_VlUnitario", Linha(2))
                                             For Each Campo In Outros
                                                 Digitar(Janela, Campo(0), Campo(1))
                                             Next
                                             ClientesTests.Tecla(Janela, "Cd_Salvar")
                                         Next
                                         ClientesTests.Fechar(Janela)
                                     End Sub)
    End Sub

    ' Items typed in the document's own window (product, quantity, unit price), each saved by Enter
    ' on its last box, the discount percentage, and Yes to the window's question.
    Friend Shared Sub ItensNaJanela(Janela As Form, ParamArray Linhas As String()())
        Programa.Sim.Add("Confirma Gravar o Item?")
        For Each Linha In Linhas
            Digitar(Janela, "txt_Produto", Linha(0))
            Digitar(Janela, "txt_NrQuantidade", Linha(1))
            Digitar(Janela, "txt_VlUnitario", Linha(2))
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Janela.Controls.Find("txt_PrDesconto_Item", True).Single(), {New KeyEventArgs(Keys.Enter)})
        Next
        Programa.Sim.Clear()
    End Sub

    ' A document's window, opened by the main window's menu item Menu: a new document for the test's
    ' customer typed in its boxes Campos (name, text) and saved, two items typed in its items window
    ' (Nome & Nome_Itens, opened by the window's menu item Menu_Itens, each item with the boxes
    ' Outros; with no Menu_Itens, in the window itself), and the document found again by its code;
    ' the boxes Lidos of the document found are noted (with Cancelar, after the window's Cancelar,
    ' which cancels a saved pre-sale) and Reaberto run on it, the window closed as its user closes it,
    ' then its items (Itens) and its row (Documento) are read from the tables Tabela and Tabela_Itens by
    ' their key Chave and deleted.
    Friend Shared Sub Documento(Menu As String, Nome As String, Campos As String()(), Lidos As String(), Tabela As String, Chave As String, Colunas As String,
                                 Optional Nome_Itens As String = "_Itens", Optional Menu_Itens As String = "btn_Detalhamento_Itens", Optional Outros As String()() = Nothing,
                                 Optional Depois As Action(Of Long) = Nothing, Optional Cancelar As Boolean = True, Optional Reaberto As Action(Of Form) = Nothing)
        Cliente()
        Dim Principal = Programa.Principal()
        Principal.Show()
        Dim Codigo = ""
        ClientesTests.NaJanela(Nome, Sub(Janela)
                                         ClientesTests.Tecla(Janela, "Cd_Novo")
                                         For Each Campo In Campos
                                             Digitar(Janela, Campo(0), Campo(1))
                                         Next
                                         ClientesTests.Tecla(Janela, "Cd_Salvar")
                                         Codigo = ClientesTests.Texto(Janela, "lbl_Cod")
                                         If Menu_Itens = "" Then
                                             ItensNaJanela(Janela, {"1", "1", "10"}, {"2", "2,5", "5"})
                                         Else
                                             Itens(Nome & Nome_Itens, If(Outros, {}), {"1", "1", "10"}, {"2", "2,5", "5"})
                                             ClientesTests.Menu(Janela, Menu_Itens)
                                         End If
                                         If Cancelar Then ClientesTests.Tecla(Janela, "Cd_Cancelar")
                                         Digitar(Janela, "txt_Codigo", Codigo)
                                         Programa.Anotar("Reaberto: " & String.Join(" ", Lidos.Select(Function(c) ClientesTests.Texto(Janela, c))))
                                         If Reaberto IsNot Nothing Then Reaberto(Janela)
                                         ClientesTests.Fechar(Janela)
                                         Programa.Anotar("Fechada: " & Janela.IsDisposed)
                                     End Sub)
        ClientesTests.Menu(Principal, Menu)
        Programa.Anotar("Código: " & Codigo)
        If Depois IsNot Nothing AndAlso IsNumeric(Codigo) Then Depois(CLng(Codigo))
        VendaTests.AnotarLinhas("Item: ", "SELECT " & Colunas & " FROM DBO." & Tabela & "_ITENS WHERE " & Chave & " = " & Val(Codigo) & " ORDER BY CD_ITEM")
        VendaTests.AnotarLinhas("Documento: ", "SELECT VL_TOTAL FROM DBO." & Tabela & " WHERE " & Chave & " = " & Val(Codigo))
        VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & "_ITENS WHERE " & Chave & " = " & Val(Codigo))
        ' Quotes and service orders log their items for PAF-ECF's register D4.
        If Tabela <> "TBL_PDV_PRE_VENDA" Then VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS_ITENS_LOG WHERE CD_ORCAMENTO = " & Val(Codigo))
        VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE " & Chave & " = " & Val(Codigo))
    End Sub

    ' What a document saved with the items 1 x 10,00 and 2,5 x 5,00 shows when reopened and holds.
    Private Shared Sub Conferir(Textos As List(Of String), Reaberto As String, Optional Total As String = "22,50")
        Dim Codigo = Textos.Single(Function(t) t.StartsWith("Código: ")).Substring(8)
        Assert.Contains(String.Format(Reaberto, Codigo), Textos)
        Assert.Contains("Fechada: True", Textos)
        Assert.Equal({"Item: 1,00, 1,00, 10,00", "Item: 2,00, 2,50, 12,50", "Documento: " & Total},
                     Textos.Where(Function(t) t.StartsWith("Item: ") OrElse t.StartsWith("Documento: ")).Select(Function(t) System.Text.RegularExpressions.Regex.Replace(t, "[A-Z_]+ (?=[0-9])", "")))
    End Sub

    Private Shared Sub Orcar(Logon As Form)
        Documento("mnu_Cadastros_Orcamentos", "frm_Orcamentos", {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_PrEntrega", "1"})},
                  {"lbl_Cod", "txt_Cliente", "ed_NrItens", "ed_VlTotal"}, "TBL_ORCAMENTOS", "CD_ORCAMENTO", "CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL",
                  Reaberto:=Sub(Janela)
                                ' The quotes' search (F-key Pesquisar) lists it by its code, with its items.
                                ClientesTests.NaJanela("frm_PesqOrcamentos", Sub(Pesquisa)
                                                                                 Pesquisa.Controls.Find("txt_Texto", True).Single().Text = ClientesTests.Texto(Janela, "lbl_Cod")
                                                                                 CType(Pesquisa.GetType().GetProperty("btn_Pesquisar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(Pesquisa), ToolStripItem).PerformClick()
                                                                                 Dim Itens = CType(Pesquisa.Controls.Find("dgv_Pesquisa_Itens", True).Single(), DataGridView)
                                                                                 Programa.Anotar("Listado: " & String.Join(", ", Itens.Rows.Cast(Of DataGridViewRow).
                                                                                                 Select(Function(l) String.Join(" ", {"CD_MATERIAL", "NR_QUANTIDADE", "VL_TOTAL"}.Select(Function(c) DirectCast(l.DataBoundItem, DataRowView)(c))))))
                                                                                 ' Mono draws no text in a row under 18 pixels, nor in a column left with no width (3 pixels).
                                                                                 Programa.Anotar("Desenhado: " & Itens.Rows(0).Height & " " & Itens.Columns.Cast(Of DataGridViewColumn).Min(Function(c) c.Width))
                                                                                 Programa.Anotar("Líquido: " & CType(Pesquisa.Controls.Find("dgv_Pesquisa", True).Single(), DataGridView).Rows(0).Cells("VL_TOTAL_LIQUIDO").FormattedValue)
                                                                             End Sub)
                                ClientesTests.Tecla(Janela, "Cd_Pesquisar")
                            End Sub)
    End Sub

    ' The quote (Cadastros menu) keeps its customer and its two items, whose sum is its total
    ' (SP_TOTAL_ORCAMENTOS), in the database and in the window when it is found again, where the
    ' quotes' search lists its items with no error, in rows and columns Mono draws text in, and its
    ' net value (its items' totals less their discounts).
    <Fact>
    Public Sub Orcamento_GravadoComDoisItens_Reaberto()
        Dim Textos = Programa.Executar(AddressOf Orcar)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ")) AndAlso Textos.Contains("Listado: 1 1,0000 10,0000, 2 2,5000 12,5000"), String.Join(vbLf, Textos))
        Assert.Contains("Líquido: 22,50", Textos)
        Dim Desenhado = Textos.Single(Function(t) t.StartsWith("Desenhado: ")).Split(" "c)
        Assert.True(CInt(Desenhado(1)) >= 18 AndAlso CInt(Desenhado(2)) >= 40, String.Join(" ", Desenhado))
        Conferir(Textos, "Reaberto: {0} 90 2 22,50")
    End Sub

    ' A new quote saved (F6), at once edited (F2), given whom it is for and saved again (F6).
    Private Shared Sub Reeditar(Logon As Form)
        Cliente()
        Programa.Principal().Show()
        Dim Codigo = ""
        ClientesTests.NaJanela("frm_Orcamentos", Sub(Janela)
                                                    ClientesTests.Tecla(Janela, "Cd_Novo")
                                                    For Each Campo In {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_PrEntrega", "1"})}
                                                        Digitar(Janela, Campo(0), Campo(1))
                                                    Next
                                                    ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                    Codigo = ClientesTests.Texto(Janela, "lbl_Cod")
                                                    ClientesTests.Tecla(Janela, "Cd_Editar")
                                                    ' A seller open only to branches 2 and 10 is no seller of branch 1.
                                                    VendaTests.Banco().Execute("UPDATE DBO.TBL_ENTIDADES SET DS_FILIAIS_ACESSO = '2;10' WHERE CD_ENTIDADE = 3")
                                                    Digitar(Janela, "txt_Vendedor", "")
                                                    Digitar(Janela, "txt_Vendedor", "3")
                                                    NotasTests.AnotarErros(Janela)
                                                    VendaTests.Banco().Execute("UPDATE DBO.TBL_ENTIDADES SET DS_FILIAIS_ACESSO = NULL WHERE CD_ENTIDADE = 3")
                                                    Digitar(Janela, "txt_Vendedor", "")
                                                    Digitar(Janela, "txt_Vendedor", "3")
                                                    Digitar(Janela, "txt_Atencao", "COMPRAS")
                                                    ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                End Sub)
        ClientesTests.Menu(Programa.Principal(), "mnu_Cadastros_Orcamentos")
        VendaTests.AnotarLinhas("Gravado: ", "SELECT DS_ATENCAO FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Codigo))
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Codigo))
    End Sub

    ' The second save finds the quote it re-read from its view (SEL_ORCAMENTOS) by the quote's key,
    ' though its integrity hash was written in between, and keeps the change.
    <Fact>
    Public Sub Orcamento_NovoEditadoLogoAposGravar_GuardaAAlteracao()
        Dim Textos = Programa.Executar(AddressOf Reeditar)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ")), String.Join(vbLf, Textos))
        Assert.Equal({"Gravado: DS_ATENCAO COMPRAS"}, Textos.Where(Function(t) t.StartsWith("Gravado: ")))
        Assert.Contains("Campo: txt_Vendedor Nenhum Vendedor com este Código.", Textos)
    End Sub

    ' A new quote in the quote (frm_Orcamentos) and the counter quote (frm_Orcamentos_Balcao) windows,
    ' the quotes' settings giving a default quote type (the seed's 1) with no freight of its own
    ' (VL_FRETE_TIPO_ORCAMENTO), for the test's customer with no trade name (DS_FANTASIA), as a
    ' person has.
    Private Shared Sub OrcarSemFantasia(Logon As Form)
        Cliente()
        VendaTests.Banco().Execute("UPDATE DBO.TBL_ENTIDADES SET DS_FANTASIA = NULL WHERE CD_ENTIDADE = 90")
        VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET CD_TIPO_ORCAMENTO_PADRAO = 1, VL_FRETE_TIPO_ORCAMENTO = NULL")
        Try
            Programa.Principal().Show()
            For Each Nome In {"frm_Orcamentos", "frm_Orcamentos_Balcao"}
                Dim Janela = ClientesTests.Janela(Nome)
                ClientesTests.Abrir(Janela)
                Application.DoEvents()
                ClientesTests.Tecla(Janela, "Cd_Novo")
                Digitar(Janela, "txt_Cliente", "90")
                Programa.Anotar("Cliente: " & Nome & " " & ClientesTests.Texto(Janela, "lbl_Cliente"))
                Programa.Anotar("Tipo: " & Nome & " " & ClientesTests.Texto(Janela, "txt_Tipo_Orcamento"))
                ClientesTests.Fechar(Janela)
            Next
        Finally
            VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET CD_TIPO_ORCAMENTO_PADRAO = NULL, VL_FRETE_TIPO_ORCAMENTO = 0")
        End Try
    End Sub

    ' Both windows open with no error, take the customer and show its record, and the new quote
    ' has the default type.
    <Fact>
    Public Sub Orcamento_ClienteSemNomeFantasiaETipoPadraoSemFrete_Aceitos()
        Dim Textos = Programa.Executar(AddressOf OrcarSemFantasia)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ")), String.Join(vbLf, Textos))
        Dim Clientes = Textos.Where(Function(t) t.StartsWith("Cliente: ")).ToArray()
        Assert.Equal(2, Clientes.Length)
        Assert.All(Clientes, Sub(t) Assert.Contains("CNPJ: 123.456.789-09", t))
        Assert.Equal({"Tipo: frm_Orcamentos 1", "Tipo: frm_Orcamentos_Balcao 1"}, Textos.Where(Function(t) t.StartsWith("Tipo: ")))
    End Sub

    ' The counter quote, the window the Cadastros menu opens for quotes when the quotes' setting
    ' NR_TELA_ORCAMENTO_ABRIR is 1, takes its items in its own grid, their price typed by a user
    ' allowed to change it (X_ALTERA_VALOR_ORCAMENTO); found again, its instalments' window opens
    ' (Detalhamento de Parcelas), it is edited, and its situation moved forward and back in the
    ' company's flow of the seed's situations, new quotes starting at the first, and given a discount
    ' of 2,25; it is then imported into a sale with Ctrl+F8.
    Private Shared Sub OrcarNoBalcao(Logon As Form)
        VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 1")
        VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_ALTERA_VALOR_ORCAMENTO = 1 WHERE CD_CODUSUARIO = 1")
        ' The branch's stock of the two products, which the window shows as each is typed.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 2)")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (1, 1, 1, 100), (1, 1, 2, 100)")
        Try
            Documento("mnu_Cadastros_Orcamentos", "frm_Orcamentos_Balcao", {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})},
                      {"lbl_Cod", "txt_Cliente", "ed_NrItens", "ed_VlTotalNF"}, "TBL_ORCAMENTOS", "CD_ORCAMENTO", "CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL", Menu_Itens:="",
                      Reaberto:=Sub(Janela)
                                    ClientesTests.NaJanela("frm_Orcamentos_Parcelas", Sub(Parcelas) Programa.Anotar("Parcelas: " & ClientesTests.Texto(Parcelas, "ed_Orcamento")))
                                    ClientesTests.Menu(Janela, "btn_Detalhamento_Parcelas")
                                    ClientesTests.Tecla(Janela, "Cd_Editar")
                                    Dim Codigo = ClientesTests.Texto(Janela, "lbl_Cod")
                                    Programa.Sim.Add("Confirma Atualizar Status do Orçamento Nr.: " & Codigo & "?" & vbCrLf & vbCrLf & "CLIENTE: CLIENTE DOCUMENTOS")
                                    Programa.Sim.Add("Confirma Voltar a Situação do Orçamento Nr.: " & Codigo & "?" & vbCrLf & vbCrLf & "CLIENTE: CLIENTE DOCUMENTOS")
                                    For Each Botao In {"btn_Atualiza_Status", "btn_Voltar_Status"}
                                        ClientesTests.Menu(Janela, Botao)
                                        VendaTests.AnotarLinhas("Situação: ", "SELECT CD_STATUS_SITUACAO FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Codigo)
                                    Next
                                    Programa.Sim.Clear()
                                    ClientesTests.Tecla(Janela, "Cd_Editar")
                                    Digitar(Janela, "txt_VlDesconto", "2,25")
                                    ClientesTests.Tecla(Janela, "Cd_Salvar")
                                End Sub,
                      Depois:=Sub(Codigo)
                                  Responder("frm_Importar_DAV", Codigo)
                                  Tecla(Programa.Principal(), Keys.Control Or Keys.F8)
                                  AnotarCupom(Programa.Principal(), "CD_DAV = " & Codigo)
                              End Sub)
        Finally
            VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 0")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_ALTERA_VALOR_ORCAMENTO = 0 WHERE CD_CODUSUARIO = 1")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 2)")
        End Try
    End Sub

    <Fact>
    Public Sub OrcamentoBalcao_GravadoComDoisItens_Reaberto()
        Dim Textos = Programa.Executar(AddressOf OrcarNoBalcao)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: "))
        Assert.Contains("Parcelas: " & Textos.Single(Function(t) t.StartsWith("Código: ")).Substring(8), Textos)
        Assert.Equal({"Situação: CD_STATUS_SITUACAO 2,00", "Situação: CD_STATUS_SITUACAO 1,00"}, Textos.Where(Function(t) t.StartsWith("Situação: ")))
        ' Imported as a DAV with Ctrl+F8, its items are sold and the receipt closed with its total, its
        ' discount kept and shared by its items; the NFC-e gives it, and the total paid (less the change)
        ' as its DANFE does.
        ConferirCupom(Textos, "20,25, VL_DESCONTO 2,25, RATEADO 2,25")
        Assert.Contains("NFC-e: VL_DESC 2.25, VL_NF 20.25, VL_PAG 100.00, VL_TROCO 79.75, DANFE 20,25", Textos)
        Conferir(Textos, "Reaberto: {0} 90 2 22,50", "20,25")
    End Sub

    ' A pre-sale is registered on a machine with no fiscal printer (PAF-ECF, requirement V): the
    ' till's printer serial is none; Depois then runs with its code, the till's own serial given back.
    Friend Shared Sub PreVendaNaJanela(Depois As Action(Of Long))
        Programa.Principal().Show()
        Dim Serie = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("Nr_Fabricacao")
        Dim Do_Caixa = Serie.GetValue(Nothing)
        Serie.SetValue(Nothing, "")
        Documento("mnu_Cadastros_Pre_Venda", "frm_Pre_Venda", {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})},
                  {"lbl_Cod", "txt_Cliente", "ed_NrItens", "ed_VlTotalNF"}, "TBL_PDV_PRE_VENDA", "CD_PRE_VENDA", "CD_PRODUTO, NR_QUANTIDADE, VL_TOTAL",
                  Cancelar:=False, Depois:=Sub(Codigo)
                                               Serie.SetValue(Nothing, Do_Caixa)
                                               Depois(Codigo)
                                           End Sub)
    End Sub

    ' The pre-sale saved in its window is imported with Ctrl+F3.
    Private Shared Sub PreVender(Logon As Form)
        PreVendaNaJanela(Sub(Codigo)
                             Responder("frm_Importar_Pre_Venda", Codigo)
                             Tecla(Programa.Principal(), Keys.Control Or Keys.F3)
                             AnotarCupom(Programa.Principal(), "CD_PRE_VENDA = " & Codigo)
                         End Sub)
    End Sub

    ' The receipt a document saved in its window was imported into: its items and its closing.
    Private Shared Sub ConferirCupom(Textos As List(Of String), Optional Fechado As String = "22,50, VL_DESCONTO 0,00, RATEADO 0,00")
        Dim Inicio = Textos.FindIndex(Function(t) t.StartsWith("Cupom: ")), Fim = Textos.FindIndex(Function(t) t.StartsWith("Fechado: "))
        Assert.Equal({"Item: CD_MATERIAL 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00", "Item: CD_MATERIAL 2,00, NR_QUANTIDADE 2,50, VL_TOTAL 12,50"}, Textos.GetRange(Inicio, Fim - Inicio).Where(Function(t) t.StartsWith("Item: ")))
        Assert.Equal("Fechado: CD_STATUS 2,00, VL_TOTAL_CUPOM " & Fechado, Textos(Fim))
        Textos.RemoveRange(Inicio, Fim - Inicio + 1)
    End Sub

    ' The pre-sale (Cadastros menu) likewise, its total summed by SP_TOTAL_PRE_VENDA; saved in its
    ' window, it is imported into a sale, in the same start as a counter quote imported as a DAV just
    ' before: each receipt sells only its own document's items.
    <Fact>
    Public Sub PreVenda_GravadaComDoisItens_ImportadaDepoisDeUmDav()
        Dim Textos = Programa.Executar(Sub(Logon)
                                           OrcarNoBalcao(Logon)
                                           PreVender(Logon)
                                       End Sub)
        ' The pre-sale's receipt carries no DAV of the sale before (whose payment form it would look for).
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: "))
        ConferirCupom(Textos, "20,25, VL_DESCONTO 2,25, RATEADO 2,25")
        ConferirCupom(Textos)
        Dim Dav = Textos.FindIndex(Function(t) t.StartsWith("Documento: ")) + 1
        Conferir(Textos.GetRange(0, Dav), "Reaberto: {0} 90 2 22,50", "20,25")
        Conferir(Textos.GetRange(Dav, Textos.Count - Dav), "Reaberto: {0} 90 2 22,50")
    End Sub

    ' A service order saved in its window, its customer's name left blank, found again and its
    ' situation looked up by its code, is imported into a sale with Ctrl+F9 on a till that searches
    ' products by their code.
    Private Shared Sub Ordenar(Logon As Form)
        Documento("mnu_Cadastros_DAV_OS", "frm_Ordem_Servico", {({"txt_Cliente", "90"}), ({"txt_Cliente_Digitado", ""}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})},
                  {"lbl_Cod", "txt_Cliente", "ed_NrItens", "ed_VlTotalNF"}, "TBL_ORDEM_SERVICO", "CD_ORDEM", "CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL", "_Produtos", "btn_Detalhamento_Produtos", {({"txt_Tecnico", "3"})},
                  Reaberto:=Sub(Janela)
                                Digitar(Janela, "txt_Status_Situacao", "1")
                                Programa.Anotar("Situação: " & ClientesTests.Texto(Janela, "lbl_Status_Situacao"))
                                ClientesTests.NaJanela("frm_PesqPadrao", Sub(Pesquisa)
                                                                             CType(Pesquisa.GetType().GetProperty("btn_Pesquisar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(Pesquisa), ToolStripItem).PerformClick()
                                                                             Dim Grade = CType(Pesquisa.Controls.Find("dgv_Pesquisa", True).Single(), DataGridView)
                                                                             Programa.Anotar("Situações: " & String.Join(", ", Grade.Rows.Cast(Of DataGridViewRow).Select(Function(l) l.Cells("DS_NOME").Value)))
                                                                             Grade.CurrentCell = Grade.Rows(1).Cells("CD_CODIGO")
                                                                             GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grade, {New KeyEventArgs(Keys.Return)})
                                                                         End Sub)
                                CType(Janela.Controls.Find("btn_Status_Situacao", True).Single(), Button).PerformClick()
                                Programa.Anotar("Situação: " & ClientesTests.Texto(Janela, "txt_Status_Situacao") & " " & ClientesTests.Texto(Janela, "lbl_Status_Situacao"))
                            End Sub,
                  Depois:=Sub(Codigo)
                              Dim Tipo = GetType(prj_PDV.frm_Principal)
                              Tipo.Assembly.GetType("prj_PDV.Variaveis").GetField("Ds_Pesquisa_Produto").SetValue(Nothing, "2")
                              Tipo.GetMethod("DefinirLabelPesquisa", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Programa.Principal(), Nothing)
                              Responder("frm_Importar_DAV_OS", Codigo)
                              Tecla(Programa.Principal(), Keys.Control Or Keys.F9)
                              AnotarCupom(Programa.Principal(), "CD_DAV_OS = " & Codigo)
                          End Sub)
    End Sub

    ' The service order (Cadastros menu) likewise, each item with its technician (the seed's employee),
    ' and imported.
    <Fact>
    Public Sub OrdemServico_GravadaComDoisItens_Importada()
        Dim Textos = Programa.Executar(AddressOf Ordenar)
        ' The situations the user may give (SEL_USUARIOS_SITUACOES: none listed, any).
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: "))
        Assert.Contains("Situação: EM ABERTO", Textos)
        ' Its situation's search lists the seed's situations and hands back the one chosen.
        Assert.Contains("Situações: EM ABERTO, APROVADO, PRONTO PARA FATURAMENTO", Textos)
        Assert.Contains("Situação: 2 APROVADO", Textos)
        ConferirCupom(Textos)
        Conferir(Textos, "Reaberto: {0} 90 2 22,50")
    End Sub

    ' A file kept from a pre-sale saved in its window and found again (Importar Documento), in a folder of
    ' the test's own; the pre-sale's library opened again counts it.
    Private Shared Sub Arquivar(Logon As Form)
        Dim Arquivo = IO.Path.Combine(IO.Path.GetTempPath(), "pedido.txt")
        IO.File.WriteAllText(Arquivo, "PEDIDO DO CLIENTE")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_BIBLIOTECA_DOCUMENTOS_PASTAS (CD_PASTA, DS_PASTA) VALUES (90, 'PEDIDOS')")
        Try
            Programa.Principal().Show()
            Documento("mnu_Cadastros_Pre_Venda", "frm_Pre_Venda", {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})},
                      {"lbl_Cod", "txt_Cliente", "ed_NrItens", "ed_VlTotalNF"}, "TBL_PDV_PRE_VENDA", "CD_PRE_VENDA", "CD_PRODUTO, NR_QUANTIDADE, VL_TOTAL", Cancelar:=False,
                      Reaberto:=Sub(Janela)
                                    ClientesTests.NaJanela("frm_Importar_Arquivos", Sub(Documentos)
                                                                                       Digitar(Documentos, "txt_Pasta", "90")
                                                                                       Digitar(Documentos, "txt_Arquivo", "PEDIDO")
                                                                                       ClientesTests.Escolher(Arquivo)
                                                                                       CType(Documentos.Controls.Find("btn_Buscar", True).Single(), Button).PerformClick()
                                                                                       ClientesTests.Tecla(Documentos, "Cd_Salvar")
                                                                                   End Sub)
                                    ClientesTests.Menu(Janela, "btn_Importar_Doc")
                                    ClientesTests.NaJanela("frm_Importar_Arquivos", Sub(Documentos) Programa.Anotar("Documentos: " & ClientesTests.Texto(Documentos, "ed_NrItens")))
                                    ClientesTests.Menu(Janela, "btn_Importar_Doc")
                                    VendaTests.AnotarLinhas("Arquivo: ", "SELECT DS_ARQUIVO, DS_FORM, CD_REFERENCIA FROM DBO.TBL_BIBLIOTECA_DOCUMENTOS")
                                End Sub)
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_BIBLIOTECA_DOCUMENTOS")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_BIBLIOTECA_DOCUMENTOS_PASTAS WHERE CD_PASTA = 90")
        End Try
    End Sub

    ' The file belongs to the pre-sale, whose window then closes with its close button.
    <Fact>
    Public Sub PreVenda_Reaberta_GuardaUmArquivo()
        Dim Textos = Programa.Executar(AddressOf Arquivar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Dim Codigo = Textos.Single(Function(t) t.StartsWith("Código: ")).Substring(8)
        Assert.Equal({"Arquivo: DS_ARQUIVO PEDIDO, DS_FORM frm_Pre_Venda, CD_REFERENCIA " & Codigo & ",00"}, Textos.Where(Function(t) t.StartsWith("Arquivo: ")))
        Assert.Contains("Documentos: 1", Textos)
        Assert.Contains("Fechada: True", Textos)
    End Sub

    ' The product search (frm_PesqMateriais) once it opens: the product searched by its name and Enter
    ' on the row found, as the user picks it.
    Private Shared Sub Buscar(Nome As String)
        ClientesTests.NaJanela("frm_PesqMateriais", Sub(Pesquisa)
                                                        CType(Pesquisa.Controls.Find("cmb_Campos", True).Single(), ComboBox).SelectedIndex = 1
                                                        Dim Texto = Pesquisa.Controls.Find("txt_Texto", True).Single()
                                                        Texto.Text = Nome
                                                        Tecla(Texto, Keys.Enter)
                                                        Tecla(Pesquisa.Controls.Find("dgv_Pesquisa", True).Single(), Keys.Enter)
                                                    End Sub)
    End Sub

    ' A pre-sale saved in its window, whose item's product is chosen in the product search (its button).
    Private Shared Sub PreVenderBuscado(Logon As Form)
        Cliente()
        Dim Serie = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("Nr_Fabricacao")
        Dim Do_Caixa = Serie.GetValue(Nothing)
        Serie.SetValue(Nothing, "")
        Dim Codigo = ""
        Try
            Programa.Principal().Show()
            ClientesTests.NaJanela("frm_Pre_Venda", Sub(Janela)
                                                        ClientesTests.Tecla(Janela, "Cd_Novo")
                                                        For Each Campo In {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})}
                                                            Digitar(Janela, Campo(0), Campo(1))
                                                        Next
                                                        ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                        Codigo = ClientesTests.Texto(Janela, "lbl_Cod")
                                                        ClientesTests.NaJanela("frm_Pre_Venda_Itens", Sub(Itens)
                                                                                                          ClientesTests.Tecla(Itens, "Cd_Novo")
                                                                                                          Buscar("PRODUTO PADRAO")
                                                                                                          CType(Itens.Controls.Find("btn_Produto", True).Single(), Button).PerformClick()
                                                                                                          Programa.Anotar("Produto: " & String.Join(" | ", {"txt_Produto", "lbl_Produto", "lbl_Unidade"}.Select(Function(c) ClientesTests.Texto(Itens, c))))
                                                                                                          ClientesTests.Fechar(Itens)
                                                                                                      End Sub)
                                                        ClientesTests.Menu(Janela, "btn_Detalhamento_Itens")
                                                        ClientesTests.Fechar(Janela)
                                                    End Sub)
            ClientesTests.Menu(Programa.Principal(), "mnu_Cadastros_Pre_Venda")
        Finally
            Serie.SetValue(Nothing, Do_Caixa)
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_PRE_VENDA WHERE CD_PRE_VENDA = " & Val(Codigo))
        End Try
    End Sub

    ' The search hands the product back with its code, name and unit.
    <Fact>
    Public Sub PreVenda_ProdutoDaBusca_ComSuaUnidade()
        Dim Textos = Programa.Executar(AddressOf PreVenderBuscado)
        Assert.True(Textos.Contains("Produto: 1 | PRODUTO PADRAO | UN"), String.Join(vbLf, Textos))
    End Sub

    ' A counter quote saved in its window, whose item is the seed's product 28, its stock row in the
    ' branch deleted, found by its name typed in the product box (the product search) and saved by
    ' Enter on its last box.
    Private Shared Sub OrcarSemEstoque(Logon As Form)
        Cliente()
        VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 1")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (20, 28)")
        Dim Codigo = ""
        Try
            Programa.Principal().Show()
            ClientesTests.NaJanela("frm_Orcamentos_Balcao", Sub(Janela)
                                                                ClientesTests.Tecla(Janela, "Cd_Novo")
                                                                For Each Campo In {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})}
                                                                    Digitar(Janela, Campo(0), Campo(1))
                                                                Next
                                                                ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                                Codigo = ClientesTests.Texto(Janela, "lbl_Cod")
                                                                Buscar("CHOCOLATE")
                                                                Digitar(Janela, "txt_Produto", "CHOCOLATE")
                                                                Programa.Anotar("Produto: " & ClientesTests.Texto(Janela, "txt_Produto") & " | " & ClientesTests.Texto(Janela, "lbl_Produto"))
                                                                Programa.Sim.Add("Confirma Gravar o Item?")
                                                                Digitar(Janela, "txt_NrQuantidade", "2")
                                                                Tecla(Janela.Controls.Find("txt_PrDesconto_Item", True).Single(), Keys.Enter)
                                                                ' Then the seed's product 20, also with no stock row, typed by its code.
                                                                Digitar(Janela, "txt_Produto", "20")
                                                                Digitar(Janela, "txt_NrQuantidade", "1")
                                                                Tecla(Janela.Controls.Find("txt_PrDesconto_Item", True).Single(), Keys.Enter)
                                                                Programa.Sim.Clear()
                                                                ' The first item opened again (double-click on its row).
                                                                Dim Grade = CType(Janela.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView)
                                                                Grade.CurrentCell = Grade.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                                                GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
                                                                Programa.Anotar("Aberto: " & ClientesTests.Texto(Janela, "lbl_Estoque"))
                                                                ClientesTests.Fechar(Janela)
                                                            End Sub)
            ClientesTests.Menu(Programa.Principal(), "mnu_Cadastros_Orcamentos")
            VendaTests.AnotarLinhas("Item: ", "SELECT CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Val(Codigo) & " ORDER BY CD_ITEM")
        Finally
            VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 0")
            For Each Tabela In {"TBL_ORCAMENTOS_ITENS_LOG", "TBL_ORCAMENTOS_ITENS", "TBL_ORCAMENTOS"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_ORCAMENTO = " & Val(Codigo))
            Next
        End Try
    End Sub

    ' The search hands the product back, its stock none, and the item is saved under the product's nature.
    <Fact>
    Public Sub OrcamentoBalcao_ProdutoSemEstoqueDaBusca_Orcado()
        Dim Textos = Programa.Executar(AddressOf OrcarSemEstoque)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("A Natureza")), String.Join(vbLf, Textos))
        Assert.True(Textos.Any(Function(t) t.StartsWith("Produto: 28 | CHOCOLATE BARRA ") AndAlso t.EndsWith("Estoque Atual: 0,00")), String.Join(vbLf, Textos))
        Assert.Equal({"Item: CD_MATERIAL 28,00, NR_QUANTIDADE 2,00, VL_TOTAL 9,00", "Item: CD_MATERIAL 20,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,20"}, Textos.Where(Function(t) t.StartsWith("Item: ")))
    End Sub

End Class

Imports System.Reflection
Imports Xunit

''' <summary>
''' The counter quote's packaging-type search (for a company that uses packaging types) behind the
''' licence check (Programa): opened from its button as a user opens it, a row chosen with Enter,
''' handed back into its box, saved with the item and shown with its name when the quote is reopened.
''' </summary>
Public Class EmbalagemAdiantamentosTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Const Todos As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    ' When the search window Nome opens, its search is run, what it lists in the column Coluna is
    ' noted, and the row holding Escolha there chosen with Enter.
    Private Shared Sub Buscar(Nome As String, Coluna As String, Escolha As String)
        ClientesTests.NaJanela(Nome, Sub(Pesquisa)
                                         Dim Botao = Pesquisa.GetType().GetProperty("btn_Pesquisar", Todos)?.GetValue(Pesquisa)
                                         If TypeOf Botao Is ToolStripItem Then CType(Botao, ToolStripItem).PerformClick() Else CType(Botao, Button)?.PerformClick()
                                         Dim Grade = CType(Pesquisa.Controls.Find("dgv_Pesquisa", True).Single(), DataGridView)
                                         Dim Linhas = Grade.Rows.Cast(Of DataGridViewRow).ToList()
                                         Programa.Anotar(Nome & ": " & String.Join(", ", Linhas.Select(Function(l) l.Cells(Coluna).Value)))
                                         Dim Linha = Linhas.FirstOrDefault(Function(l) CStr(l.Cells(Coluna).Value) = Escolha)
                                         If Linha Is Nothing Then Return
                                         Grade.CurrentCell = Linha.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                         GetType(Control).GetMethod("OnKeyDown", Todos).Invoke(Grade, {New KeyEventArgs(Keys.Return)})
                                     End Sub)
    End Sub

    Private Shared Function Embalagem(Janela As Form) As String
        Return ClientesTests.Texto(Janela, "txt_Tipo_Embalagem") & " " & ClientesTests.Texto(Janela, "lbl_Tipo_Embalagem")
    End Function

    ' A counter quote (Cadastros menu, NR_TELA_ORCAMENTO_ABRIR 1) for the documents' customer, an item
    ' typed in its grid, its packaging type searched ("...") and chosen, the item saved with Enter on
    ' the packaging box; then the quote found again by its code and its item opened (double click).
    Private Shared Sub Orcar(Logon As Form)
        DocumentosTests.Cliente()
        VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 1")
        VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_ALTERA_VALOR_ORCAMENTO = 1 WHERE CD_CODUSUARIO = 1")
        ' The company's setting that its items take a packaging type (frm_Orcamentos_Balcao's Usa_Tipo_Embalagem).
        VendaTests.Banco().Execute("UPDATE DBO.TBL_EMPRESAS SET X_USA_TIPO_EMBALAGEM = true WHERE CD_EMPRESA = 1")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL = 1")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (1, 1, 1, 100)")
        Dim Codigo = ""
        Try
            ClientesTests.NaJanela("frm_Orcamentos_Balcao", Sub(Janela)
                                                                ClientesTests.Tecla(Janela, "Cd_Novo")
                                                                For Each Campo In {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})}
                                                                    DocumentosTests.Digitar(Janela, Campo(0), Campo(1))
                                                                Next
                                                                ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                                Codigo = ClientesTests.Texto(Janela, "lbl_Cod")
                                                                DocumentosTests.Digitar(Janela, "txt_Produto", "1")
                                                                DocumentosTests.Digitar(Janela, "txt_NrQuantidade", "1")
                                                                DocumentosTests.Digitar(Janela, "txt_VlUnitario", "10")
                                                                Buscar("frm_PesqPadrao", "DS_NOME", "FARDO")
                                                                GetType(Button).GetMethod("OnClick", Todos).Invoke(Janela.Controls.Find("btn_Tipo_Embalagem", True).Single(), {EventArgs.Empty})
                                                                Programa.Anotar("Devolvido: " & Embalagem(Janela))
                                                                Programa.Sim.Add("Confirma Gravar o Item?")
                                                                GetType(Control).GetMethod("OnKeyDown", Todos).Invoke(Janela.Controls.Find("txt_Tipo_Embalagem", True).Single(), {New KeyEventArgs(Keys.Enter)})
                                                                Programa.Sim.Clear()
                                                                ClientesTests.Tecla(Janela, "Cd_Cancelar")
                                                                DocumentosTests.Digitar(Janela, "txt_Codigo", Codigo)
                                                                Dim Grade = CType(Janela.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView)
                                                                Grade.CurrentCell = Grade.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                                                GetType(Control).GetMethod("OnDoubleClick", Todos).Invoke(Grade, {EventArgs.Empty})
                                                                Programa.Anotar("Reaberto: " & Embalagem(Janela))
                                                            End Sub)
            Programa.Principal().Show()
            ClientesTests.Menu(Programa.Principal(), "mnu_Cadastros_Orcamentos")
            VendaTests.AnotarLinhas("Item: ", "SELECT CD_MATERIAL, CD_TIPO_EMBALAGEM FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Val(Codigo))
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Val(Codigo))
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS_ITENS_LOG WHERE CD_ORCAMENTO = " & Val(Codigo))
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Codigo))
            VendaTests.Banco().Execute("UPDATE DBO.TBL_EMPRESAS SET X_USA_TIPO_EMBALAGEM = false WHERE CD_EMPRESA = 1")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 0")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_ALTERA_VALOR_ORCAMENTO = 0 WHERE CD_CODUSUARIO = 1")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL = 1")
        End Try
    End Sub

    ' The search lists the seed's two types and hands FARDO (2) back with its name; the item keeps it,
    ' and the reopened item shows it with its name.
    <Fact>
    Public Sub OrcamentoBalcao_TipoDeEmbalagemDaBuscaGravadoEReaberto()
        Dim Textos = Programa.Executar(AddressOf Orcar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("frm_PesqPadrao: CAIXA, FARDO", Textos)
        Assert.Contains("Devolvido: 2 FARDO", Textos)
        Assert.Contains("Item: CD_MATERIAL 1,00, CD_TIPO_EMBALAGEM 2,00", Textos)
        Assert.Contains("Reaberto: 2 FARDO", Textos)
    End Sub

End Class

Imports System.Reflection
Imports Xunit

''' <summary>
''' A lot sold at the till behind the licence check (Programa): with the company's lot control on, a
''' quote's item takes its lot from the lot consult of the quote's items window, the quote is
''' imported at the till as a DAV (Ctrl+F8) and the receipt paid in cash; the receipt's item keeps
''' the lot, and the lot's stock loses the quantity sold.
''' </summary>
Public Class LotesCaixaTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    ' Lot 7002 of product 1 with 10 in stock in the branch, registered by the ERP; lot control on.
    Private Shared Sub Preparar()
        Desfazer()
        VendaTests.Banco().Execute("UPDATE DBO.TBL_EMPRESAS SET X_USA_CONTROLE_LOTES = true WHERE CD_EMPRESA = 1")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_LOTES (CD_LOTE, DS_LOTE, CD_MATERIAL, DT_VENCIMENTO) VALUES (7002, 'LOTE 7002', 1, '2099-12-31')")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_LOTES (CD_ORIGEM, CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, CD_LOTE, NR_ENTRADA, NR_SAIDA) VALUES (0, 0, 1, 1, 1, 7002, 10, 0)")
    End Sub

    Private Shared Sub Desfazer()
        VendaTests.Banco().Execute("UPDATE DBO.TBL_EMPRESAS SET X_USA_CONTROLE_LOTES = false WHERE CD_EMPRESA = 1")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_LOTES WHERE CD_LOTE = 7002")
        For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV", "TBL_PDV_ITENS"}
            VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV IN (SELECT CD_PDV FROM DBO.TBL_PDV_ITENS WHERE CD_LOTE = 7002)")
        Next
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO IN (SELECT CD_ORCAMENTO FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_LOTE = 7002)")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_LOTE = 7002")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_LOTES WHERE CD_LOTE = 7002")
    End Sub

    ' A box entered, typed into and left.
    Private Shared Sub Digitar(Janela As Form, Nome As String, Texto As String)
        GetType(Control).GetMethod("OnGotFocus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Janela.Controls.Find(Nome, True).Single(), {EventArgs.Empty})
        ClientesTests.Digitar(Janela, Nome, Texto)
    End Sub

    ' A quote (Cadastros menu) of 3 of product 1, its lot chosen with Enter on the lot consult's
    ' first row; then the DAV typed into the till's import window (Ctrl+F8) and paid in cash (F5).
    Private Shared Sub Vender(Logon As Form)
        Preparar()
        DocumentosTests.Cliente()
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        Dim Codigo = ""
        ClientesTests.NaJanela("frm_Orcamentos",
            Sub(Orcamento)
                ClientesTests.Tecla(Orcamento, "Cd_Novo")
                For Each Campo In {({"txt_Cliente", "90"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_PrEntrega", "1"})}
                    Digitar(Orcamento, Campo(0), Campo(1))
                Next
                ClientesTests.Tecla(Orcamento, "Cd_Salvar")
                Codigo = ClientesTests.Texto(Orcamento, "lbl_Cod")
                ClientesTests.NaJanela("frm_Orcamentos_Itens",
                    Sub(Itens)
                        ClientesTests.Tecla(Itens, "Cd_Novo")
                        Digitar(Itens, "txt_Produto", "1")
                        ClientesTests.NaJanela("frm_Consulta_Estoque_Lotes",
                            Sub(Lotes)
                                Dim Grade = CType(Lotes.Controls.Find("dgv_Estoque", True).Single(), DataGridView)
                                Grade.CurrentCell = Grade.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Lotes, {New KeyEventArgs(Keys.Enter)})
                            End Sub)
                        CType(Itens.Controls.Find("btn_Lote", True).Single(), Button).PerformClick()
                        Application.DoEvents()
                        Digitar(Itens, "txt_NrQuantidade", "3")
                        ClientesTests.Tecla(Itens, "Cd_Salvar")
                    End Sub)
                ClientesTests.Menu(Orcamento, "btn_Detalhamento_Itens")
            End Sub)
        ClientesTests.Menu(Principal, "mnu_Cadastros_Orcamentos")
        VendaTests.AnotarLinhas("Orçamento: ", "SELECT CD_MATERIAL, CD_LOTE, NR_QUANTIDADE FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Val(Codigo))

        ClientesTests.NaJanela("frm_Importar_DAV",
            Sub(Dav)
                Dav.Controls.Find("txt_Codigo", True).Single().Text = CStr(Val(Codigo))
                CType(Dav.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
            End Sub)
        VendaTests.Tecla(Principal, New KeyEventArgs(Keys.Control Or Keys.F8))
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        VendaTests.AnotarLinhas("Cupom: ", "SELECT CD_MATERIAL, CD_LOTE, NR_QUANTIDADE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & Val(Cupom))
        VendaTests.Tecla(Principal, New KeyEventArgs(Keys.F5))
        CType(VendaTests.Membro(Principal, "txt_VlPagar"), TextBox).Text = "100,00"
        VendaTests.Tecla(CType(VendaTests.Membro(Principal, "txt_VlPagar"), TextBox), New KeyPressEventArgs(ChrW(Keys.Enter)))
        VendaTests.AnotarLinhas("Fechado: ", "SELECT CD_STATUS FROM DBO.TBL_PDV WHERE CD_PDV = " & Val(Cupom))
        VendaTests.AnotarLinhas("Estoque: ", "SELECT NR_ESTOQUE FROM DBO.SEL_MATERIAIS_ESTOQUE_LOTES WHERE CD_LOTE = 7002 AND CD_FILIAL = 1")
        Desfazer()
    End Sub

    ' The quote's item keeps its lot, the DAV's item on the receipt too, and the closed receipt's 3
    ' leave 7 of the lot's 10.
    <Fact>
    Public Sub Lote_DoOrcamentoVendidoNoCaixa_BaixaOEstoqueDoLote()
        Dim Textos = Programa.Executar(AddressOf Vender)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ")), String.Join(vbLf, Textos))
        Assert.Contains("Orçamento: CD_MATERIAL 1,00, CD_LOTE 7002,00, NR_QUANTIDADE 3,00", Textos)
        Assert.Contains("Cupom: CD_MATERIAL 1,00, CD_LOTE 7002,00, NR_QUANTIDADE 3,00", Textos)
        Assert.Contains("Fechado: CD_STATUS 2,00", Textos)
        Assert.Contains("Estoque: NR_ESTOQUE 7,00", Textos)
    End Sub
End Class

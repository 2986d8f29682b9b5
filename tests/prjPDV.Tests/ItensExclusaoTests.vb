Imports System.Reflection
Imports Xunit

''' <summary>
''' The items windows behind the licence check (Programa), on documents made in the program's own
''' windows: a note's item chosen in the rows and deleted with the window's key (F3); a price
''' table's row of the document's own payment form taken into an item of a note, a pre-sale and a
''' service order's products.
''' </summary>
Public Class ItensExclusaoTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    ' A note with two items (2 x 10,00 of product 1, 2,5 x 10,20 of product 20); its items window
    ' opened again, the second row double-clicked, edited (as the window deletes only there) and
    ' deleted, the deletion confirmed.
    Private Shared Sub Excluir(Logon As Form)
        Dim Codigo = ""
        NotasTests.Quando("frm_Notas_Faturamento",
            Sub(Nota)
                Codigo = NotasTests.NotaComDoisItens(Nota)
                NotasTests.Quando("frm_Notas_Faturamento_Itens",
                    Sub(Itens)
                        Dim Grade = CType(NotasTests.Campo(Itens, "dgv_Detalhamento"), DataGridView)
                        Grade.CurrentCell = Grade.Rows(1).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
                        Programa.Sim.Add("Confirma Exclusão do Item de Saída : " & NotasTests.Campo(Itens, "lbl_Produto").Text & "?")
                        ClientesTests.Tecla(Itens, "Cd_Editar")
                        ClientesTests.Tecla(Itens, "Cd_Excluir")
                        Programa.Anotar("Linhas: " & String.Join(", ", Grade.Rows.Cast(Of DataGridViewRow).Select(Function(l) l.Cells("CD_ITEM").Value & " " & l.Cells("CD_MATERIAL").Value)) &
                                        " total " & NotasTests.Campo(Itens, "ed_TotalVl_Produtos").Text)
                        NotasTests.Fechar(Itens)
                    End Sub)
                NotasTests.Botao(Nota, "btn_Detalhamento_Itens").PerformClick()
                Programa.Anotar("Nota: " & NotasTests.Campo(Nota, "ed_VlTotalNF").Text)
                VendaTests.AnotarLinhas("Total: ", "SELECT NR_ITENS, VL_PRODUTOS, VL_TOTAL FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo)
                NotasTests.Fechar(Nota)
            End Sub)
        Try
            NotasTests.AbrirNotas()
        Finally
            NotasTests.Relogio.Dispose()
            Programa.Sim.Clear()
        End Try
    End Sub

    ' The deleted item leaves the rows, and the window's and the note's totals keep the other one.
    <Fact>
    Public Sub Nota_ItemExcluidoComF3_SaiDasLinhasEDoTotal()
        Dim Textos = Programa.Executar(AddressOf Excluir)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.StartsWith("Falha: ")), String.Join(vbLf, Textos))
        Assert.True(Textos.Contains("Linhas: 1 1 total 20,00") AndAlso Textos.Contains("Nota: 20,00"), String.Join(vbLf, Textos))
        Assert.Contains("Total: NR_ITENS 1,00, VL_PRODUTOS 20,00, VL_TOTAL 20,00", Textos)
    End Sub

    ' A document saved in its window (Cadastros menu) with the seed's payment form 1 (cash); in its
    ' items window a new item of product 1 takes its price through the item's "Tabela de Preço"
    ' search and is saved; the saved item is read back and the document deleted.
    Private Shared Sub Tabelar_Em(Menu As String, Nome As String, Campos As String()(), Botao As String, Itens_Nome As String, Item_Campos As String()(), Tabela As String, Chave As String)
        Dim Codigo = ItensTests.Documento(Menu, Nome, Campos.Concat({({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})}).ToArray(),
                                          Sub(Janela)
                                              ClientesTests.NaJanela(Itens_Nome, Sub(Itens)
                                                                                     ClientesTests.Tecla(Itens, "Cd_Novo")
                                                                                     For Each Campo In {({"txt_Produto", "1"})}.Concat(Item_Campos).Concat({({"txt_NrQuantidade", "1"})})
                                                                                         ItensTests.Digitar(Itens, Campo(0), Campo(1))
                                                                                     Next
                                                                                     ItensTests.Escolher("frm_PesqTabela_Precos_Itens")
                                                                                     CType(Itens.Controls.Find("btn_TabelaPreco", True).Single(), Button).PerformClick()
                                                                                     Programa.Anotar("Preço: " & Itens_Nome & " " & ClientesTests.Texto(Itens, "txt_VlUnitario") & " tabela " & ClientesTests.Texto(Itens, "lbl_Tabela_Preco"))
                                                                                     ClientesTests.Tecla(Itens, "Cd_Salvar")
                                                                                     NotasTests.AnotarErros(Itens)
                                                                                 End Sub)
                                              ClientesTests.Menu(Janela, Botao)
                                          End Sub)
        VendaTests.AnotarLinhas("Item: " & Itens_Nome & " ", "SELECT CD_TABELA_PRECO, VL_UNITARIO FROM DBO." & Tabela & "_ITENS WHERE " & Chave & " = " & Val(Codigo))
        VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & "_ITENS WHERE " & Chave & " = " & Val(Codigo))
        VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE " & Chave & " = " & Val(Codigo))
    End Sub

    ' A price table's row of payment form 1 for product 1 (12,00): no window makes price tables, the
    ' ERP does. A note's, a pre-sale's (on a machine with no fiscal printer) and a service order's
    ' product item take it.
    Private Shared Sub Tabelar(Logon As Form)
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_TABELA_PRECOS (CD_TABELA_PRECO, CD_EMPRESA, CD_FILIAL, DS_TABELA_PRECO) VALUES (92, 1, 1, 'TABELA A VISTA')")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_TABELA_PRECOS_ITENS (CD_TABELA_PRECO, CD_MATERIAL, CD_FORMA_PAGAMENTO, VL_UNITARIO, VL_MINIMO) VALUES (92, 1, 1, 12, 0)")
        Dim Serie = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("Nr_Fabricacao")
        Dim Do_Caixa = Serie.GetValue(Nothing)
        Serie.SetValue(Nothing, "")
        Try
            Tabelar_Em("mnu_Cadastros_NFe", "frm_Notas_Faturamento", {({"txt_Cliente", "20"}), ({"txt_Tipo_NFe", "1"}), ({"txt_Frete", "9"}), ({"txt_SerieNF", "1"})}, "btn_Detalhamento_Itens",
                       "frm_Notas_Faturamento_Itens", {({"txt_CME", "20"}), ({"txt_Vendedor", "3"})}, "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO")
            Tabelar_Em("mnu_Cadastros_Pre_Venda", "frm_Pre_Venda", {({"txt_Cliente", "91"}), ({"txt_Vendedor", "3"})}, "btn_Detalhamento_Itens",
                       "frm_Pre_Venda_Itens", {}, "TBL_PDV_PRE_VENDA", "CD_PRE_VENDA")
            Tabelar_Em("mnu_Cadastros_DAV_OS", "frm_Ordem_Servico", {({"txt_Cliente", "91"}), ({"txt_Cliente_Digitado", ""}), ({"txt_Vendedor", "3"})}, "btn_Detalhamento_Produtos",
                       "frm_Ordem_Servico_Produtos", {({"txt_Tecnico", "3"})}, "TBL_ORDEM_SERVICO", "CD_ORDEM")
        Finally
            Serie.SetValue(Nothing, Do_Caixa)
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = 92")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_TABELA_PRECOS WHERE CD_TABELA_PRECO = 92")
        End Try
    End Sub

    ' Each items window takes the row's price and table and saves the item with them.
    <Fact>
    Public Sub TabelaDePreco_NaNotaPreVendaEOrdem_ItemTomaOPrecoDaSuaFormaDePagamento()
        Dim Textos = Programa.Executar(AddressOf Tabelar)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.StartsWith("Campo: ") OrElse t.StartsWith("Forma de Pagamento é Diferente")), String.Join(vbLf, Textos))
        Assert.True({"frm_Notas_Faturamento_Itens", "frm_Pre_Venda_Itens", "frm_Ordem_Servico_Produtos"}.SelectMany(Function(j) {"Preço: " & j & " 12,00 tabela 92", "Item: " & j & " CD_TABELA_PRECO 92,00, VL_UNITARIO 12,00"}).
                    SequenceEqual(Textos.Where(Function(t) t.StartsWith("Preço: ") OrElse t.StartsWith("Item: "))), String.Join(vbLf, Textos))
    End Sub
End Class

Imports Xunit

''' <summary>
''' Lots behind the licence check (Programa): with the company's lot control on, a note's item takes
''' its lot from the lot consult (frm_Consulta_Estoque_Lotes, opened by the items window's "Lote"),
''' is saved, and the invoiced note takes its quantity off the lot's stock.
''' </summary>
Public Class LotesTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    ' The ERP's part: lot 7001 of product 1 registered with 10 in stock in the branch; the company's
    ' lot control on.
    Private Shared Sub Preparar()
        Desfazer()
        VendaTests.Banco().Execute("UPDATE DBO.TBL_EMPRESAS SET X_USA_CONTROLE_LOTES = true WHERE CD_EMPRESA = 1")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_LOTES (CD_LOTE, DS_LOTE, CD_MATERIAL, DT_VENCIMENTO) VALUES (7001, 'LOTE 7001', 1, '2099-12-31')")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_LOTES (CD_ORIGEM, CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, CD_LOTE, NR_ENTRADA, NR_SAIDA) VALUES (0, 0, 1, 1, 1, 7001, 10, 0)")
    End Sub

    Private Shared Sub Desfazer()
        VendaTests.Banco().Execute("UPDATE DBO.TBL_EMPRESAS SET X_USA_CONTROLE_LOTES = false WHERE CD_EMPRESA = 1")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_LOTES WHERE CD_LOTE = 7001")
        VendaTests.Banco().Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS SET CD_LOTE = NULL WHERE CD_LOTE = 7001")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_LOTES WHERE CD_LOTE = 7001")
    End Sub

    ' A note (customer 20, cash) with one item of product 1, its lot chosen with Enter on the lot
    ' consult's first row, quantity 3, invoiced with F2's NF-e button.
    Private Shared Sub Vender(Logon As Form)
        Preparar()
        NotasTests.Preparar_Sefaz()
        NotasTests.Quando("frm_Notas_Faturamento",
            Sub(Nota)
                ClientesTests.Tecla(Nota, "Cd_Novo")
                For Each Par In {({"txt_Cliente", "20"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_Tipo_NFe", "1"}), ({"txt_Frete", "9"}), ({"txt_SerieNF", "1"})}
                    NotasTests.Digitar(Nota, Par(0), Par(1))
                Next
                ClientesTests.Tecla(Nota, "Cd_Salvar")
                Dim Codigo = NotasTests.Campo(Nota, "lbl_Cod").Text
                NotasTests.Quando("frm_Notas_Faturamento_Itens",
                    Sub(Itens)
                        ClientesTests.Tecla(Itens, "Cd_Novo")
                        NotasTests.Digitar(Itens, "txt_Produto", "1")
                        NotasTests.Digitar(Itens, "txt_CME", "20")
                        NotasTests.Digitar(Itens, "txt_Vendedor", "3")
                        NotasTests.Quando("frm_Consulta_Estoque_Lotes",
                            Sub(Lotes)
                                Dim Grade = CType(NotasTests.Campo(Lotes, "dgv_Estoque"), DataGridView)
                                Programa.Anotar("Listado: " & String.Join(", ", Grade.Rows.Cast(Of DataGridViewRow).Select(Function(l) l.Cells("CD_LOTE").Value & " " & l.Cells("NR_ESTOQUE").Value)))
                                Grade.CurrentCell = Grade.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Lotes, {New KeyEventArgs(Keys.Enter)})
                            End Sub)
                        CType(NotasTests.Campo(Itens, "btn_Lote"), Button).PerformClick()
                        Application.DoEvents()
                        Programa.Anotar("Lote: " & NotasTests.Campo(Itens, "txt_Lote").Text & " " & NotasTests.Campo(Itens, "lbl_Lote").Text)
                        NotasTests.Digitar(Itens, "txt_NrQuantidade", "3")
                        NotasTests.Digitar(Itens, "txt_VlUnitario", "10,00")
                        ClientesTests.Tecla(Itens, "Cd_Salvar")
                        NotasTests.AnotarErros(Itens)
                        NotasTests.Fechar(Itens)
                    End Sub)
                NotasTests.Botao(Nota, "btn_Detalhamento_Itens").PerformClick()
                VendaTests.AnotarLinhas("Item: ", "SELECT CD_MATERIAL, CD_LOTE, NR_QUANTIDADE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Codigo)
                Programa.Sim.Add("Atenção!!! A Forma de Pagamento Utilizada não Configurada para Gerar Parcelas Financeiras." & vbCrLf & vbCrLf & "Confirma Continuar Emissão da Nota?")
                Programa.Sim.Add("Confirma FATURAR o Lançamento Cód.: " & Codigo & "?")
                NotasTests.Botao(Nota, "btn_NFE").PerformClick()
                VendaTests.AnotarLinhas("Nota: ", "SELECT CD_STATUS FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo)
                VendaTests.AnotarLinhas("Estoque: ", "SELECT NR_ESTOQUE FROM DBO.SEL_MATERIAIS_ESTOQUE_LOTES WHERE CD_LOTE = 7001 AND CD_FILIAL = 1")
                NotasTests.Fechar(Nota)
            End Sub)
        Try
            NotasTests.AbrirNotas()
        Finally
            NotasTests.Relogio.Dispose()
            Programa.Sim.Clear()
            NotasTests.Desfazer_Sefaz()
            Desfazer()
        End Try
    End Sub

    ' The lot is listed with its stock, handed back to the item, saved with it, and the invoiced
    ' note's 3 leave 7 of the lot's 10.
    <Fact>
    Public Sub Lote_EscolhidoNoItem_FaturadoBaixaOEstoqueDoLote()
        Dim Textos = Programa.Executar(AddressOf Vender)
        ' The lot's checks in the items window (its data, its expiry) show no error.
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: "))
        Assert.Contains("Listado: 7001 10,0000", Textos)
        Assert.Contains("Lote: 7001 LOTE 7001", Textos)
        Assert.Contains("Item: CD_MATERIAL 1,00, CD_LOTE 7001,00, NR_QUANTIDADE 3,00", Textos)
        Assert.Contains("Nota: CD_STATUS 2,00", Textos)
        Assert.Contains("Estoque: NR_ESTOQUE 7,00", Textos)
    End Sub
End Class

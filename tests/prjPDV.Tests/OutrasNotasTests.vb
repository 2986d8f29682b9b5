Imports System.Reflection
Imports Xunit

''' <summary>
''' Other notes (NF-e Outras Notas) typed in frm_Outras_Notas behind the licence check, opened from
''' frm_Principal's menu (Cadastros, NF-e Outras Notas) as a user opens it: the header typed and saved,
''' two items added through frm_Outras_Notas_Itens, and what the program wrote read back.
''' </summary>
Public Class OutrasNotasTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Const Todos As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    Private Shared Function Campo(Janela As Form, Nome As String) As Control
        Return Janela.Controls.Find(Nome, True).Single()
    End Function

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
        Dim Provedor = CType(If(GetType(prj_PDV.frm_Principal).GetField("ErrorProvider", Todos)?.GetValue(Programa.Principal()), GetType(prj_PDV.frm_Principal).GetProperty("ErrorProvider", Todos).GetValue(Programa.Principal())), ErrorProvider)
        Dim Pilha As New Stack(Of Control)({Janela})
        Do While Pilha.Count > 0
            Dim c = Pilha.Pop()
            If Provedor.GetError(c) <> "" Then Programa.Anotar("Campo: " & c.Name & " " & Provedor.GetError(c))
            For Each f As Control In c.Controls
                Pilha.Push(f)
            Next
        Loop
    End Sub

    ' The window closed as the user closes it (Sair); one that stays open is noted and dropped.
    Friend Shared Sub Fechar(Janela As Form)
        Janela.Close()
        If Not Janela.IsDisposed AndAlso Janela.Visible Then
            Programa.Anotar("Aberta: " & Janela.Name)
            Janela.Dispose()
        End If
    End Sub

    ' Each step runs once the window it names is shown and its Load is over, posted so that the
    ' timer keeps ticking in the dialogs the step opens; a window no step expects is noted and closed.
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
                                     Dim Pilha = New Diagnostics.StackTrace().GetFrames().Select(Function(q) q.GetMethod().Name).ToList()
                                     Dim Impressao = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frm_Configuracoes_Impressao" AndAlso f.Visible)
                                     If Impressao IsNot Nothing AndAlso Not Pilha.Contains("frm_Configuracoes_Impressao_Load") Then
                                         Relogio.Stop()
                                         CType(Campo(Impressao, "X_Grafica"), RadioButton).Checked = True
                                         CType(Campo(Impressao, "X_Video"), RadioButton).Checked = True
                                         CType(Campo(Impressao, "btn_Imprimir"), Button).PerformClick()
                                         Relogio.Start()
                                     End If
                                     For Each Outra In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal AndAlso Not Esperadas.Contains(f.Name) AndAlso f.Name.StartsWith("frm_") AndAlso f.Name <> "frm_Erros" AndAlso Not Pilha.Contains(f.Name & "_Load")).ToArray()
                                         Programa.Anotar("Janela: " & Outra.Name)
                                         Outra.Close()
                                     Next
                                     If Passos.Count = 0 Then Return
                                     Dim Janela = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = Passos.Peek().Key AndAlso f.Visible)
                                     If Janela Is Nothing OrElse Pilha.Contains(Janela.Name & "_Load") OrElse Pilha.Contains(Janela.Name & "_Shown") Then Return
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

    ' The window opened from the main window's menu, with the branch holding 100 of products 1 and 2 and 500
    ' of product 20 (the product's own registered stock is 100; an earlier class's notes may have
    ' moved them).
    Friend Shared Sub Abrir()
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 2, 20)")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL, VL_CUSTO_MEDIO) VALUES (1, 1, 1, 100, 6), (1, 1, 2, 100, 3), (1, 1, 20, 500, 6)")
        Programa.Principal().Show()
        GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Configurar_Impressao").SetValue(Nothing, True)
        Seguir()
        CType(GetType(prj_PDV.frm_Principal).GetProperty("mnu_Cadastros_NFe_Outras", Todos).GetValue(Programa.Principal()), ToolStripItem).PerformClick()
    End Sub

    ' An item typed in frm_Outras_Notas_Itens and saved: product, nature (by default 20), the seed's seller,
    ' quantity and unit price.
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

    ' The header (the document type, by default 1, the customer, wallet, payment form, NF-e type and purpose 1, no
    ' freight, series 1) saved, then two items: 4 x 12,50 of product 20 (ICMS 18 %) and 1 x 8,00 of product 1.
    Friend Shared Function NotaComDoisItens(Nota As Form, Cliente As String, Forma As String, Optional Tipo As String = "1", Optional Natureza As String = "20", Optional Carteira As String = "1") As String
        ClientesTests.Tecla(Nota, "Cd_Novo")
        Digitar(Nota, "txt_TipoDoc", Tipo)
        Digitar(Nota, "txt_Entidade", Cliente)
        Digitar(Nota, "txt_Carteira", Carteira)
        Digitar(Nota, "txt_FrPagto", Forma)
        Digitar(Nota, "txt_Tipo_NFe", "1")
        Digitar(Nota, "txt_Finalidade_NFe", "1")
        Digitar(Nota, "txt_Frete", "9")
        Digitar(Nota, "txt_SerieNF", "1")
        ClientesTests.Tecla(Nota, "Cd_Salvar")
        Dim Codigo = Campo(Nota, "lbl_Cod").Text
        Programa.Anotar("Entidade: " & Campo(Nota, "lbl_Entidade").Text)
        Quando("frm_Outras_Notas_Itens", Sub(Itens)
                                             Item(Itens, "20", "4", "12,50", Natureza)
                                             Item(Itens, "1", "1", "8,00", Natureza)
                                             Programa.Anotar("Grade: " & CType(Campo(Itens, "dgv_Detalhamento"), DataGridView).Rows.Count & ", total " & Campo(Itens, "ed_TotalVl_Produtos").Text & ", ICMS " & Campo(Itens, "ed_TotalVl_ICMS").Text)
                                             Fechar(Itens)
                                         End Sub)
        Botao(Nota, "btn_Detalhamento_Itens").PerformClick()
        VendaTests.AnotarLinhas("Item: ", "SELECT CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL, DS_CFOP, VL_BASE_ICMS, VL_ICMS FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = " & Val(Codigo) & " ORDER BY CD_ITEM")
        VendaTests.AnotarLinhas("Total: ", "SELECT NR_ITENS, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, VL_TOTAL FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Codigo))
        Return Codigo
    End Function

    Private Shared Sub Itens(Logon As Form)
        VendaTests.Banco().Execute("UPDATE DBO.TBL_TIPO_DOCUMENTOS SET X_VALOR_UNITARIO_RATEIO = true WHERE CD_TIPODOCUMENTO = 1")
        Quando("frm_Outras_Notas", Sub(Nota)
                                        Dim Codigo = NotaComDoisItens(Nota, "20", "1")
                                        ' Freight typed after the items and saved, then changed with insurance, other costs and a
                                        ' discount and saved again, then the type's additional value (unit-value apportionment) saved.
                                        For Each Valores In {({"5,00", "0,00", "0,00", "0,00", "0,00"}), ({"3,00", "2,00", "1,50", "1,00", "0,00"}), ({"3,00", "2,00", "1,50", "1,00", "3,00"})}
                                            ClientesTests.Tecla(Nota, "Cd_Editar")
                                            For Each Caixa In {"txt_VlFrete_NF", "txt_VlSeguro", "txt_VlOutras", "txt_VlDesconto", "txt_VlAdicionalUnitario"}.Select(Function(c, i) ({c, Valores(i)}))
                                                Digitar(Nota, Caixa(0), Caixa(1))
                                            Next
                                            ClientesTests.Tecla(Nota, "Cd_Salvar")
                                            VendaTests.AnotarLinhas("Frete: ", "SELECT VL_FRETE, VL_TOTAL FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Codigo))
                                            VendaTests.AnotarLinhas("Rateio: ", "SELECT VL_UNITARIO, VL_TOTAL, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO, VL_BASE_ICMS FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = " & Val(Codigo) & " ORDER BY CD_ITEM")
                                            Programa.Anotar("Tela: " & Campo(Nota, "ed_VlTotalNF").Text)
                                        Next
                                        VendaTests.AnotarLinhas("Cfop: ", "SELECT SUM(VL_CONTABIL) AS VL_CONTABIL FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS_CFOP WHERE CD_LANCAMENTO = " & Val(Codigo))
                                        Copiada(Nota, False)
                                        Fechar(Nota)
                                    End Sub)
        Try
            Abrir()
        Finally
            VendaTests.Banco().Execute("UPDATE DBO.TBL_TIPO_DOCUMENTOS SET X_VALOR_UNITARIO_RATEIO = false WHERE CD_TIPODOCUMENTO = 1")
            Relogio.Dispose()
        End Try
    End Sub

    ' The items window saves two items (their CFOP, ICMS base and ICMS computed by the database for the
    ' nature and the customer) and the note gets their totals; both windows close.
    <Fact>
    Public Sub OutraNota_DoisItensComTotais()
        Dim Textos = Programa.Executar(AddressOf Itens)
        Assert.Equal({"Item: CD_MATERIAL 20,00, NR_QUANTIDADE 4,00, VL_TOTAL 50,00, DS_CFOP 5102, VL_BASE_ICMS 50,00, VL_ICMS 9,00",
                      "Item: CD_MATERIAL 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 8,00, DS_CFOP 5102, VL_BASE_ICMS 8,00, VL_ICMS 0,00"}, Textos.Where(Function(t) t.StartsWith("Item: ")))
        Assert.Contains("Total: NR_ITENS 2,00, VL_PRODUTOS 58,00, VL_BASE_ICMS 58,00, VL_ICMS 9,00, VL_TOTAL 58,00", Textos)
        Assert.Contains("Grade: 2, total 8,00, ICMS 0,00", Textos)
        ' The stored total and the window's follow the freight each time it is saved; the header's charges and discount
        ' are shared over the items by their value (into their ICMS base), and the additional value 3,00 into their prices.
        Assert.Equal({"Frete: VL_FRETE 5,00, VL_TOTAL 63,00", "Tela: 63,00", "Frete: VL_FRETE 3,00, VL_TOTAL 63,50", "Tela: 63,50", "Frete: VL_FRETE 3,00, VL_TOTAL 66,50", "Tela: 66,50"},
                     Textos.Where(Function(t) t.StartsWith("Frete: ") OrElse t.StartsWith("Tela: ")))
        Assert.Equal({"Rateio: VL_UNITARIO 12,50, VL_TOTAL 50,00, VL_FRETE 4,31, VL_SEGURO 0,00, VL_OUTRAS 0,00, VL_DESCONTO_RATEADO 0,00, VL_BASE_ICMS 54,31",
                      "Rateio: VL_UNITARIO 8,00, VL_TOTAL 8,00, VL_FRETE 0,69, VL_SEGURO 0,00, VL_OUTRAS 0,00, VL_DESCONTO_RATEADO 0,00, VL_BASE_ICMS 8,69",
                      "Rateio: VL_UNITARIO 12,50, VL_TOTAL 50,00, VL_FRETE 2,59, VL_SEGURO 1,72, VL_OUTRAS 1,29, VL_DESCONTO_RATEADO 0,86, VL_BASE_ICMS 54,74",
                      "Rateio: VL_UNITARIO 8,00, VL_TOTAL 8,00, VL_FRETE 0,41, VL_SEGURO 0,28, VL_OUTRAS 0,21, VL_DESCONTO_RATEADO 0,14, VL_BASE_ICMS 8,76",
                      "Rateio: VL_UNITARIO 13,15, VL_TOTAL 52,59, VL_FRETE 2,59, VL_SEGURO 1,72, VL_OUTRAS 1,29, VL_DESCONTO_RATEADO 0,86, VL_BASE_ICMS 57,33",
                      "Rateio: VL_UNITARIO 8,41, VL_TOTAL 8,41, VL_FRETE 0,41, VL_SEGURO 0,28, VL_OUTRAS 0,21, VL_DESCONTO_RATEADO 0,14, VL_BASE_ICMS 9,17"}, Textos.Where(Function(t) t.StartsWith("Rateio: ")))
        ' The tax integration's CFOP rows sum to the note's total.
        Assert.Contains("Cfop: VL_CONTABIL 66,50", Textos)
        ' Its copy has its totals, and each of the copy's items opens in the items window with its cost (at the average cost, 6).
        Assert.Equal({"Copia: NR_ITENS 2,00, VL_PRODUTOS 61,00, VL_BASE_ICMS 66,50, VL_TOTAL 66,50", "Copia: NR_ITENS 2,00, VL_PRODUTOS 61,00, VL_BASE_ICMS 66,50, VL_TOTAL 66,50"}, Textos.Where(Function(t) t.StartsWith("Copia: ")))
        Assert.Equal({"Aberto: PRODUTO PADRAO, custo 6,0000", "Aberto: PARAFUSO SEXTAVADO, custo 24,0000"}, Textos.Where(Function(t) t.StartsWith("Aberto: ")))
        ' The rate typed again converts the item's pre-calculation cost (1,50) once more, not the cost already converted.
        Assert.Equal({"Pre-calculo: 3,00"}, Textos.Where(Function(t) t.StartsWith("Pre-calculo: ")))
        ' The header names the customer with its CPF, IE, city and state.
        Assert.Contains("Entidade: CLIENTE NOTA FISCAL  CNPJ: 123.456.789-09  INSC. ESTADUAL: ISENTO  -  SAO PAULO/SP", Textos)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Aberta: ") OrElse t.StartsWith("Falha: ") OrElse t.StartsWith("Campo: "))
    End Sub

    ' An entry note (the service orders' entry type 5, the purchases' wallet 2 and form 5) whose item's
    ' product is chosen in the product search ("...": by its name, Enter on its row), then 4 x 12,50
    ' under the purchase nature (10) saved.
    Private Shared Sub Entrada_Buscada(Logon As Form)
        Quando("frm_Outras_Notas", Sub(Nota)
                                        ClientesTests.Tecla(Nota, "Cd_Novo")
                                        For Each Caixa In {({"txt_TipoDoc", "5"}), ({"txt_Entidade", "20"}), ({"txt_Carteira", "2"}), ({"txt_FrPagto", "5"}), ({"txt_Tipo_NFe", "1"}), ({"txt_Finalidade_NFe", "1"}), ({"txt_Frete", "9"}), ({"txt_SerieNF", "1"})}
                                            Digitar(Nota, Caixa(0), Caixa(1))
                                        Next
                                        ClientesTests.Tecla(Nota, "Cd_Salvar")
                                        Dim Codigo = Campo(Nota, "lbl_Cod").Text
                                        Quando("frm_Outras_Notas_Itens", Sub(Itens)
                                                                             ClientesTests.Tecla(Itens, "Cd_Novo")
                                                                             Quando("frm_PesqMateriais", Sub(Pesquisa)
                                                                                                            CType(Campo(Pesquisa, "cmb_Campos"), ComboBox).SelectedIndex = 1
                                                                                                            Campo(Pesquisa, "txt_Texto").Text = "PRODUTO PADRAO"
                                                                                                            Dim Pesquisar = Pesquisa.GetType().GetProperty("btn_Pesquisar", Todos).GetValue(Pesquisa)
                                                                                                            If TypeOf Pesquisar Is ToolStripItem Then CType(Pesquisar, ToolStripItem).PerformClick() Else CType(Pesquisar, Button).PerformClick()
                                                                                                            Dim Grade = CType(Campo(Pesquisa, "dgv_Pesquisa"), DataGridView)
                                                                                                            Grade.CurrentCell = Grade.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                                                                                            GetType(Control).GetMethod("OnKeyDown", Todos).Invoke(Grade, {New KeyEventArgs(Keys.Enter)})
                                                                                                            Fechar(Pesquisa)
                                                                                                        End Sub)
                                                                             CType(Campo(Itens, "btn_Produto"), Button).PerformClick()
                                                                             Programa.Anotar("Produto: " & Campo(Itens, "txt_Produto").Text & " | " & Campo(Itens, "lbl_Produto").Text & " | " & Campo(Itens, "lbl_Unidade").Text)
                                                                             Digitar(Itens, "txt_CME", "10")
                                                                             Digitar(Itens, "txt_Vendedor", "3")
                                                                             Digitar(Itens, "txt_NrQuantidade", "4")
                                                                             Digitar(Itens, "txt_VlUnitario", "12,50")
                                                                             ClientesTests.Tecla(Itens, "Cd_Salvar")
                                                                             AnotarErros(Itens)
                                                                             Fechar(Itens)
                                                                         End Sub)
                                        Botao(Nota, "btn_Detalhamento_Itens").PerformClick()
                                        VendaTests.AnotarLinhas("Item: ", "SELECT CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = " & Val(Codigo))
                                        Fechar(Nota)
                                    End Sub)
        Abrir()
        Relogio.Dispose()
    End Sub

    ' The product search hands the product back into the items window (its code, name and unit), and
    ' the entry note keeps the branch's entry decimals: 4 x 12,50 is 50,00.
    <Fact>
    Public Sub OutraNota_Entrada_ProdutoDaBuscaECentavos()
        Dim Textos = Programa.Executar(AddressOf Entrada_Buscada)
        Assert.False(Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Aberta: ") OrElse t.StartsWith("Falha: ") OrElse t.StartsWith("Campo: ")), String.Join(vbLf, Textos))
        Assert.Contains("Produto: 1 | PRODUTO PADRAO | UN", Textos)
        Assert.Contains("Item: CD_MATERIAL 1,00, DS_MATERIAL PRODUTO PADRAO, NR_QUANTIDADE 4,00, VL_UNITARIO 12,50, VL_TOTAL 50,00", Textos)
    End Sub

    ' A note with two items (with a header discount given, a third item of 2 x 3,00 of product 2 or the one given, and the discount, freight 2,50 and
    ' other costs 0,70 saved) invoiced with the NF-e button (its number and key, its XML signed and sent to SEFAZ's stand-in on this machine, its answer kept), its DANFE printed to the viewer, and the
    ' branch's stock read back with the rows the PAF check finds altered; its code is returned.
    Friend Shared Function Emitida(Nota As Form, Cliente As String, Forma As String, Optional Tipo As String = "1", Optional Natureza As String = "20", Optional Carteira As String = "1", Optional Desconto As String = "", Optional Produto As String = "2") As String
        Dim Codigo = NotaComDoisItens(Nota, Cliente, Forma, Tipo, Natureza, Carteira)
        If Desconto <> "" Then
            Quando("frm_Outras_Notas_Itens", Sub(Itens)
                                                 Item(Itens, Produto, "2", "3,00", Natureza)
                                                 Fechar(Itens)
                                             End Sub)
            Botao(Nota, "btn_Detalhamento_Itens").PerformClick()
            ClientesTests.Tecla(Nota, "Cd_Editar")
            Digitar(Nota, "txt_VlDesconto", Desconto)
            Digitar(Nota, "txt_VlFrete_NF", "2,50")
            Digitar(Nota, "txt_VlOutras", "0,70")
            ClientesTests.Tecla(Nota, "Cd_Salvar")
            VendaTests.AnotarLinhas("Rateio: ", "SELECT VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = " & Val(Codigo) & " ORDER BY CD_ITEM")
            VendaTests.AnotarLinhas("Rateio: ", "SELECT VL_TOTAL FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Codigo))
        End If
        If Tipo = "2" Then
            ' Its instalments generated in their window from the payment form's days, which is closed.
            Quando("frm_Outras_Notas_Parcelas", Sub(Parcelas)
                                                    Botao(Parcelas, "btn_GerarParcelas").PerformClick()
                                                    Programa.Nao.Add("Lançamento Financeiro de  Outras Notas não salvo." & vbCr & "Salvar Registro?")
                                                    Parcelas.Close()
                                                End Sub)
            Botao(Nota, "btn_Detalhamento_Parcelas").PerformClick()
            VendaTests.AnotarLinhas("Parcela: ", "SELECT P.NR_PARCELA, P.DT_VENCIMENTO::date - N.DT_EMISSAO::date AS NR_DIAS, P.VL_PARCELA FROM DBO.TBL_NOTAS_EMITIDAS_PARCELAS P JOIN DBO.TBL_NOTAS_EMITIDAS N ON N.CD_NOTA = P.CD_NOTA WHERE N.CD_NOTA = " & Val(Codigo) & " ORDER BY P.NR_PARCELA")
        End If
        Programa.Sim.Add("Confirma FATURAR o Lançamento Cód.: " & Codigo & "?")
        Botao(Nota, "btn_NFE").PerformClick()
        VendaTests.AnotarLinhas("Nfe: ", "SELECT CD_STATUS, LENGTH(NR_CHAVE_NFE), CD_STATUS_NFE_RETORNO, DS_STATUS_NFE_RETORNO, LENGTH(NR_PROTOCOLO_NFE) FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Codigo))
        Dim Chave = CStr(VendaTests.Banco().Execute("SELECT NR_CHAVE_NFE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Codigo)).Fields(0).Value)
        Programa.Anotar("Assinada: " & (Chave <> "" AndAlso NotasTests.Assinatura_Confere(Chave)))
        Programa.Anotar("Enviada: " & NotasTests.Pedidos.Any(Function(p) p.Contains("<enviNFe") AndAlso p.Contains("Id=""NFe" & Chave & """")))
        Programa.Anotar("Tela: " & Campo(Nota, "ed_Status_NFE").Text)
        ' The NF-e's recipient and total as the program wrote them (NFe\<key>-nfe.xml).
        Dim Xml As New Xml.XmlDocument
        Xml.Load(IO.Path.Combine(NotasTests.Pasta, "NFe", Chave & "-nfe.xml"))
        For Each Tag In {"CPF", "CNPJ", "vFrete", "vSeg", "vDesc", "vOutro", "vNF", "vPag"}
            Programa.Anotar("Xml: " & Tag & " " & String.Join(" ", Xml.GetElementsByTagName(Tag).Cast(Of Xml.XmlNode).Select(Function(x) x.InnerText)))
        Next
        VendaTests.AnotarLinhas("Estoque: ", "SELECT CD_MATERIAL, NR_ESTOQUE_DISPONIVEL FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 20) ORDER BY CD_MATERIAL")
        NotasTests.AnotarAlterados()
        Botao(Nota, "btn_VisualizarDanfe").PerformClick()
        VendaTests.AnotarLinhas("Danfe: ", "SELECT D.NR_DOCUMENTO = N.NR_DOCUMENTO AS X_NUMERO, D.DS_CLIENTE, D.NR_CPFCNPJ_CLIENTE, D.NR_IE_CLIENTE, D.NR_CHAVE_NFE = N.NR_CHAVE_NFE AS X_CHAVE, D.VL_ICMS, D.VL_TOTAL FROM DBO.TMP_NFE_DANFE D JOIN DBO.TBL_NOTAS_EMITIDAS N ON N.CD_NOTA = D.CD_LANCAMENTO WHERE D.CD_LANCAMENTO = " & Val(Codigo))
        VendaTests.AnotarLinhas("Danfe: ", "SELECT CD_MATERIAL, DS_CFOP, NR_QUANTIDADE, VL_TOTAL, VL_ICMS FROM DBO.TMP_NFE_DANFE_PRODUTOS_SERVICOS WHERE CD_LANCAMENTO = " & Val(Codigo) & " ORDER BY CD_ITEM")
        Return Codigo
    End Function

    Private Shared Sub Emitir(Logon As Form)
        Emitir(Logon, "1", "2,00")
    End Sub

    ' Paid with Forma, with the header discount given; the instalments that invoicing makes are read.
    Private Shared Sub Emitir(Logon As Form, Forma As String, Desconto As String)
        NotasTests.Preparar_Sefaz()
        Dim Licenca = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Nfe_Licenca")
        Licenca.SetValue(Nothing, "True")
        Dim Codigo As String = ""
        Quando("frm_Outras_Notas", Sub(Nota)
                                        Codigo = Emitida(Nota, "20", Forma, Desconto:=Desconto)
                                        VendaTests.AnotarLinhas("Parcela: ", "SELECT NR_PARCELA, VL_PARCELA FROM DBO.TBL_NOTAS_EMITIDAS_PARCELAS WHERE CD_NOTA = " & Val(Codigo) & " ORDER BY NR_PARCELA")
                                        Fechar(Nota)
                                    End Sub)
        Try
            Abrir()
        Finally
            If Forma <> "1" Then
                VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_NOTA_EMITIDA = " & Val(Codigo) & ")")
                VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_NOTA_EMITIDA = " & Val(Codigo))
            End If
            Licenca.SetValue(Nothing, "")
            Relogio.Dispose()
            Programa.Sim.Clear()
            Programa.Nao.Clear()
            NotasTests.Desfazer_Sefaz()
        End Try
    End Sub

    ' A CPF customer's note of three items with a header discount of 2,00, freight 2,50 and other costs 0,70: invoiced, signed and authorised
    ' with no error window, its NF-e's items carrying their stored shares of the freight, discount and other costs (vFrete, vDesc, vOutro;
    ' not spread again, which parts the last two by a cent), their sums the header's, and its vNF and vPag the stored total, its DANFE
    ' printed from its note and items, and the branch's stock moved by its quantities from what it held.
    <Fact>
    Public Sub OutraNota_Nfe_FaturaEnviaEImprime()
        Dim Textos = Programa.Executar(AddressOf Emitir)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Aberta: ") OrElse t.StartsWith("Falha: "))
        Assert.Contains("Nfe: CD_STATUS 2,00, LENGTH 44,00, CD_STATUS_NFE_RETORNO 100,00, DS_STATUS_NFE_RETORNO Autorizado o uso da NF-e, LENGTH 15,00", Textos)
        Assert.Contains("Assinada: True", Textos)
        Assert.Contains("Enviada: True", Textos)
        Assert.Contains("Tela: 100 : Autorizado o uso da NF-e", Textos)
        Assert.Equal({"Rateio: VL_FRETE 1,95, VL_SEGURO 0,00, VL_OUTRAS 0,55, VL_DESCONTO_RATEADO 1,56", "Rateio: VL_FRETE 0,32, VL_SEGURO 0,00, VL_OUTRAS 0,08, VL_DESCONTO_RATEADO 0,25",
                      "Rateio: VL_FRETE 0,23, VL_SEGURO 0,00, VL_OUTRAS 0,07, VL_DESCONTO_RATEADO 0,19", "Rateio: VL_TOTAL 65,20"}, Textos.Where(Function(t) t.StartsWith("Rateio: ")))
        Assert.Equal({"Xml: CPF 12345678909", "Xml: CNPJ 11222333000181", "Xml: vFrete 1.95 0.32 0.23 2.50", "Xml: vSeg 0.00", "Xml: vDesc 1.56 0.25 0.19 2.00", "Xml: vOutro 0.55 0.08 0.07 0.70",
                      "Xml: vNF 65.20", "Xml: vPag 65.20"}, Textos.Where(Function(t) t.StartsWith("Xml: ")))
        Assert.Matches("^Impresso: rpt\\Grafico\\rel_DanfeRetrato\.lay; \{TMP_NFE_DANFE\.CD_LANCAMENTO\} = [0-9]+ AND \{TMP_NFE_DANFE\.CD_USUARIO\} = 1; pdv@localhost/pdv$", Textos.Last(Function(t) t.StartsWith("Impresso: ")))
        Assert.Equal({"Danfe: X_NUMERO True, DS_CLIENTE CLIENTE NOTA FISCAL, NR_CPFCNPJ_CLIENTE 123.456.789-09, NR_IE_CLIENTE ISENTO, X_CHAVE True, VL_ICMS 9,17, VL_TOTAL 65,20",
                      "Danfe: CD_MATERIAL 20,00, DS_CFOP 5102, NR_QUANTIDADE 4,00, VL_TOTAL 50,00, VL_ICMS 9,17",
                      "Danfe: CD_MATERIAL 1,00, DS_CFOP 5102, NR_QUANTIDADE 1,00, VL_TOTAL 8,00, VL_ICMS 0,00",
                      "Danfe: CD_MATERIAL 2,00, DS_CFOP 5102, NR_QUANTIDADE 2,00, VL_TOTAL 6,00, VL_ICMS 0,00"}, Textos.Where(Function(t) t.StartsWith("Danfe: ")))
        Assert.Equal({"Estoque: CD_MATERIAL 1,00, NR_ESTOQUE_DISPONIVEL 99,00", "Estoque: CD_MATERIAL 20,00, NR_ESTOQUE_DISPONIVEL 496,00"}, Textos.Where(Function(t) t.StartsWith("Estoque: ")))
    End Sub

    ' A CNPJ and IE customer's note of the credit sale's type (2), paid with the instalment form (3):
    ' its instalments, its NF-e's recipient, and the receivable title its invoice makes.
    Private Shared Sub Emitir_A_Prazo(Logon As Form)
        NotasTests.Preparar_Sefaz()
        Dim Licenca = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Nfe_Licenca")
        Licenca.SetValue(Nothing, "True")
        Dim Codigo As String = ""
        Quando("frm_Outras_Notas", Sub(Nota)
                                        Codigo = Emitida(Nota, "21", "3", "2")
                                        VendaTests.AnotarLinhas("Titulo: ", "SELECT T.CD_CLIENTE, T.CD_FORMA_PAGAMENTO, T.NR_PARCELAS, T.VL_TITULO, P.NR_PARCELA, P.VL_PARCELA FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER T JOIN DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS P ON P.CD_LANCAMENTO = T.CD_LANCAMENTO WHERE T.CD_NOTA_EMITIDA = " & Val(Codigo) & " ORDER BY P.NR_PARCELA")
                                        Fechar(Nota)
                                    End Sub)
        Try
            Abrir()
        Finally
            Licenca.SetValue(Nothing, "")
            ' Its receivable is taken away, as the other tests' titles are (the receivables' tests list the open ones).
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_NOTA_EMITIDA = " & Val(Codigo) & ")")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_NOTA_EMITIDA = " & Val(Codigo))
            Relogio.Dispose()
            Programa.Sim.Clear()
            Programa.Nao.Clear()
            NotasTests.Desfazer_Sefaz()
        End Try
    End Sub

    <Fact>
    Public Sub OutraNota_APrazo_ParcelasETitulo()
        Dim Textos = Programa.Executar(AddressOf Emitir_A_Prazo)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Aberta: ") OrElse t.StartsWith("Falha: "))
        ' The form's days (30 and 60) from the emission, the note's total split between them.
        Assert.Equal({"Parcela: NR_PARCELA 1,00, NR_DIAS 30,00, VL_PARCELA 29,00", "Parcela: NR_PARCELA 2,00, NR_DIAS 60,00, VL_PARCELA 29,00"}, Textos.Where(Function(t) t.StartsWith("Parcela: ")))
        Assert.Contains("Nfe: CD_STATUS 2,00, LENGTH 44,00, CD_STATUS_NFE_RETORNO 100,00, DS_STATUS_NFE_RETORNO Autorizado o uso da NF-e, LENGTH 15,00", Textos)
        Assert.Contains("Xml: CNPJ 11222333000181 33444555000181", Textos)
        Assert.Contains(Textos, Function(t) t.StartsWith("Danfe: X_NUMERO True, DS_CLIENTE COMERCIO CONTRIBUINTE LTDA, NR_CPFCNPJ_CLIENTE 33.444.555/0001-81, NR_IE_CLIENTE 110.042.490.114"))
        Assert.Equal({"Titulo: CD_CLIENTE 21,00, CD_FORMA_PAGAMENTO 3,00, NR_PARCELAS 2,00, VL_TITULO 58,00, NR_PARCELA 1,00, VL_PARCELA 29,00",
                      "Titulo: CD_CLIENTE 21,00, CD_FORMA_PAGAMENTO 3,00, NR_PARCELAS 2,00, VL_TITULO 58,00, NR_PARCELA 2,00, VL_PARCELA 29,00"}, Textos.Where(Function(t) t.StartsWith("Titulo: ")))
    End Sub

    ' Paid with the instalment form (3) and no instalments typed, invoicing splits the note's 65,19 in two, the odd cent on the first.
    <Fact>
    Public Sub OutraNota_ParcelasDoFaturamento_SomamOTotal()
        Dim Textos = Programa.Executar(Sub(Logon) Emitir(Logon, "3", "2,01"))
        Assert.Equal({"Parcela: NR_PARCELA 1,00, VL_PARCELA 32,60", "Parcela: NR_PARCELA 2,00, VL_PARCELA 32,59"}, Textos.Where(Function(t) t.StartsWith("Parcela: ")))
    End Sub

    ' A credit note's instalments generated (2 x 29,00), two more saved and the last one deleted: the
    ' note's 58,00 spread again over the three left (the branch set to recalculation method 1).
    Private Shared Sub Parcela_Excluida(Logon As Form)
        Quando("frm_Outras_Notas", Sub(Nota)
                                        Dim Codigo = NotaComDoisItens(Nota, "21", "3", "2")
                                        Quando("frm_Outras_Notas_Parcelas", Sub(Parcelas)
                                                                                Botao(Parcelas, "btn_GerarParcelas").PerformClick()
                                                                                For Each Dias In {90, 120}
                                                                                    ClientesTests.Tecla(Parcelas, "Cd_Novo")
                                                                                    ItensTests.Digitar(Parcelas, "txt_VlParcela", "10,00")
                                                                                    ItensTests.Digitar(Parcelas, "txt_DtVencimento", Date.Today.AddDays(Dias).ToString("dd/MM/yyyy"))
                                                                                    ClientesTests.Tecla(Parcelas, "Cd_Salvar")
                                                                                Next
                                                                                ClientesTests.Tecla(Parcelas, "Cd_Editar")
                                                                                Programa.Sim.Add("Confirma Exclusão Parcela Nr. : 4?")
                                                                                ClientesTests.Tecla(Parcelas, "Cd_Excluir")
                                                                                Programa.Nao.Add("Lançamento Financeiro de  Outras Notas não salvo." & vbCr & "Salvar Registro?")
                                                                                Fechar(Parcelas)
                                                                            End Sub)
                                        Botao(Nota, "btn_Detalhamento_Parcelas").PerformClick()
                                        VendaTests.AnotarLinhas("Parcela: ", "SELECT NR_PARCELA, VL_PARCELA FROM DBO.TBL_NOTAS_EMITIDAS_PARCELAS WHERE CD_NOTA = " & Val(Codigo) & " ORDER BY NR_PARCELA")
                                        Fechar(Nota)
                                    End Sub)
        Try
            Abrir()
        Finally
            Relogio.Dispose()
            Programa.Sim.Clear()
            Programa.Nao.Clear()
        End Try
    End Sub

    ' 58,00 over three is 19,33 with one cent left, which goes to the first instalment only.
    <Fact>
    Public Sub OutraNota_ParcelaExcluida_RestanteSomaOTotal()
        Dim Textos = Programa.Executar(AddressOf Parcela_Excluida)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Aberta: ") OrElse t.StartsWith("Falha: "))
        Assert.Equal({"Parcela: NR_PARCELA 1,00, VL_PARCELA 19,34", "Parcela: NR_PARCELA 2,00, VL_PARCELA 19,33", "Parcela: NR_PARCELA 3,00, VL_PARCELA 19,33"}, Textos.Where(Function(t) t.StartsWith("Parcela: ")))
    End Sub

    ' The note loaded copied (Copiar): the copy's totals, then in its items window each item of the copy
    ' opened from the grid (its cost shown) and, if asked, the first one deleted; the totals read again.
    Private Shared Sub Copiada(Nota As Form, Excluir As Boolean)
        Programa.Sim.Add("Confirma Copiar Registro Atual?")
        Botao(Nota, "btn_Copiar").PerformClick()
        ' The ERP's pre-calculation cost of the copy's items (no window of prjPDV writes it).
        VendaTests.Banco().Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS SET VL_CUSTO_UNITARIO_PRE_CALCULO = 1.5 WHERE CD_NOTA = " & Val(Campo(Nota, "lbl_Cod").Text))
        Dim Copia = "SELECT NR_ITENS, VL_PRODUTOS, VL_BASE_ICMS, VL_TOTAL FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Campo(Nota, "lbl_Cod").Text)
        VendaTests.AnotarLinhas("Copia: ", Copia)
        Quando("frm_Outras_Notas_Itens", Sub(Itens)
                                             Dim Grade = CType(Campo(Itens, "dgv_Detalhamento"), DataGridView)
                                             For Each Linha In {1, 0}
                                                 Grade.CurrentCell = Grade.Rows(Linha).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                                 GetType(Control).GetMethod("OnDoubleClick", Todos).Invoke(Grade, {EventArgs.Empty})
                                                 Programa.Anotar("Aberto: " & Campo(Itens, "lbl_Produto").Text & ", custo " & Campo(Itens, "ed_TotalVl_Custo_Operacao").Text)
                                             Next
                                             ' The pre-calculation import at the rate 2 typed in the input box, twice.
                                             Dim Cotacao As New Timer With {.Interval = 200}
                                             AddHandler Cotacao.Tick, Sub()
                                                                          Dim Caixa = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = "Cotação da Moeda")
                                                                          If Caixa Is Nothing Then Return
                                                                          Caixa.Controls.OfType(Of TextBox)().Single().Text = "2"
                                                                          Caixa.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                                                      End Sub
                                             Cotacao.Start()
                                             Botao(Itens, "btn_ImportarPreCalculo").PerformClick()
                                             Botao(Itens, "btn_ImportarPreCalculo").PerformClick()
                                             Cotacao.Dispose()
                                             Programa.Anotar("Pre-calculo: " & Campo(Itens, "lbl_VlCusto_Unitario_PreCalculo").Text)
                                             If Excluir Then
                                                 Programa.Sim.Add("Confirma Exclusão do Item : " & Campo(Itens, "lbl_Produto").Text & "?")
                                                 ClientesTests.Tecla(Itens, "Cd_Editar")
                                                 ClientesTests.Tecla(Itens, "Cd_Excluir")
                                                 Programa.Anotar("Grade: " & Grade.Rows.Count & ", total " & Campo(Itens, "ed_TotalVl_Produtos").Text)
                                                 Programa.Nao.Add("Lançamento Itens Outras Notas não salvo." & vbCr & "Salvar Registro?")
                                             End If
                                             Fechar(Itens)
                                         End Sub)
        Botao(Nota, "btn_Detalhamento_Itens").PerformClick()
        VendaTests.AnotarLinhas("Copia: ", Copia)
    End Sub

    ' An exit note and an entry one (type 5, purchase nature 10, wallet 2, form 5) invoiced, then each
    ' reopened and cancelled with the cancel button on the seed's NF-e settings; the rows the exports
    ' read of the exit one, and the stock with its kardex's last balance. The exit one's product 20 stands
    ' on two items (a third of 2 x 3,00, with no discount; the settings allow an item twice).
    Private Shared Sub Cancelar(Logon As Form)
        NotasTests.Preparar_Sefaz()
        Dim Licenca = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Nfe_Licenca")
        Licenca.SetValue(Nothing, "True")
        Dim Duplicado = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Permitir_Item_Duplicado")
        Duplicado.SetValue(Nothing, True)
        Quando("frm_Outras_Notas", Sub(Nota)
                                        Dim Codigos = {({"1", "1", "20", "1", "0,00"}), ({"5", "5", "10", "2", ""})}.Select(Function(Dados) Emitida(Nota, "20", Dados(0), Dados(1), Dados(2), Dados(3), Dados(4), "20")).ToArray()
                                        For Each Codigo In Codigos
                                            Quando("frm_PesqOutras_Notas", Sub(Notas)
                                                                                CType(Campo(Notas, "cmb_Campos"), ComboBox).SelectedIndex = 0
                                                                                Campo(Notas, "txt_Texto").Text = CStr(Val(Codigo))
                                                                                ClientesTests.Menu(Notas, "btn_Pesquisar")
                                                                                ClientesTests.Menu(Notas, "btn_MultiSelecao")
                                                                            End Sub)
                                            ClientesTests.Tecla(Nota, "Cd_Pesquisar")
                                            Programa.Sim.Add("A NF-e também será Cancelada sendo Impossível Desfazer o Processo! Confirma? " & Campo(Nota, "ed_Documento").Text & "?")
                                            Programa.Nao.Add("Enviar Email com o Protocolo de Cancelamento para o Destinatário? " & Campo(Nota, "ed_Documento").Text & "?")
                                            Botao(Nota, "btn_CancelaNF").PerformClick()
                                            VendaTests.AnotarLinhas("Cancelada: ", "SELECT CD_STATUS, CD_STATUS_NFE_RETORNO FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Codigo))
                                            NotasTests.AnotarAlterados()
                                            VendaTests.AnotarLinhas("Devolvido: ", "SELECT E.CD_MATERIAL, E.NR_ESTOQUE_DISPONIVEL, (SELECT K.NR_SALDO FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE K WHERE K.CD_EMPRESA = 1 AND K.CD_FILIAL = 1 AND K.CD_MATERIAL = E.CD_MATERIAL ORDER BY K.CD_CONTADOR DESC LIMIT 1) AS NR_SALDO FROM DBO.TBL_MATERIAIS_ESTOQUE E WHERE E.CD_EMPRESA = 1 AND E.CD_FILIAL = 1 AND E.CD_MATERIAL IN (1, 20) ORDER BY E.CD_MATERIAL")
                                            VendaTests.AnotarLinhas("Exportada: ", "SELECT S.CD_STATUS, (SELECT COUNT(*) FROM DBO.SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS_CANCELADAS C WHERE C.NR_DOCUMENTO = S.NR_DOCUMENTO::integer) AS NR_SINTEGRA FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS S WHERE S.CD_NOTA = " & Val(Codigo))
                                        Next
                                        Copiada(Nota, True)
                                        Fechar(Nota)
                                    End Sub)
        Try
            Abrir()
        Finally
            Licenca.SetValue(Nothing, "")
            Duplicado.SetValue(Nothing, False)
            Relogio.Dispose()
            Programa.Sim.Clear()
            Programa.Nao.Clear()
            NotasTests.Desfazer_Sefaz()
        End Try
    End Sub

    ' SEFAZ's 101 for each, the note cancelled (status 4) with no error window; the exit one reaches the
    ' tax integration with status 4 (sent as cancelled, amounts zeroed) and Sintegra's cancelled records 50 (one per rate).
    <Fact>
    Public Sub OutraNota_Nfe_SaidaEEntradaCanceladas()
        Dim Textos = Programa.Executar(AddressOf Cancelar)
        Assert.False(Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Aberta: ") OrElse t.StartsWith("Falha: ")), String.Join(vbLf, Textos))
        Assert.Equal({"Cancelada: CD_STATUS 4,00, CD_STATUS_NFE_RETORNO 101,00", "Cancelada: CD_STATUS 4,00, CD_STATUS_NFE_RETORNO 101,00"}, Textos.Where(Function(t) t.StartsWith("Cancelada: ")))
        Assert.Equal({"Exportada: CD_STATUS 4,00, NR_SINTEGRA 2,00"}, Textos.Where(Function(t) t.StartsWith("Exportada: ")))
        ' The stock rows' hashes match them after each invoice and cancel.
        Assert.Equal(Enumerable.Repeat("Alterados: ", 4), Textos.Where(Function(t) t.StartsWith("Alterados: ")))
        ' Each note gives back the stock of both its products (100 of product 1 and 500 of 20 before both; the exit
        ' one's cancel leaves the entry's 1 and 4), and the balance of the entry's later kardex lines follows the exit's
        ' (the lines before both notes are an earlier test's).
        Assert.Equal({"Devolvido: CD_MATERIAL 1,00, NR_ESTOQUE_DISPONIVEL 101,00, NR_SALDO 101,00", "Devolvido: CD_MATERIAL 20,00, NR_ESTOQUE_DISPONIVEL 504,00, NR_SALDO 504,00",
                      "Devolvido: CD_MATERIAL 1,00, NR_ESTOQUE_DISPONIVEL 100,00", "Devolvido: CD_MATERIAL 20,00, NR_ESTOQUE_DISPONIVEL 500,00"},
                     Textos.Where(Function(t) t.StartsWith("Devolvido: ")).Select(Function(t, i) If(i < 2, t, t.Remove(t.IndexOf(", NR_SALDO")))))
        ' The cancelled entry note copied: both items of the copy open, one is deleted, and the copy's totals follow.
        Assert.Equal({"Aberto: PRODUTO PADRAO, custo 6,0000", "Aberto: PARAFUSO SEXTAVADO, custo 24,0000", "Grade: 1, total 8,00"}, Textos.Where(Function(t) t.StartsWith("Aberto: ") OrElse t.StartsWith("Grade: 1")))
        Assert.Equal({"Copia: NR_ITENS 2,00, VL_PRODUTOS 58,00, VL_BASE_ICMS 0,00, VL_TOTAL 58,00", "Copia: NR_ITENS 1,00, VL_PRODUTOS 8,00, VL_BASE_ICMS 0,00, VL_TOTAL 8,00"}, Textos.Where(Function(t) t.StartsWith("Copia: ")))
    End Sub

End Class

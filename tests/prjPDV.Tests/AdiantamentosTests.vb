Imports System.Reflection
Imports Xunit

''' <summary>
''' A customer's advance made in the program's windows behind the licence check (Programa): a sale
''' note invoiced in cash (frm_Notas_Faturamento), returned whole by an other note of the return
''' type (9) that takes the sale note from its search and is invoiced; the return refunds the
''' customer an advance, which the customer's advances search (frm_Clientes) lists and lets choose.
''' </summary>
Public Class AdiantamentosTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Const Todos As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    ' The search window searched (its Pesquisar button) and the rows it lists in the column Coluna
    ' noted; the one holding Escolha there is chosen with Enter, else the window is closed.
    Private Shared Sub Escolher(Pesquisa As Form, Coluna As String, Escolha As String)
        Dim Botao = Pesquisa.GetType().GetProperty("btn_Pesquisar", Todos)?.GetValue(Pesquisa)
        If TypeOf Botao Is ToolStripItem Then CType(Botao, ToolStripItem).PerformClick() Else CType(Botao, Button)?.PerformClick()
        Dim Grade = CType(Pesquisa.Controls.Find("dgv_Pesquisa", True).Single(), DataGridView)
        Dim Linhas = Grade.Rows.Cast(Of DataGridViewRow).ToList()
        Programa.Anotar(Pesquisa.Name & ": " & String.Join(", ", Linhas.Select(Function(l) l.Cells(Coluna).Value)))
        Dim Linha = Linhas.FirstOrDefault(Function(l) CStr(l.Cells(Coluna).Value) = Escolha)
        If Linha Is Nothing Then
            Pesquisa.Close()
            Return
        End If
        Grade.CurrentCell = Linha.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
        GetType(Control).GetMethod("OnKeyDown", Todos).Invoke(Grade, {New KeyEventArgs(Keys.Return)})
        Programa.Anotar("Escolhida: " & Pesquisa.Name & If(Pesquisa.Visible, " aberta", " fechada"))
    End Sub

    Private Shared Sub Devolver(Logon As Form)
        Dim Venda = ""
        Dim Devolucao = ""
        NotasTests.Preparar_Sefaz()
        Try
            ' The sale: the note window's two items (2 x 10,00 of product 1, 2,5 x 10,20 of product 20)
            ' for customer 20, in cash, invoiced (its cash entry of 45,50).
            NotasTests.Quando("frm_Notas_Faturamento", Sub(Nota)
                                                           Venda = CStr(GetType(NotasTests).GetMethod("Faturar", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {Nota, "", "2"}))
                                                           NotasTests.Fechar(Nota)
                                                       End Sub)
            NotasTests.AbrirNotas()
            NotasTests.Relogio.Dispose()
            Programa.Sim.Clear()
            ' The return: its type typed in a new other note and left opens the sale notes' search, where
            ' the sale is chosen; the note imported, its NF-e fields typed, saved and invoiced.
            OutrasNotasTests.Quando("frm_Outras_Notas", Sub(Nota)
                                                            ClientesTests.Tecla(Nota, "Cd_Novo")
                                                            NotasTests.Digitar(Nota, "txt_TipoDoc", "9")
                                                            NotasTests.Campo(Nota, "txt_Entidade").Focus()
                                                            Application.DoEvents()
                                                            Devolucao = NotasTests.Campo(Nota, "lbl_Cod").Text
                                                            VendaTests.AnotarLinhas("Devolução: ", "SELECT CD_ENTIDADE, CD_NOTA_FATURAMENTO_IMPORTADA = " & Val(Venda) & " AS X_VENDA, VL_TOTAL FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Devolucao))
                                                            VendaTests.AnotarLinhas("Item: ", "SELECT CD_MATERIAL, CD_CME, NR_QUANTIDADE, VL_TOTAL FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = " & Val(Devolucao) & " ORDER BY CD_MATERIAL")
                                                            NotasTests.Digitar(Nota, "txt_Tipo_NFe", "1")
                                                            NotasTests.Digitar(Nota, "txt_Frete", "9")
                                                            NotasTests.Digitar(Nota, "txt_SerieNF", "1")
                                                            ClientesTests.Tecla(Nota, "Cd_Salvar")
                                                            NotasTests.AnotarErros(Nota)
                                                            Programa.Sim.Add("Confirma FATURAR o Lançamento Cód.: " & Devolucao & "?")
                                                            NotasTests.Botao(Nota, "btn_NFE").PerformClick()
                                                            OutrasNotasTests.Fechar(Nota)
                                                        End Sub)
            OutrasNotasTests.Quando("frm_PesqNotas_Faturamento", Sub(Pesquisa) Escolher(Pesquisa, "CD_LANCAMENTO", Venda))
            OutrasNotasTests.Abrir()
            OutrasNotasTests.Relogio.Dispose()
        Finally
            Programa.Sim.Clear()
            NotasTests.Desfazer_Sefaz()
        End Try
        Dim Referente = "Adiantamento Referente NF Devolução Nr. " & CStr(VendaTests.Banco().Execute("SELECT NR_DOCUMENTO FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Devolucao)).Fields(0).Value) & " - Lancamento: " & Devolucao
        VendaTests.AnotarLinhas("Adiantamento: ", "SELECT CD_ENTIDADE, CD_CONTA_CORRENTE_ENTRADA, CD_CONTA_CORRENTE_SAIDA, VL_ENTRADA, DS_REFERENTE = '" & Referente & "' AS X_NOTA FROM DBO.TBL_ENTIDADES_ADIANTAMENTOS WHERE CD_ENTIDADE = 20")
        ' The customer found in its window, its advances button clicked.
        ClientesTests.NaJanela("frm_PesqAdiantamentos_Entidade", Sub(Pesquisa)
                                                                       Programa.Anotar(ClientesTests.Texto(Pesquisa, "lbl_VlSaldo"))
                                                                       Escolher(Pesquisa, "DS_REFERENTE", Referente)
                                                                   End Sub)
        Dim Clientes = ClientesTests.Janela("frm_Clientes")
        Try
            ClientesTests.Abrir(Clientes)
            ClientesTests.Digitar(Clientes, "txt_Codigo", "20")
            CType(Clientes.GetType().GetProperty("btn_Adiantamentos", Todos).GetValue(Clientes), ToolStripItem).PerformClick()
            ClientesTests.Fechar(Clientes)
        Finally
            ' The customer is left with no advance, as the seed has it (PesquisasTests searches its advances).
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ENTIDADES_ADIANTAMENTOS WHERE CD_ENTIDADE = 20")
        End Try
    End Sub

    ' The return imports the sale's two items under the return nature (40) and, invoiced, refunds the
    ' sale's cash entry (45,50) from the branch's return account (1) as the customer's advance (its
    ' account 20); the customer's advances search lists it with its balance and closes on its choice.
    <Fact>
    Public Sub DevolucaoDeVenda_GeraAdiantamentoListadoNoCliente()
        Dim Textos = Programa.Executar(AddressOf Devolver)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Falha: ") OrElse t.StartsWith("Exceção: ") OrElse t.StartsWith("Campo: "))
        Assert.Contains("Devolução: CD_ENTIDADE 20,00, X_VENDA True, VL_TOTAL 45,50", Textos)
        Assert.Equal({"Item: CD_MATERIAL 1,00, CD_CME 40,00, NR_QUANTIDADE 2,00, VL_TOTAL 20,00",
                      "Item: CD_MATERIAL 20,00, CD_CME 40,00, NR_QUANTIDADE 2,50, VL_TOTAL 25,50"}, Textos.Where(Function(t) t.StartsWith("Item: ")))
        Assert.Equal({"Adiantamento: CD_ENTIDADE 20,00, CD_CONTA_CORRENTE_ENTRADA 1,00, CD_CONTA_CORRENTE_SAIDA 20,00, VL_ENTRADA 45,50, X_NOTA True"}, Textos.Where(Function(t) t.StartsWith("Adiantamento: ")))
        Assert.Contains("Saldo: 45,50", Textos)
        Assert.Contains("Escolhida: frm_PesqAdiantamentos_Entidade fechada", Textos)
    End Sub

End Class

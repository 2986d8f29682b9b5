Imports System.Reflection
Imports Xunit

''' <summary>
''' Pre-sales, quotes (DAV) and service orders (DAV-OS) of two items of the seed's product, written
''' to the database as their windows write them, then, behind the licence check: printed from their
''' windows into the Crystal stand-in (the report file, selection formula and logon the viewer is
''' given, noted by Programa), and two pre-sales merged (frm_Mesclar_PreVenda) into one that is
''' imported into a sale with Ctrl+F3. Everything written is deleted.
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
                                     If New Diagnostics.StackTrace().GetFrames().Any(Function(q) {Janela.Name & "_Load", Janela.Name & "_Shown"}.Contains(q.GetMethod().Name)) Then Return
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

    ' Two pre-sales of customer 20, merged from the import window's Mesclar: the customer typed,
    ' searched, each pre-sale double-clicked and Ratear clicked; the new pre-sale's code comes back
    ' in the import window, confirmed, and its items sold on a receipt, which is paid and deleted.
    Private Shared Sub Mesclar(Logon As Form)
        Dim Primeira = PreVenda("1", "10"), Segunda = PreVenda("2.5", "10.2")
        Dim Nova As Object = Nothing
        Try
            Quando("frm_Importar_Pre_Venda", Sub(Importar)
                                                 Clicar(Importar, "btn_Mesclar")
                                                 Nova = ClientesTests.Texto(Importar, "txt_Codigo")
                                                 Programa.Anotar("Nova: " & CStr(Nova))
                                                 Clicar(Importar, "btn_Confirmar")
                                             End Sub)
            Quando("frm_Mesclar_PreVenda", Sub(Mesclagem)
                                               ClientesTests.Digitar(Mesclagem, "txt_Entidade", "20")
                                               Clicar(Mesclagem, "btn_Pesquisar")
                                               Dim Grade = CType(Mesclagem.Controls.Find("dgv_PreVenda", True).Single(), DataGridView)
                                               For Each Linha As DataGridViewRow In Grade.Rows
                                                   Grade.CurrentCell = Linha.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                                   GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
                                               Next
                                               Clicar(Mesclagem, "btn_Ratear")
                                           End Sub)
            Dim Principal = Programa.Principal()
            Principal.Show()
            VendaTests.Tecla(Principal, New KeyEventArgs(Keys.Control Or Keys.F3))
            Application.DoEvents()
            If Not IsNumeric(Nova) Then Return
            VendaTests.AnotarLinhas("Mesclada: ", "SELECT CD_PRE_VENDA, X_PRE_VENDA_MESCLADA FROM DBO.TBL_PDV_PRE_VENDA WHERE CD_PRE_VENDA IN (" & Primeira & ", " & Segunda & ") ORDER BY CD_PRE_VENDA")
            VendaTests.AnotarLinhas("Aberto: ", "SELECT CD_PRE_VENDA FROM DBO.TBL_PDV WHERE CD_STATUS = 1 AND CD_PRE_VENDA <> " & CStr(Nova))
            Dim Cupom = Valor("SELECT MAX(CD_PDV) FROM DBO.TBL_PDV WHERE CD_PRE_VENDA = " & CStr(Nova))
            If Cupom Is Nothing OrElse IsDBNull(Cupom) Then Return
            VendaTests.AnotarLinhas("Item: ", "SELECT CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & CStr(Cupom) & " ORDER BY CD_ITEM")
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
            ApagarPreVendas(Primeira & ", " & Segunda & If(IsNumeric(Nova), ", " & CStr(Nova), ""))
        End Try
    End Sub

    ' The merged pre-sale holds both pre-sales' items, which are marked merged; Ctrl+F3 sells them.
    <Fact>
    Public Sub PreVendas_Mescladas_ImportadasComCtrlF3()
        Dim Textos = Programa.Executar(AddressOf Mesclar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Falha: "))
        Assert.Contains(Textos, Function(t) t.StartsWith("Nova Pré-Venda Gerada Com Sucesso. Código Gerado: "))
        Assert.Equal({"Mesclada: X_PRE_VENDA_MESCLADA True", "Mesclada: X_PRE_VENDA_MESCLADA True"}, Textos.Where(Function(t) t.StartsWith("Mesclada: ")).Select(Function(t) "Mesclada: " & t.Substring(t.IndexOf("X_"))))
        Assert.Equal({"Item: CD_MATERIAL 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00", "Item: CD_MATERIAL 1,00, NR_QUANTIDADE 2,50, VL_TOTAL 25,50"},
                     Textos.Where(Function(t) t.StartsWith("Item: ")).OrderBy(Function(t) t))
        Assert.Contains("Fechado: CD_STATUS 2,00, VL_TOTAL_CUPOM 35,50", Textos)
        ' The merged ones, imported and cancelled as the till registers them, leave no receipt open.
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Aberto: ") OrElse t.StartsWith("CUPOM FISCAL ABERTO"))
    End Sub

End Class

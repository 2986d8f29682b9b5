Imports System.Diagnostics
Imports System.IO
Imports Xunit

''' <summary>
''' The fiscal printer stand-in of stubs/ecf-printer, started as ./start.sh starts it, with
''' PririroFiscal.xml pointing at it in a folder of its own that becomes the working folder, where
''' frm_Principal's load builds the printer (ImpressoraFiscal.Construir).
''' </summary>
Public NotInheritable Class ImpressoraNoStandIn
    Implements IDisposable

    Private ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "prjPDV.Tests")

    Public Sub New()
        Dim Raiz As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.."))
        ' A new printer: no fiscal memory of earlier runs, and no receipt 001 kept open.
        For Each Arquivo In {"memoria.json", "cupomFiscal.bin", "bemafi32.gt"}
            File.Delete(Path.Combine(Pasta, Arquivo))
        Next
        Dim Inicio As Process = Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(Raiz, "stubs/ecf-printer/start.sh") & """ """ & Pasta & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Porta As String = Inicio.StandardOutput.ReadLine()
        Inicio.WaitForExit()
        Directory.SetCurrentDirectory(Pasta)
        File.WriteAllText("PririroFiscal.xml", "<PririroFiscal><Configuracao><Porta>" & Porta & "</Porta></Configuracao></PririroFiscal>")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("bash", "-c ""kill $(cat '" & Pasta & "/printer.pid')""").WaitForExit()
    End Sub
End Class

''' <summary>
''' A sale through frm_Principal's own routines, begun behind the licence check: the main window
''' shown as frm_Logon shows it once the licence is granted, on an NFC-e till (config_pdv.xml model
''' 9, register 1 in conexao.xml); a bar code read opens the receipt (Abrir_Cupom_Global) and sells
''' the item (Vender_Item_Global); F5 and Enter on the amount pay it in cash and close it
''' (Terminar_Venda_Global); what was written is read back from the database and then deleted.
''' </summary>
Public Class VendaTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    ' The window's controls are Friend to prjPDV.exe.
    Friend Shared Function Membro(Principal As Form, Nome As String) As Object
        Return GetType(prj_PDV.frm_Principal).GetProperty(Nome, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(Principal)
    End Function

    ' The program's connection (ConexaoBd.CnBanco), opened by the login.
    Friend Shared Function Banco() As ADODB.Connection
        Return CType(GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.ConexaoBd").GetField("CnBanco").GetValue(Nothing), ADODB.Connection)
    End Function

    ' A key pressed on a control of the window, raised through the control's own event.
    Friend Shared Sub Tecla(Controle As Control, Argumentos As EventArgs)
        GetType(Control).GetMethod(If(TypeOf Argumentos Is KeyEventArgs, "OnKeyDown", "OnKeyPress"), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Controle, {Argumentos})
    End Sub

    ' One line per row of a query on the program's connection.
    Friend Shared Sub AnotarLinhas(Rotulo As String, Sql As String)
        Dim Linhas As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
        Linhas.Open(Sql, Banco())
        Do Until Linhas.EOF
            Programa.Anotar(Rotulo & String.Join(", ", Enumerable.Range(0, Linhas.Fields.Count).Select(Function(i) Linhas.Fields(i).Name & " " & String.Format("{0:0.00}", Linhas.Fields(i).Value))))
            Linhas.MoveNext()
        Loop
        Linhas.Close()
    End Sub

    ' The seed's product is read by its bar code and Enter pressed in the code box, as the operator
    ' does; the receipt opens on the first item. F5 totals it, the payment panel offers the seed's
    ' cash method with the total as amount; 20,00 is typed and Enter pays and closes the receipt.
    Private Shared Sub Vender(Logon As Form)
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        CType(Membro(Principal, "txt_Codigo_Barra"), TextBox).Text = "7891234567895"
        GetType(prj_PDV.frm_Principal).GetMethod("txt_Codigo_Barra_KeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(Principal, {Membro(Principal, "txt_Codigo_Barra"), New KeyPressEventArgs(ChrW(Keys.Enter))})
        Dim Cupom As String = Membro(Principal, "st_PDV").Text
        Programa.Anotar("Cupom: " & Cupom)
        If Not IsNumeric(Cupom) Then Return
        Try
            Dim Itens As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
            Itens.Open("SELECT P.CD_CLIENTE, P.CD_STATUS, I.CD_MATERIAL, I.DS_MATERIAL, I.NR_QUANTIDADE, I.VL_TOTAL FROM DBO.TBL_PDV P INNER JOIN DBO.TBL_PDV_ITENS I ON I.CD_PDV = P.CD_PDV WHERE P.CD_PDV = " & Cupom, Banco())
            Do Until Itens.EOF
                Programa.Anotar(String.Format("Item: material {0} {1}, quantidade {2:0.###}, total {3:0.00}, cliente {4}, status {5}",
                                              Itens.Fields("CD_MATERIAL").Value, Itens.Fields("DS_MATERIAL").Value, CDec(Itens.Fields("NR_QUANTIDADE").Value),
                                              CDec(Itens.Fields("VL_TOTAL").Value), Itens.Fields("CD_CLIENTE").Value, Itens.Fields("CD_STATUS").Value))
                Itens.MoveNext()
            Loop
            Itens.Close()
            ' The product's nature of operation is at company level (TBL_MATERIAIS_CME_EMPRESA, CME 1): the item
            ' keeps its code and its description as TBL_CME holds it.
            AnotarLinhas("Natureza: ", "SELECT I.CD_CME, I.DS_CME = C.DS_CME AS X_DESCRICAO FROM DBO.TBL_PDV_ITENS I JOIN DBO.TBL_CME C ON C.CD_CME = I.CD_CME WHERE I.CD_PDV = " & Cupom)
            Tecla(Principal, New KeyEventArgs(Keys.F5))
            Programa.Anotar("Pagamento: " & CType(Membro(Principal, "cmb_FormaPagamento"), ComboBox).Text & " " & CType(Membro(Principal, "txt_VlPagar"), TextBox).Text)
            CType(Membro(Principal, "txt_VlPagar"), TextBox).Text = "20,00"
            Tecla(CType(Membro(Principal, "txt_VlPagar"), TextBox), New KeyPressEventArgs(ChrW(Keys.Enter)))
            AnotarLinhas("Fechado: ", "SELECT CD_STATUS, VL_TOTAL_CUPOM, VL_TROCO, CD_FORMA_PAGAMENTO, NR_TIPO_NFE, X_CUPOM_CONTINGENCIA, NR_CHAVE_NFE FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
            AnotarLinhas("Pago: ", "SELECT CD_FORMA_PAGAMENTO, VL_PAGAMENTO, VL_TROCO FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS WHERE CD_PDV = " & Cupom)
        Finally
            Banco().Execute("DELETE FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS WHERE CD_PDV = " & Cupom)
            Banco().Execute("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & Cupom)
            Banco().Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
        End Try
    End Sub

    ' The receipt opens (status 1) for the till's default customer (2, CONSUMIDOR FINAL), with the
    ' product at its sale price. Paid with 20,00 in cash it is finished (status 2) with its total,
    ' the change and the payment row; with no SEFAZ address the NFC-e goes into contingency
    ' (NR_TIPO_NFE 9), pending, with no key yet; the window then closes with no open receipt.
    <Fact>
    Public Sub CodigoDeBarras_VendeItemEFechaCupomEmDinheiro()
        Dim Textos = Programa.Executar(AddressOf Vender)
        ' Neither the load nor the sale nor its DANFE reported an error (Mono's menus, which attach to
        ' a dialog that disposed itself, are no error of the program).
        Dim Erros = Textos.Where(Function(t) t.StartsWith("Erro: ") OrElse (t.StartsWith("Exceção: ") AndAlso Not t.Contains("ToolStripDropDown.OnHandleCreated")))
        Assert.True(Not Erros.Any(), String.Join(vbLf, Erros))
        Assert.Contains(Textos, Function(t) t.StartsWith("Cupom: ") AndAlso IsNumeric(t.Substring(7)) AndAlso CLng(t.Substring(7)) > 0)
        Assert.Equal({"Item: material 1 PRODUTO PADRAO, quantidade 1, total 10,00, cliente 2, status 1"}, Textos.Where(Function(t) t.StartsWith("Item: ")))
        Assert.Equal({"Natureza: CD_CME 1,00, X_DESCRICAO True"}, Textos.Where(Function(t) t.StartsWith("Natureza: ")))
        Assert.Contains("Pagamento: 1 - DINHEIRO 10,00", Textos)
        Assert.Equal({"Fechado: CD_STATUS 2,00, VL_TOTAL_CUPOM 10,00, VL_TROCO 10,00, CD_FORMA_PAGAMENTO 1,00, NR_TIPO_NFE 9,00, X_CUPOM_CONTINGENCIA True, NR_CHAVE_NFE ",
                      "Pago: CD_FORMA_PAGAMENTO 1,00, VL_PAGAMENTO 20,00, VL_TROCO 10,00"}, Textos.Where(Function(t) t.StartsWith("Fechado: ") OrElse t.StartsWith("Pago: ")))
        Assert.DoesNotContain("CUPOM FISCAL ABERTO! FINALIZE OU CANCELE O CUPOM", Textos)
    End Sub

    ' The product search of a till with no shortcut of its own (the seed's), Ctrl+F5 in the code
    ' box: the product searched by name, Enter on the found row hands it back to the till, which
    ' sells it as if read.
    Private Shared Sub Pesquisar(Logon As Form)
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        Dim Codigo = CType(Membro(Principal, "txt_Codigo_Barra"), TextBox)
        Principal.ActiveControl = Codigo
        ClientesTests.NaJanela("frm_PesqMateriais", Sub(f)
                                                        CType(f.Controls.Find("cmb_Campos", True).Single(), ComboBox).SelectedIndex = 1
                                                        Dim Texto = f.Controls.Find("txt_Texto", True).Single()
                                                        Texto.Text = "PRODUTO PADRAO"
                                                        Tecla(Texto, New KeyEventArgs(Keys.Enter))
                                                        Dim Grade = CType(f.Controls.Find("dgv_Pesquisa", True).Single(), DataGridView)
                                                        Programa.Anotar("Achados: " & Grade.RowCount)
                                                        Tecla(Grade, New KeyEventArgs(Keys.Enter))
                                                        Programa.Anotar("Código: " & Codigo.Text)
                                                    End Sub)
        Tecla(Principal, New KeyEventArgs(Keys.Control Or Keys.F5))
        ' The Enter the search queues for the code box (SendKeys): Mono hands it to the active X
        ' window, which a window of the test's run is not, so it is pressed as it arrives.
        GetType(prj_PDV.frm_Principal).GetMethod("txt_Codigo_Barra_KeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(Principal, {Codigo, New KeyPressEventArgs(ChrW(Keys.Enter))})
        Dim Cupom As String = Membro(Principal, "st_PDV").Text
        Try
            AnotarLinhas("Vendido: ", "SELECT CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & Val(Cupom))
        Finally
            For Each Tabela In {"TBL_PDV_ITENS", "TBL_PDV"}
                Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Val(Cupom))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub Pesquisa_CtrlF5EscolheEVendeOProduto()
        Dim Textos = Programa.Executar(AddressOf Pesquisar)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ")), String.Join(vbLf, Textos))
        Assert.Contains("Aberta: Consulta Tabela de Produtos", Textos)
        Assert.Contains("Código: 7891234567895", Textos)
        Assert.Equal({"Vendido: CD_MATERIAL 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00"}, Textos.Where(Function(t) t.StartsWith("Vendido: ")))
    End Sub

End Class

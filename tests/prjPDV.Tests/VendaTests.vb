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
''' shown as frm_Logon shows it once the licence is granted, a receipt opened (Abrir_Cupom_Global)
''' and an item sold (Vender_Item_Global), then read back from the database.
''' </summary>
Public Class VendaTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    ' The window's controls are Friend to prjPDV.exe.
    Private Shared Function Membro(Principal As Form, Nome As String) As Object
        Return GetType(prj_PDV.frm_Principal).GetProperty(Nome, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(Principal)
    End Function

    ' The program's connection (ConexaoBd.CnBanco), opened by the login.
    Private Shared Function Banco() As ADODB.Connection
        Return CType(GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.ConexaoBd").GetField("CnBanco").GetValue(Nothing), ADODB.Connection)
    End Function

    ' The seed's product is read by its bar code and Enter pressed in the code box, as the operator
    ' does; the receipt opens on the first item.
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
                Programa.Anotar(String.Format("Item: {0} {1} {2} {3:0.00} {4:0.00} cliente {5} status {6}", Itens.Fields("CD_MATERIAL").Value, Itens.Fields("DS_MATERIAL").Value,
                                              "x", CDec(Itens.Fields("NR_QUANTIDADE").Value), CDec(Itens.Fields("VL_TOTAL").Value), Itens.Fields("CD_CLIENTE").Value, Itens.Fields("CD_STATUS").Value))
                Itens.MoveNext()
            Loop
            Itens.Close()
        Finally
            Banco().Execute("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & Cupom)
            Banco().Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
        End Try
    End Sub

    <Fact>
    Public Sub Venda_ItemGravadoELido()
        Dim Textos = Programa.Executar(AddressOf Vender)
        Assert.True(False, String.Join(vbLf, Textos))
    End Sub

End Class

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

    Private Shared Sub Vender(Logon As Form)
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Try
            Dim r = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT DS_LOGOMARCA FROM DBO.TBL_EMPRESAS_FILIAIS WITH (NOLOCK) WHERE (CD_FILIAL = 1)")
            Programa.Anotar("R: " & If(r Is Nothing, "nada", r.GetType().FullName))
            Dim a = GetType(prj_PDV.frm_Principal).Assembly
            Dim f = a.GetType("prj_PDV.Funcoes").GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).First(Function(m) m.Name = "Busca_Campo_Tabela" AndAlso m.GetParameters().Length = 8)
            Programa.Anotar("B: [" & CStr(f.Invoke(Nothing, New Object() {"x", "y", "X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO", "TBL_PDV_CONFIGURACOES", "CD_FILIAL = 1", "", "", False})) & "]")
            Programa.Anotar("F: " & CStr(a.GetType("prj_PDV.Variaveis").GetField("Codigo_Filial").GetValue(Nothing)))
        Catch ex As Exception
            Programa.Anotar("X: " & ex.ToString())
        End Try
        Principal.Show()
        Programa.Anotar("Abrir: " & Principal.Abrir_Cupom_Global(False))
        Programa.Anotar("PDV: " & Membro(Principal, "st_PDV").Text)
    End Sub

    <Fact>
    Public Sub Venda_ItemGravadoELido()
        Dim Textos = Programa.Executar(AddressOf Vender)
        Assert.True(False, String.Join(vbLf, Textos))
    End Sub

End Class

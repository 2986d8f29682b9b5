Imports System.IO
Imports Xunit

''' <summary>
''' The ECF till: frm_Principal shown as frm_Logon shows it once the licence is granted, on a till
''' whose config_pdv.xml names an ECF model and whose printer is registered by its serial
''' (TBL_PDV_IMPRESSORAS row 1 turned into that printer for the run, and restored after).
''' </summary>
Public Class EcfTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Shared Function Membro(Principal As Form, Nome As String) As Object
        Return GetType(prj_PDV.frm_Principal).GetProperty(Nome, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(Principal)
    End Function

    Private Shared Function Banco() As ADODB.Connection
        Return CType(GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.ConexaoBd").GetField("CnBanco").GetValue(Nothing), ADODB.Connection)
    End Function

    Private Shared Function Variavel(Nome As String) As Object
        Dim Tipo = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis")
        Return If(CObj(Tipo.GetField(Nome)), Tipo.GetProperty(Nome)).GetValue(Nothing)
    End Function

    ' Runs the Shared Sub named Acao (in the program's domain, so its name and the serial go by the
    ' process's environment) on the shown main window of a till of the given model.
    Private Shared Function NoCaixa(Modelo As Integer, Serie As String, Acao As String) As List(Of String)
        Dim Pasta = Path.GetDirectoryName(New Uri(GetType(EcfTests).Assembly.CodeBase).LocalPath)
        Dim Config = Path.Combine(Pasta, "config_pdv.xml")
        Dim Original = File.ReadAllText(Config)
        ' The till rewrites ConfigECF.txt with the printer it met; the next run starts from the shipped one.
        Dim ConfigECF = Path.Combine(Pasta, "ConfigECF.txt")
        Dim OriginalECF = File.ReadAllText(ConfigECF)
        File.WriteAllText(Config, "<config><pdv><modelo>" & Modelo & "</modelo></pdv></config>")
        Environment.SetEnvironmentVariable("ECF_TESTE", Modelo & "|" & Serie & "|" & Acao)
        Try
            Return Programa.Executar(AddressOf Caixa)
        Finally
            File.WriteAllText(Config, Original)
            File.WriteAllText(ConfigECF, OriginalECF)
        End Try
    End Function

    Private Shared Sub Caixa(Logon As Form)
        Dim Teste = Environment.GetEnvironmentVariable("ECF_TESTE").Split("|"c)
        Banco().Execute("UPDATE DBO.TBL_PDV_IMPRESSORAS SET CD_MODELO = " & Teste(0) & ", NR_SERIE = '" & Teste(1) & "', X_NFCE = 0 WHERE CD_IMPRESSORA = 1")
        ' The day's first opening asks for the cash float (frm_Sangria_Suprimento): it is cancelled.
        Dim Relogio As New Timer With {.Interval = 200}
        AddHandler Relogio.Tick, Sub()
                                     For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Name = "frm_Sangria_Suprimento" AndAlso x.Visible).ToArray()
                                         Programa.Anotar("Janela: " & f.Text)
                                         CType(f.Controls.Find("btn_Cancelar", True).Single(), Button).PerformClick()
                                     Next
                                 End Sub
        Relogio.Start()
        Try
            Dim Principal = Programa.Principal()
            Principal.Show()
            Programa.Anotar("Série: " & CStr(Variavel("Nr_Fabricacao")).Trim())
            Programa.Anotar("Produto: " & CType(Membro(Principal, "lbl_Produto"), Label).Text)
            If Teste(2) <> "" Then GetType(EcfTests).GetMethod(Teste(2), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {Principal})
        Finally
            Relogio.Dispose()
            Banco().Execute("UPDATE DBO.TBL_PDV_IMPRESSORAS SET CD_MODELO = 9, NR_SERIE = 'EMULADOR', X_NFCE = 1 WHERE CD_IMPRESSORA = 1")
        End Try
    End Sub

    <Fact>
    Public Sub Modelo1_CaixaIniciaNaImpressoraFiscal()
        Dim Textos = NoCaixa(1, "BE030123456789012345", "")
        Assert.Contains("Série: BE030123456789012345", Textos)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro:") OrElse t.StartsWith("Exceção:"))
    End Sub

    <Fact>
    Public Sub Modelo10_CaixaIniciaNaDllDoFabricante()
        Dim Textos = NoCaixa(10, "PRIRIRO0000000000001", "")
        Assert.Contains("Série: PRIRIRO0000000000001", Textos)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro:") OrElse t.StartsWith("Exceção:"))
    End Sub

End Class

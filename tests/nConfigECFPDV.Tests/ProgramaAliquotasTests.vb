Imports System.Diagnostics
Imports System.IO
Imports n_ConfigECF_PDV
Imports Xunit

''' <summary>
''' Starts the serial printer stand-in of stubs/ecf-printer and points PririroFiscal.xml at it,
''' in a folder of its own that becomes the working folder, where ImpressoraFiscal reads it.
''' </summary>
Public NotInheritable Class ImpressoraNoStandIn
    Implements IDisposable

    Private ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "nConfigECFPDV.Tests")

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
''' Programs a tax rate through frm_Programa_Aliquotas_ICMS for printer model 1, the
''' PririroFiscal printer (ImpressoraFiscal) that the form builds when it loads.
''' </summary>
Public Class ProgramaAliquotasTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Function Confirmar(PrAliquota As String) As List(Of String)
        Variaveis.Codigo_Modelo_Impressora = 1
        Using Tela As New frm_Programa_Aliquotas_ICMS, Caixas As New Mensagens
            Tela.Show()
            Tela.txt_PrAliquota.Text = PrAliquota
            Tela.X_ICMS.Checked = True
            Tela.btn_Confirmar.PerformClick()
            Return Caixas.Textos
        End Using
    End Function

    <Fact>
    Public Sub ProgramarAliquotaICMS_InformaSucesso()
        Assert.Equal({"ALÍQUOTA PROGRAMADA COM SUCESSO!"}, Confirmar("18"))
    End Sub

    <Fact>
    Public Sub AliquotaVazia_RecusadaComAviso()
        Assert.Equal({"Alíquota de ICMS deve ser Informada."}, Confirmar(""))
    End Sub
End Class

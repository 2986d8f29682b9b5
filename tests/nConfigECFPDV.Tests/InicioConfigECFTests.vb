' Each test here drives the configuration program's windows against a printer process that a shell
' script starts. It checks two things: the message-box texts collected by Mensagens, and the
' command lines that process logs. xUnit builds ImpressoraNoStandIn once for the class and shares
' it, so every test sees one folder, one port and one growing command log. Each test first writes
' config_pdv.xml next to the test binaries with a model number and shows the main window. It then
' clicks a window's controls and compares the logged commands. Disposing the fixture kills the
' process through the pid file the script wrote.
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

    ''' <summary>
    ''' The folder name is fixed under the temp path and reused by every run, so the constructor
    ''' deletes any leftover copy first.
    ''' </summary>
    Public ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "nConfigECFPDV.Tests")

    Public Sub New()
        If Directory.Exists(Pasta) Then Directory.Delete(Pasta, True)
        ' Five levels up from the build output folder is taken as the repository root, where
        ' stubs/ is found; this depends on how deep the output folder sits.
        Dim Raiz As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.."))
        ' The script path and the folder are each wrapped in quotes so paths with spaces stay one
        ' argument. Standard output is redirected because the port comes back on it.
        Dim Inicio As Process = Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(Raiz, "stubs/ecf-printer/start.sh") & """ """ & Pasta & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The script's first output line is the port. It is read before WaitForExit so the script
        ' is not left blocked on a full pipe.
        Dim Porta As String = Inicio.StandardOutput.ReadLine()
        Inicio.WaitForExit()
        ' The XML below is written by relative name, so the working folder must change first for
        ' the file to land in Pasta.
        Directory.SetCurrentDirectory(Pasta)
        File.WriteAllText("PririroFiscal.xml", "<PririroFiscal><Configuracao><Porta>" & Porta & "</Porta></Configuracao></PririroFiscal>")
    End Sub

    ''' <summary>Commands the stand-in has received, one "code parameters" line each.</summary>
    Public Function Comandos() As String()
        ' The log only appears after the first command, so a new fixture gives an empty array and
        ' a baseline length of 0.
        Dim Log As String = Path.Combine(Pasta, "comandos.log")
        Return If(File.Exists(Log), File.ReadAllLines(Log), New String() {})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("bash", "-c ""kill $(cat '" & Pasta & "/printer.pid')""").WaitForExit()
    End Sub
End Class

''' <summary>
''' nConfigECFPDV as a user starts it: config_pdv.xml beside the exe names the printer model, the start
''' window reads it and builds the PririroFiscal printer, and the test and programming windows
''' send their commands to the stand-in printer.
''' </summary>
Public Class InicioConfigECFTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private ReadOnly Ecf As ImpressoraNoStandIn

    Public Sub New(Ecf As ImpressoraNoStandIn)
        Me.Ecf = Ecf
    End Sub

    ''' <summary>
    ''' The model is written before the main window is built and shown, because that window reads
    ''' config_pdv.xml when it starts.
    ''' </summary>
    Private Sub Iniciar(Modelo As Integer)
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config_pdv.xml"), "<config><pdv><modelo>" & Modelo & "</modelo></pdv></config>")
        Using Principal As New frm_ConfigECF_PDV
            Principal.Show()
        End Using
    End Sub

    <Fact>
    Public Sub TesteECF_MostraSerieEEnviaComandos()
        Iniciar(1)
        ' The log keeps commands from earlier tests, so this count marks where this test's
        ' commands begin.
        Dim Inicio As Integer = Ecf.Comandos().Length
        Using Teste As New frm_ECF_Teste, Caixas As New Mensagens
            Teste.Show()
            Teste.NumeroSerieToolStripMenuItem.PerformClick()
            Teste.AbreGavetaToolStripMenuItem.PerformClick()
            Teste.GavetaAbertaToolStripMenuItem.PerformClick()
            ' The X reading with the printer's port gone: the error goes to the main window's log.
            Dim Porta As String = Path.Combine(Ecf.Pasta, "ttyECF")
            ' Moving the port file aside makes the X reading fail. The Finally block puts it back
            ' even if the click throws, so later tests still reach the printer.
            File.Move(Porta, Porta & ".fora")
            Try
                Teste.mnu_Relatorios_LX.PerformClick()
            Finally
                File.Move(Porta & ".fora", Porta)
            End Try
            Teste.mnu_Cupom_Fiscal_Abre_Cupom.PerformClick()
            ' Only three boxes are expected, so opening the coupon shows no message box here.
            Assert.Equal({"Número de Série: BE030123456789012345", "Gaveta Aberta: NaoSuportado", "CONFIRMA EMITIR A LEITURA X?"}, Caixas.Textos)
        End Using
        ' This reads the log of the main window's default form instance, not the instance created
        ' in Iniciar.
        Assert.Contains(n_ConfigECF_PDV.My.MyProject.Forms.frm_ConfigECF_PDV.lb_Log.Items.Cast(Of String)(), Function(l) l.Contains("mnu_Relatorios_LX_Click"))
        ' The first space-separated field of each log line is the command code.
        Dim Codigos = Ecf.Comandos().Skip(Inicio).Select(Function(c) c.Split(" "c)(0)).ToArray()
        ' Filtering keeps the log's order, so the three codes must arrive in this sequence; any
        ' other codes between them are ignored.
        Assert.Equal({"2328", "16", "00"}, Codigos.Where(Function(c) c = "2328" Or c = "16" Or c = "00").ToArray())
    End Sub

    ''' <summary>Opened from the main window's menu, as a user does, programmed and closed.</summary>
    <Fact>
    Public Sub ProgramarTotalizadorNaoFiscal_ChegaAImpressora()
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config_pdv.xml"), "<config><pdv><modelo>1</modelo></pdv></config>")
        ' The timer fills the totalizer window while the menu click is still running, since the
        ' assertions only run after that click returns.
        Using Principal As New frm_ConfigECF_PDV, Caixas As New Mensagens, Relogio As New Timer With {.Interval = 100}
            Principal.Show()
            AddHandler Relogio.Tick, Sub()
                                         Dim Tela = Application.OpenForms.OfType(Of frm_Programa_Totalizador_Nao_Fiscal).FirstOrDefault()
                                         If Tela Is Nothing OrElse Not Tela.Visible Then Exit Sub
                                         ' Stopping first makes the handler act once, even though
                                         ' the window stays visible across later ticks.
                                         Relogio.Stop()
                                         Tela.txt_NrTotalizador.Text = "5"
                                         Tela.txt_Totalizador.Text = "TROCO"
                                         Tela.btn_Confirmar.PerformClick()
                                         Tela.btn_Cancelar.PerformClick()
                                     End Sub
            Relogio.Start()
            Principal.mnu_Programa_Totalizador_Nao_Fiscal.PerformClick()
            Assert.Equal({"Totalizador Cadastrado Com Sucesso!"}, Caixas.Textos)
            ' The main window must be usable again once the totalizer window has closed.
            Assert.True(Principal.Enabled)
        End Using
        ' The number "5" goes out as "05", followed by the name padded with spaces.
        Assert.Equal("28 05TROCO              ", Ecf.Comandos().Last())
        Iniciar(2)
        Using Tela As New frm_Programa_Totalizador_Nao_Fiscal, Caixas As New Mensagens
            Tela.Show() : Tela.txt_NrTotalizador.Text = "6" : Tela.txt_Totalizador.Text = "SANGRIA"
            Tela.btn_Confirmar.PerformClick()
            Assert.Equal({"Modelo de impressora não configurado."}, Caixas.Textos)
        End Using
    End Sub

    <Fact>
    Public Sub ProgramarAliquota_ChegaAImpressora()
        Iniciar(1)
        ' The culture stays set on this thread for any test that runs on it afterwards.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Using Tela As New frm_Programa_Aliquotas_ICMS, Caixas As New Mensagens
            Tela.Show()
            Tela.X_ICMS.Checked = True
            Tela.txt_PrAliquota.Text = "12"
            Tela.btn_Confirmar.PerformClick()
            Assert.Equal({"ALÍQUOTA PROGRAMADA COM SUCESSO!"}, Caixas.Textos)
        End Using
        Assert.Equal("07 12000", Ecf.Comandos().Last())
    End Sub

    <Fact>
    Public Sub ProgramarFormaPagamento_ChegaAImpressora()
        Iniciar(1)
        Using Tela As New frm_Programa_Forma_Pagamento, Caixas As New Mensagens
            Tela.Show()
            Tela.txt_Forma_Pagamento.Text = "Cheque"
            Tela.X_Tef.Checked = True
            Tela.btn_Confirmar.PerformClick()
            Assert.Equal("Nova Forma De Pagamento Cadastrada Com Sucesso!", Caixas.Textos.Last())
            Iniciar(2)
            Tela.btn_Confirmar.PerformClick()
            Assert.Equal("Modelo de impressora não configurado.", Caixas.Textos.Last())
        End Using
        ' The second confirm ran with model 2 and sent nothing, so the last command is still the
        ' first one; the checked TEF box becomes the trailing "1".
        Assert.Equal("47 Cheque          1", Ecf.Comandos().Last())
    End Sub

    <Fact>
    Public Sub NomearRelatorioGerencial_ChegaAImpressora()
        Iniciar(1)
        Using Tela As New frm_Programa_Relatorio_Gerencial, Caixas As New Mensagens
            Tela.Show()
            Tela.txt_Numero_Relatorio.Text = "2"
            Tela.txt_Nome_Relatorio.Text = "CONFERENCIA"
            Tela.btn_Confirmar.PerformClick()
            Iniciar(2)
            Tela.btn_Confirmar.PerformClick()
            Assert.Equal({"Relatório Gerencial Cadastrado com Sucesso!", "Modelo de impressora não configurado."}, Caixas.Textos)
        End Using
        ' Number "2" is sent as "02"; the model-2 confirm adds nothing to the log.
        Assert.Equal("52 02CONFERENCIA      ", Ecf.Comandos().Last())
    End Sub

    <Fact>
    Public Sub ProgramarAliquota_SemModeloOuVazia_Avisa()
        ' With model 0, the empty rate gives the required-field message first, and "18" then gives
        ' the unconfigured-model message.
        Iniciar(0)
        Using Tela As New frm_Programa_Aliquotas_ICMS, Caixas As New Mensagens
            Tela.Show()
            Tela.X_ICMS.Checked = True
            Tela.btn_Confirmar.PerformClick()
            Tela.txt_PrAliquota.Text = "18"
            Tela.btn_Confirmar.PerformClick()
            ' Model 2 has no rate programming here: no success for what was never sent.
            Iniciar(2)
            Tela.btn_Confirmar.PerformClick()
            Assert.Equal({"Alíquota de ICMS deve ser Informada.", "Modelo de impressora não configurado.", "Modelo de impressora não configurado."}, Caixas.Textos)
        End Using
    End Sub
End Class

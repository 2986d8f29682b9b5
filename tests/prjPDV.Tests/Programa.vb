Imports System.IO
Imports System.Reflection
Imports Xunit

' The program's windows, its message loop and its domain are one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs prjPDV.exe's Sub Main in a domain of its own, where the program is the entry assembly, so
''' My.Application.Info.DirectoryPath is the folder of the program and of conexao.xml, as when
''' ./start.sh starts it. The login view that frm_Principal's constructor shows while frm_Logon loads
''' is passed with the seed's user; Acao then runs on the program's message loop once frm_Logon is
''' shown, with the login window; every message box the program shows is closed and its text returned.
''' </summary>
Public NotInheritable Class Programa
    Inherits MarshalByRefObject

    Public Delegate Sub AcaoLogon(Logon As Form)

    Private Shared Acao As AcaoLogon
    Private Shared Relogio As Timer
    Private Shared ReadOnly Textos As New List(Of String)
    Private Shared ReadOnly Vistas As New List(Of Form)
    Private Shared Feito As Boolean
    Private Shared Rodando As Boolean
    Private Shared Fechando As Boolean
    Private Shared Observando As Boolean
    Private Shared Esperas As Integer

    ' The window is given a few ticks to settle before the program is closed.
    Private Shared Function Incrementar() As Integer
        Esperas += 1
        Return Esperas
    End Function

    ''' <summary>The message boxes (by their text) answered Yes during the action.</summary>
    Public Shared ReadOnly Sim As New List(Of String)

    ''' <summary>The message boxes (by their text) answered No during the action.</summary>
    Public Shared ReadOnly Nao As New List(Of String)

    ''' <summary>Adds a line of the action's own to the texts returned.</summary>
    Public Shared Sub Anotar(Texto As String)
        Textos.Add(Texto)
    End Sub

    Private Shared Dominio As AppDomain

    Public Shared Function Executar(Acao As AcaoLogon) As List(Of String)
        Dim Pasta As String = Path.GetDirectoryName(New Uri(GetType(Programa).Assembly.CodeBase).LocalPath)
        ' One domain for every run: WinForms under Mono does not come back in a second one.
        If Dominio Is Nothing Then Dominio = AppDomain.CreateDomain("prjPDV", Nothing, New AppDomainSetup With {.ApplicationBase = Pasta, .ConfigurationFile = Path.Combine(Pasta, "prjPDV.exe.config")})
        Dim Remoto = CType(Dominio.CreateInstanceAndUnwrap(GetType(Programa).Assembly.FullName, GetType(Programa).FullName), Programa)
        Return Remoto.Rodar(Path.Combine(Pasta, "prjPDV.exe"), Acao)
    End Function

    Public Function Rodar(Exe As String, Acao As AcaoLogon) As List(Of String)
        Programa.Acao = Acao
        ' The program runs with its Brazilian users' settings (dates dd/MM/yyyy, decimal comma).
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Textos.Clear()
        Feito = False
        Rodando = False
        Fechando = False
        Esperas = 0
        Relogio = New Timer With {.Interval = 100}
        AddHandler Relogio.Tick, AddressOf Relogio_Tick
        Relogio.Start()
        If Not Observando Then AddHandler Application.ThreadException, Sub(s, e) Textos.Add("Exceção: " & e.Exception.ToString())
        Observando = True
        AppDomain.CurrentDomain.ExecuteAssembly(Exe)
        Relogio.Dispose()
        ' frm_Principal, built by the login and never shown, is dropped, so that the next run builds
        ' it again as a new start of the program does.
        Dim Formularios = Assembly.LoadFrom(Exe).GetType("prj_PDV.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim Principal = Formularios.GetType().GetField("m_frm_Principal", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
        CType(Principal.GetValue(Formularios), Form)?.Dispose()
        Principal.SetValue(Formularios, Nothing)
        Return New List(Of String)(Textos)
    End Function

    ''' <summary>frm_Principal, the program's main window (the default instance the login builds).</summary>
    Public Shared Function Principal() As Form
        Dim Formularios = Assembly.GetEntryAssembly().GetType("prj_PDV.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return CType(Formularios.GetType().GetProperty("frm_Principal").GetValue(Formularios), Form)
    End Function

    Private Shared Sub Relogio_Tick(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            ' frm_Logon's load reaches frm_Principal, whose constructor shows the login view first
            ' (ChamarTelaLogin): the seed's user is typed in and Entrar clicked, as a user does. It
            ' must succeed, as closing it without a login ends the process (End).
            If f.GetType().Name = "LoginView" AndAlso f.Visible AndAlso Not Vistas.Contains(f) Then
                Vistas.Add(f)
                Textos.Add("Janela: " & f.Text)
                Dim Campos = f.Controls.OfType(Of TextBox)().OrderBy(Function(c) c.Top).ToArray()
                Campos(0).Text = "ADMIN"
                Campos(1).Text = "admin"
                f.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Entrar").PerformClick()
                Dim Mensagem = f.Controls.OfType(Of Label)().Last().Text
                If Mensagem <> "" Then Textos.Add("Erro: " & Mensagem)
                Return
            End If
            If f.Name = "frm_Erros" AndAlso f.Visible Then
                Textos.Add("Erro: " & f.Controls.Find("txt_Erro", True).Single().Text)
                f.Close()
                Return
            End If
            ' The company and branch choice frm_Principal opens as it loads: the seed's company 1 and
            ' branch 1 are typed in and confirmed.
            If f.Name = "frm_Empresa_Selecao" AndAlso f.Visible Then
                Textos.Add("Janela: " & f.Text)
                f.Controls.Find("txt_Empresa", True).Single().Text = "1"
                f.Controls.Find("txt_Filial", True).Single().Text = "1"
                CType(f.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                Return
            End If
            ' A report the program shows in its viewer (Procedures.Centra_Relatorio's preview; the Crystal
            ' stand-in draws nothing) is noted with its title and closed, as the user closes it.
            If f.Visible AndAlso (f.Text.StartsWith("Impressão - ") OrElse f.Controls.Cast(Of Control).Any(Function(c) c.GetType().Name = "CrystalReportViewer")) Then
                Textos.Add("Relatório: " & f.Text)
                ' The report the viewer was given: its file, selection formula and logon.
                Dim Visor = f.Controls.OfType(Of CrystalDecisions.Windows.Forms.CrystalReportViewer)().FirstOrDefault()
                Dim Documento = TryCast(Visor?.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument)
                If Documento IsNot Nothing Then Textos.Add(String.Format("Impresso: {0}; {1}; {2}@{3}/{4}", Documento.FileName.Substring(Math.Max(0, Documento.FileName.IndexOf("rpt"))),
                                                                         Documento.RecordSelectionFormula, Documento.LogOnInfo.UserID, Documento.LogOnInfo.ServerName, Documento.LogOnInfo.DatabaseName))
                f.Close()
                Return
            End If
            If f.GetType().Name = "MessageBoxForm" Then
                Textos.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                ' A question the action answers Yes or No; every other one is closed.
                If Sim.Contains(Textos.Last()) Then f.DialogResult = DialogResult.Yes Else If Nao.Contains(Textos.Last()) Then f.DialogResult = DialogResult.No Else f.Close()
                Return
            End If
        Next
        Dim Logon As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frm_Logon" AndAlso f.Visible)
        If Not Feito AndAlso Logon IsNot Nothing Then
            Feito = True
            Rodando = True
            ' Posted, not run here, so that the timer keeps ticking in the message boxes the login shows.
            Logon.BeginInvoke(New MethodInvoker(Sub()
                                                    Try
                                                        Acao(Logon)
                                                    Finally
                                                        Rodando = False
                                                    End Try
                                                End Sub))
        ElseIf Feito AndAlso Not Rodando AndAlso Not Fechando AndAlso Incrementar() > 3 Then
            ' The windows are closed by posted calls, so that the timer keeps closing the messages
            ' they show then (an open receipt keeps frm_Principal open: the loop ends all the same).
            Fechando = True
            ' A window that disposed itself while shown modally stays in the list under Mono, without a handle.
            For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.IsHandleCreated).ToArray()
                f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
            Next
        ElseIf Fechando AndAlso Incrementar() > 6 Then
            Relogio.Stop()
            Application.ExitThread()
        End If
    End Sub
End Class

Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' prjPDV's modules (Variaveis, ConexaoBd, Funcoes) are Friend to prjPDV.exe: the tests read their
''' fields and call their functions by name.
''' </summary>
Friend Module Programa

    Private Const Todos As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static

    Private Function Modulo(nome As String) As Type
        Return GetType(prj_PDV.IntegracaoLogin).Assembly.GetType("prj_PDV." & nome, True)
    End Function

    Public Function Valor(nomeModulo As String, campo As String) As Object
        Return Modulo(nomeModulo).GetField(campo, Todos).GetValue(Nothing)
    End Function

    ''' <summary>
    ''' The program's main window, built as the login builds it: frm_Principal's constructor shows the
    ''' login view (ChamarTelaLogin), where the seed's user ADMIN / admin is typed in and Entrar
    ''' clicked, as a user does; IntegracaoLogin then loads the user's settings. Built once.
    ''' </summary>
    Public Function Principal() As Form
        Dim formularios = Modulo("My.MyProject").GetProperty("Forms", Todos).GetValue(Nothing)
        Dim relogio As New Timer With {.Interval = 100}
        AddHandler relogio.Tick, Sub()
                                     Dim tela = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "LoginView")
                                     If tela Is Nothing Then Return
                                     relogio.Stop()
                                     Dim campos = tela.Controls.OfType(Of TextBox)().OrderBy(Function(c) c.Top).ToArray()
                                     campos(0).Text = "ADMIN"
                                     campos(1).Text = "admin"
                                     tela.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Entrar").PerformClick()
                                 End Sub
        relogio.Start()
        Try
            Return CType(formularios.GetType().GetProperty("frm_Principal").GetValue(formularios), Form)
        Finally
            relogio.Dispose()
        End Try
    End Function

    Public Function Chamar(nomeModulo As String, funcao As String, ParamArray argumentos() As Object) As Object
        Dim metodo = Modulo(nomeModulo).GetMethods(Todos).Single(Function(m) m.Name = funcao AndAlso m.GetParameters().Length = argumentos.Length)
        Return metodo.Invoke(Nothing, argumentos)
    End Function

End Module

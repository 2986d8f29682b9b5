Imports System.Reflection

Namespace Mivorio.Empresarial.Design

    ''' <summary>
    ''' Starts the design layer once per process: it maps each view model to its view, found by
    ''' the usual convention (XxxViewModel is shown by the form XxxView of the same assembly,
    ''' which takes the view model in its constructor).
    ''' </summary>
    Public Class InteropBootstrapper

        Private ReadOnly _views As New Dictionary(Of Type, Type)

        Public Sub Initialize()
            _views.Clear()
            For Each tipo In GetType(InteropBootstrapper).Assembly.GetTypes()
                If Not tipo.Name.EndsWith("ViewModel") Then Continue For
                Dim view = tipo.Assembly.GetType(tipo.FullName.Substring(0, tipo.FullName.Length - "Model".Length))
                If view IsNot Nothing AndAlso GetType(Form).IsAssignableFrom(view) Then _views(tipo) = view
            Next
        End Sub

        Friend Function CriarView(ByVal viewModel As Object) As Form
            Dim view As Type = Nothing
            If Not _views.TryGetValue(viewModel.GetType(), view) Then
                Throw New InvalidOperationException("Nenhuma tela registrada para " & viewModel.GetType().Name & ".")
            End If
            Return CType(Activator.CreateInstance(view, viewModel), Form)
        End Function

    End Class

    ''' <summary>Shows a view model's screen from the Windows Forms program.</summary>
    Public NotInheritable Class IntegracaoWindowsForms

        Private Sub New()
        End Sub

        ''' <summary>Shows the screen of the view model as a dialog and returns when it closes.</summary>
        Public Shared Function ChamarTela(Of T)(ByVal boot As InteropBootstrapper, ByVal viewModel As T, ByVal titulo As String) As DialogResult
            Using tela = boot.CriarView(viewModel)
                If Not String.IsNullOrEmpty(titulo) Then tela.Text = titulo
                Return tela.ShowDialog()
            End Using
        End Function

    End Class

End Namespace

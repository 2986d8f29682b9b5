' Stand-in for Caliburn.Micro's WindowManager (the WPF part of Caliburn.Micro, which the served
' Caliburn.Micro.Core lacks and Mono cannot run): ShowDialog activates the view model, shows its
' properties in a plain modal Windows Forms dialog with OK/Cancel, and deactivates it on close.
Imports System.Threading

Namespace Caliburn.Micro
    Public Class WindowManager
        Public Function ShowDialog(rootModel As Object, Optional context As Object = Nothing, Optional settings As IDictionary(Of String, Object) = Nothing) As Boolean?
            Lifecycle(rootModel, "ActivateAsync", CancellationToken.None)
            Using f As New Form With {.Text = rootModel.GetType().Name, .StartPosition = FormStartPosition.CenterScreen, .Width = 480, .Height = 400}
                Dim grid As New PropertyGrid With {.SelectedObject = rootModel, .Dock = DockStyle.Fill, .ToolbarVisible = False}
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
                Dim cancel As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
                f.Controls.AddRange({grid, ok, cancel})
                f.AcceptButton = ok
                f.CancelButton = cancel
                Dim result = f.ShowDialog()
                Lifecycle(rootModel, "DeactivateAsync", True, CancellationToken.None)
                Return result = DialogResult.OK
            End Using
        End Function

        ''' <summary>Calls Caliburn.Micro.Core's IActivate/IDeactivate member where the view model has it.</summary>
        Private Shared Sub Lifecycle(model As Object, name As String, ParamArray args As Object())
            Dim m = model.GetType().GetMethod(name, args.Select(Function(a) a.GetType()).ToArray())
            If m IsNot Nothing Then TryCast(m.Invoke(model, args), Tasks.Task)?.Wait()
        End Sub
    End Class
End Namespace

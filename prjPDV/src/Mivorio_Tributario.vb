' Constructing an instance ensures a WsMivorio folder exists in the application directory,
' creating it if absent; any exception goes to Procedures.Trata_Erros with the current method name
' rather than propagating.
Partial Public Class Mivorio_Tributario
    Inherits Object

    Public Sub New()

        Try

            If (Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\WsMivorio")) Then
                Call System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\WsMivorio")
            End If

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub
End Class

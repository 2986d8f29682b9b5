''' <summary>
''' Exception that only passes a message to System.Exception and adds no members of its own.
''' </summary>
Public Class NfceDadosException
    Inherits System.Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

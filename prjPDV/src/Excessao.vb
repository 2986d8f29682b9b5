''' <summary>
''' Exception that passes its message, and optionally an inner exception, to System.Exception.
''' getMinhaException returns that inner exception, or Nothing if the one-argument constructor was
''' used.
''' </summary>
Public Class Excessao
    Inherits System.Exception

    Private _minhaException As Exception

    Public Sub New(ByVal mensagem As String)
        MyBase.New(mensagem)

    End Sub

    Public Sub New(ByVal mensagem As String, ByVal ex As Exception)
        MyBase.New(mensagem, ex)
        _minhaException = ex
    End Sub

    Public Function getMinhaException() As Exception
        Return _minhaException

    End Function
End Class

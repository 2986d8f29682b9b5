' Builds a readable error text from an exception, a method name, a stack trace and a class name.
' The line and column come from the first stack frame that mentions the method. The private
' constructor leaves the shared function as the only way to use the class.
Imports System.Diagnostics

Public NotInheritable Class Erros
    Private Sub New()
    End Sub

    Public Shared Function TratarErro(ByVal Classe As String,
                                      ByVal Metodo As String,
                                      ByVal excecaoErro As Exception,
                                      ByVal stackTraceErro As StackTrace) As String
        Dim linha As Integer = 0
        Dim coluna As Integer = 0
        Dim msgErro As String = String.Empty
        Try
            ' The match is a substring test on the frame text, so a name like "Carregar" also
            ' matches "CarregarPlano". When no frame matches, line and column stay 0.
            For Each stckFrame As StackFrame In stackTraceErro.GetFrames
                If stckFrame.ToString.Contains(Metodo) Then
                    linha = stckFrame.GetFileLineNumber
                    coluna = stckFrame.GetFileColumnNumber
                    Exit For
                End If
            Next
            msgErro = String.Format("{0}" & Environment.NewLine & " Natureza do Evento: {1}" & Environment.NewLine & _
                                    "Informações Adicionais:" & Environment.NewLine & _
                                    " Linha: {2} Coluna: {3}" & Environment.NewLine & _
                                    " Referência: {4}", _
                                    excecaoErro.Message, _
                                    Metodo, _
                                    linha.ToString(), _
                                    coluna.ToString(), _
                                    Classe)

        Catch ex As Exception
            ' Only the message survives; the inner exception is not attached.
            Throw New Exception(ex.Message)
        End Try

        Return msgErro
    End Function

End Class

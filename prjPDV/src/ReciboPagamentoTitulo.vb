''' <summary>
''' Plain holder of receipt fields, each stored as a String without validation.
''' </summary>
Public Class ReciboPagamentoTitulo
    Public DataVencimento As String
    Public NomeEntidade As String
    Public NumeroDocumento As String
    Public NumeroParcela As String
    Public UF As String
    Public ValorParcela As String
End Class

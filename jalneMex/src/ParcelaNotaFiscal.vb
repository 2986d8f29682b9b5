''' <summary>
''' One installment of an invoice, written as a type-3 record.
''' </summary>
Public Class ParcelaNotaFiscal
    Public NumeroParcela As Integer
    Public DataVencimento As Date
    Public ValorParcela As Decimal
End Class

''' <summary>
''' Totals over the exported invoices, read by the trailer query.
''' </summary>
Public Class Trailer
    Public NumeroQuantidade As Integer
    Public ValorServicos As Decimal
    Public ValorDesconto As Decimal
    Public TotalImpostos As Decimal
    Public ValorOutrasDeducoes As Decimal
End Class

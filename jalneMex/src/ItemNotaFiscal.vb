''' <summary>
''' One service line of an invoice, read by the item query and written as a type-2 record.
''' </summary>
Public Class ItemNotaFiscal
    Public NumeroQuantidade As Integer
    Public ValorUnitario As Decimal
    Public ValorTotal As Decimal
    Public Servico As Integer
    Public CodigoUnidade As Integer
    Public CodigoItem As Integer
    Public DescricaoServico As String
End Class

''' <summary>
''' Holds two nullable numeric codes and one reference string as public fields.
''' </summary>
Public Class ProdutoTributario

    Public CODIGOPRODUTO As Long?
    Public REFERENPRODUTO As String
    Public CODIGONATUREZARENDIMENTO As Integer?

End Class

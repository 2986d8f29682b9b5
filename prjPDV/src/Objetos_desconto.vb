''' <summary>
''' Holds two plain types: a discount message per item code, and a material code with its quantity.
''' </summary>
Public Class ObservacaoDesconto
    Public codigoItem As Integer
    Public mensagem As String
End Class

Public Class ProdutosDesconto
    Public codigoMaterial As Integer
    Public quantidade As Double
End Class

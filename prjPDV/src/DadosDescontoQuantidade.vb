''' <summary>
''' Holds one quantity range, from initial to final quantity, with its discount percentage.
''' </summary>
Public Class DadosDescontoQuantidade
    Public quantidadeInicial As Double
    Public quantidadeFinal As Double
    Public percentualDesconto As Double
End Class

Public Class ProdutoBloco210


    Public CodigoProduto As Integer
    Public CodigoIdentificacao As String
    Public Quantidade As Decimal
    ''' <summary>
    ''' Decimal keeps fractional loss rates exact.
    ''' </summary>
    Public PorcentagemPerda As Decimal
    ''' <summary>
    ''' The product made, whose 0200 line the 0210 stands under.
    ''' </summary>
    Public CD_MATERIAL As Integer

End Class

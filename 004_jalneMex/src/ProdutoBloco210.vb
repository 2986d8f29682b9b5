Public Class ProdutoBloco210


    Public CodigoProduto As Integer
    Public CodigoIdentificacao As String
    Public Quantidade As Decimal
    ''' <summary>
    ''' Decimal keeps fractional loss rates exact.
    ''' </summary>
    Public PorcentagemPerda As Decimal
    Public CodigoProdutoProduzido As Integer

End Class

''' <summary>
''' Row holding a product code plus LiquidoSt and CreditoIcms strings.
''' </summary>
Public Class ProdutoH020Planilha
    Public Codigo As Integer
    Public LiquidoSt As String
    Public CreditoIcms As String
End Class

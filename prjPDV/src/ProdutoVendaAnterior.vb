''' <summary>
''' Holds quantity, price, total, discount, surcharge, commission and promotion values of one item
''' as public fields.
''' </summary>
Public Class ProdutoVendaAnterior
    Public VL_DESCONTO_ITEM As Decimal
    Public VL_ACRESCIMO_ITEM As Decimal
    Public PR_DESCONTO As Decimal
    Public X_PROMOCAO As Boolean
    Public PR_COMISSAO As Decimal
    Public NR_QUANTIDADE As Decimal
    Public VL_UNITARIO As Decimal
    Public VL_TOTAL As Decimal
End Class

''' <summary>
''' Unit conversion entry for a material: unit, factor and barcode.
''' </summary>
Public Class ProdutoBloco220

    Public UnidadeConversao As String
    Public FatorConversao As Decimal
    Public CD_MATERIAL As Integer
    Public CodigoBarra As String

End Class

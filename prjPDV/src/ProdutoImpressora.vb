''' <summary>
''' Holds printer-side tax rates, unit and IPI surcharge for one product.
''' </summary>
Public Class ProdutoImpressora
    Public AL_ISS As Decimal
    Public Al_ICMS As Decimal
    Public DS_UNIDADE As String
    Public VL_IPI_ACRESCIMO As Decimal
    Public NR_SITTRIBUTARIA_ECF As String
End Class

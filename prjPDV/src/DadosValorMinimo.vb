''' <summary>
''' Holds a material code together with its minimum value and its apportioned value.
''' </summary>
Public Class DadosValorMinimo
    Public CodigoMaterial As Integer
    Public ValorMinimo As Decimal
    Public ValorRateado As Decimal
End Class

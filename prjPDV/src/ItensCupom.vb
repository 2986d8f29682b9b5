''' <summary>
''' Holds one receipt item: its item code, quantity and unit price.
''' </summary>
Public Class ItensCupom
    Public quantidade As Double

    Public codigoItem As Integer

    Public valorUnitario As Double
End Class

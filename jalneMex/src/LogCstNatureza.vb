''' <summary>
''' Plain record pairing a CstNatureza string with a material code.
''' </summary>
Public Class LogCstNatureza


    Public CstNatureza As String
    Public CodigoMaterial As Integer

End Class

''' <summary>
''' Plain record pairing a material code with a Cst string in private fields.
''' </summary>
Public Class InventarioLogCst


    Private CodigoMaterial As Integer
    Private Cst As String

End Class

''' <summary>
''' Plain record linking CodigoMaterial to a CodigoNaturezaMaterial integer.
''' </summary>
Public Class NaturezaMaterial

#Region "Propriedades"

    Public CodigoMaterial As Integer
    Public CodigoNaturezaMaterial As Integer

#End Region

End Class

''' <summary>
''' Holds two public text fields, CodigoCFOP and CodigoTABCTBFISVLRContabil, with no behavior.
''' </summary>
Public Class NaturezaCFOP

    Public CodigoCFOP As String
    Public CodigoTABCTBFISVLRContabil As String


End Class

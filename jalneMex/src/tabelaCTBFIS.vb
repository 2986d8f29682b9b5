''' <summary>
''' Carries five public text fields, CodHistCTB through SEQ, with no logic.
''' </summary>
Public Class TabelaCTBFis

    Public CodHistCTB As String
    Public ContaCTB As String
    Public OrigemContaCTB As String
    Public NaturezaCTB As String
    Public SEQ As String

End Class

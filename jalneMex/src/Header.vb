''' <summary>
''' Branch row read for the file header: branch code, municipal registration and tax id.
''' </summary>
Public Class Header
    Public CodigoFilial As Integer
    Public InscricaoMunicipal As String
    Public CPFCNPJ As String
End Class

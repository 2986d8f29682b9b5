''' <summary>
''' Holds four public String fields for a user record, each Nothing until assigned.
''' </summary>
Public Class Usuarios_QE

    Public CD_CODUSUARIO As String
    Public DS_LOGIN As String
    Public DS_USUARIO As String
    Public DS_SENHA As String

End Class

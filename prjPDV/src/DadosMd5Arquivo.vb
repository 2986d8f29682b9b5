''' <summary>
''' One file whose MD5 does not match the registered one: its name and the MD5 it has now, as
''' frm_Validacao_MD5_Divergente_PAF lists them. Written from its caller.
''' </summary>
Public Class DadosMd5Arquivo
    Public Property Ds_Arquivo As String
    Public Property Ds_MD5_Arquivo As String
End Class

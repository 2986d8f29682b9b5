''' <summary>
''' Plain data holder with no logic, whose fields (access key, issue date, digest value, tokens,
''' totals and QR code version) are all strings.
''' </summary>
Public Class QrCodeDados

    Public Property Ambiente As String
    Public Property Chave As String
    Public Property CnpjCpfCliente As String
    Public Property DataEmissao As String
    Public Property DigestValue As String
    Public Property Token As String
    Public Property TokenCsc As String
    Public Property ValorIcms As String
    Public Property ValorTotal As String
    Public Property VersaoQrCode As String
End Class

' Defines the shape the XmlSerializer reads a retorno reply into: repeated mensagem codes plus the
' issued invoice's number, series, date, time, status, link and verification code, all as text.
Imports System.Xml.Serialization

<Serializable()> _
Public Class MensagemIpmWs
    Public Property codigo() As String
End Class

<XmlRoot("retorno")> _
<Serializable()> _
Public Class Retorno

    ''' <summary>
    ''' Each mensagem element adds one entry, and without any the list stays empty rather than
    ''' Nothing.
    ''' </summary>
    <XmlElement("mensagem")> Public Property mensagem() As List(Of MensagemIpmWs) = New List(Of MensagemIpmWs)()
    Public Property numero_nfse() As String
    Public Property serie_nfse() As String
    Public Property data_nfse() As String
    Public Property hora_nfse() As String
    Public Property situacao_codigo_nfse() As String
    Public Property situacao_descricao_nfse() As String
    Public Property link_nfse() As String
    Public Property cod_verificador_autenticidade() As String

End Class

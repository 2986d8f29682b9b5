' Maps an XML reply rooted at nfse, holding a single nf element with the invoice fields as
' strings, for the XmlSerializer.
Imports System.Xml.Serialization
Public Class Nf
    Public Property numero_nfse() As String
    Public Property serie_nfse() As String
    Public Property data_nfse() As String
    Public Property hora_nfse() As String
    Public Property situacao_codigo_nfse() As String
    Public Property situacao_descricao_nfse() As String
    Public Property cod_verificador_autenticidade() As String

End Class

<XmlRoot("nfse")> _
<Serializable()> _
Public Class NfseRetornoIpm

    ''' <summary>
    ''' Stays Nothing when the nf element is absent.
    ''' </summary>
    <XmlElement("nf")> Public Property nf() As Nf

End Class

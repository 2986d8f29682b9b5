' The data types of the ConsultaCPF service that ConsultaCPFWebService returns, with the
' members the program reads (the generated file left them out). Written from the callers.
Imports System.Xml.Serialization

Namespace Serasa_WS

    ''' <summary>Common base of the service's result types (XmlInclude on the proxy).</summary>
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ConsultaCPF")>
    Public Class Serialization
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ConsultaCPF")>
    Public Class Cliente
        Inherits Serialization
        Public Property Saldo As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ConsultaCPF")>
    Public Class Historicos
        Inherits Serialization
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ConsultaCPF")>
    Public Class Historico
        Inherits Serialization
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ConsultaCPF")>
    Public Class SinteseCadastral
        Inherits Serialization
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ConsultaCPF")>
    Public Class SERASAConsultaSimples
        Inherits Serialization
        Public Property Mensagem As String
        Public Property TotalOcorrencias As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ConsultaCPF")>
    Public Class SERASAConsultaDetalhada
        Inherits Serialization
        Public Property Mensagem As String
        Public Property Status As Boolean
        Public Property TotalOcorrencias As String
        Public Property Pendencias As System.Data.DataSet
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ConsultaCPF")>
    Public Class SERASAConsultaDetalhadaPlus
        Inherits Serialization
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ConsultaCPF")>
    Public Class SERASAConsultaConcentre
        Inherits Serialization
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ConsultaCPF")>
    Public Class SERASAConsultaCheques
        Inherits Serialization
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ConsultaCPF")>
    Public Class SERASAConsultaTelefoneEndereco
        Inherits Serialization
    End Class

End Namespace

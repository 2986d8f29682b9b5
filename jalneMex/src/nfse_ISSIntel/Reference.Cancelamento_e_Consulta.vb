' The ABRASF request and response types of IssIntelService that the proxy names and no other file
' holds, in the generator's form (only the elements of the ABRASF schema that these types carry).
Namespace nfse_ISSIntel

    ''' <summary>
    ''' XmlSerializer writes IdentificacaoNfse and CodigoCancelamento as child elements and Id as an
    ''' attribute on the element that holds this type.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class tcInfPedidoCancelamento

        ''' <summary>
        ''' Unqualified form writes the child element without the type's namespace, so it appears
        ''' unprefixed inside a namespaced parent.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property IdentificacaoNfse() As tcIdentificacaoNfse

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property CodigoCancelamento() As String

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Id() As String
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class tcInfSubstituicaoNfse

        ''' <summary>
        ''' Declared nonNegativeInteger in the schema but held as a String, so no numeric conversion
        ''' happens here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property NfseSubstituidora() As String

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Id() As String
    End Class

    ''' <summary>
    ''' Anonymous type: it has no schema type name of its own and is serialized only as the content
    ''' of its enclosing element.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class ConsultarNfseEnvioPeriodoEmissao

        ''' <summary>
        ''' The date data type makes XmlSerializer write only the calendar day, so any time of day
        ''' on this value is dropped.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property DataInicial() As Date

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property DataFinal() As Date
    End Class

    ''' <summary>
    ''' ConsultarNfsePorRpsCompletedEventArgs.Result casts its first result slot to
    ''' ConsultarNfseRpsResposta.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class CancelarNfseEnvio

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Pedido() As tcPedidoCancelamento
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class CancelarNfseResposta

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property RetCancelamento() As tcCancelamentoNfse

        ''' <summary>
        ''' Items are wrapped in one ListaMensagemRetorno element, each named MensagemRetorno, and
        ''' Nothing items are omitted rather than sent as nil. When the element is absent on
        ''' reading, the property stays Nothing, so check before looping.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("MensagemRetorno", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property ListaMensagemRetorno() As tcMensagemRetorno()
    End Class

    ''' <summary>
    ''' This response type carries only the message list.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class ConsultarNfseRpsResposta

        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("MensagemRetorno", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property ListaMensagemRetorno() As tcMensagemRetorno()
    End Class

End Namespace

' Holds the object model that XmlSerializer turns into and out of XML for the web service API
' whose namespace every type here declares. Request roots are EnviarLoteRpsEnvio,
' ConsultarLoteRpsEnvio and ConsultarNfseEnvio, and response roots are EnviarLoteRpsResposta and
' ConsultarLoteRpsResposta. Data nests downward: EnviarLoteRpsEnvio wraps tcLoteRps, whose
' ListaRps holds one tcRps, whose InfRps carries the codes, date and nested identification and
' service objects. Every class is a plain holder, and each property reads and writes one private
' field with no checks. Value-typed members have no Specified companion, so they are written even
' when never set, while references left Nothing are left out of the XML.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace nfse_ISSIntel

    ''' <summary>
    ''' Fifteen Decimal amounts and one SByte flag, serialized as flat sibling elements. No
    ''' arithmetic runs here, so nothing keeps the net, base or tax amounts consistent with the
    ''' others, and the caller must fill each one. The four attributes repeat on every class:
    ''' Serializable lets runtime serializers copy the private fields, DebuggerStepThrough makes the
    ''' debugger skip these accessors, and DesignerCategory("code") makes the IDE open the class as
    ''' code rather than in a designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class tcValores

        ''' <summary>
        ''' Decimal keeps base-ten amounts exact: 0.10 plus 0.20 gives exactly 0.30, which Double
        ''' would not. The scale is kept on output, so 10.50 is written as 10.50 and not as 10.5.
        ''' </summary>
        Private valorCsllField As Decimal

        ''' <summary>
        ''' Every Decimal field starts at 0. Because there is no Specified pair, an amount the
        ''' caller never touched is still written, as &lt;ValorInss&gt;0&lt;/ValorInss&gt;, and
        ''' cannot be told apart from one set to zero.
        ''' </summary>
        Private valorInssField As Decimal

        Private valorPisField As Decimal

        ''' <summary>
        ''' The serializer formats Decimal with the invariant culture, so 1234.56 is written with a
        ''' period even on a machine whose culture uses a comma. Parsing incoming XML likewise
        ''' expects the period form.
        ''' </summary>
        Private descontoCondicionadoField As Decimal

        Private valorIrField As Decimal

        Private valorServicosField As Decimal

        ''' <summary>
        ''' Nothing here derives this value. Changing ValorServicos or any deduction later leaves it
        ''' exactly as last assigned.
        ''' </summary>
        Private valorLiquidoNfseField As Decimal

        Private outrasRetencoesField As Decimal

        ''' <summary>
        ''' Stored and written exactly as assigned, with no scaling. Whether the XML says 5 or 0.05
        ''' depends only on what the caller puts here.
        ''' </summary>
        Private aliquotaField As Decimal

        Private valorIssRetidoField As Decimal

        Private valorCofinsField As Decimal

        ''' <summary>
        ''' Nothing here recomputes this after ValorServicos, ValorDeducoes or the discounts change.
        ''' A caller that edits those must reassign it too if the amounts are meant to agree.
        ''' </summary>
        Private baseCalculoField As Decimal

        Private valorIssField As Decimal

        Private valorDeducoesField As Decimal

        Private descontoIncondicionadoField As Decimal

        ''' <summary>
        ''' SByte holds only -128 to 127. A value such as 200 cannot be stored, and converting it
        ''' raises an overflow. Incoming XML with such a number makes deserialization throw rather
        ''' than truncate.
        ''' </summary>
        Private issRetidoField As SByte

        ''' <summary>
        ''' Form Unqualified writes this child element without a namespace, so it appears as plain
        ''' ValorCsll even though the containing type belongs to the service namespace. The same
        ''' setting is on every property in this file, and renaming a property renames its element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ValorCsll() As Decimal
            Get
                Return Me.valorCsllField
            End Get
            Set
                ' The value is stored directly, with no sign or range check, so a negative amount
                ' passes straight through to the XML.
                Me.valorCsllField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ValorInss() As Decimal
            Get
                Return Me.valorInssField
            End Get
            Set
                Me.valorInssField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ValorPis() As Decimal
            Get
                Return Me.valorPisField
            End Get
            Set
                Me.valorPisField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property DescontoCondicionado() As Decimal
            Get
                Return Me.descontoCondicionadoField
            End Get
            Set
                Me.descontoCondicionadoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ValorIr() As Decimal
            Get
                Return Me.valorIrField
            End Get
            Set
                Me.valorIrField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ValorServicos() As Decimal
            Get
                Return Me.valorServicosField
            End Get
            Set
                Me.valorServicosField = value
            End Set
        End Property

        ''' <summary>
        ''' Exposes the stored net value only. Reading it right after setting ValorServicos returns
        ''' the older value unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ValorLiquidoNfse() As Decimal
            Get
                Return Me.valorLiquidoNfseField
            End Get
            Set
                Me.valorLiquidoNfseField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property OutrasRetencoes() As Decimal
            Get
                Return Me.outrasRetencoesField
            End Get
            Set
                Me.outrasRetencoesField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Aliquota() As Decimal
            Get
                Return Me.aliquotaField
            End Get
            Set
                Me.aliquotaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ValorIssRetido() As Decimal
            Get
                Return Me.valorIssRetidoField
            End Get
            Set
                Me.valorIssRetidoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ValorCofins() As Decimal
            Get
                Return Me.valorCofinsField
            End Get
            Set
                Me.valorCofinsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property BaseCalculo() As Decimal
            Get
                Return Me.baseCalculoField
            End Get
            Set
                Me.baseCalculoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ValorIss() As Decimal
            Get
                Return Me.valorIssField
            End Get
            Set
                Me.valorIssField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ValorDeducoes() As Decimal
            Get
                Return Me.valorDeducoesField
            End Get
            Set
                Me.valorDeducoesField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property DescontoIncondicionado() As Decimal
            Get
                Return Me.descontoIncondicionadoField
            End Get
            Set
                Me.descontoIncondicionadoField = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as a small signed number rather than a Boolean, so the XML carries a digit, such as
        ''' 1, and not the words true or false.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property IssRetido() As SByte
            Get
                Return Me.issRetidoField
            End Get
            Set
                Me.issRetidoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Adds one nesting level around tcInfSubstituicaoNfse. An instance whose SubstituicaoNfse is
    ''' Nothing still serializes, as an empty element with no children.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class tcSubstituicaoNfse

        Private substituicaoNfseField As tcInfSubstituicaoNfse

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property SubstituicaoNfse() As tcInfSubstituicaoNfse
            Get
                Return Me.substituicaoNfseField
            End Get
            Set
                Me.substituicaoNfseField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Exists only to nest a Confirmacao element inside whichever element holds this object. A
    ''' Nothing Confirmacao leaves that outer element empty.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class tcCancelamentoNfse

        Private confirmacaoField As tcConfirmacaoCancelamento

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Confirmacao() As tcConfirmacaoCancelamento
            Get
                Return Me.confirmacaoField
            End Get
            Set
                Me.confirmacaoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Pairs a timestamp with a nested request object: the Date is written whether or not it was
    ''' set, while Pedido appears only when assigned.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class tcConfirmacaoCancelamento

        ''' <summary>
        ''' A Date with no Specified pair is always emitted. Left unset, it goes out as the earliest
        ''' DateTime, 0001-01-01T00:00:00, rather than being left out.
        ''' </summary>
        Private dataHoraCancelamentoField As Date

        ''' <summary>
        ''' Reference member. Nothing drops the Pedido element entirely, so a reader of this XML
        ''' sees only the timestamp.
        ''' </summary>
        Private pedidoField As tcPedidoCancelamento

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property DataHoraCancelamento() As Date
            Get
                Return Me.dataHoraCancelamentoField
            End Get
            Set
                Me.dataHoraCancelamentoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Pedido() As tcPedidoCancelamento
            Get
                Return Me.pedidoField
            End Get
            Set
                Me.pedidoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Single-child wrapper. The element name InfPedidoCancelamento comes from the property, not
    ''' from the type name tcInfPedidoCancelamento.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class tcPedidoCancelamento

        Private infPedidoCancelamentoField As tcInfPedidoCancelamento

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property InfPedidoCancelamento() As tcInfPedidoCancelamento
            Get
                Return Me.infPedidoCancelamentoField
            End Get
            Set
                Me.infPedidoCancelamentoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Mixes one Integer with three Strings. The Integer is written even when unset, as 0, while
    ''' each String element appears only when its value is not Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class tcIdentificacaoNfse

        ''' <summary>
        ''' An Integer cannot keep leading zeros: a code entered as 0123 is stored as 123 and
        ''' written as 123. An unset code goes out as 0.
        ''' </summary>
        Private codigoMunicipioField As Integer

        ''' <summary>
        ''' Held as a String, so leading zeros and any punctuation survive exactly as given. Nothing
        ''' omits the element.
        ''' </summary>
        Private inscricaoMunicipalField As String

        ''' <summary>
        ''' Text is written verbatim, with no length or digit check, so any formatting the caller
        ''' includes, such as separators, reaches the XML unchanged.
        ''' </summary>
        Private cnpjField As String

        Private numeroField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property CodigoMunicipio() As Integer
            Get
                Return Me.codigoMunicipioField
            End Get
            Set
                Me.codigoMunicipioField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property InscricaoMunicipal() As String
            Get
                Return Me.inscricaoMunicipalField
            End Get
            Set
                Me.inscricaoMunicipalField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Cnpj() As String
            Get
                Return Me.cnpjField
            End Get
            Set
                Me.cnpjField = value
            End Set
        End Property

        ''' <summary>
        ''' The schema type is nonNegativeInteger, but the value is held as a String, so no .NET
        ''' numeric limit applies to its digit count. This class does not check that the text is
        ''' digits only, so the caller must supply a proper number.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set
                Me.numeroField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Request root whose five members are all reference types, so only the ones assigned appear in
    ''' the XML. Which properties the caller fills decides what the request contains; a request with
    ''' only Prestador set carries just that element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class ConsultarNfseEnvio

        Private prestadorField As tcIdentificacaoPrestador

        ''' <summary>
        ''' Uses a separate type named after this class and property, following the same pattern as
        ''' the anonymous list types below.
        ''' </summary>
        Private periodoEmissaoField As ConsultarNfseEnvioPeriodoEmissao

        ''' <summary>
        ''' Optional like every member here. Leaving it Nothing removes the IntermediarioServico
        ''' element rather than sending an empty one.
        ''' </summary>
        Private intermediarioServicoField As tcIdentificacaoIntermediarioServico

        Private tomadorField As tcIdentificacaoTomador

        Private numeroNfseField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Prestador() As tcIdentificacaoPrestador
            Get
                Return Me.prestadorField
            End Get
            Set
                Me.prestadorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property PeriodoEmissao() As ConsultarNfseEnvioPeriodoEmissao
            Get
                Return Me.periodoEmissaoField
            End Get
            Set
                Me.periodoEmissaoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property IntermediarioServico() As tcIdentificacaoIntermediarioServico
            Get
                Return Me.intermediarioServicoField
            End Get
            Set
                Me.intermediarioServicoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Tomador() As tcIdentificacaoTomador
            Get
                Return Me.tomadorField
            End Get
            Set
                Me.tomadorField = value
            End Set
        End Property

        ''' <summary>
        ''' Same nonNegativeInteger-as-String mapping as tcIdentificacaoNfse.Numero. Nothing leaves
        ''' the element out, and an empty string writes an empty element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property NumeroNfse() As String
            Get
                Return Me.numeroNfseField
            End Get
            Set
                Me.numeroNfseField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Response root with two independent branches. After deserialization, any branch absent from
    ''' the XML leaves its property Nothing, so callers must test both ListaMensagemRetorno and
    ''' ListaNfse before reading into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class ConsultarLoteRpsResposta

        ''' <summary>
        ''' Nothing when the incoming XML had no ListaMensagemRetorno element, which is the case to
        ''' check before reading MensagemRetorno.
        ''' </summary>
        Private listaMensagemRetornoField As ConsultarLoteRpsRespostaListaMensagemRetorno

        ''' <summary>
        ''' Nothing when the incoming XML had no ListaNfse element. Reading CompNfse through it then
        ''' needs a prior null test.
        ''' </summary>
        Private listaNfseField As ConsultarLoteRpsRespostaListaNfse

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ListaMensagemRetorno() As ConsultarLoteRpsRespostaListaMensagemRetorno
            Get
                Return Me.listaMensagemRetornoField
            End Get
            Set
                Me.listaMensagemRetornoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ListaNfse() As ConsultarLoteRpsRespostaListaNfse
            Get
                Return Me.listaNfseField
            End Get
            Set
                Me.listaNfseField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' AnonymousType marks a shape the schema defines inline inside its parent element, so it has
    ''' no schema type name of its own. It holds one MensagemRetorno object, not a collection.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class ConsultarLoteRpsRespostaListaMensagemRetorno

        Private mensagemRetornoField As tcMensagemRetorno

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property MensagemRetorno() As tcMensagemRetorno
            Get
                Return Me.mensagemRetornoField
            End Get
            Set
                Me.mensagemRetornoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Inline list shape holding one tcCompNfse object, not a collection, so this model exposes a
    ''' single CompNfse per response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class ConsultarLoteRpsRespostaListaNfse

        Private compNfseField As tcCompNfse

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property CompNfse() As tcCompNfse
            Get
                Return Me.compNfseField
            End Get
            Set
                Me.compNfseField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Request root with two reference members. Protocolo is plain text carried unchanged, and
    ''' EnviarLoteRpsResposta exposes a String property of the same name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class ConsultarLoteRpsEnvio

        ''' <summary>
        ''' Sent verbatim. A Nothing value omits the Protocolo element, and the Prestador element is
        ''' still written if it is set.
        ''' </summary>
        Private protocoloField As String

        Private prestadorField As tcIdentificacaoPrestador

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Protocolo() As String
            Get
                Return Me.protocoloField
            End Get
            Set
                Me.protocoloField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Prestador() As tcIdentificacaoPrestador
            Get
                Return Me.prestadorField
            End Get
            Set
                Me.prestadorField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Response root mixing references and one Date. On deserialization, missing reference elements
    ''' leave Nothing and a missing DataRecebimento leaves the default Date.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class EnviarLoteRpsResposta

        Private protocoloField As String

        ''' <summary>
        ''' If the incoming XML lacks this element, the property stays at 0001-01-01T00:00:00. That
        ''' default value is the only sign that it was absent.
        ''' </summary>
        Private dataRecebimentoField As Date

        Private listaMensagemRetornoField As EnviarLoteRpsRespostaListaMensagemRetorno

        ''' <summary>
        ''' nonNegativeInteger text kept as a String, so a lot number with more digits than Long
        ''' holds still round-trips intact.
        ''' </summary>
        Private numeroLoteField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Protocolo() As String
            Get
                Return Me.protocoloField
            End Get
            Set
                Me.protocoloField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property DataRecebimento() As Date
            Get
                Return Me.dataRecebimentoField
            End Get
            Set
                Me.dataRecebimentoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ListaMensagemRetorno() As EnviarLoteRpsRespostaListaMensagemRetorno
            Get
                Return Me.listaMensagemRetornoField
            End Get
            Set
                Me.listaMensagemRetornoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property NumeroLote() As String
            Get
                Return Me.numeroLoteField
            End Get
            Set
                Me.numeroLoteField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Inline list shape, like ConsultarLoteRpsRespostaListaMensagemRetorno, holding one
    ''' tcMensagemRetorno. The two classes are separate types with identical content.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class EnviarLoteRpsRespostaListaMensagemRetorno

        Private mensagemRetornoField As tcMensagemRetorno

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property MensagemRetorno() As tcMensagemRetorno
            Get
                Return Me.mensagemRetornoField
            End Get
            Set
                Me.mensagemRetornoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Main record inside each tcRps: five SByte codes, one Date, the id text and seven references
    ''' to nested identification, party, service and construction objects. The five codes are always
    ''' written, so any code left unset goes out as 0. References left Nothing drop their elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class tcInfRps

        ''' <summary>
        ''' SByte code written as its number. Unset, it is sent as 0, not omitted.
        ''' </summary>
        Private statusField As SByte

        Private prestadorField As tcIdentificacaoPrestador

        Private incentivadorCulturalField As SByte

        Private intermediarioServicoField As tcIdentificacaoIntermediarioServico

        ''' <summary>
        ''' Typed as tcDadosTomador, a different class from the tcIdentificacaoTomador used by
        ''' ConsultarNfseEnvio.Tomador, so objects from one cannot be assigned to the other.
        ''' </summary>
        Private tomadorField As tcDadosTomador

        ''' <summary>
        ''' Same type as IdentificacaoRps but a separate reference. Assigning one object to both
        ''' makes both elements serialize from that instance, so a later change to it shows up in
        ''' both.
        ''' </summary>
        Private rpsSubstituidoField As tcIdentificacaoRps

        ''' <summary>
        ''' Mapped as a child element named id, lowercase as the property is, not as an XML
        ''' attribute. Only an XmlAttribute mapping would place it on the start tag.
        ''' </summary>
        Private idField As String

        Private naturezaOperacaoField As SByte

        ''' <summary>
        ''' Serialized as xs:dateTime text that includes the time of day, so a value built from a
        ''' date alone goes out with a time of 00:00:00. An unset value goes out as
        ''' 0001-01-01T00:00:00.
        ''' </summary>
        Private dataEmissaoField As Date

        ''' <summary>
        ''' Nothing omits the IdentificacaoRps element while the SByte codes and DataEmissao around
        ''' it are still written.
        ''' </summary>
        Private identificacaoRpsField As tcIdentificacaoRps

        Private servicoField As tcDadosServico

        ''' <summary>
        ''' Like the other SByte codes, this is written even when unset, as 0.
        ''' </summary>
        Private regimeEspecialTributacaoField As SByte

        Private construcaoCivilField As tcDadosConstrucaoCivil

        ''' <summary>
        ''' A number, not a Boolean: the XML carries a digit such as 1, and 0 when never assigned.
        ''' </summary>
        Private optanteSimplesNacionalField As SByte

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Status() As SByte
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Prestador() As tcIdentificacaoPrestador
            Get
                Return Me.prestadorField
            End Get
            Set
                Me.prestadorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property IncentivadorCultural() As SByte
            Get
                Return Me.incentivadorCulturalField
            End Get
            Set
                Me.incentivadorCulturalField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property IntermediarioServico() As tcIdentificacaoIntermediarioServico
            Get
                Return Me.intermediarioServicoField
            End Get
            Set
                Me.intermediarioServicoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Tomador() As tcDadosTomador
            Get
                Return Me.tomadorField
            End Get
            Set
                Me.tomadorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property RpsSubstituido() As tcIdentificacaoRps
            Get
                Return Me.rpsSubstituidoField
            End Get
            Set
                Me.rpsSubstituidoField = value
            End Set
        End Property

        ''' <summary>
        ''' The property name and the element name are the same lowercase id. Renaming the property
        ''' to Id would change the element to Id as well.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property NaturezaOperacao() As SByte
            Get
                Return Me.naturezaOperacaoField
            End Get
            Set
                Me.naturezaOperacaoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property DataEmissao() As Date
            Get
                Return Me.dataEmissaoField
            End Get
            Set
                Me.dataEmissaoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property IdentificacaoRps() As tcIdentificacaoRps
            Get
                Return Me.identificacaoRpsField
            End Get
            Set
                Me.identificacaoRpsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Servico() As tcDadosServico
            Get
                Return Me.servicoField
            End Get
            Set
                Me.servicoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property RegimeEspecialTributacao() As SByte
            Get
                Return Me.regimeEspecialTributacaoField
            End Get
            Set
                Me.regimeEspecialTributacaoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ConstrucaoCivil() As tcDadosConstrucaoCivil
            Get
                Return Me.construcaoCivilField
            End Get
            Set
                Me.construcaoCivilField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property OptanteSimplesNacional() As SByte
            Get
                Return Me.optanteSimplesNacionalField
            End Get
            Set
                Me.optanteSimplesNacionalField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One-level wrapper. The Rps element holds the InfRps element and nothing else, so InfRps must
    ''' be set for the Rps to carry any content.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class tcRps

        Private infRpsField As tcInfRps

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property InfRps() As tcInfRps
            Get
                Return Me.infRpsField
            End Get
            Set
                Me.infRpsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Batch header: three Strings, one Integer and a reference to the list. Only QuantidadeRps is
    ''' written when unset, as 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class tcLoteRps

        ''' <summary>
        ''' Holds one tcLoteRpsListaRps, which in turn holds one tcRps, so an instance of this model
        ''' carries one Rps element.
        ''' </summary>
        Private listaRpsField As tcLoteRpsListaRps

        ''' <summary>
        ''' Another element named lowercase id, written only when not Nothing, like the id in
        ''' tcInfRps.
        ''' </summary>
        Private idField As String

        Private inscricaoMunicipalField As String

        Private cnpjField As String

        ''' <summary>
        ''' An Integer count stored apart from ListaRps. Nothing here derives it from the list, so
        ''' the caller sets it, for example 1 for the single Rps the list holds.
        ''' </summary>
        Private quantidadeRpsField As Integer

        Private numeroLoteField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ListaRps() As tcLoteRpsListaRps
            Get
                Return Me.listaRpsField
            End Get
            Set
                Me.listaRpsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property InscricaoMunicipal() As String
            Get
                Return Me.inscricaoMunicipalField
            End Get
            Set
                Me.inscricaoMunicipalField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Cnpj() As String
            Get
                Return Me.cnpjField
            End Get
            Set
                Me.cnpjField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property QuantidadeRps() As Integer
            Get
                Return Me.quantidadeRpsField
            End Get
            Set
                Me.quantidadeRpsField = value
            End Set
        End Property

        ''' <summary>
        ''' nonNegativeInteger text held as a String. Leading zeros the caller includes, such as in
        ''' 0007, are written exactly as given.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property NumeroLote() As String
            Get
                Return Me.numeroLoteField
            End Get
            Set
                Me.numeroLoteField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Inline list shape whose only member is one tcRps. Rps left Nothing serializes ListaRps as an
    ''' empty element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class tcLoteRpsListaRps

        Private rpsField As tcRps

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Rps() As tcRps
            Get
                Return Me.rpsField
            End Get
            Set
                Me.rpsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Outermost object of the chain EnviarLoteRpsEnvio, LoteRps, ListaRps, Rps, InfRps.
    ''' Serializing it writes the whole chain in one pass, and any link left Nothing ends the XML at
    ''' that depth.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class EnviarLoteRpsEnvio

        ''' <summary>
        ''' When this is Nothing, serializing the envelope yields just the empty root element.
        ''' </summary>
        Private loteRpsField As tcLoteRps

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property LoteRps() As tcLoteRps
            Get
                Return Me.loteRpsField
            End Get
            Set
                Me.loteRpsField = value
            End Set
        End Property
    End Class

End Namespace

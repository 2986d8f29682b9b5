' Defines the object shapes that XmlSerializer maps to and from the XML messages of a remote
' invoice web service. There is one request, a protocol string plus a provider identification, and
' one response that nests return messages and a composed invoice. Reading an invoice follows
' ConsultarNfseResposta to ListaNfse to CompNfse to Nfse to InfNfse, which then branches into
' provider, taker, intermediary, RPS identification, service and construction data. Several leaf
' types are shared: tcEndereco and tcContato serve both provider and taker, and tcCpfCnpj serves
' both intermediary and taker. No class holds logic, so the element names, their declared order
' and the .NET types chosen here make up the whole contract with the service.
Namespace nfse_ISSIntel

  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class ConsultarSituacaoLoteRpsEnvio
    ''' <summary>
    ''' The private fields are what SerializableAttribute-based formatters capture, while
    ''' XmlSerializer reads and writes through the public properties. Both paths therefore need a
    ''' field and a property kept in step. Protocolo is a reference type, so a request built without
    ''' it is written with no Protocolo element at all.
    ''' </summary>
    Private protocoloField As String

    ''' <summary>
    ''' This is the same tcIdentificacaoPrestador type that tcDadosPrestador uses. Changing that
    ''' type changes both this request and the provider data inside returned invoices.
    ''' </summary>
    Private prestadorField As tcIdentificacaoPrestador

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Protocolo() As String
      Get
        ' Accessors do nothing but read and write the field. DebuggerStepThroughAttribute makes
        ' stepping in the debugger pass over them, so the values are best checked on the object
        ' itself.
        Return Me.protocoloField
      End Get
      Set
        ' Strings are immutable, so storing the reference here cannot be affected by the caller
        ' afterwards.
        Me.protocoloField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Prestador() As tcIdentificacaoPrestador
      Get
        Return Me.prestadorField
      End Get
      Set
        ' The object reference itself is stored, not a copy. Later edits to the same
        ' tcIdentificacaoPrestador instance show up in this request when it is serialized.
        Me.prestadorField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class ConsultarNfseResposta

    ''' <summary>
    ''' Both response parts are reference types. On deserialization a property stays Nothing when
    ''' its element is absent, so a caller must test ListaMensagemRetorno and ListaNfse separately
    ''' before walking into them.
    ''' </summary>
    Private listaMensagemRetornoField As ConsultarNfseRespostaListaMensagemRetorno

    ''' <summary>
    ''' The invoice part of the response, one step above the chain that leads down to the invoice
    ''' data.
    ''' </summary>
    Private listaNfseField As ConsultarNfseRespostaListaNfse

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property ListaMensagemRetorno() As ConsultarNfseRespostaListaMensagemRetorno
      Get
        ' Nothing here when the service returned no message element. A non-Nothing value still
        ' needs its MensagemRetorno checked.
        Return Me.listaMensagemRetornoField
      End Get
      Set
        Me.listaMensagemRetornoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property ListaNfse() As ConsultarNfseRespostaListaNfse
      Get
        ' The start of the chain ListaNfse.CompNfse.Nfse.InfNfse. Any link may be Nothing if its
        ' element was missing from the response.
        Return Me.listaNfseField
      End Get
      Set
        Me.listaNfseField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class ConsultarNfseRespostaListaMensagemRetorno

    ''' <summary>
    ''' AnonymousType:=True means this class has no named XML type of its own; it exists only as the
    ''' content of the ListaMensagemRetorno element. It carries a single tcMensagemRetorno, not a
    ''' collection.
    ''' </summary>
    Private mensagemRetornoField As tcMensagemRetorno

    '''<remarks/>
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

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class ConsultarNfseRespostaListaNfse

    ''' <summary>
    ''' Also anonymous, as the inline content of ListaNfse. It holds a single tcCompNfse property
    ''' rather than an array or list, so one deserialized response object carries one composed
    ''' invoice.
    ''' </summary>
    Private compNfseField As tcCompNfse

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CompNfse() As tcCompNfse
      Get
        ' Returns whatever was read or assigned, with no default object created on first access.
        ' Code must not assume a CompNfse exists because ListaNfse does.
        Return Me.compNfseField
      End Get
      Set
        Me.compNfseField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class tcCompNfse

    ''' <summary>
    ''' The invoice sits beside its substitution and cancellation parts rather than containing them.
    ''' Code that judges an invoice's state therefore has to look at this class and not only at
    ''' tcInfNfse.
    ''' </summary>
    Private nfseField As tcNfse

    ''' <summary>
    ''' Stays Nothing when the response has no NfseSubstituicao element, and XmlSerializer then
    ''' leaves it out again when writing.
    ''' </summary>
    Private nfseSubstituicaoField As tcSubstituicaoNfse

    ''' <summary>
    ''' Same handling as NfseSubstituicao: Nothing means the element was absent on read and will be
    ''' omitted on write.
    ''' </summary>
    Private nfseCancelamentoField As tcCancelamentoNfse

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Nfse() As tcNfse
      Get
        ' Element names equal property names exactly. Renaming Nfse, NfseSubstituicao or
        ' NfseCancelamento would stop them matching the service's XML.
        Return Me.nfseField
      End Get
      Set
        Me.nfseField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property NfseSubstituicao() As tcSubstituicaoNfse
      Get
        Return Me.nfseSubstituicaoField
      End Get
      Set
        Me.nfseSubstituicaoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property NfseCancelamento() As tcCancelamentoNfse
      Get
        Return Me.nfseCancelamentoField
      End Get
      Set
        Me.nfseCancelamentoField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class tcNfse

    ''' <summary>
    ''' The only member is InfNfse, so every invoice field is reached through one extra level here.
    ''' </summary>
    Private infNfseField As tcInfNfse

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property InfNfse() As tcInfNfse
      Get
        ' Nothing when the Nfse element had no InfNfse child; callers reading invoice data must
        ' check this before going further.
        Return Me.infNfseField
      End Get
      Set
        Me.infNfseField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class tcInfNfse

    ''' <summary>
    ''' The property name is used verbatim as the element name, so ContrucaoCivil is matched exactly
    ''' as spelled. Renaming it would make this data silently stay Nothing on read.
    ''' </summary>
    Private contrucaoCivilField As tcDadosConstrucaoCivil

    Private orgaoGeradorField As tcIdentificacaoOrgaoGerador

    Private prestadorServicoField As tcDadosPrestador

    ''' <summary>
    ''' IncentivadorCultural, NaturezaOperacao, RegimeEspecialTributacao and OptanteSimplesNacional
    ''' are SByte codes with no Specified companion members. They are always written, as 0 when
    ''' never set, and incoming text outside -128 to 127 makes deserialization throw.
    ''' </summary>
    Private incentivadorCulturalField As SByte

    Private intermediarioServicoField As tcIdentificacaoIntermediarioServico

    ''' <summary>
    ''' XmlElementAttribute makes id a child element named id, not an XML attribute. Its lower-case
    ''' name is kept exactly in the XML.
    ''' </summary>
    Private idField As String

    Private naturezaOperacaoField As SByte

    ''' <summary>
    ''' DataEmissao and Competencia carry no DataType, so they travel as full xs:dateTime values
    ''' with the time of day. Being value types, an unset one is still written, as
    ''' DateTime.MinValue.
    ''' </summary>
    Private dataEmissaoField As DateTime

    Private outrasInformacoesField As String

    Private tomadorServicoField As tcDadosTomador

    Private competenciaField As DateTime

    ''' <summary>
    ''' Unlike DataEmissao, this value is marked DataType date, so only the calendar day is written,
    ''' in yyyy-MM-dd form. A value holding 14:30 loses that time and reads back at 00:00.
    ''' </summary>
    Private dataEmissaoRpsField As DateTime

    ''' <summary>
    ''' Although the schema type is nonNegativeInteger, the property is a String. The digits are
    ''' therefore never parsed into a .NET integer and are not bounded by the range of Integer or
    ''' Long. Nothing omits the element.
    ''' </summary>
    Private nfseSubstituidaField As String

    Private identificacaoRpsField As tcIdentificacaoRps

    ''' <summary>
    ''' A reference type like OutrasInformacoes: left Nothing on read when absent and omitted on
    ''' write when Nothing. An empty string still produces an empty element.
    ''' </summary>
    Private codigoVerificacaoField As String

    ''' <summary>
    ''' Decimal keeps monetary amounts exact, without binary floating-point rounding. As a value
    ''' type it is always written, so an unset credit appears as 0.
    ''' </summary>
    Private valorCreditoField As Decimal

    ''' <summary>
    ''' The service block; its amounts sit one level down in tcValores.
    ''' </summary>
    Private servicoField As tcDadosServico

    Private regimeEspecialTributacaoField As SByte

    Private optanteSimplesNacionalField As SByte

    ''' <summary>
    ''' Properties are written in declaration order, so Numero comes out as the last child of
    ''' InfNfse. Moving any property in this class changes the element order sent or expected.
    ''' </summary>
    Private numeroField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property ContrucaoCivil() As tcDadosConstrucaoCivil
      Get
        Return Me.contrucaoCivilField
      End Get
      Set
        Me.contrucaoCivilField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property OrgaoGerador() As tcIdentificacaoOrgaoGerador
      Get
        Return Me.orgaoGeradorField
      End Get
      Set
        Me.orgaoGeradorField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property PrestadorServico() As tcDadosPrestador
      Get
        Return Me.prestadorServicoField
      End Get
      Set
        Me.prestadorServicoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property IncentivadorCultural() As SByte
      Get
        Return Me.incentivadorCulturalField
      End Get
      Set
        Me.incentivadorCulturalField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property IntermediarioServico() As tcIdentificacaoIntermediarioServico
      Get
        Return Me.intermediarioServicoField
      End Get
      Set
        Me.intermediarioServicoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property id() As String
      Get
        ' Returns Nothing when the response carried no id element.
        Return Me.idField
      End Get
      Set
        Me.idField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property NaturezaOperacao() As SByte
      Get
        Return Me.naturezaOperacaoField
      End Get
      Set
        Me.naturezaOperacaoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property DataEmissao() As DateTime
      Get
        ' Carries the time of day, unlike DataEmissaoRps, so the two dates of one invoice can
        ' differ in precision after a round trip.
        Return Me.dataEmissaoField
      End Get
      Set
        Me.dataEmissaoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property OutrasInformacoes() As String
      Get
        Return Me.outrasInformacoesField
      End Get
      Set
        Me.outrasInformacoesField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property TomadorServico() As tcDadosTomador
      Get
        Return Me.tomadorServicoField
      End Get
      Set
        Me.tomadorServicoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Competencia() As DateTime
      Get
        ' Full date and time as for DataEmissao; with no DataType it is not reduced to a day.
        Return Me.competenciaField
      End Get
      Set
        Me.competenciaField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public Property DataEmissaoRps() As DateTime
      Get
        ' Any time part stored here is dropped on serialization because of DataType date.
        Return Me.dataEmissaoRpsField
      End Get
      Set
        Me.dataEmissaoRpsField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
    Public Property NfseSubstituida() As String
      Get
        ' Kept verbatim as text, so a value such as 000123 keeps its leading zeros in the object.
        Return Me.nfseSubstituidaField
      End Get
      Set
        Me.nfseSubstituidaField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property IdentificacaoRps() As tcIdentificacaoRps
      Get
        Return Me.identificacaoRpsField
      End Get
      Set
        Me.identificacaoRpsField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CodigoVerificacao() As String
      Get
        Return Me.codigoVerificacaoField
      End Get
      Set
        Me.codigoVerificacaoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property ValorCredito() As Decimal
      Get
        ' Reads back 0 both when the service sent 0 and when the element was missing; the two
        ' cases cannot be told apart here.
        Return Me.valorCreditoField
      End Get
      Set
        Me.valorCreditoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Servico() As tcDadosServico
      Get
        Return Me.servicoField
      End Get
      Set
        Me.servicoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property RegimeEspecialTributacao() As SByte
      Get
        Return Me.regimeEspecialTributacaoField
      End Get
      Set
        Me.regimeEspecialTributacaoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property OptanteSimplesNacional() As SByte
      Get
        Return Me.optanteSimplesNacionalField
      End Get
      Set
        Me.optanteSimplesNacionalField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
    Public Property Numero() As String
      Get
        ' Same String handling as NfseSubstituida: the digits are not converted to a number in
        ' .NET.
        Return Me.numeroField
      End Get
      Set
        Me.numeroField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class tcDadosConstrucaoCivil

    ''' <summary>
    ''' Both fields are optional text. If the tcDadosConstrucaoCivil object is set but both are
    ''' Nothing, an empty ContrucaoCivil element is still written.
    ''' </summary>
    Private artField As String

    ''' <summary>
    ''' Free text; this class checks no format.
    ''' </summary>
    Private codigoObraField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Art() As String
      Get
        Return Me.artField
      End Get
      Set
        Me.artField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CodigoObra() As String
      Get
        Return Me.codigoObraField
      End Get
      Set
        Me.codigoObraField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class tcIdentificacaoOrgaoGerador

    ''' <summary>
    ''' Integer, so the code is always written, as 0 when unset. Incoming text must parse as a
    ''' 32-bit number or deserialization fails.
    ''' </summary>
    Private codigoMunicipioField As Integer

    ''' <summary>
    ''' Uf is plain text with no length or content check here.
    ''' </summary>
    Private ufField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CodigoMunicipio() As Integer
      Get
        ' Returns 0 both for a real 0 and for a missing element.
        Return Me.codigoMunicipioField
      End Get
      Set
        Me.codigoMunicipioField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Uf() As String
      Get
        Return Me.ufField
      End Get
      Set
        Me.ufField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class tcDadosPrestador

    ''' <summary>
    ''' tcEndereco and tcContato are the same types used for the taker in tcDadosTomador, so a
    ''' change to either one alters both parties' XML.
    ''' </summary>
    Private enderecoField As tcEndereco

    ''' <summary>
    ''' NomeFantasia and RazaoSocial are independent strings; either may be Nothing and is then left
    ''' out on write.
    ''' </summary>
    Private nomeFantasiaField As String

    Private razaoSocialField As String

    Private contatoField As tcContato

    ''' <summary>
    ''' The same type as the Prestador of ConsultarSituacaoLoteRpsEnvio, so provider identification
    ''' has one shape in request and response.
    ''' </summary>
    Private identificacaoPrestadorField As tcIdentificacaoPrestador

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Endereco() As tcEndereco
      Get
        Return Me.enderecoField
      End Get
      Set
        Me.enderecoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property NomeFantasia() As String
      Get
        Return Me.nomeFantasiaField
      End Get
      Set
        Me.nomeFantasiaField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property RazaoSocial() As String
      Get
        Return Me.razaoSocialField
      End Get
      Set
        Me.razaoSocialField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Contato() As tcContato
      Get
        Return Me.contatoField
      End Get
      Set
        Me.contatoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property IdentificacaoPrestador() As tcIdentificacaoPrestador
      Get
        Return Me.identificacaoPrestadorField
      End Get
      Set
        Me.identificacaoPrestadorField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class tcEndereco

    ''' <summary>
    ''' The string parts of the address are omitted when Nothing. CodigoMunicipio and Cep are
    ''' Integers and are therefore always written.
    ''' </summary>
    Private complementoField As String

    Private enderecoField As String

    ''' <summary>
    ''' Same Integer treatment as tcIdentificacaoOrgaoGerador.CodigoMunicipio: always present in
    ''' output, 0 when unset.
    ''' </summary>
    Private codigoMunicipioField As Integer

    ''' <summary>
    ''' Cep is an Integer, so it is written as plain decimal digits with no padding. Text containing
    ''' a hyphen or other non-digit cannot be read into it.
    ''' </summary>
    Private cepField As Integer

    Private ufField As String

    Private bairroField As String

    ''' <summary>
    ''' This Numero is a String with no DataType, so unlike the invoice and RPS numbers it may hold
    ''' any text.
    ''' </summary>
    Private numeroField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Complemento() As String
      Get
        Return Me.complementoField
      End Get
      Set
        Me.complementoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Endereco() As String
      Get
        Return Me.enderecoField
      End Get
      Set
        Me.enderecoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CodigoMunicipio() As Integer
      Get
        Return Me.codigoMunicipioField
      End Get
      Set
        Me.codigoMunicipioField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Cep() As Integer
      Get
        ' Returns the parsed number; the original text form of the element is not kept.
        Return Me.cepField
      End Get
      Set
        Me.cepField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Uf() As String
      Get
        Return Me.ufField
      End Get
      Set
        Me.ufField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Bairro() As String
      Get
        Return Me.bairroField
      End Get
      Set
        Me.bairroField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Numero() As String
      Get
        Return Me.numeroField
      End Get
      Set
        Me.numeroField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class tcContato

    ''' <summary>
    ''' Telefone and Email are free text with no format enforced by this class. The same contact
    ''' shape serves provider and taker.
    ''' </summary>
    Private telefoneField As String

    ''' <summary>
    ''' Omitted on write when Nothing; an empty string writes an empty Email element.
    ''' </summary>
    Private emailField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Telefone() As String
      Get
        Return Me.telefoneField
      End Get
      Set
        Me.telefoneField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Email() As String
      Get
        Return Me.emailField
      End Get
      Set
        Me.emailField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class tcIdentificacaoIntermediarioServico

    ''' <summary>
    ''' The intermediary's name and municipal registration are text; its tax ids sit one level down
    ''' in the shared tcCpfCnpj.
    ''' </summary>
    Private inscricaoMunicipalField As String

    Private razaoSocialField As String

    ''' <summary>
    ''' The same tcCpfCnpj type used by tcIdentificacaoTomador.
    ''' </summary>
    Private cpfCnpjField As tcCpfCnpj

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property InscricaoMunicipal() As String
      Get
        Return Me.inscricaoMunicipalField
      End Get
      Set
        Me.inscricaoMunicipalField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property RazaoSocial() As String
      Get
        Return Me.razaoSocialField
      End Get
      Set
        Me.razaoSocialField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CpfCnpj() As tcCpfCnpj
      Get
        Return Me.cpfCnpjField
      End Get
      Set
        Me.cpfCnpjField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class tcCpfCnpj

    ''' <summary>
    ''' Two separate strings rather than a choice. Setting both writes both Cpf and Cnpj elements,
    ''' and setting neither writes an empty CpfCnpj element if the object itself is present.
    ''' </summary>
    Private cpfField As String

    Private cnpjField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Cpf() As String
      Get
        Return Me.cpfField
      End Get
      Set
        Me.cpfField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Cnpj() As String
      Get
        ' Stored and returned as text, so any punctuation or leading zeros in the value pass
        ' through unchanged.
        Return Me.cnpjField
      End Get
      Set
        Me.cnpjField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class tcDadosTomador

    ''' <summary>
    ''' Mirrors tcDadosPrestador except that identification uses tcIdentificacaoTomador and there is
    ''' no NomeFantasia. Endereco and Contato share their types with the provider.
    ''' </summary>
    Private enderecoField As tcEndereco

    ''' <summary>
    ''' Wraps the taker's municipal registration and tcCpfCnpj; Nothing leaves the whole
    ''' identification out.
    ''' </summary>
    Private identificacaoTomadorField As tcIdentificacaoTomador

    Private razaoSocialField As String

    Private contatoField As tcContato

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Endereco() As tcEndereco
      Get
        Return Me.enderecoField
      End Get
      Set
        Me.enderecoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property IdentificacaoTomador() As tcIdentificacaoTomador
      Get
        Return Me.identificacaoTomadorField
      End Get
      Set
        Me.identificacaoTomadorField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property RazaoSocial() As String
      Get
        Return Me.razaoSocialField
      End Get
      Set
        Me.razaoSocialField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Contato() As tcContato
      Get
        Return Me.contatoField
      End Get
      Set
        Me.contatoField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class tcIdentificacaoTomador

    Private inscricaoMunicipalField As String

    ''' <summary>
    ''' Shares tcCpfCnpj with the intermediary, so the Cpf and Cnpj handling there applies here too.
    ''' </summary>
    Private cpfCnpjField As tcCpfCnpj

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property InscricaoMunicipal() As String
      Get
        Return Me.inscricaoMunicipalField
      End Get
      Set
        Me.inscricaoMunicipalField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CpfCnpj() As tcCpfCnpj
      Get
        Return Me.cpfCnpjField
      End Get
      Set
        Me.cpfCnpjField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class tcIdentificacaoRps

    ''' <summary>
    ''' Tipo is an SByte code, always written and 0 when unset. Incoming values outside -128 to 127
    ''' fail deserialization.
    ''' </summary>
    Private tipoField As SByte

    ''' <summary>
    ''' Serie is plain text, omitted when Nothing.
    ''' </summary>
    Private serieField As String

    ''' <summary>
    ''' Schema type nonNegativeInteger but held as String, as with the invoice Numero, so its digits
    ''' are never converted to a .NET number.
    ''' </summary>
    Private numeroField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Tipo() As SByte
      Get
        Return Me.tipoField
      End Get
      Set
        Me.tipoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Serie() As String
      Get
        Return Me.serieField
      End Get
      Set
        Me.serieField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
    Public Property Numero() As String
      Get
        ' Returns the text exactly as read or assigned.
        Return Me.numeroField
      End Get
      Set
        Me.numeroField = value
      End Set
    End Property
  End Class

  '''<remarks/>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
   System.SerializableAttribute(),  _
   System.Diagnostics.DebuggerStepThroughAttribute(),  _
   System.ComponentModel.DesignerCategoryAttribute("code"),  _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
  Partial Public Class tcDadosServico

    ''' <summary>
    ''' CodigoMunicipio and CodigoCnae are Integers and always written, as 0 when unset. The three
    ''' string codes are omitted when Nothing.
    ''' </summary>
    Private codigoMunicipioField As Integer

    ''' <summary>
    ''' Free-text description of the service, written as given. Nothing removes the element.
    ''' </summary>
    Private discriminacaoField As String

    Private codigoTributacaoMunicipioField As String

    ''' <summary>
    ''' ItemListaServico is text, so a code with dots or leading zeros keeps that exact form.
    ''' </summary>
    Private itemListaServicoField As String

    ''' <summary>
    ''' The service's amounts live in tcValores rather than directly on this class; Nothing omits
    ''' the whole Valores element.
    ''' </summary>
    Private valoresField As tcValores

    ''' <summary>
    ''' Integer like CodigoMunicipio: an unset CNAE code is still serialized, as 0.
    ''' </summary>
    Private codigoCnaeField As Integer

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CodigoMunicipio() As Integer
      Get
        Return Me.codigoMunicipioField
      End Get
      Set
        Me.codigoMunicipioField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Discriminacao() As String
      Get
        Return Me.discriminacaoField
      End Get
      Set
        Me.discriminacaoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CodigoTributacaoMunicipio() As String
      Get
        Return Me.codigoTributacaoMunicipioField
      End Get
      Set
        Me.codigoTributacaoMunicipioField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property ItemListaServico() As String
      Get
        Return Me.itemListaServicoField
      End Get
      Set
        Me.itemListaServicoField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Valores() As tcValores
      Get
        Return Me.valoresField
      End Get
      Set
        Me.valoresField = value
      End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CodigoCnae() As Integer
      Get
        ' Returns 0 both for a missing element and for an explicit 0 from the service.
        Return Me.codigoCnaeField
      End Get
      Set
        Me.codigoCnaeField = value
      End Set
    End Property
  End Class

End Namespace

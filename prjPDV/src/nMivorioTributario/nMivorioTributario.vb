' Defines the data types that travel with calls to a SOAP web service: four classes derived from
' SoapHeader that XmlSerializer writes as XML elements in one shared namespace, and thirteen
' completion-argument classes for asynchronous calls. Each header class is a set of String
' properties plus an AnyAttr array that keeps XML attributes matching no property. A caller fills
' the properties, and the serializer emits one child element per non-Nothing property, in
' declaration order. Each completion class stores the raw results array with an optional error or
' cancel flag, and its Result property throws if the call failed or was cancelled, otherwise
' returning the first result as a String.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nMivorioTributario
    
    ''' <summary>
    ''' Header type for one accounting entry, with ten String values and AnyAttr. Because it
    ''' inherits SoapHeader, an instance placed in a proxy's header member is written inside the
    ''' SOAP Header rather than the Body. IsNullable false on the root means a Nothing instance is
    ''' not written with an xsi:nil marker.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Public Class Classe_Lancamentos_Contabeis
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Every backing field starts as Nothing and holds exactly what the setter received, with
        ''' no trimming or validation. XmlSerializer leaves out the element for any String property
        ''' that is still Nothing, so an unset value never reaches the service as an empty element.
        ''' </summary>
        Private ds_ChaveOrigemField As String
        
        Private cd_CodigoEmpresaField As String
        
        Private cd_CodigoFilialField As String
        
        ''' <summary>
        ''' Kept as a String, so the serializer never formats or parses it. Whatever text the caller
        ''' supplies is sent verbatim, and the caller alone decides the layout the service expects.
        ''' </summary>
        Private dt_LancamentoField As String
        
        Private nr_DocumentoField As String
        
        Private cd_ContaDebitoField As String
        
        Private cd_ContaCreditoField As String
        
        Private cd_HistoricoField As String
        
        Private ds_ComplementoHistoricoField As String
        
        ''' <summary>
        ''' A String rather than a numeric type, so the decimal separator, digit count and sign come
        ''' from whatever text the caller built. For example, "10,50" and "10.50" both pass through
        ''' unchanged.
        ''' </summary>
        Private vl_LancamentoField As String
        
        ''' <summary>
        ''' Receives every attribute on the incoming element that maps to no property, and those
        ''' attributes are written back on serialization. It stays Nothing when no such attributes
        ''' exist.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' XmlSerializer needs a public parameterless constructor to create instances while reading
        ''' XML. Removing it, or adding only constructors that take parameters, would make the type
        ''' unusable for deserialization.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' With no XmlElement attribute, the property name itself becomes the XML element name.
        ''' Renaming any property here changes the wire format, and moving properties changes the
        ''' element order the serializer writes.
        ''' </summary>
        Public Property Ds_ChaveOrigem() As String
            Get
                Return Me.ds_ChaveOrigemField
            End Get
            Set
                Me.ds_ChaveOrigemField = value
            End Set
        End Property
        
        Public Property Cd_CodigoEmpresa() As String
            Get
                Return Me.cd_CodigoEmpresaField
            End Get
            Set
                Me.cd_CodigoEmpresaField = value
            End Set
        End Property
        
        Public Property Cd_CodigoFilial() As String
            Get
                Return Me.cd_CodigoFilialField
            End Get
            Set
                Me.cd_CodigoFilialField = value
            End Set
        End Property
        
        Public Property Dt_Lancamento() As String
            Get
                Return Me.dt_LancamentoField
            End Get
            Set
                Me.dt_LancamentoField = value
            End Set
        End Property
        
        Public Property Nr_Documento() As String
            Get
                Return Me.nr_DocumentoField
            End Get
            Set
                Me.nr_DocumentoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The debit and credit accounts are independent strings. Nothing here checks that they
        ''' differ or that either is filled.
        ''' </summary>
        Public Property Cd_ContaDebito() As String
            Get
                Return Me.cd_ContaDebitoField
            End Get
            Set
                Me.cd_ContaDebitoField = value
            End Set
        End Property
        
        Public Property Cd_ContaCredito() As String
            Get
                Return Me.cd_ContaCreditoField
            End Get
            Set
                Me.cd_ContaCreditoField = value
            End Set
        End Property
        
        Public Property Cd_Historico() As String
            Get
                Return Me.cd_HistoricoField
            End Get
            Set
                Me.cd_HistoricoField = value
            End Set
        End Property
        
        Public Property Ds_ComplementoHistorico() As String
            Get
                Return Me.ds_ComplementoHistoricoField
            End Get
            Set
                Me.ds_ComplementoHistoricoField = value
            End Set
        End Property
        
        Public Property Vl_Lancamento() As String
            Get
                Return Me.vl_LancamentoField
            End Get
            Set
                Me.vl_LancamentoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlAnyAttribute routes unmatched attributes into this array instead of discarding them,
        ''' so a read-then-write round trip preserves attributes the type does not model.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Header type pairing a code with its description, using the same namespace and serialization
    ''' rules as the entry type above. Its Cd_Historico is a separate property from the one in
    ''' Classe_Lancamentos_Contabeis, and the two are not linked in any way.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Public Class Classe_Historico_Contabil
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Written as the element Cd_Historico, the same element name the entry type uses. Keeping
        ''' both names identical matters if the service matches them by text.
        ''' </summary>
        Private cd_HistoricoField As String
        
        Private ds_HistoricoField As String
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' Parameterless constructor required so XmlSerializer can instantiate this header during
        ''' deserialization.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Property Cd_Historico() As String
            Get
                Return Me.cd_HistoricoField
            End Get
            Set
                Me.cd_HistoricoField = value
            End Set
        End Property
        
        Public Property Ds_Historico() As String
            Get
                Return Me.ds_HistoricoField
            End Get
            Set
                Me.ds_HistoricoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Collects extra attributes on the incoming element, and is Nothing when there are none.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Header type describing one party, with eighteen String properties written in the order
    ''' declared below, followed by AnyAttr. Each property is optional on the wire: any left as
    ''' Nothing produces no element at all.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Public Class Classe_Pessoa
        Inherits System.Web.Services.Protocols.SoapHeader
        
        Private ds_NomeField As String
        
        Private ds_CnpjField As String
        
        Private ds_SuframaField As String
        
        ''' <summary>
        ''' Sequence and house-number values are Strings, so leading zeros and non-digit characters
        ''' survive serialization untouched.
        ''' </summary>
        Private nr_SequencialField As String
        
        Private ds_EnderecoField As String
        
        Private nr_NumeroField As String
        
        Private ds_ComplementoField As String
        
        Private ds_BairroField As String
        
        Private ds_UFEstadoField As String
        
        ''' <summary>
        ''' As a String, a value such as "01234-567" keeps its leading zero and hyphen exactly as
        ''' given.
        ''' </summary>
        Private ds_CepField As String
        
        Private ds_DDDField As String
        
        Private ds_TelefoneField As String
        
        Private ds_IEField As String
        
        Private ds_IEProdutorField As String
        
        Private ds_IMField As String
        
        Private ds_EmailField As String
        
        Private ds_SiteField As String
        
        Private nr_CodRaisField As String
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' Needed by XmlSerializer to build the object before it assigns the properties it reads
        ''' from XML.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' This is the first element written for this type. The serializer follows source order, so
        ''' inserting a property above it shifts every later element.
        ''' </summary>
        Public Property Ds_Nome() As String
            Get
                Return Me.ds_NomeField
            End Get
            Set
                Me.ds_NomeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Stored as plain text with no format or check-digit validation in this class. Punctuated
        ''' and unpunctuated forms are sent exactly as given.
        ''' </summary>
        Public Property Ds_Cnpj() As String
            Get
                Return Me.ds_CnpjField
            End Get
            Set
                Me.ds_CnpjField = value
            End Set
        End Property
        
        Public Property Ds_Suframa() As String
            Get
                Return Me.ds_SuframaField
            End Get
            Set
                Me.ds_SuframaField = value
            End Set
        End Property
        
        Public Property Nr_Sequencial() As String
            Get
                Return Me.nr_SequencialField
            End Get
            Set
                Me.nr_SequencialField = value
            End Set
        End Property
        
        Public Property Ds_Endereco() As String
            Get
                Return Me.ds_EnderecoField
            End Get
            Set
                Me.ds_EnderecoField = value
            End Set
        End Property
        
        Public Property Nr_Numero() As String
            Get
                Return Me.nr_NumeroField
            End Get
            Set
                Me.nr_NumeroField = value
            End Set
        End Property
        
        Public Property Ds_Complemento() As String
            Get
                Return Me.ds_ComplementoField
            End Get
            Set
                Me.ds_ComplementoField = value
            End Set
        End Property
        
        Public Property Ds_Bairro() As String
            Get
                Return Me.ds_BairroField
            End Get
            Set
                Me.ds_BairroField = value
            End Set
        End Property
        
        Public Property Ds_UFEstado() As String
            Get
                Return Me.ds_UFEstadoField
            End Get
            Set
                Me.ds_UFEstadoField = value
            End Set
        End Property
        
        Public Property Ds_Cep() As String
            Get
                Return Me.ds_CepField
            End Get
            Set
                Me.ds_CepField = value
            End Set
        End Property
        
        Public Property Ds_DDD() As String
            Get
                Return Me.ds_DDDField
            End Get
            Set
                Me.ds_DDDField = value
            End Set
        End Property
        
        Public Property Ds_Telefone() As String
            Get
                Return Me.ds_TelefoneField
            End Get
            Set
                Me.ds_TelefoneField = value
            End Set
        End Property
        
        Public Property Ds_IE() As String
            Get
                Return Me.ds_IEField
            End Get
            Set
                Me.ds_IEField = value
            End Set
        End Property
        
        Public Property Ds_IEProdutor() As String
            Get
                Return Me.ds_IEProdutorField
            End Get
            Set
                Me.ds_IEProdutorField = value
            End Set
        End Property
        
        Public Property Ds_IM() As String
            Get
                Return Me.ds_IMField
            End Get
            Set
                Me.ds_IMField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No address-syntax check is made here, so any string, including an empty one, is sent as
        ''' its own element.
        ''' </summary>
        Public Property Ds_Email() As String
            Get
                Return Me.ds_EmailField
            End Get
            Set
                Me.ds_EmailField = value
            End Set
        End Property
        
        Public Property Ds_Site() As String
            Get
                Return Me.ds_SiteField
            End Get
            Set
                Me.ds_SiteField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is the last named element written before any extra attributes. Adding a property
        ''' after it appends a new trailing element.
        ''' </summary>
        Public Property Nr_CodRais() As String
            Get
                Return Me.nr_CodRaisField
            End Get
            Set
                Me.nr_CodRaisField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Holds attributes on the incoming element that no property claims, so they can be written
        ''' back unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Header type carrying a single string, DevToken, plus AnyAttr. It follows the same root and
    ''' namespace rules as the other header classes, so it serializes as its own element inside the
    ''' SOAP Header.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Public Class ValidationSoapHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Sent as written when set and omitted when Nothing. This class makes no check on its
        ''' length or content.
        ''' </summary>
        Private devTokenField As String
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' Parameterless constructor that XmlSerializer uses when reading this header back.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Property DevToken() As String
            Get
                Return Me.devTokenField
            End Get
            Set
                Me.devTokenField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Keeps any unexpected attributes on the incoming header element, and is Nothing when
        ''' there are none.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for an asynchronous call. It inherits Error, Cancelled and UserState from
    ''' AsyncCompletedEventArgs and adds only the returned value. Every completion class below
    ''' repeats this same shape, differing only in name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Historicos_ContabeisCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The service's return values in the order they were received. Only the first element is
        ''' ever read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can create it. The base constructor stores the
        ''' error, the cancel flag and the caller's state object before the results array is kept.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The value is not computed or cached: each read repeats the failure check and then reads
        ''' the first array slot again.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                ' Throws a TargetInvocationException wrapping Error when the call failed, or an
                ' InvalidOperationException when it was cancelled. Handlers must therefore check
                ' Error or Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                ' Expects a results array with at least one element. A Nothing or empty array
                ' raises an exception here, while a Nothing element simply yields Nothing. CType
                ' on an Object runs Visual Basic conversion, so a numeric value would be turned
                ' into its text form.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same completion pattern, used for the Set_Historicos_CTB operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Set_Historicos_CTBCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Reading this property throws if the call failed or was cancelled, and otherwise returns
        ''' results(0) converted to String.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the Set_Pessoa operation, with the same single-string Result as the
    ''' other classes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Set_PessoaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Read Result only after confirming that Error is Nothing and Cancelled is False, because
        ''' otherwise the getter throws instead of returning.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for Set_Lancamentos_Contabeis. The class stores the array handed over
    ''' by the asynchronous machinery without copying it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Set_Lancamentos_ContabeisCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for Set_Lancamentos_Contabeis_D, following the identical results-array
    ''' pattern.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Set_Lancamentos_Contabeis_DCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for Set_Plano_de_Contas. Result exposes only the first returned value,
    ''' as a String.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Set_Plano_de_ContasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for Set_Produtos. A cancelled call makes Result throw
    ''' InvalidOperationException rather than return Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Set_ProdutosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for Lancamentos_Fiscal_Saidas, with the same check-then-index logic in
    ''' Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Lancamentos_Fiscal_SaidasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for Lancamentos_Reducao_Z. The base class keeps UserState so a handler
    ''' can tell overlapping calls apart.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Lancamentos_Reducao_ZCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for Lancamentos_Contabeis, which is separate from
    ''' Set_Lancamentos_Contabeis above and has its own class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Lancamentos_ContabeisCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for Lancamentos_Fiscal_Entradas, the counterpart of the Saidas class
    ''' with the same structure.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Lancamentos_Fiscal_EntradasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for Pessoa_Conta_Ctb. Result returns results(0) as a String after the
    ''' failure check.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Pessoa_Conta_CtbCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for Lancamento_Inventario, the last of the thirteen completion classes
    ''' in this file.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Lancamento_InventarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' As in every completion class here, the error check runs before the array is indexed, so
        ''' a failed call surfaces its own exception rather than an indexing error.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace

' Defines the message shapes for a SOAP web-service client built on System.Web.Services. It has
' three SoapHeader subclasses whose public string properties XmlSerializer turns into header
' elements. It also has a set of AsyncCompletedEventArgs subclasses that hand back the single
' string returned by an asynchronous call. Header values flow from the caller's property setters,
' through XmlSerializer, into the outgoing envelope; on the way back, the completion args carry
' the raw results array plus any exception or cancellation flag. No member validates, trims or
' converts its value, so any formatting of dates, amounts or codes must happen before a property
' is set.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nMivorioTributario
    
    ''' <summary>
    ''' Deriving from SoapHeader lets an instance travel as a header block of the SOAP envelope
    ''' rather than in the body. XmlType and XmlRoot fix the element's XML namespace, and
    ''' IsNullable:=false means the serializer never writes the root with xsi:nil.
    ''' DebuggerStepThrough makes the debugger step over these trivial accessors, and
    ''' DesignerCategory "code" keeps the IDE from opening the class in a designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Public Class Classe_Lancamentos_Contabeis
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Every value is held as String, including the date and amount fields below, so the text
        ''' on the wire is exactly what the caller assigned. XmlSerializer leaves out the element of
        ''' any string field that is Nothing.
        ''' </summary>
        Private ds_ChaveOrigemField As String
        
        Private cd_CodigoEmpresaField As String
        
        Private cd_CodigoFilialField As String
        
        ''' <summary>
        ''' Kept as text, so no date format is imposed here; the receiving side sees whatever string
        ''' was set, in whatever order of day, month and year the caller chose.
        ''' </summary>
        Private dt_LancamentoField As String
        
        Private nr_DocumentoField As String
        
        Private cd_ContaDebitoField As String
        
        Private cd_ContaCreditoField As String
        
        Private cd_HistoricoField As String
        
        Private ds_ComplementoHistoricoField As String
        
        ''' <summary>
        ''' The amount is a String, so the decimal separator and precision are decided by whoever
        ''' sets it; no arithmetic, rounding or range check happens in this class.
        ''' </summary>
        Private vl_LancamentoField As String
        
        ''' <summary>
        ''' Backing store for AnyAttr below; it stays Nothing until the serializer finds extra
        ''' attributes or a caller assigns some.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' Property names double as XML element names because no XmlElement attribute renames them,
        ''' so renaming a property changes the wire format. XmlSerializer also writes elements in
        ''' declaration order, which matters if the service's schema expects a fixed sequence.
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
        ''' During deserialization, any attribute on the header element that matches no declared
        ''' member lands in this array instead of being dropped. During serialization, each
        ''' attribute in it is written back onto the element, so extra attributes round-trip
        ''' untouched.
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
    ''' Uses the same header mechanics as the class above, with a larger set of string members. Each
    ''' member becomes a child element named after its property, in declaration order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Public Class Classe_Pessoa
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Identifier-like fields here are plain strings, so leading zeros and punctuation survive
        ''' exactly as assigned; no length or format check is made on any of them.
        ''' </summary>
        Private ds_NomeField As String
        
        Private ds_CnpjField As String
        
        Private ds_SuframaField As String
        
        Private nr_SequencialField As String
        
        Private ds_EnderecoField As String
        
        ''' <summary>
        ''' Despite the Nr_ prefix, this is stored as a String like the rest, so non-numeric text is
        ''' accepted and serialized unchanged.
        ''' </summary>
        Private nr_NumeroField As String
        
        Private ds_ComplementoField As String
        
        Private ds_BairroField As String
        
        ''' <summary>
        ''' No list of allowed values is enforced; any text, including lower case or a full name, is
        ''' sent as given.
        ''' </summary>
        Private ds_UFEstadoField As String
        
        Private ds_CepField As String
        
        Private ds_DDDField As String
        
        Private ds_TelefoneField As String
        
        Private ds_IEField As String
        
        Private ds_IEProdutorField As String
        
        Private ds_IMField As String
        
        Private ds_EmailField As String
        
        Private ds_SiteField As String
        
        Private nr_CodRaisField As String
        
        ''' <summary>
        ''' Plays the same catch-all role for unknown attributes as in the class above.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        Public Property Ds_Nome() As String
            Get
                Return Me.ds_NomeField
            End Get
            Set
                Me.ds_NomeField = value
            End Set
        End Property
        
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
        ''' This is the last declared member, so its element is written last among this header's
        ''' children.
        ''' </summary>
        Public Property Nr_CodRais() As String
            Get
                Return Me.nr_CodRaisField
            End Get
            Set
                Me.nr_CodRaisField = value
            End Set
        End Property
        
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
    ''' Carries one string, DevToken, as its own SOAP header element, plus the AnyAttr catch-all.
    ''' The class holds no logic, so it performs no check on the token value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Public Class ValidationSoapHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' If this is left Nothing, the DevToken child element is omitted from the header, while
        ''' the header element itself can still be sent.
        ''' </summary>
        Private devTokenField As String
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        Public Property DevToken() As String
            Get
                Return Me.devTokenField
            End Get
            Set
                Me.devTokenField = value
            End Set
        End Property
        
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
    ''' Holds the result of one asynchronous call. The AsyncCompletedEventArgs base keeps the
    ''' exception, the cancellation flag and userState; this class adds only the raw results array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Versao_atual_24_11_2011CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The raw return values of the call, stored exactly as passed in. Only index 0 is ever
        ''' read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Because the constructor is Friend, only code in the same assembly can build these args.
        ''' Passing a non-null exception or cancelled=True makes every later read of Result throw
        ''' instead of touching results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Handlers should check Error and Cancelled before reading this property, since those base
        ''' properties can be read without throwing.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                ' When Error is set, RaiseExceptionIfNecessary throws a TargetInvocationException
                ' wrapping it. When Cancelled is True, it throws InvalidOperationException. Either
                ' way, results is never reached.
                Me.RaiseExceptionIfNecessary
                ' CType from Object uses VB string conversion: Nothing stays Nothing, a primitive
                ' such as 5 becomes "5", and other objects raise InvalidCastException. An empty
                ' results array raises IndexOutOfRangeException here, and a results array of
                ' Nothing raises NullReferenceException.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Has the same contract as the args above, for its own completion. The userState kept by the
    ''' base lets a handler tell apart overlapping calls that share one handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Historicos_ContabeisCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' The exception is raised on every read and not cached, so reading Result twice
                ' after a failure throws twice.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Has the same shape as the classes above. The Result string is whatever arrived as element 0,
    ''' with no parsing into a status code or number.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Set_PessoaCompletedEventArgs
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
    ''' Another single-string completion. The constructor stores results without copying, so changes
    ''' made to that array after construction show through Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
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
    ''' A separate type from the previous class even though the members match, so a handler typed
    ''' for one cannot receive the other's args without a change of signature.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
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
                ' If a call was both cancelled and failed, the error check comes first, so the
                ' TargetInvocationException is the one thrown.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Here too, a cancelled call makes Result throw even when results(0) already holds a string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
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
                ' Only the first element is returned; any further entries in results are ignored
                ' by this class.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Follows the same single-result pattern; a handler for this completion should read Result
    ''' inside its own exception handling, because the property is where failures surface.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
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
    ''' Another completion wrapper; apart from its name, nothing distinguishes it from the other
    ''' args classes, so any change to one shape should be mirrored across all of them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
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
    ''' Has the same Result rules: it throws on error or cancellation and otherwise converts element
    ''' 0 to String.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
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
                ' A result of Nothing in element 0 comes back as Nothing rather than an empty
                ' string, so callers comparing the text should allow for Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-string completion again; userState is returned unchanged from the base, so any object
    ''' passed when the call began comes back here for correlation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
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
    ''' Has the same pattern, so the same exception types surface from Result:
    ''' TargetInvocationException for a failed call and InvalidOperationException for a cancelled
    ''' one.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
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
    ''' Completion wrapper with the identical constructor signature, which takes results, exception,
    ''' cancelled and userState in that order, matching the base constructor's trailing three
    ''' parameters.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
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
    ''' The last completion type in the namespace. Like the others, it carries one string and defers
    ''' every error to the moment Result is read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Lancamento_InventarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast is the only conversion performed; no trimming or parsing happens before
                ' the caller receives the string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace

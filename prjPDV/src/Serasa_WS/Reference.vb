' Declares, for each asynchronous Serasa_WS operation, a completion delegate and an
' AsyncCompletedEventArgs subclass that carries that call's outcome to its handler. Each
' event-args object keeps the raw results array it is built with, and passes the exception,
' cancelled flag and user state to its base class. Reading Result first calls
' RaiseExceptionIfNecessary, so a failed or cancelled call surfaces as an exception at that point.
' Otherwise Result casts element 0 to the operation's return type. A handler receives these
' objects through the matching delegate and never builds them itself.
Option Strict On
Option Explicit On


Namespace Serasa_WS
    
    ''' <summary>
    ''' Each Serasa_WS operation has its own completion-event type. A handler must take the matching
    ''' EventArgs type as e.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaChequeSERASACompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaChequeSERASACompletedEventArgs)
    
    ''' <summary>
    ''' Handlers for the Concentre query receive ConsultaConcentreSERASACompletedEventArgs, whose
    ''' Result is typed SERASAConsultaConcentre.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaConcentreSERASACompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaConcentreSERASACompletedEventArgs)
    
    ''' <summary>
    ''' ConsultaDetalhadaPlusSERASA and ConsultaDetalhadaSERASA each have their own EventArgs type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaDetalhadaPlusSERASACompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaDetalhadaPlusSERASACompletedEventArgs)
    
    ''' <summary>
    ''' For the non-Plus detailed query, e.Result yields a SERASAConsultaDetalhada, not the Plus
    ''' type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaDetalhadaSERASACompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaDetalhadaSERASACompletedEventArgs)
    
    ''' <summary>
    ''' ConsultaHistorico and ConsultaHistoricoPorToken are separate operations with separate
    ''' handler types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaHistoricoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaHistoricoCompletedEventArgs)
    
    ''' <summary>
    ''' Here e.Result is a single Historico, whereas the plain history query yields the plural
    ''' Historicos type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaHistoricoPorTokenCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaHistoricoPorTokenCompletedEventArgs)
    
    ''' <summary>
    ''' The balance query's handler reads a Cliente from e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaSaldoClienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaSaldoClienteCompletedEventArgs)
    
    ''' <summary>
    ''' The simple query's handler reads a SERASAConsultaSimples from e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaSimplesSERASACompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaSimplesSERASACompletedEventArgs)
    
    ''' <summary>
    ''' The handler for the cadastral summary reads a SinteseCadastral from e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaSinteseCadastralSERASACompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaSinteseCadastralSERASACompletedEventArgs)
    
    ''' <summary>
    ''' The phone/address query's handler reads a SERASAConsultaTelefoneEndereco from e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaTelefoneEnderecoSERASACompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaTelefoneEnderecoSERASACompletedEventArgs)
    
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsultaChequeSERASACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the call's raw return values. Only element 0 is ever read, and only by Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Being Friend, this constructor is callable only from this assembly. The base class
        ''' exposes exception, cancelled and userState as Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array reference itself is stored, not a copy, so later writes to the caller's
            ' array show through Result.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As SERASAConsultaCheques
            Get
                ' This runs before the cast. If Error is set, it throws a
                ' TargetInvocationException wrapping that error; if Cancelled is True, it throws
                ' InvalidOperationException. A handler should therefore test Error and Cancelled
                ' before touching Result.
                Me.RaiseExceptionIfNecessary
                ' A null results array throws NullReferenceException, and an empty one throws
                ' IndexOutOfRangeException. A Nothing element returns Nothing, and an element of
                ' another type throws InvalidCastException.
                Return CType(Me.results(0),SERASAConsultaCheques)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsultaConcentreSERASACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Same contract as the cheque variant: the assembly builds this object, and the handler
        ''' only reads from it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As SERASAConsultaConcentre
            Get
                ' Reading Result is where a failed or cancelled Concentre call turns into an
                ' exception. Checking e.Error first avoids that throw.
                Me.RaiseExceptionIfNecessary
                ' Element 0 must be a SERASAConsultaConcentre or Nothing for the cast to succeed.
                Return CType(Me.results(0),SERASAConsultaConcentre)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsultaDetalhadaPlusSERASACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results for the Plus detailed query.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As SERASAConsultaDetalhadaPlus
            Get
                ' The error or cancellation check happens on every read of Result, not once at
                ' construction.
                Me.RaiseExceptionIfNecessary
                ' The target type here is SERASAConsultaDetalhadaPlus, so swapping this handler
                ' for the plain detailed one also changes the expected type.
                Return CType(Me.results(0),SERASAConsultaDetalhadaPlus)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsultaDetalhadaSERASACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' This yields SERASAConsultaDetalhada. It is a different type from the Plus variant even
        ''' though both calls are detailed queries.
        ''' </summary>
        Public ReadOnly Property Result() As SERASAConsultaDetalhada
            Get
                ' Rethrows the stored error before any cast is tried.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),SERASAConsultaDetalhada)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsultaHistoricoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The plain history query returns the plural Historicos type.
        ''' </summary>
        Public ReadOnly Property Result() As Historicos
            Get
                ' As in every class here, an error or cancellation is raised before results is
                ' indexed.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Historicos)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsultaHistoricoPorTokenCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The token variant casts to Historico. Code moving between the two history calls must
        ''' change the handler delegate and the expected type together.
        ''' </summary>
        Public ReadOnly Property Result() As Historico
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing in element 0 comes back as Nothing, with no exception, so callers
                ' should test the value.
                Return CType(Me.results(0),Historico)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsultaSaldoClienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The balance query yields a Cliente.
        ''' </summary>
        Public ReadOnly Property Result() As Cliente
            Get
                ' On a cancelled balance call, this throws InvalidOperationException instead of
                ' returning a value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Cliente)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsultaSimplesSERASACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results of the simple query. It is assigned only in the constructor below.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As SERASAConsultaSimples
            Get
                Me.RaiseExceptionIfNecessary
                ' Element 0 must hold a SERASAConsultaSimples. Any other type throws
                ' InvalidCastException at this point.
                Return CType(Me.results(0),SERASAConsultaSimples)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsultaSinteseCadastralSERASACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The cadastral summary is returned as SinteseCadastral.
        ''' </summary>
        Public ReadOnly Property Result() As SinteseCadastral
            Get
                Me.RaiseExceptionIfNecessary
                ' Only element 0 is read. Any further elements in the array are ignored.
                Return CType(Me.results(0),SinteseCadastral)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsultaTelefoneEnderecoSERASACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results for the phone/address query. The same array the caller passed is kept.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' This yields SERASAConsultaTelefoneEndereco, once the error and cancellation checks below
        ''' pass.
        ''' </summary>
        Public ReadOnly Property Result() As SERASAConsultaTelefoneEndereco
            Get
                Me.RaiseExceptionIfNecessary
                ' Like every Result here, the cast is explicit because Option Strict On forbids
                ' implicit narrowing from Object.
                Return CType(Me.results(0),SERASAConsultaTelefoneEndereco)
            End Get
        End Property
    End Class
    
End Namespace

' The completion delegates and event arguments of the asynchronous calls, in the form the
' web-service proxy generator writes them.

Namespace WSTransmissaoBlocoX

    ''' <summary>
    ''' A handler attached for the CancelarArquivo completion must take an Object sender and a
    ''' CancelarArquivoCompletedEventArgs. Each delegate below pairs the same way with the args
    ''' class that shares its prefix, and that class carries the call's result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CancelarArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As CancelarArquivoCompletedEventArgs)

    ''' <summary>
    ''' A handler of this type reads the history answer through e.Result, which throws instead of
    ''' returning when the call failed or was cancelled.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarHistoricoArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarHistoricoArquivoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarPendenciasContribuinteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarPendenciasContribuinteCompletedEventArgs)

    ''' <summary>
    ''' The developer pendencies answer also comes back as text through e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarPendenciasDesenvolvedorPafEcfCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarPendenciasDesenvolvedorPafEcfCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarProcessamentoArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarProcessamentoArquivoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarStatusMetodosBlocoXCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarStatusMetodosBlocoXCompletedEventArgs)

    ''' <summary>
    ''' Raised for the download in the same way. The sender argument is typed Object, so a handler
    ''' that needs the proxy must cast it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub DownloadArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As DownloadArquivoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ListarArquivosCompletedEventHandler(ByVal sender As Object, ByVal e As ListarArquivosCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ReprocessarArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As ReprocessarArquivoCompletedEventArgs)

    ''' <summary>
    ''' Every delegate here is a Sub, so a handler cannot pass a value back and can only act on e.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub TransmitirArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As TransmitirArquivoCompletedEventArgs)

    ''' <summary>
    ''' Carries the outcome of one asynchronous CancelarArquivo call. The base class keeps the
    ''' error, the cancelled flag and the caller's state, and this class adds the returned values.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CancelarArquivoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Raw return values of the call; only element 0 is ever read, as the String result.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend, so only code in this assembly creates these arguments. A Nothing exception with
        ''' cancelled False lets Result pass its check.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Checked first so that a failed or cancelled call throws here, either as a
                ' TargetInvocationException wrapping Error or as an InvalidOperationException,
                ' before the array is indexed.
                Me.RaiseExceptionIfNecessary
                ' A null element gives Nothing. An element that is not a String throws
                ' InvalidCastException, and an empty array throws IndexOutOfRangeException.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same layout as CancelarArquivoCompletedEventArgs. A handler that needs no result can read
    ''' Error and Cancelled directly and never reach the throw inside Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultarHistoricoArquivoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Result is read-only; the Friend constructor is the only way to supply its value.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultarPendenciasContribuinteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' userState is whatever object was supplied when the call started. It comes back as
        ''' UserState, so one handler can tell several pending calls apart.
        ''' </summary>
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultarPendenciasDesenvolvedorPafEcfCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Setting cancelled to True makes Result throw even when exception is Nothing.
        ''' </summary>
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultarProcessamentoArquivoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Passing exception to the base class makes Error non-null, and that is what makes Result
        ''' throw for a failed processing query.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Reading Result twice repeats the check and the cast each time, because nothing
                ' is cached.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' DebuggerStepThroughAttribute makes the debugger step over these members, and
    ''' DesignerCategory("code") opens the file in code view rather than a designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultarStatusMetodosBlocoXCompletedEventArgs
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
    ''' The download answer is typed String like every other Result here, so whatever the service
    ''' sends back reaches the handler as text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DownloadArquivoCompletedEventArgs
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
    ''' A list of files also arrives as one String in results(0); splitting it into entries is left
    ''' to whoever reads Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ListarArquivosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' No check is made on results here. A Nothing array fails only later, when Result indexes
        ''' it.
        ''' </summary>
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
    ''' Pairs with ReprocessarArquivoCompletedEventHandler; apart from the name it matches the other
    ''' args classes member for member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ReprocessarArquivoCompletedEventArgs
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TransmitirArquivoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' results is kept by reference, so any change its creator makes to the array after this
        ''' point shows through Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' A handler that reads Result without a Try lets a failed or cancelled
                ' transmission throw out of the event handler.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

End Namespace

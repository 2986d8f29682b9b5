' A SOAP client proxy that sends XML strings to a remote service and returns the service's reply
' as a string. It covers six operations: submit an RPS batch, query batch status, query an invoice
' by RPS, query a batch, cancel an invoice and query invoices. Each operation has a blocking form,
' which calls Invoke and reads the first result. Each also has an async form, which calls
' InvokeAsync with a cached callback; that callback wraps the raw InvokeCompletedEventArgs in a
' typed event-args object and raises the matching Completed event. The endpoint comes from
' application settings at construction, and the Url and UseDefaultCredentials properties share a
' flag that decides whether automatically enabled credentials are dropped when the endpoint moves.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_DBSELLER
    
    ''' <summary>
    ''' Every operation is sent in SOAP RPC style with literal use under one request and response
    ''' namespace. The method name string given to Invoke or InvokeAsync must match the public
    ''' method carrying the attribute, because the base class looks up the call's metadata by that
    ''' name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="DBSellerBinding", [Namespace]:="http://nfse.alegrete.rs.gov.br/webservice/index/homologacao")>  _
    Public Class DBSellerService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callbacks handed to InvokeAsync. Each stays Nothing until the first async call of its
        ''' operation, then is reused for every later call.
        ''' </summary>
        Private RecepcionarLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarSituacaoLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfsePorRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelarNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has assigned UseDefaultCredentials, or when the constructor's
        ''' endpoint was not local. False means credentials were switched on automatically and the
        ''' Url setter may switch them off again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Assigns through the shadowing Url property so its credential rule runs. A malformed
            ' or relative settings value makes IsLocalFileSystemWebService throw here.
            Me.Url = My.MySettings.Default.jalneMex_nfse_DBSELLER_DBSellerService
            ' Example: an endpoint at localhost port 8080 turns on the process's default
            ' credentials and leaves the flag False, so a later move to a remote URL turns them
            ' back off. A remote endpoint sets the flag True, so Url changes never touch
            ' credentials.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base property so that changing the endpoint can undo credentials that the
        ''' constructor enabled automatically.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the old URL was local, the caller never set
                ' credentials, and the new URL is not local. Example: moving from localhost:8080
                ' to a remote host clears UseDefaultCredentials, while moving from localhost:8080
                ' to localhost:9090 keeps it.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes MyBase directly so the flag stays False; going through
                    ' Me.UseDefaultCredentials would mark the choice as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so any assignment by the caller, even of the current value,
        ''' marks the choice as explicit and stops the Url setter from overriding it.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each event fires once per async call of its operation, from the completion callback.
        ''' Handlers read Result, Error, Cancelled and UserState from the typed args.
        ''' </summary>
        Public Event RecepcionarLoteRpsCompleted As RecepcionarLoteRpsCompletedEventHandler
        
        Public Event ConsultarSituacaoLoteRpsCompleted As ConsultarSituacaoLoteRpsCompletedEventHandler
        
        Public Event ConsultarNfsePorRpsCompleted As ConsultarNfsePorRpsCompletedEventHandler
        
        Public Event ConsultarLoteRpsCompleted As ConsultarLoteRpsCompletedEventHandler
        
        Public Event CancelarNfseCompleted As CancelarNfseCompletedEventHandler
        
        Public Event ConsultarNfseCompleted As ConsultarNfseCompletedEventHandler
        
        ''' <summary>
        ''' Sends the XML string as the single argument and blocks until the reply arrives. SOAP
        ''' faults and transport errors surface as exceptions thrown by Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://nfse.alegrete.rs.gov.br/webservice/index/homologacao", ResponseNamespace:="http://nfse.alegrete.rs.gov.br/webservice/index/homologacao", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function RecepcionarLoteRps(ByVal xml As String) As <System.Xml.Serialization.XmlElementAttribute("return")> String
            Dim results() As Object = Me.Invoke("RecepcionarLoteRps", New Object() {xml})
            ' The response holds only the element named return, so index 0 is the reply string.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Overload with no caller state; the completion event then carries Nothing as UserState.
        ''' </summary>
        Public Overloads Sub RecepcionarLoteRpsAsync(ByVal xml As String)
            Me.RecepcionarLoteRpsAsync(xml, Nothing)
        End Sub
        
        Public Overloads Sub RecepcionarLoteRpsAsync(ByVal xml As String, ByVal userState As Object)
            ' The delegate is created once and cached, so repeated async calls reuse it.
            If (Me.RecepcionarLoteRpsOperationCompleted Is Nothing) Then
                Me.RecepcionarLoteRpsOperationCompleted = AddressOf Me.OnRecepcionarLoteRpsOperationCompleted
            End If
            ' Returns at once. The reply, error or cancellation arrives later through
            ' OnRecepcionarLoteRpsOperationCompleted and the RecepcionarLoteRpsCompleted event.
            Me.InvokeAsync("RecepcionarLoteRps", New Object() {xml}, Me.RecepcionarLoteRpsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class passes InvokeCompletedEventArgs here, which the cast relies on.
        ''' </summary>
        Private Sub OnRecepcionarLoteRpsOperationCompleted(ByVal arg As Object)
            ' RecepcionarLoteRpsCompletedEvent is the backing field VB creates for the event. With
            ' no handler attached, the result is discarded and any error from the call goes
            ' unreported.
            If (Not (Me.RecepcionarLoteRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed along unread; the Result property of the args checks for an
                ' error or cancellation before indexing it.
                RaiseEvent RecepcionarLoteRpsCompleted(Me, New RecepcionarLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same blocking pattern as RecepcionarLoteRps, for the batch status query.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://nfse.alegrete.rs.gov.br/webservice/index/homologacao", ResponseNamespace:="http://nfse.alegrete.rs.gov.br/webservice/index/homologacao", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function ConsultarSituacaoLoteRps(ByVal xml As String) As <System.Xml.Serialization.XmlElementAttribute("return")> String
            Dim results() As Object = Me.Invoke("ConsultarSituacaoLoteRps", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarSituacaoLoteRpsAsync(ByVal xml As String)
            Me.ConsultarSituacaoLoteRpsAsync(xml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarSituacaoLoteRpsAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarSituacaoLoteRpsOperationCompleted Is Nothing) Then
                Me.ConsultarSituacaoLoteRpsOperationCompleted = AddressOf Me.OnConsultarSituacaoLoteRpsOperationCompleted
            End If
            ' Completion is reported through OnConsultarSituacaoLoteRpsOperationCompleted.
            Me.InvokeAsync("ConsultarSituacaoLoteRps", New Object() {xml}, Me.ConsultarSituacaoLoteRpsOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarSituacaoLoteRpsOperationCompleted(ByVal arg As Object)
            ' Without a handler, the status reply and any error are dropped.
            If (Not (Me.ConsultarSituacaoLoteRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarSituacaoLoteRpsCompleted(Me, New ConsultarSituacaoLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same blocking pattern, for querying an invoice by its RPS.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://nfse.alegrete.rs.gov.br/webservice/index/homologacao", ResponseNamespace:="http://nfse.alegrete.rs.gov.br/webservice/index/homologacao", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function ConsultarNfsePorRps(ByVal xml As String) As <System.Xml.Serialization.XmlElementAttribute("return")> String
            Dim results() As Object = Me.Invoke("ConsultarNfsePorRps", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarNfsePorRpsAsync(ByVal xml As String)
            Me.ConsultarNfsePorRpsAsync(xml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarNfsePorRpsAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarNfsePorRpsOperationCompleted Is Nothing) Then
                Me.ConsultarNfsePorRpsOperationCompleted = AddressOf Me.OnConsultarNfsePorRpsOperationCompleted
            End If
            ' The reply comes back through the ConsultarNfsePorRpsCompleted event.
            Me.InvokeAsync("ConsultarNfsePorRps", New Object() {xml}, Me.ConsultarNfsePorRpsOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarNfsePorRpsOperationCompleted(ByVal arg As Object)
            ' Without a handler, the reply and any error are dropped.
            If (Not (Me.ConsultarNfsePorRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfsePorRpsCompleted(Me, New ConsultarNfsePorRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same blocking pattern, for querying a submitted batch.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://nfse.alegrete.rs.gov.br/webservice/index/homologacao", ResponseNamespace:="http://nfse.alegrete.rs.gov.br/webservice/index/homologacao", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function ConsultarLoteRps(ByVal xml As String) As <System.Xml.Serialization.XmlElementAttribute("return")> String
            Dim results() As Object = Me.Invoke("ConsultarLoteRps", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarLoteRpsAsync(ByVal xml As String)
            Me.ConsultarLoteRpsAsync(xml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarLoteRpsAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarLoteRpsOperationCompleted Is Nothing) Then
                Me.ConsultarLoteRpsOperationCompleted = AddressOf Me.OnConsultarLoteRpsOperationCompleted
            End If
            ' The reply comes back through the ConsultarLoteRpsCompleted event.
            Me.InvokeAsync("ConsultarLoteRps", New Object() {xml}, Me.ConsultarLoteRpsOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarLoteRpsOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarLoteRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarLoteRpsCompleted(Me, New ConsultarLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same blocking pattern, for the cancellation request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://nfse.alegrete.rs.gov.br/webservice/index/homologacao", ResponseNamespace:="http://nfse.alegrete.rs.gov.br/webservice/index/homologacao", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function CancelarNfse(ByVal xml As String) As <System.Xml.Serialization.XmlElementAttribute("return")> String
            Dim results() As Object = Me.Invoke("CancelarNfse", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CancelarNfseAsync(ByVal xml As String)
            Me.CancelarNfseAsync(xml, Nothing)
        End Sub
        
        Public Overloads Sub CancelarNfseAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.CancelarNfseOperationCompleted Is Nothing) Then
                Me.CancelarNfseOperationCompleted = AddressOf Me.OnCancelarNfseOperationCompleted
            End If
            ' The reply comes back through the CancelarNfseCompleted event; a caller that attaches
            ' no handler never learns whether the cancellation succeeded.
            Me.InvokeAsync("CancelarNfse", New Object() {xml}, Me.CancelarNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelarNfseOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelarNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelarNfseCompleted(Me, New CancelarNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same blocking pattern, for the invoice query.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://nfse.alegrete.rs.gov.br/webservice/index/homologacao", ResponseNamespace:="http://nfse.alegrete.rs.gov.br/webservice/index/homologacao", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function ConsultarNfse(ByVal xml As String) As <System.Xml.Serialization.XmlElementAttribute("return")> String
            Dim results() As Object = Me.Invoke("ConsultarNfse", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarNfseAsync(ByVal xml As String)
            Me.ConsultarNfseAsync(xml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarNfseAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarNfseOperationCompleted Is Nothing) Then
                Me.ConsultarNfseOperationCompleted = AddressOf Me.OnConsultarNfseOperationCompleted
            End If
            ' The reply comes back through the ConsultarNfseCompleted event.
            Me.InvokeAsync("ConsultarNfse", New Object() {xml}, Me.ConsultarNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarNfseOperationCompleted(ByVal arg As Object)
            ' Without a handler, the reply and any error are dropped.
            If (Not (Me.ConsultarNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfseCompleted(Me, New ConsultarNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class unchanged. The pending call started with this userState then
        ''' completes with Cancelled set, and reading Result on its args throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Counts a URL as local only when its host is localhost (any letter case) and its port is
        ''' 1024 or higher. Nothing or empty returns False before any parsing.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The System.Uri constructor throws UriFormatException for a relative or malformed
            ' string, so such a value fails here instead of returning False.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Typed completion args for RecepcionarLoteRps. It holds the raw results array and exposes the
    ''' reply as a string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RecepcionarLoteRpsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stores the array handed over by the callback; only Result reads it.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws TargetInvocationException wrapping Error if the call failed, or
                ' InvalidOperationException if it was cancelled. This way results is indexed only
                ' after a successful call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion args for the batch status query, built the same way.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultarSituacaoLoteRpsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws on failure or cancellation before the reply is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion args for the query by RPS.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultarNfsePorRpsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws on failure or cancellation before the reply is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion args for the batch query.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultarLoteRpsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws on failure or cancellation before the reply is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion args for the cancellation request.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CancelarNfseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws on failure or cancellation, so a caller cannot mistake a failed
                ' cancellation for a reply.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion args for the invoice query.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultarNfseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws on failure or cancellation before the reply is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace

' Calls a remote SOAP 1.2 service with six operations and defines the XML-serializable classes
' that carry some of its requests and responses. A caller builds a request object and passes it to
' an operation method. That method hands it, with the operation name, to the base protocol class,
' which serializes it according to the attributes, sends it and returns the deserialized reply.
' The reply's first element is then cast to the response type. Each Async variant starts the same
' call without blocking; the base class later calls a private handler, which raises the matching
' public event only if something is subscribed. The endpoint and the default-credentials setting
' share a flag set in the constructor, so the Url and UseDefaultCredentials setters affect each
' other.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_ISSIntel
    
    ''' <summary>
    ''' The proxy instance holds the endpoint, the credentials choice and a cached completion
    ''' delegate per operation. The binding attribute gives the name and namespace the base class
    ''' uses when it builds each SOAP message.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="IssIntelBinding", [Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abras"& _ 
        "f/api")>  _
    Public Class IssIntelService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegates, one per async operation, are left as Nothing until the first Async
        ''' call for that operation. They are then created once and reused for every later call.
        ''' </summary>
        Private ConsultarNfsePorRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelarNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RecepcionarLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarSituacaoLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Tells the Url setter whether it may undo the default-credentials setting that the
        ''' constructor turns on for local endpoints. True means the caller chose the setting, or
        ''' the endpoint was not local to begin with.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The service is reached with SOAP 1.2 envelopes. Switching to SOAP 1.1 changes the
            ' envelope format and content type the server receives.
            Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
            ' The endpoint comes from the project's settings, so pointing at another server does
            ' not need a code change. It goes through the shadowed Url setter, which at this point
            ' finds no previous local URL and so changes no credentials.
            Me.Url = Global.jalneMex.My.MySettings.Default.jalneMex_nfse_ISSIntel_IssIntelService
            ' For a localhost endpoint on a high port (for example port 8080), default credentials
            ' are switched on but marked as not explicit. A later move to a non-local URL then
            ' switches them off again. For any other endpoint the flag is set to true, so the Url
            ' setter never touches credentials.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows, not Overrides: code that reaches this object through a SoapHttpClientProtocol
        ''' reference sets the base Url directly and skips the credentials check below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, the credentials were
                ' turned on automatically, and the new URL is not local. MyBase.Url is tested
                ' before the assignment on the line after the If, so the old value is the one
                ' checked.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property, even of the current value, marks the choice as
        ''' explicit. From then on, changing Url leaves the setting alone.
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
        ''' The completion events are raised from the private On...OperationCompleted handlers. Each
        ''' carries the results array, any error, the cancelled flag and the caller's userState from
        ''' the finished call.
        ''' </summary>
        Public Event ConsultarNfsePorRpsCompleted As ConsultarNfsePorRpsCompletedEventHandler
        
        Public Event CancelarNfseCompleted As CancelarNfseCompletedEventHandler
        
        Public Event RecepcionarLoteRpsCompleted As RecepcionarLoteRpsCompletedEventHandler
        
        Public Event ConsultarLoteRpsCompleted As ConsultarLoteRpsCompletedEventHandler
        
        Public Event ConsultarNfseCompleted As ConsultarNfseCompletedEventHandler
        
        Public Event ConsultarSituacaoLoteRpsCompleted As ConsultarSituacaoLoteRpsCompletedEventHandler
        
        ''' <summary>
        ''' RPC style with literal use and empty request and response namespaces. The first argument
        ''' is the SOAP action sent with the request, and the return attribute names the reply
        ''' element that is read back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api/ConsultarNfsePorRps",  _
         RequestNamespace:="", ResponseNamespace:="", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function ConsultarNfsePorRps(ConsultarNfseRpsEnvio As ConsultarNfseRpsEnvio) As <System.Xml.Serialization.XmlElementAttribute("ConsultarNfseRpsResposta")> ConsultarNfseRpsResposta
            ' Invoke looks up this method by the given name to read its SOAP attributes, so the
            ' string must match the method name. The reply comes back as an object array whose
            ' first element is the return value. A SOAP fault surfaces as an exception thrown from
            ' Invoke.
            Dim results() As Object = Me.Invoke("ConsultarNfsePorRps", New Object() {ConsultarNfseRpsEnvio})
            Return CType(results(0),ConsultarNfseRpsResposta)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so the completion event's UserState is Nothing for calls
        ''' started this way.
        ''' </summary>
        Public Overloads Sub ConsultarNfsePorRpsAsync(ConsultarNfseRpsEnvio As ConsultarNfseRpsEnvio)
            Me.ConsultarNfsePorRpsAsync(ConsultarNfseRpsEnvio, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarNfsePorRpsAsync(ConsultarNfseRpsEnvio As ConsultarNfseRpsEnvio, userState As Object)
            ' Creates the delegate only on the first call; later calls reuse the same instance.
            If (Me.ConsultarNfsePorRpsOperationCompleted Is Nothing) Then
                Me.ConsultarNfsePorRpsOperationCompleted = AddressOf Me.OnConsultarNfsePorRpsOperationCompleted
            End If
            ' Returns at once. The request is sent on another thread, and the delegate runs when
            ' the reply, an error or a cancellation arrives.
            Me.InvokeAsync("ConsultarNfsePorRps", New Object() {ConsultarNfseRpsEnvio}, Me.ConsultarNfsePorRpsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The argument is the base class's InvokeCompletedEventArgs. Checking the event's hidden
        ''' backing field first means no event-args object is built when nobody has subscribed.
        ''' </summary>
        Private Sub OnConsultarNfsePorRpsOperationCompleted(arg As Object)
            If (Not (Me.ConsultarNfsePorRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfsePorRpsCompleted(Me, New ConsultarNfsePorRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same synchronous pattern as ConsultarNfsePorRps, with its own SOAP action and reply
        ''' element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api/CancelarNfse",  _
         RequestNamespace:="", ResponseNamespace:="", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function CancelarNfse(CancelarNfseEnvio As CancelarNfseEnvio) As <System.Xml.Serialization.XmlElementAttribute("CancelarNfseResposta")> CancelarNfseResposta
            ' The operation name here must stay equal to this method's name, because Invoke reads
            ' the attributes of the method with that name.
            Dim results() As Object = Me.Invoke("CancelarNfse", New Object() {CancelarNfseEnvio})
            Return CType(results(0),CancelarNfseResposta)
        End Function
        
        Public Overloads Sub CancelarNfseAsync(CancelarNfseEnvio As CancelarNfseEnvio)
            Me.CancelarNfseAsync(CancelarNfseEnvio, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy delegate setup as the other Async methods, bound to this operation's own
        ''' completion field and handler.
        ''' </summary>
        Public Overloads Sub CancelarNfseAsync(CancelarNfseEnvio As CancelarNfseEnvio, userState As Object)
            If (Me.CancelarNfseOperationCompleted Is Nothing) Then
                Me.CancelarNfseOperationCompleted = AddressOf Me.OnCancelarNfseOperationCompleted
            End If
            Me.InvokeAsync("CancelarNfse", New Object() {CancelarNfseEnvio}, Me.CancelarNfseOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CancelarNfseCompleted only when there is at least one handler; otherwise the
        ''' completed call's outcome, including any error, is dropped.
        ''' </summary>
        Private Sub OnCancelarNfseOperationCompleted(arg As Object)
            If (Not (Me.CancelarNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelarNfseCompleted(Me, New CancelarNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The request element type is named EnviarLoteRpsEnvio even though the operation is
        ''' RecepcionarLoteRps. The SOAP action and the Invoke name follow the operation, not the
        ''' type.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api/RecepcionarLoteRps",  _
         RequestNamespace:="", ResponseNamespace:="", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function RecepcionarLoteRps(EnviarLoteRpsEnvio As EnviarLoteRpsEnvio) As <System.Xml.Serialization.XmlElementAttribute("EnviarLoteRpsResposta")> EnviarLoteRpsResposta
            Dim results() As Object = Me.Invoke("RecepcionarLoteRps", New Object() {EnviarLoteRpsEnvio})
            Return CType(results(0),EnviarLoteRpsResposta)
        End Function
        
        Public Overloads Sub RecepcionarLoteRpsAsync(EnviarLoteRpsEnvio As EnviarLoteRpsEnvio)
            Me.RecepcionarLoteRpsAsync(EnviarLoteRpsEnvio, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState given here comes back unchanged in RecepcionarLoteRpsCompleted, so callers
        ''' can match replies to the requests they sent.
        ''' </summary>
        Public Overloads Sub RecepcionarLoteRpsAsync(EnviarLoteRpsEnvio As EnviarLoteRpsEnvio, userState As Object)
            If (Me.RecepcionarLoteRpsOperationCompleted Is Nothing) Then
                Me.RecepcionarLoteRpsOperationCompleted = AddressOf Me.OnRecepcionarLoteRpsOperationCompleted
            End If
            Me.InvokeAsync("RecepcionarLoteRps", New Object() {EnviarLoteRpsEnvio}, Me.RecepcionarLoteRpsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The Results array is passed whole to the event-args constructor, along with Error,
        ''' Cancelled and UserState.
        ''' </summary>
        Private Sub OnRecepcionarLoteRpsOperationCompleted(arg As Object)
            If (Not (Me.RecepcionarLoteRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecepcionarLoteRpsCompleted(Me, New RecepcionarLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same synchronous pattern, for ConsultarLoteRps; the reply is read from the
        ''' ConsultarLoteRpsResposta element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api/ConsultarLoteRps",  _
         RequestNamespace:="", ResponseNamespace:="", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function ConsultarLoteRps(ConsultarLoteRpsEnvio As ConsultarLoteRpsEnvio) As <System.Xml.Serialization.XmlElementAttribute("ConsultarLoteRpsResposta")> ConsultarLoteRpsResposta
            Dim results() As Object = Me.Invoke("ConsultarLoteRps", New Object() {ConsultarLoteRpsEnvio})
            Return CType(results(0),ConsultarLoteRpsResposta)
        End Function
        
        Public Overloads Sub ConsultarLoteRpsAsync(ConsultarLoteRpsEnvio As ConsultarLoteRpsEnvio)
            Me.ConsultarLoteRpsAsync(ConsultarLoteRpsEnvio, Nothing)
        End Sub
        
        ''' <summary>
        ''' Each operation keeps its own completion delegate, so concurrent calls to different
        ''' operations raise only their own events.
        ''' </summary>
        Public Overloads Sub ConsultarLoteRpsAsync(ConsultarLoteRpsEnvio As ConsultarLoteRpsEnvio, userState As Object)
            If (Me.ConsultarLoteRpsOperationCompleted Is Nothing) Then
                Me.ConsultarLoteRpsOperationCompleted = AddressOf Me.OnConsultarLoteRpsOperationCompleted
            End If
            Me.InvokeAsync("ConsultarLoteRps", New Object() {ConsultarLoteRpsEnvio}, Me.ConsultarLoteRpsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the base class's completion data into a ConsultarLoteRpsCompleted event raised
        ''' with this proxy as sender.
        ''' </summary>
        Private Sub OnConsultarLoteRpsOperationCompleted(arg As Object)
            If (Not (Me.ConsultarLoteRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarLoteRpsCompleted(Me, New ConsultarLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same synchronous pattern, for ConsultarNfse; the reply is read from the
        ''' ConsultarNfseResposta element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api/ConsultarNfse",  _
         RequestNamespace:="", ResponseNamespace:="", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function ConsultarNfse(ConsultarNfseEnvio As ConsultarNfseEnvio) As <System.Xml.Serialization.XmlElementAttribute("ConsultarNfseResposta")> ConsultarNfseResposta
            Dim results() As Object = Me.Invoke("ConsultarNfse", New Object() {ConsultarNfseEnvio})
            Return CType(results(0),ConsultarNfseResposta)
        End Function
        
        Public Overloads Sub ConsultarNfseAsync(ConsultarNfseEnvio As ConsultarNfseEnvio)
            Me.ConsultarNfseAsync(ConsultarNfseEnvio, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts ConsultarNfse without blocking; the result arrives only through
        ''' ConsultarNfseCompleted.
        ''' </summary>
        Public Overloads Sub ConsultarNfseAsync(ConsultarNfseEnvio As ConsultarNfseEnvio, userState As Object)
            If (Me.ConsultarNfseOperationCompleted Is Nothing) Then
                Me.ConsultarNfseOperationCompleted = AddressOf Me.OnConsultarNfseOperationCompleted
            End If
            Me.InvokeAsync("ConsultarNfse", New Object() {ConsultarNfseEnvio}, Me.ConsultarNfseOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' If no handler is attached to ConsultarNfseCompleted, the result of the async call is not
        ''' delivered anywhere.
        ''' </summary>
        Private Sub OnConsultarNfseOperationCompleted(arg As Object)
            If (Not (Me.ConsultarNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfseCompleted(Me, New ConsultarNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The SOAP action is split across two string literals joined with &amp;, and the full
        ''' joined text is what is sent. Editing either piece changes the action the server sees.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api/ConsultarSituaca"& _ 
            "oLoteRps",  _
         RequestNamespace:="", ResponseNamespace:="", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function ConsultarSituacaoLoteRps(ConsultarSituacaoLoteRpsEnvio As ConsultarSituacaoLoteRpsEnvio) As <System.Xml.Serialization.XmlElementAttribute("ConsultarSituacaoLoteRpsResposta")> ConsultarSituacaoLoteRpsResposta
            ' The reply is cast to ConsultarSituacaoLoteRpsResposta, which is defined below with
            ' its situation code, lot number and return message.
            Dim results() As Object = Me.Invoke("ConsultarSituacaoLoteRps", New Object() {ConsultarSituacaoLoteRpsEnvio})
            Return CType(results(0),ConsultarSituacaoLoteRpsResposta)
        End Function
        
        Public Overloads Sub ConsultarSituacaoLoteRpsAsync(ConsultarSituacaoLoteRpsEnvio As ConsultarSituacaoLoteRpsEnvio)
            Me.ConsultarSituacaoLoteRpsAsync(ConsultarSituacaoLoteRpsEnvio, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same async pattern as the other operations, bound to the situation-query completion
        ''' field and handler.
        ''' </summary>
        Public Overloads Sub ConsultarSituacaoLoteRpsAsync(ConsultarSituacaoLoteRpsEnvio As ConsultarSituacaoLoteRpsEnvio, userState As Object)
            If (Me.ConsultarSituacaoLoteRpsOperationCompleted Is Nothing) Then
                Me.ConsultarSituacaoLoteRpsOperationCompleted = AddressOf Me.OnConsultarSituacaoLoteRpsOperationCompleted
            End If
            Me.InvokeAsync("ConsultarSituacaoLoteRps", New Object() {ConsultarSituacaoLoteRpsEnvio}, Me.ConsultarSituacaoLoteRpsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ConsultarSituacaoLoteRpsCompleted with the completion data, only when the event
        ''' has subscribers.
        ''' </summary>
        Private Sub OnConsultarSituacaoLoteRpsOperationCompleted(arg As Object)
            If (Not (Me.ConsultarSituacaoLoteRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarSituacaoLoteRpsCompleted(Me, New ConsultarSituacaoLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which cancels the pending call started with the same
        ''' userState. That call's completion then reports Cancelled rather than a result.
        ''' </summary>
        Public Shadows Sub CancelAsync(userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(url As String) As Boolean
            ' Nothing and String.Empty count as not local. This is also the branch taken when the
            ' setter or constructor checks a base Url that has not been set yet.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' New Uri throws for relative or malformed text, so a bad endpoint value fails in the
            ' constructor or the Url setter before any call is made.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Request body for ConsultarNfsePorRps. It identifies the provider and the RPS being looked
    ''' up, and the XmlType attribute places it in the service's namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class ConsultarNfseRpsEnvio
        
        Private prestadorField As tcIdentificacaoPrestador
        
        Private identificacaoRpsField As tcIdentificacaoRps
        
        ''' <summary>
        ''' Unqualified form means the child element is written without a namespace, which the
        ''' server expects given the RPC binding's empty namespaces.
        ''' </summary>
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
        Public Property IdentificacaoRps() As tcIdentificacaoRps
            Get
                Return Me.identificacaoRpsField
            End Get
            Set
                Me.identificacaoRpsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Provider identification, holding a municipal registration and a CNPJ as plain strings. No
    ''' format or length check is done here, so the values are serialized exactly as set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class tcIdentificacaoPrestador
        
        Private inscricaoMunicipalField As String
        
        Private cnpjField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property InscricaoMunicipal() As String
            Get
                Return Me.inscricaoMunicipalField
            End Get
            Set
                Me.inscricaoMunicipalField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Left as Nothing, the Cnpj property is omitted from the XML rather than sent as an empty
        ''' element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Cnpj() As String
            Get
                Return Me.cnpjField
            End Get
            Set
                Me.cnpjField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Reply to ConsultarSituacaoLoteRps. It holds a situation code, the lot number and an optional
    ''' list wrapper for a return message.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class ConsultarSituacaoLoteRpsResposta
        
        Private listaMensagemRetornoField As ConsultarSituacaoLoteRpsRespostaListaMensagemRetorno
        
        ''' <summary>
        ''' SByte holds -128 to 127, so a situation value outside that range in the reply makes
        ''' deserialization fail.
        ''' </summary>
        Private situacaoField As SByte
        
        Private numeroLoteField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ListaMensagemRetorno() As ConsultarSituacaoLoteRpsRespostaListaMensagemRetorno
            Get
                Return Me.listaMensagemRetornoField
            End Get
            Set
                Me.listaMensagemRetornoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Situacao() As SByte
            Get
                Return Me.situacaoField
            End Get
            Set
                Me.situacaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Typed as nonNegativeInteger in the XML but kept as a String, so lot numbers of any
        ''' length keep their digits without numeric overflow.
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
    ''' Wrapper for the ListaMensagemRetorno element, declared inline in the schema and therefore
    ''' marked AnonymousType. It holds a single MensagemRetorno, not a collection.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class ConsultarSituacaoLoteRpsRespostaListaMensagemRetorno
        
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
    ''' One message returned by the service, carrying a code, the message text and a suggested
    ''' correction, all kept as strings.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
    Public Class tcMensagemRetorno
        
        Private correcaoField As String
        
        Private mensagemField As String
        
        ''' <summary>
        ''' The code is kept as text, so callers compare it as a string rather than as a number.
        ''' </summary>
        Private codigoField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Correcao() As String
            Get
                Return Me.correcaoField
            End Get
            Set
                Me.correcaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Mensagem() As String
            Get
                Return Me.mensagemField
            End Get
            Set
                Me.mensagemField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property
    End Class
    
End Namespace

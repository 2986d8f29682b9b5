' Client for a remote SOAP endpoint offering two operations, each callable synchronously or
' asynchronously and each returning one string. The constructor reads the endpoint from
' application settings. It turns on the current user's default credentials only when that endpoint
' is a localhost address on a port of 1024 or above. The shadowed Url and UseDefaultCredentials
' properties record whether the credential choice was made explicitly, so moving from such a local
' endpoint to any other endpoint switches default credentials off unless a caller set them. Each
' async method lazily creates one completion callback, which wraps the framework's
' InvokeCompletedEventArgs in a typed args object and raises the matching event only when it has
' subscribers.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_Nota_Control_Entrada
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WsEntradaSoap", [Namespace]:="http://www.issnetonline.com.br/webservice/nfd")>  _
    Partial Public Class WsEntrada
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callback handed to InvokeAsync for NfdEntrada; created on first async use and reused for
        ''' every later call.
        ''' </summary>
        Private NfdEntradaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarAtividadesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller has chosen UseDefaultCredentials; while False, the Url setter may
        ''' switch default credentials off by itself.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigned through the shadowed Url setter, so the local-to-remote credential check
            ' runs even here.
            Me.Url = Global.jalneMex.My.MySettings.Default.jalneMex_nfse_Nota_Control_Entrada_WsEntrada
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed setter, which marks the choice as explicit, so
                ' the next line must come after it to mark the choice as automatic again; swapping
                ' them would stop the Url setter from undoing it.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint gets no automatic credentials, and the flag is set so that
                ' later URL changes never touch UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, credentials were
                ' turned on automatically, and the new URL is not local. Example: moving from
                ' localhost:8080 to a remote server clears them, while moving from localhost:8080
                ' to localhost:9090 keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Written on MyBase so the flag stays False; going through the shadowed
                    ' property would mark it as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment by a caller, True or False, counts as explicit and stops the
                ' automatic reset in the Url setter.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event NfdEntradaCompleted As NfdEntradaCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsultarAtividadesCompleted As ConsultarAtividadesCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.issnetonline.com.br/webservice/nfd/NfdEntrada", RequestNamespace:="http://www.issnetonline.com.br/webservice/nfd", ResponseNamespace:="http://www.issnetonline.com.br/webservice/nfd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function NfdEntrada(ByVal CpfUsuario As String, ByVal HashSenha As String, ByVal CodigoMunicipio As Integer, ByVal Nfd As String) As String
            ' Invoke uses the name to find this method's SOAP attribute, so the string must match
            ' the method name, and the array order must match the parameter order of the message.
            Dim results() As Object = Me.Invoke("NfdEntrada", New Object() {CpfUsuario, HashSenha, CodigoMunicipio, Nfd})
            ' Element 0 is the response's return value, converted to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub NfdEntradaAsync(ByVal CpfUsuario As String, ByVal HashSenha As String, ByVal CodigoMunicipio As Integer, ByVal Nfd As String)
            ' Forwards with Nothing as user state; the completed event then carries Nothing in
            ' UserState.
            Me.NfdEntradaAsync(CpfUsuario, HashSenha, CodigoMunicipio, Nfd, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub NfdEntradaAsync(ByVal CpfUsuario As String, ByVal HashSenha As String, ByVal CodigoMunicipio As Integer, ByVal Nfd As String, ByVal userState As Object)
            ' Lazy creation means the delegate is built once per client instance, not once per
            ' call.
            If (Me.NfdEntradaOperationCompleted Is Nothing) Then
                Me.NfdEntradaOperationCompleted = AddressOf Me.OnNfdEntradaOperationCompleted
            End If
            ' Returns at once; the result arrives later through OnNfdEntradaOperationCompleted,
            ' with userState passed back unchanged.
            Me.InvokeAsync("NfdEntrada", New Object() {CpfUsuario, HashSenha, CodigoMunicipio, Nfd}, Me.NfdEntradaOperationCompleted, userState)
        End Sub
        
        Private Sub OnNfdEntradaOperationCompleted(ByVal arg As Object)
            ' NfdEntradaCompletedEvent is the hidden backing field of the event; with no
            ' subscribers the completion, including any error, is dropped silently.
            If (Not (Me.NfdEntradaCompletedEvent) Is Nothing) Then
                ' InvokeAsync always hands its callback an InvokeCompletedEventArgs, so this cast
                ' holds for callbacks started from this class.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent NfdEntradaCompleted(Me, New NfdEntradaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.issnetonline.com.br/webservice/nfd/ConsultarAtividades", RequestNamespace:="http://www.issnetonline.com.br/webservice/nfd", ResponseNamespace:="http://www.issnetonline.com.br/webservice/nfd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarAtividades(ByVal CpfUsuario As String, ByVal HashSenha As String, ByVal InscricaoMunicipal As String, ByVal CodigoMunicipio As Integer) As String
            ' Same pattern as NfdEntrada: the name string and argument order must match the
            ' declared method and the SOAP message.
            Dim results() As Object = Me.Invoke("ConsultarAtividades", New Object() {CpfUsuario, HashSenha, InscricaoMunicipal, CodigoMunicipio})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsultarAtividadesAsync(ByVal CpfUsuario As String, ByVal HashSenha As String, ByVal InscricaoMunicipal As String, ByVal CodigoMunicipio As Integer)
            Me.ConsultarAtividadesAsync(CpfUsuario, HashSenha, InscricaoMunicipal, CodigoMunicipio, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsultarAtividadesAsync(ByVal CpfUsuario As String, ByVal HashSenha As String, ByVal InscricaoMunicipal As String, ByVal CodigoMunicipio As Integer, ByVal userState As Object)
            ' Each operation keeps its own callback field, so the two async operations never share
            ' a completion handler.
            If (Me.ConsultarAtividadesOperationCompleted Is Nothing) Then
                Me.ConsultarAtividadesOperationCompleted = AddressOf Me.OnConsultarAtividadesOperationCompleted
            End If
            ' The userState given here is the value CancelAsync needs in order to cancel this
            ' particular call.
            Me.InvokeAsync("ConsultarAtividades", New Object() {CpfUsuario, HashSenha, InscricaoMunicipal, CodigoMunicipio}, Me.ConsultarAtividadesOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarAtividadesOperationCompleted(ByVal arg As Object)
            ' Skipped entirely when nobody handles ConsultarAtividadesCompleted.
            If (Not (Me.ConsultarAtividadesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarAtividadesCompleted(Me, New ConsultarAtividadesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels a pending async call started with the same userState; a cancelled call's
            ' handler sees Cancelled set, and reading Result there throws.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Null or String.Empty is never treated as local, so the constructor's check on an
            ' unset URL leaves credentials off.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' New Uri throws UriFormatException for a malformed or relative string, so a bad
            ' settings value fails in the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Example: a localhost URL on port 8080 returns True; the same host on the default
            ' HTTP port 80 returns False, as does any other host on any port. The host comparison
            ' ignores case.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class NfdEntradaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Receives the four values taken from InvokeCompletedEventArgs in
        ''' OnNfdEntradaOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws the stored error wrapped in TargetInvocationException, or
                ' InvalidOperationException on cancellation, before any result is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsultarAtividadesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Built only by OnConsultarAtividadesOperationCompleted, which passes the framework's
        ''' results array unchanged.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns element 0, the same string the synchronous ConsultarAtividades would
                ' return.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace

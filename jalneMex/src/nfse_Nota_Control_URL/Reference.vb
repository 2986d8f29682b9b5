' Client for a remote SOAP endpoint with one operation, UrlNfd, which sends three integers and a
' string and returns one string, either directly or through the UrlNfdCompleted event. The
' constructor loads the endpoint from application settings and enables the current user's default
' credentials only for a localhost endpoint on a port of 1024 or above. The shadowed Url and
' UseDefaultCredentials properties track whether that choice came from a caller, so that moving to
' any other endpoint removes only automatically granted credentials. Async calls reuse one lazily
' built callback that wraps the completion data in UrlNfdCompletedEventArgs.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_Nota_Control_URL
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WsUtilSoap", [Namespace]:="http://www.issnetonline.com.br/webservice/nfd")>  _
    Partial Public Class WsUtil
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for UrlNfdAsync, kept so the delegate is allocated only once per
        ''' client.
        ''' </summary>
        Private UrlNfdOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Decides whether a later URL change may turn default credentials off automatically.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Runs the shadowed Url setter before the credential decision below is made.
            Me.Url = Global.jalneMex.My.MySettings.Default.jalneMex_nfse_Nota_Control_URL_WsUtil
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Setting the property marks it explicit, so the following line has to reset the
                ' flag, or later URL changes would never clear these credentials.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: going from a localhost URL on port 8080 to a remote host clears
                ' automatic credentials, but not if a caller had set UseDefaultCredentials in
                ' between.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Uses MyBase so that the flag is left unchanged.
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
                ' Any caller assignment is treated as deliberate and is never overridden by the
                ' Url setter.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event UrlNfdCompleted As UrlNfdCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.issnetonline.com.br/webservice/nfd/UrlNfd", RequestNamespace:="http://www.issnetonline.com.br/webservice/nfd", ResponseNamespace:="http://www.issnetonline.com.br/webservice/nfd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UrlNfd(ByVal CodigoMunicipio As Integer, ByVal numeroNfd As Integer, ByVal SerieNfd As Integer, ByVal InscricaoMunicipal As String) As String
            ' The method name string drives the lookup of this method's SOAP attribute; the
            ' integers and string are sent in this order.
            Dim results() As Object = Me.Invoke("UrlNfd", New Object() {CodigoMunicipio, numeroNfd, SerieNfd, InscricaoMunicipal})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UrlNfdAsync(ByVal CodigoMunicipio As Integer, ByVal numeroNfd As Integer, ByVal SerieNfd As Integer, ByVal InscricaoMunicipal As String)
            ' Passes Nothing as state, so this call cannot be told apart from other stateless
            ' calls when cancelling.
            Me.UrlNfdAsync(CodigoMunicipio, numeroNfd, SerieNfd, InscricaoMunicipal, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UrlNfdAsync(ByVal CodigoMunicipio As Integer, ByVal numeroNfd As Integer, ByVal SerieNfd As Integer, ByVal InscricaoMunicipal As String, ByVal userState As Object)
            ' Built on first use; later calls reuse it.
            If (Me.UrlNfdOperationCompleted Is Nothing) Then
                Me.UrlNfdOperationCompleted = AddressOf Me.OnUrlNfdOperationCompleted
            End If
            ' Returns immediately; OnUrlNfdOperationCompleted receives the outcome later.
            Me.InvokeAsync("UrlNfd", New Object() {CodigoMunicipio, numeroNfd, SerieNfd, InscricaoMunicipal}, Me.UrlNfdOperationCompleted, userState)
        End Sub
        
        Private Sub OnUrlNfdOperationCompleted(ByVal arg As Object)
            ' Without subscribers to UrlNfdCompleted, the outcome of the call is discarded.
            If (Not (Me.UrlNfdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UrlNfdCompleted(Me, New UrlNfdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards to the base class, which cancels the pending call registered under this
            ' userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' An unset URL is never local.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A malformed string throws UriFormatException here.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Ports below 1024 or any host other than localhost return False. The host comparison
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
    Partial Public Class UrlNfdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Stores the results array by reference and gives the remaining values to
        ''' AsyncCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Stops with the stored error or a cancellation exception before element 0 is
                ' read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace

' Sends a CancelaNfe request with seven string arguments to an RPC-style SOAP endpoint and returns
' the reply as an array of CancelaNfe objects, each holding one string. The webservice class reads
' its URL from application settings. It offers a blocking call and an asynchronous one, whose
' completion raises CancelaNfeCompleted with a CancelaNfeCompletedEventArgs. Default credentials
' stay tied to local endpoints through the same flag and shadowed properties used by the Nfse
' client above.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_mgm_cancela
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="webserviceBinding", [Namespace]:="http://201.16.156.170/issqn/wservice/wsnfecancela.php"),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(CancelaNfe))>  _
    Public Class webservice
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Bound lazily on the first CancelaNfeAsync call and shared by all later calls on this
        ''' instance.
        ''' </summary>
        Private CancelaNfeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Stays False only while the constructor's automatic choice of credentials for a localhost
        ''' endpoint is in force. Any explicit assignment sets it to True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.jalneMex_nfse_mgm_cancela_webservice
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must follow the assignment above, which goes through the shadowed setter and
                ' would otherwise leave the flag True.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A remote endpoint from settings is never given automatic credentials, so Url
                ' changes will not reset them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold. The old URL was local, the credentials were
                ' automatic, and the new URL is not local. Only then are default credentials
                ' switched off before the URL changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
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
                ' Marks the credentials as the caller's choice, so the Url setter leaves them
                ' alone from now on.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event CancelaNfeCompleted As CancelaNfeCompletedEventHandler
        
        ''' <summary>
        ''' RPC style with empty request and response namespaces. The arguments go out as encoded
        ''' parameters, and the reply part named return is read back as CancelaNfe elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://www.mgmtributacao.com.br/issqn/wservice/wsnfecancela.php/CancelaNfe", RequestNamespace:="", ResponseNamespace:="")>  _
        Public Function CancelaNfe(ByVal usuario As String, ByVal pass As String, ByVal prf As String, ByVal usr As String, ByVal ctr As String, ByVal tipo As String, ByVal obs As String) As <System.Xml.Serialization.SoapElementAttribute("return")> CancelaNfe()
            ' Invoke maps the array to SOAP parameters by position, so the order must match the
            ' method signature.
            Dim results() As Object = Me.Invoke("CancelaNfe", New Object() {usuario, pass, prf, usr, ctr, tipo, obs})
            ' Element 0 holds the deserialized array of CancelaNfe entries. A failed call throws
            ' from Invoke instead of reaching this line.
            Return CType(results(0),CancelaNfe())
        End Function
        
        Public Overloads Sub CancelaNfeAsync(ByVal usuario As String, ByVal pass As String, ByVal prf As String, ByVal usr As String, ByVal ctr As String, ByVal tipo As String, ByVal obs As String)
            ' Starts the call with a Nothing state object.
            Me.CancelaNfeAsync(usuario, pass, prf, usr, ctr, tipo, obs, Nothing)
        End Sub
        
        Public Overloads Sub CancelaNfeAsync(ByVal usuario As String, ByVal pass As String, ByVal prf As String, ByVal usr As String, ByVal ctr As String, ByVal tipo As String, ByVal obs As String, ByVal userState As Object)
            If (Me.CancelaNfeOperationCompleted Is Nothing) Then
                Me.CancelaNfeOperationCompleted = AddressOf Me.OnCancelaNfeOperationCompleted
            End If
            ' InvokeAsync returns at once. The outcome arrives later through the delegate bound
            ' above.
            Me.InvokeAsync("CancelaNfe", New Object() {usuario, pass, prf, usr, ctr, tipo, obs}, Me.CancelaNfeOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelaNfeOperationCompleted(ByVal arg As Object)
            ' Nothing is built or raised when no handler is attached to CancelaNfeCompleted.
            If (Not (Me.CancelaNfeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelaNfeCompleted(Me, New CancelaNfeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels only the pending call that was started with this userState object.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws on a relative or malformed URL, and that exception
            ' reaches whoever assigned Url.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Type of each entry in the cancel reply. SoapType puts it in the service's namespace, so the
    ''' encoded serializer can map the reply elements onto it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://201.16.156.170/issqn/wservice/wsnfecancela.php")>  _
    Public Class CancelaNfe
        
        ''' <summary>
        ''' Backing field that the serializer fills through the public okk property. The property
        ''' does no checking.
        ''' </summary>
        Private okkField As String
        
        Public Property okk() As String
            Get
                Return Me.okkField
            End Get
            Set
                Me.okkField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CancelaNfeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The constructor takes the raw results, the error, the cancel flag and the state object
        ''' from OnCancelaNfeOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CancelaNfe()
            Get
                ' Throws if the call failed or was cancelled, so the cast below only ever sees a
                ' successful reply.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0 as the typed array, the same value the blocking CancelaNfe
                ' would have returned.
                Return CType(Me.results(0),CancelaNfe())
            End Get
        End Property
    End Class
End Namespace

' Sends a ConsultaNfe request with six string arguments to an RPC-style SOAP endpoint and returns
' the reply as an array of ConsultaNfe objects, each holding one string. Construction reads the
' URL from application settings and decides whether default credentials apply. ConsultaNfe blocks
' until the reply arrives. ConsultaNfeAsync returns at once and later raises ConsultaNfeCompleted
' carrying a ConsultaNfeCompletedEventArgs, whose Result holds the same array. The shadowed Url
' and UseDefaultCredentials properties share a flag that decides whether a URL change may switch
' off credentials enabled for a localhost endpoint.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_mgm_consulta
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="webserviceBinding", [Namespace]:="http://201.16.156.170/issqn/wservice/wsnfeconsulta.php"),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(ConsultaNfe))>  _
    Public Class webservice
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegate created once per instance and reused for every asynchronous
        ''' ConsultaNfe call.
        ''' </summary>
        Private ConsultaNfeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False means the credentials were enabled automatically for a local endpoint and may
        ''' still be dropped by a Url change. True means they are left alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.jalneMex_nfse_mgm_consulta_webservice
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Goes through the shadowed setter, which also sets the flag to True. The next
                ' line undoes that.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint from settings counts as an explicit choice, so later Url
                ' changes keep the current credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base URL is replaced after the check, since the check must read the old
                ' value first.
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' After any direct assignment the Url setter no longer changes credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event ConsultaNfeCompleted As ConsultaNfeCompletedEventHandler
        
        ''' <summary>
        ''' RPC-style encoding with empty namespaces. The six parameters are sent by name and
        ''' position, and the return part is read back as an array of ConsultaNfe.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://www.mgmtributacao.com.br/issqn/wservice/wsnfeconsulta.php/ConsultaNfe", RequestNamespace:="", ResponseNamespace:="")>  _
        Public Function ConsultaNfe(ByVal usuario As String, ByVal pass As String, ByVal prf As String, ByVal usr As String, ByVal ctr As String, ByVal tipo As String) As <System.Xml.Serialization.SoapElementAttribute("return")> ConsultaNfe()
            ' The argument order here must match the method signature, because Invoke pairs them
            ' with the SOAP parameters by position.
            Dim results() As Object = Me.Invoke("ConsultaNfe", New Object() {usuario, pass, prf, usr, ctr, tipo})
            Return CType(results(0),ConsultaNfe())
        End Function
        
        Public Overloads Sub ConsultaNfeAsync(ByVal usuario As String, ByVal pass As String, ByVal prf As String, ByVal usr As String, ByVal ctr As String, ByVal tipo As String)
            ' Uses a Nothing state object, so handlers see UserState as Nothing for this call.
            Me.ConsultaNfeAsync(usuario, pass, prf, usr, ctr, tipo, Nothing)
        End Sub
        
        Public Overloads Sub ConsultaNfeAsync(ByVal usuario As String, ByVal pass As String, ByVal prf As String, ByVal usr As String, ByVal ctr As String, ByVal tipo As String, ByVal userState As Object)
            If (Me.ConsultaNfeOperationCompleted Is Nothing) Then
                Me.ConsultaNfeOperationCompleted = AddressOf Me.OnConsultaNfeOperationCompleted
            End If
            ' The same delegate is passed on every call, so one handler path serves all
            ' outstanding requests.
            Me.InvokeAsync("ConsultaNfe", New Object() {usuario, pass, prf, usr, ctr, tipo}, Me.ConsultaNfeOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultaNfeOperationCompleted(ByVal arg As Object)
            ' ConsultaNfeCompletedEvent is the event's backing field. With no handler attached the
            ' outcome is discarded.
            If (Not (Me.ConsultaNfeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The error and cancel flag are passed on so that Result can throw for them later.
                RaiseEvent ConsultaNfeCompleted(Me, New ConsultaNfeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending call whose userState is this object.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' An absent URL is never local, and this check keeps the Uri constructor from being
            ' called with Nothing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed string makes this constructor throw.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Type of each entry in the query reply, mapped by the encoded SOAP serializer in the
    ''' service's namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://201.16.156.170/issqn/wservice/wsnfeconsulta.php")>  _
    Public Class ConsultaNfe
        
        ''' <summary>
        ''' Filled by the serializer through the okk property, with no checking.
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
    Public Class ConsultaNfeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Receives the raw results, the error, the cancel flag and the state object from
        ''' OnConsultaNfeOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ConsultaNfe()
            Get
                ' Throws for a failed or cancelled call before anything is cast.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is the typed reply array, the same value the blocking ConsultaNfe
                ' returns.
                Return CType(Me.results(0),ConsultaNfe())
            End Get
        End Property
    End Class
End Namespace

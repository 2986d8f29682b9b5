' Client for a remote SOAP endpoint with one operation, NfdSaida, which takes four strings and
' returns one string, either synchronously or through an event. The endpoint comes from
' application settings in the constructor. Default credentials are turned on only for a localhost
' endpoint on a port of 1024 or above. The shadowed Url and UseDefaultCredentials properties keep
' a flag so that switching from such an endpoint to any other endpoint drops those credentials
' unless a caller chose them. Async calls share one lazily created callback that converts the
' framework's completion data into NfdSaidaCompletedEventArgs and raises NfdSaidaCompleted.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_Nota_Control_Saida
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WsSaidaSoap", [Namespace]:="http://www.issnetonline.com.br/webservice/nfd")>  _
    Partial Public Class WsSaida
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private NfdSaidaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials came from the constructor's localhost check; any
        ''' caller assignment sets it True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            Me.Url = Global.jalneMex.My.MySettings.Default.jalneMex_nfse_Nota_Control_Saida_WsSaida
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Goes through the shadowed setter, which sets the flag True, so the flag must be
                ' reset afterwards on the next line.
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
                ' Default credentials are cleared only when leaving an automatically credentialed
                ' local URL for a URL that is not local; every other transition leaves them alone.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' MyBase is used so this automatic change is not recorded as an explicit
                    ' choice.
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
                ' After this, the Url setter no longer changes UseDefaultCredentials on its own.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event NfdSaidaCompleted As NfdSaidaCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.issnetonline.com.br/webservice/nfd/NfdSaida", RequestNamespace:="http://www.issnetonline.com.br/webservice/nfd", ResponseNamespace:="http://www.issnetonline.com.br/webservice/nfd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function NfdSaida(ByVal cpfUsuario As String, ByVal hashSenha As String, ByVal inscricaoMunicipal As String, ByVal recibo As String) As String
            ' The name must equal this method's name so Invoke finds its SOAP attribute; the
            ' values go out in this order.
            Dim results() As Object = Me.Invoke("NfdSaida", New Object() {cpfUsuario, hashSenha, inscricaoMunicipal, recibo})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub NfdSaidaAsync(ByVal cpfUsuario As String, ByVal hashSenha As String, ByVal inscricaoMunicipal As String, ByVal recibo As String)
            ' Convenience overload; the completed event reports Nothing as its UserState.
            Me.NfdSaidaAsync(cpfUsuario, hashSenha, inscricaoMunicipal, recibo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub NfdSaidaAsync(ByVal cpfUsuario As String, ByVal hashSenha As String, ByVal inscricaoMunicipal As String, ByVal recibo As String, ByVal userState As Object)
            ' Created once per instance and reused by every later NfdSaidaAsync call.
            If (Me.NfdSaidaOperationCompleted Is Nothing) Then
                Me.NfdSaidaOperationCompleted = AddressOf Me.OnNfdSaidaOperationCompleted
            End If
            ' Non-blocking; completion runs OnNfdSaidaOperationCompleted with the userState given
            ' here.
            Me.InvokeAsync("NfdSaida", New Object() {cpfUsuario, hashSenha, inscricaoMunicipal, recibo}, Me.NfdSaidaOperationCompleted, userState)
        End Sub
        
        Private Sub OnNfdSaidaOperationCompleted(ByVal arg As Object)
            ' Checks the hidden event backing field; without handlers the outcome, including any
            ' error, is not reported.
            If (Not (Me.NfdSaidaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw results, error, cancel flag and state are passed through without
                ' inspection; checking happens in Result.
                RaiseEvent NfdSaidaCompleted(Me, New NfdSaidaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only a pending call started with an equal userState is affected.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Null or String.Empty counts as not local.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Throws UriFormatException on a malformed or relative URL.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Example: a localhost URL on port 1024 is local, while the same host on port 1023 or
            ' any other host on any port is not. The host comparison ignores case.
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
    Partial Public Class NfdSaidaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Only the results array is kept here; the other three values go to the base class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Reading Result after a failure or cancellation throws here rather than returning
                ' a value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace

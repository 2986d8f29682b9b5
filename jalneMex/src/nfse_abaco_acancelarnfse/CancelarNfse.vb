' Client proxy for a SOAP service whose Execute operation takes two strings, a header message and
' a data message, and returns the Outputxml string. The endpoint URL comes from application
' settings, and no SoapVersion is assigned, so the base class default applies. Execute blocks
' until the reply arrives. ExecuteAsync returns at once and later raises ExecuteCompleted through
' a callback that is created once and then reused. A single flag, shared by the constructor, the
' Url setter and the UseDefaultCredentials setter, records whether credentials were chosen by
' hand.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_abaco_acancelarnfse
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CancelarNfseSoapBinding", [Namespace]:="http://www.e-nfs.com.br")>  _
    Public Class CancelarNfse
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegate, created by the first ExecuteAsync call and kept for later ones.
        ''' </summary>
        Private ExecuteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' While False, the Url setter switches default credentials off when moving from a local
        ''' URL to a remote one.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' MyBase.Url has no address before this line, so the shadowed setter's local check
            ' fails and credentials are not changed.
            Me.Url = My.MySettings.Default.jalneMex_nfse_abaco_acancelarnfse_CancelarNfse
            ' For localhost on port 1024 or above, default credentials are turned on. The flag is
            ' then reset to False, since the setter marked it explicit and only a False flag lets
            ' a later Url change undo this.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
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
                ' The old URL is checked before replacement. Moving from localhost port 8080 to a
                ' remote host clears default credentials only while the flag is False.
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
                ' Any assignment counts as an explicit choice that later Url changes leave alone.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event ExecuteCompleted As ExecuteCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.e-nfs.com.braction/ACANCELARNFSE.Execute", RequestElementName:="CancelarNfse.Execute", RequestNamespace:="http://www.e-nfs.com.br", ResponseElementName:="CancelarNfse.ExecuteResponse", ResponseNamespace:="http://www.e-nfs.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Execute(ByVal Nfsecabecmsg As String, ByVal Nfsedadosmsg As String) As <System.Xml.Serialization.XmlElementAttribute("Outputxml")> String
            ' The wrapped style places both strings as child elements of a CancelarNfse.Execute
            ' request element; results(0) is the Outputxml text, and a SOAP fault makes Invoke
            ' throw.
            Dim results() As Object = Me.Invoke("Execute", New Object() {Nfsecabecmsg, Nfsedadosmsg})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ExecuteAsync(ByVal Nfsecabecmsg As String, ByVal Nfsedadosmsg As String)
            Me.ExecuteAsync(Nfsecabecmsg, Nfsedadosmsg, Nothing)
        End Sub
        
        Public Overloads Sub ExecuteAsync(ByVal Nfsecabecmsg As String, ByVal Nfsedadosmsg As String, ByVal userState As Object)
            ' The delegate is built once per instance so every async call shares one completion
            ' path.
            If (Me.ExecuteOperationCompleted Is Nothing) Then
                Me.ExecuteOperationCompleted = AddressOf Me.OnExecuteOperationCompleted
            End If
            Me.InvokeAsync("Execute", New Object() {Nfsecabecmsg, Nfsedadosmsg}, Me.ExecuteOperationCompleted, userState)
        End Sub
        
        Private Sub OnExecuteOperationCompleted(ByVal arg As Object)
            ' ExecuteCompletedEvent is the event's implicit backing field; with no handler
            ' attached, the outcome is dropped.
            If (Not (Me.ExecuteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExecuteCompleted(Me, New ExecuteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending async call started with the same userState object.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' True only for host localhost, in any case, on port 1024 or higher. For example,
        ''' localhost:8080 is local and localhost:80 is not; a string that is not an absolute URI
        ''' makes New Uri throw UriFormatException.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace

' Calls one remote SOAP operation, Execute, which posts an operation code, a user name, a password
' and an XML string and gets back a reply string. The endpoint URL is read from application
' settings when the client is built. The shadowed Url and UseDefaultCredentials properties work
' together through a flag. Default credentials switched on automatically for a localhost endpoint
' are switched off again when the URL moves to a non-local host, unless the caller set them.
' Execute blocks, while ExecuteAsync starts the same call and raises ExecuteCompleted with an
' ExecuteCompletedEventArgs when it finishes.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_ISS_OnLine
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="NfseSoapBinding", [Namespace]:="nfse")>  _
    Public Class Nfse
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first asynchronous call and reused for every later one. It routes each
        ''' completion back into OnExecuteOperationCompleted.
        ''' </summary>
        Private ExecuteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has assigned UseDefaultCredentials, or when the endpoint was not
        ''' local at construction. While it is False, moving Url to a non-local address also clears
        ''' the credentials the constructor turned on.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Assigns through the shadowed Url setter, not straight to the base property.
            Me.Url = My.MySettings.Default.jalneMex_nfse_ISS_OnLine_Nfse
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must come after the line above, because the shadowed UseDefaultCredentials
                ' setter sets the flag to True. Resetting it records that the credentials were
                ' chosen automatically, not by the caller.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint is treated as if the caller had chosen the credentials, so
                ' later Url changes never touch them.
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
                    ' Writes the base property directly, so the flag stays False.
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
                ' Any explicit assignment, True or False, stops later Url changes from altering
                ' the credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event ExecuteCompleted As ExecuteCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("nfseaction/ANFSE.Execute", RequestElementName:="Nfse.Execute", RequestNamespace:="nfse", ResponseElementName:="Nfse.ExecuteResponse", ResponseNamespace:="nfse", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Execute(ByVal Operacao As SByte, ByVal Usuario As String, ByVal Senha As String, ByVal Webxml As String) As <System.Xml.Serialization.XmlElementAttribute("Mensagem")> String
            ' Invoke serializes the four arguments in this order inside the wrapped request
            ' element and returns the response parts. Element 0 is the Mensagem reply. Failures
            ' surface as exceptions from Invoke.
            Dim results() As Object = Me.Invoke("Execute", New Object() {Operacao, Usuario, Senha, Webxml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ExecuteAsync(ByVal Operacao As SByte, ByVal Usuario As String, ByVal Senha As String, ByVal Webxml As String)
            ' Starts the call with no state object, so the completion args report UserState as
            ' Nothing.
            Me.ExecuteAsync(Operacao, Usuario, Senha, Webxml, Nothing)
        End Sub
        
        Public Overloads Sub ExecuteAsync(ByVal Operacao As SByte, ByVal Usuario As String, ByVal Senha As String, ByVal Webxml As String, ByVal userState As Object)
            If (Me.ExecuteOperationCompleted Is Nothing) Then
                Me.ExecuteOperationCompleted = AddressOf Me.OnExecuteOperationCompleted
            End If
            Me.InvokeAsync("Execute", New Object() {Operacao, Usuario, Senha, Webxml}, Me.ExecuteOperationCompleted, userState)
        End Sub
        
        Private Sub OnExecuteOperationCompleted(ByVal arg As Object)
            ' ExecuteCompletedEvent is the event's hidden backing field. With no subscribers the
            ' result is dropped and no args object is built.
            If (Not (Me.ExecuteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Repacks the SOAP layer's InvokeCompletedEventArgs into the typed args, so
                ' handlers read Result as a string.
                RaiseEvent ExecuteCompleted(Me, New ExecuteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Only the call started with this same userState object is cancelled. Its completion is
        ''' then reported with Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or an empty string means there is no endpoint, so it is not treated as
            ' local.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw here, and so does
            ' assigning such a value to Url.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ExecuteCompletedEventArgs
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
End Namespace

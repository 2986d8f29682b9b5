' Exposes ten operations of a remote SOAP web service as methods of a client proxy built on
' SoapHttpClientProtocol. Each operation has three parts: a blocking method that calls Invoke and
' returns the first result as a String, a pair of Async overloads that call InvokeAsync with a
' callback created on first use, and a private completion handler that raises the operation's
' Completed event. The constructor reads the endpoint URL from application settings. The shadowed
' Url and UseDefaultCredentials properties share the useDefaultCredentialsSetExplicitly flag.
' Through it, default credentials turned on for a localhost endpoint are turned off again when the
' URL moves to another host, unless the caller set them.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WSTransmissaoBlocoX
    
    ''' <summary>
    ''' The binding attribute ties every SoapDocumentMethod below to one binding and namespace, so
    ''' renaming the binding or namespace changes the SOAP messages sent. DebuggerStepThrough makes
    ''' the debugger step over these members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BlocoXSoap", [Namespace]:="http://webservices.sef.sc.gov.br/wsDfeSiv/")>  _
    Public Class BlocoX
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these callback fields starts as Nothing. It is filled on the first Async call of
        ''' its operation and then reused for every later call, so only one delegate per operation
        ''' is ever allocated.
        ''' </summary>
        Private TransmitirArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarProcessamentoArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DownloadArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelarArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReprocessarArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarPendenciasDesenvolvedorPafEcfOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarPendenciasContribuinteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ListarArquivosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarHistoricoArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarStatusMetodosBlocoXOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has assigned UseDefaultCredentials, or whenever the constructor's
        ''' URL is not a localhost endpoint. While it stays False, the Url setter may turn default
        ''' credentials off on its own.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Construction order matters here. The URL must be in place before the localhost test, and
        ''' the flag must be written after the credentials property, because that property's setter
        ''' forces the flag to True.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowed Url setter. At this point MyBase.Url is
            ' still unset, so the setter's localhost test on the old value fails and it only
            ' stores the new URL.
            Me.Url = My.MySettings.Default.jalneMex_WSTransmissaoBlocoX_BlocoX
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed setter, which also sets the flag to True as a
                ' side effect.
                Me.UseDefaultCredentials = true
                ' Resets the flag that the previous line raised. Default credentials on a
                ' localhost URL then count as automatic rather than chosen by the caller, and the
                ' Url setter can still undo them.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the flag is marked as set, so later URL changes never
                ' touch UseDefaultCredentials on their own.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base property so every URL change passes through the credential check below.
        ''' Code that holds the object as SoapHttpClientProtocol calls the base Url instead and
        ''' skips that check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the old URL is localhost on port 1024 or above,
                ' the credentials were only turned on automatically, and the new URL is not such a
                ' localhost address. Moving from localhost:8080 to another host therefore drops
                ' default credentials. Moving from localhost:8080 to localhost:9090 keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes to MyBase rather than Me, so the flag stays False and the automatic
                    ' state survives later URL changes.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The URL is stored only after the check, because the check needs the old value in
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any assignment by a caller marks the choice as
        ''' explicit. The Url setter will then leave credentials alone.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Setting the property to False also counts as explicit, so after any caller
                ' assignment the credentials stay as the caller left them across URL changes.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each Completed event is raised from its operation's completion handler. InvokeAsync
        ''' posts that handler through the synchronization context that was current when the Async
        ''' call started, so handlers run on that context.
        ''' </summary>
        Public Event TransmitirArquivoCompleted As TransmitirArquivoCompletedEventHandler
        
        Public Event ConsultarProcessamentoArquivoCompleted As ConsultarProcessamentoArquivoCompletedEventHandler
        
        Public Event DownloadArquivoCompleted As DownloadArquivoCompletedEventHandler
        
        Public Event CancelarArquivoCompleted As CancelarArquivoCompletedEventHandler
        
        Public Event ReprocessarArquivoCompleted As ReprocessarArquivoCompletedEventHandler
        
        Public Event ConsultarPendenciasDesenvolvedorPafEcfCompleted As ConsultarPendenciasDesenvolvedorPafEcfCompletedEventHandler
        
        Public Event ConsultarPendenciasContribuinteCompleted As ConsultarPendenciasContribuinteCompletedEventHandler
        
        Public Event ListarArquivosCompleted As ListarArquivosCompletedEventHandler
        
        Public Event ConsultarHistoricoArquivoCompleted As ConsultarHistoricoArquivoCompletedEventHandler
        
        Public Event ConsultarStatusMetodosBlocoXCompleted As ConsultarStatusMetodosBlocoXCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal, wrapped style: the parameter becomes a child element of a request
        ''' element named after the operation. The byte array travels as a base64Binary element, so
        ''' the caller passes raw bytes and the serializer does the encoding.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://webservices.sef.sc.gov.br/wsDfeSiv/TransmitirArquivo", RequestNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", ResponseNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TransmitirArquivo(<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal pXmlCompactado() As Byte) As String
            ' Invoke finds this method by name to read its SOAP attributes. The string must match
            ' the method name exactly. A SOAP fault from the server comes back as a SoapException,
            ' and transport failures surface as WebException.
            Dim results() As Object = Me.Invoke("TransmitirArquivo", New Object() {pXmlCompactado})
            ' Element zero of the results holds the return value. The server's reply is handed
            ' back as is, with no parsing here.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState. Such a call cannot be targeted individually by CancelAsync,
        ''' which matches on the userState object.
        ''' </summary>
        Public Overloads Sub TransmitirArquivoAsync(ByVal pXmlCompactado() As Byte)
            Me.TransmitirArquivoAsync(pXmlCompactado, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once. The result or error arrives later through TransmitirArquivoCompleted,
        ''' with userState passed back so the caller can tell concurrent calls apart.
        ''' </summary>
        Public Overloads Sub TransmitirArquivoAsync(ByVal pXmlCompactado() As Byte, ByVal userState As Object)
            ' Creates the callback delegate only on the first asynchronous call and keeps it in
            ' the field for reuse.
            If (Me.TransmitirArquivoOperationCompleted Is Nothing) Then
                Me.TransmitirArquivoOperationCompleted = AddressOf Me.OnTransmitirArquivoOperationCompleted
            End If
            Me.InvokeAsync("TransmitirArquivo", New Object() {pXmlCompactado}, Me.TransmitirArquivoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when InvokeAsync finishes, whether the call succeeded, failed or was cancelled.
        ''' </summary>
        Private Sub OnTransmitirArquivoOperationCompleted(ByVal arg As Object)
            ' TransmitirArquivoCompletedEvent is the backing field Visual Basic creates for the
            ' event. When no handler is attached, the result is dropped without building any event
            ' arguments.
            If (Not (Me.TransmitirArquivoCompletedEvent) Is Nothing) Then
                ' The base class always passes an InvokeCompletedEventArgs, so this cast does not
                ' fail for callbacks scheduled by InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled go to the handler unchanged. A handler that reads the result
                ' without checking them first will hit the failure of the call.
                RaiseEvent TransmitirArquivoCompleted(Me, New TransmitirArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Like the other operations that take a string, this one sends a single pXml element and
        ''' returns the server's reply string unchanged. The XML content is built and read by the
        ''' callers.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://webservices.sef.sc.gov.br/wsDfeSiv/ConsultarProcessamentoArquivo", RequestNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", ResponseNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarProcessamentoArquivo(ByVal pXml As String) As String
            ' The operation name passed to Invoke must stay identical to the method name.
            Dim results() As Object = Me.Invoke("ConsultarProcessamentoArquivo", New Object() {pXml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarProcessamentoArquivoAsync(ByVal pXml As String)
            Me.ConsultarProcessamentoArquivoAsync(pXml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarProcessamentoArquivoAsync(ByVal pXml As String, ByVal userState As Object)
            If (Me.ConsultarProcessamentoArquivoOperationCompleted Is Nothing) Then
                Me.ConsultarProcessamentoArquivoOperationCompleted = AddressOf Me.OnConsultarProcessamentoArquivoOperationCompleted
            End If
            ' The shared callback field means every pending call of this operation completes
            ' through the same handler, and userState is the only thing that tells them apart.
            Me.InvokeAsync("ConsultarProcessamentoArquivo", New Object() {pXml}, Me.ConsultarProcessamentoArquivoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarProcessamentoArquivoOperationCompleted(ByVal arg As Object)
            ' Skips building event arguments when nothing is subscribed.
            If (Not (Me.ConsultarProcessamentoArquivoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarProcessamentoArquivoCompleted(Me, New ConsultarProcessamentoArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses the same wrapped, literal layout as the other operations, and the reply is returned
        ''' as a String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://webservices.sef.sc.gov.br/wsDfeSiv/DownloadArquivo", RequestNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", ResponseNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DownloadArquivo(ByVal pXml As String) As String
            Dim results() As Object = Me.Invoke("DownloadArquivo", New Object() {pXml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DownloadArquivoAsync(ByVal pXml As String)
            Me.DownloadArquivoAsync(pXml, Nothing)
        End Sub
        
        Public Overloads Sub DownloadArquivoAsync(ByVal pXml As String, ByVal userState As Object)
            If (Me.DownloadArquivoOperationCompleted Is Nothing) Then
                Me.DownloadArquivoOperationCompleted = AddressOf Me.OnDownloadArquivoOperationCompleted
            End If
            ' Starts the call without blocking. The outcome is delivered only through
            ' DownloadArquivoCompleted.
            Me.InvokeAsync("DownloadArquivo", New Object() {pXml}, Me.DownloadArquivoOperationCompleted, userState)
        End Sub
        
        Private Sub OnDownloadArquivoOperationCompleted(ByVal arg As Object)
            If (Not (Me.DownloadArquivoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DownloadArquivoCompleted(Me, New DownloadArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A SOAP fault from the server reaches the synchronous caller as an exception rather than
        ''' as a return value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://webservices.sef.sc.gov.br/wsDfeSiv/CancelarArquivo", RequestNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", ResponseNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelarArquivo(ByVal pXml As String) As String
            Dim results() As Object = Me.Invoke("CancelarArquivo", New Object() {pXml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CancelarArquivoAsync(ByVal pXml As String)
            Me.CancelarArquivoAsync(pXml, Nothing)
        End Sub
        
        Public Overloads Sub CancelarArquivoAsync(ByVal pXml As String, ByVal userState As Object)
            If (Me.CancelarArquivoOperationCompleted Is Nothing) Then
                Me.CancelarArquivoOperationCompleted = AddressOf Me.OnCancelarArquivoOperationCompleted
            End If
            ' Concurrent calls may share one userState object, but CancelAsync then affects only
            ' one of them.
            Me.InvokeAsync("CancelarArquivo", New Object() {pXml}, Me.CancelarArquivoOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelarArquivoOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelarArquivoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelarArquivoCompleted(Me, New CancelarArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Wraps the single pXml argument and returns the first element of the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://webservices.sef.sc.gov.br/wsDfeSiv/ReprocessarArquivo", RequestNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", ResponseNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReprocessarArquivo(ByVal pXml As String) As String
            Dim results() As Object = Me.Invoke("ReprocessarArquivo", New Object() {pXml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ReprocessarArquivoAsync(ByVal pXml As String)
            Me.ReprocessarArquivoAsync(pXml, Nothing)
        End Sub
        
        Public Overloads Sub ReprocessarArquivoAsync(ByVal pXml As String, ByVal userState As Object)
            If (Me.ReprocessarArquivoOperationCompleted Is Nothing) Then
                Me.ReprocessarArquivoOperationCompleted = AddressOf Me.OnReprocessarArquivoOperationCompleted
            End If
            ' The callback field is filled on first use by the statement above, so it is never
            ' Nothing here.
            Me.InvokeAsync("ReprocessarArquivo", New Object() {pXml}, Me.ReprocessarArquivoOperationCompleted, userState)
        End Sub
        
        Private Sub OnReprocessarArquivoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReprocessarArquivoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReprocessarArquivoCompleted(Me, New ReprocessarArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends one pXml string and returns the reply string. Errors surface as exceptions from
        ''' Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://webservices.sef.sc.gov.br/wsDfeSiv/ConsultarPendenciasDesenvolvedorPafEcf", RequestNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", ResponseNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarPendenciasDesenvolvedorPafEcf(ByVal pXml As String) As String
            Dim results() As Object = Me.Invoke("ConsultarPendenciasDesenvolvedorPafEcf", New Object() {pXml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarPendenciasDesenvolvedorPafEcfAsync(ByVal pXml As String)
            Me.ConsultarPendenciasDesenvolvedorPafEcfAsync(pXml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarPendenciasDesenvolvedorPafEcfAsync(ByVal pXml As String, ByVal userState As Object)
            If (Me.ConsultarPendenciasDesenvolvedorPafEcfOperationCompleted Is Nothing) Then
                Me.ConsultarPendenciasDesenvolvedorPafEcfOperationCompleted = AddressOf Me.OnConsultarPendenciasDesenvolvedorPafEcfOperationCompleted
            End If
            ' Results arrive through ConsultarPendenciasDesenvolvedorPafEcfCompleted along with
            ' the userState given here.
            Me.InvokeAsync("ConsultarPendenciasDesenvolvedorPafEcf", New Object() {pXml}, Me.ConsultarPendenciasDesenvolvedorPafEcfOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarPendenciasDesenvolvedorPafEcfOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarPendenciasDesenvolvedorPafEcfCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarPendenciasDesenvolvedorPafEcfCompleted(Me, New ConsultarPendenciasDesenvolvedorPafEcfCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same request and reply layout as the other single-string operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://webservices.sef.sc.gov.br/wsDfeSiv/ConsultarPendenciasContribuinte", RequestNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", ResponseNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarPendenciasContribuinte(ByVal pXml As String) As String
            Dim results() As Object = Me.Invoke("ConsultarPendenciasContribuinte", New Object() {pXml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarPendenciasContribuinteAsync(ByVal pXml As String)
            Me.ConsultarPendenciasContribuinteAsync(pXml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarPendenciasContribuinteAsync(ByVal pXml As String, ByVal userState As Object)
            If (Me.ConsultarPendenciasContribuinteOperationCompleted Is Nothing) Then
                Me.ConsultarPendenciasContribuinteOperationCompleted = AddressOf Me.OnConsultarPendenciasContribuinteOperationCompleted
            End If
            ' Starts the asynchronous call. The handler below turns its completion into the public
            ' event.
            Me.InvokeAsync("ConsultarPendenciasContribuinte", New Object() {pXml}, Me.ConsultarPendenciasContribuinteOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarPendenciasContribuinteOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarPendenciasContribuinteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarPendenciasContribuinteCompleted(Me, New ConsultarPendenciasContribuinteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The reply string is returned unchanged, so any listing content must be read by the
        ''' caller.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://webservices.sef.sc.gov.br/wsDfeSiv/ListarArquivos", RequestNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", ResponseNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ListarArquivos(ByVal pXml As String) As String
            Dim results() As Object = Me.Invoke("ListarArquivos", New Object() {pXml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ListarArquivosAsync(ByVal pXml As String)
            Me.ListarArquivosAsync(pXml, Nothing)
        End Sub
        
        Public Overloads Sub ListarArquivosAsync(ByVal pXml As String, ByVal userState As Object)
            If (Me.ListarArquivosOperationCompleted Is Nothing) Then
                Me.ListarArquivosOperationCompleted = AddressOf Me.OnListarArquivosOperationCompleted
            End If
            ' The outcome, including failures, is reported only through ListarArquivosCompleted.
            Me.InvokeAsync("ListarArquivos", New Object() {pXml}, Me.ListarArquivosOperationCompleted, userState)
        End Sub
        
        Private Sub OnListarArquivosOperationCompleted(ByVal arg As Object)
            If (Not (Me.ListarArquivosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ListarArquivosCompleted(Me, New ListarArquivosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends one pXml element in a wrapped request and returns the first result.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://webservices.sef.sc.gov.br/wsDfeSiv/ConsultarHistoricoArquivo", RequestNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", ResponseNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarHistoricoArquivo(ByVal pXml As String) As String
            Dim results() As Object = Me.Invoke("ConsultarHistoricoArquivo", New Object() {pXml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarHistoricoArquivoAsync(ByVal pXml As String)
            Me.ConsultarHistoricoArquivoAsync(pXml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarHistoricoArquivoAsync(ByVal pXml As String, ByVal userState As Object)
            If (Me.ConsultarHistoricoArquivoOperationCompleted Is Nothing) Then
                Me.ConsultarHistoricoArquivoOperationCompleted = AddressOf Me.OnConsultarHistoricoArquivoOperationCompleted
            End If
            ' Uses the reused callback field, so all pending calls of this operation end in the
            ' same handler.
            Me.InvokeAsync("ConsultarHistoricoArquivo", New Object() {pXml}, Me.ConsultarHistoricoArquivoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarHistoricoArquivoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarHistoricoArquivoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarHistoricoArquivoCompleted(Me, New ConsultarHistoricoArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The only operation without parameters, so its request element carries no children.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://webservices.sef.sc.gov.br/wsDfeSiv/ConsultarStatusMetodosBlocoX", RequestNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", ResponseNamespace:="http://webservices.sef.sc.gov.br/wsDfeSiv/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarStatusMetodosBlocoX() As String
            ' New Object(-1) {} is a zero-length array, meaning no arguments are serialized.
            ' Passing Nothing instead would not match the empty parameter list.
            Dim results() As Object = Me.Invoke("ConsultarStatusMetodosBlocoX", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' With Nothing as userState, this call cannot be picked out later by CancelAsync.
        ''' </summary>
        Public Overloads Sub ConsultarStatusMetodosBlocoXAsync()
            Me.ConsultarStatusMetodosBlocoXAsync(Nothing)
        End Sub
        
        Public Overloads Sub ConsultarStatusMetodosBlocoXAsync(ByVal userState As Object)
            If (Me.ConsultarStatusMetodosBlocoXOperationCompleted Is Nothing) Then
                Me.ConsultarStatusMetodosBlocoXOperationCompleted = AddressOf Me.OnConsultarStatusMetodosBlocoXOperationCompleted
            End If
            ' Passes the same empty argument array as the synchronous call.
            Me.InvokeAsync("ConsultarStatusMetodosBlocoX", New Object(-1) {}, Me.ConsultarStatusMetodosBlocoXOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarStatusMetodosBlocoXOperationCompleted(ByVal arg As Object)
            ' Skips building event arguments when no handler is attached.
            If (Not (Me.ConsultarStatusMetodosBlocoXCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarStatusMetodosBlocoXCompleted(Me, New ConsultarStatusMetodosBlocoXCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes straight to the base class. userState must be the same object given to an Async
        ''' overload for that pending call to be cancelled. The call's handler then sees Cancelled
        ''' as True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Uses reference comparison with String.Empty, so only Nothing or that exact empty
            ' instance returns False here.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw UriFormatException,
            ' which propagates out of the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' When the URL has no explicit port, Uri supplies the scheme default (80 for http, 443
            ' for https), so it fails the 1024 test.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Any other host or a port below 1024 counts as non-local, which keeps default
            ' credentials under the caller's control.
            Return false
        End Function
    End Class
    
End Namespace

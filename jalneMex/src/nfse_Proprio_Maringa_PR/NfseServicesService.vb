' Acts as a SOAP client for an NFS-e web service whose twelve remote operations each take one XML
' string and return the server's answer. Every operation has three paths: a blocking function that
' calls Invoke and unpacks the first result, a pair of Async overloads that lazily cache a
' SendOrPostCallback and hand the call to InvokeAsync, and a private completion handler that wraps
' the base InvokeCompletedEventArgs in an operation-specific args object and raises the matching
' Completed event. The endpoint is read from application settings when the object is built. The
' Url and UseDefaultCredentials properties shadow the base ones so that a private flag records
' whether the caller chose credentials, and IsLocalFileSystemWebService decides when default
' credentials are switched on or back off. All operations on one instance share its URL,
' credentials and pending asynchronous calls.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_Proprio_Maringa_PR
    
    ''' <summary>
    ''' The binding attribute gives the SOAP binding name and namespace that the RPC attributes on
    ''' each operation rely on, and DebuggerStepThrough makes the debugger step over this class's
    ''' members rather than into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="NfseServicesBinding", [Namespace]:="https://isseteste.maringa.pr.gov.br/ws/")>  _
    Public Class NfseServicesService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these callback fields starts as Nothing and is filled on the first Async call of
        ''' its operation, so later calls reuse the same delegate instead of allocating one per
        ''' call.
        ''' </summary>
        Private EnviarLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private EnviarLoteRpsSincronoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GerarNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelarNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SubstituirNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfseRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfseServicoPrestadoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfseServicoTomadoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfseFaixaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidarXmlOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TesteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Tracks whether credentials were chosen by the caller (or fixed because the endpoint is
        ''' remote); while it is false, the Url setter may turn default credentials back off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor must run before Url is assigned, because the shadowed setter
            ' reads MyBase.Url and the base credential state.
            MyBase.New
            ' Goes through the shadowed Url setter; since the flag is still False here, the setter
            ' only clears default credentials if the previous base URL was already local, and
            ' otherwise it just stores the value.
            Me.Url = My.MySettings.Default.jalneMex_nfse_Proprio_Maringa_PR_NfseServicesService
            ' For a settings URL whose host is localhost and whose port is 8080, the check returns
            ' True, so default credentials are enabled while the flag stays False, which lets a
            ' later move to a non-local URL undo them.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint the flag is set to True at once, so the Url setter will
                ' never alter credentials for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows, not Overrides: code holding this object through a base-class reference reaches
        ''' the base Url directly and skips the credential logic below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, credentials were never
                ' set by the caller, and the new URL is not local. Local to local, remote to
                ' anything, or a caller-set credential leaves UseDefaultCredentials untouched.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the explicit-set flag is not flipped,
                    ' leaving this as an automatic choice rather than a caller's one.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new URL is stored only after the credential decision, because that decision
                ' reads the old value from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed so that any assignment, including one to False, is recorded as the caller's
        ''' choice and is never overridden by a later Url change.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Once True, the flag never returns to False for the life of this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event EnviarLoteRpsCompleted As EnviarLoteRpsCompletedEventHandler
        
        '''<remarks/>
        Public Event EnviarLoteRpsSincronoCompleted As EnviarLoteRpsSincronoCompletedEventHandler
        
        '''<remarks/>
        Public Event GerarNfseCompleted As GerarNfseCompletedEventHandler
        
        '''<remarks/>
        Public Event CancelarNfseCompleted As CancelarNfseCompletedEventHandler
        
        '''<remarks/>
        Public Event SubstituirNfseCompleted As SubstituirNfseCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsultarLoteRpsCompleted As ConsultarLoteRpsCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsultarNfseRpsCompleted As ConsultarNfseRpsCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsultarNfseServicoPrestadoCompleted As ConsultarNfseServicoPrestadoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsultarNfseServicoTomadoCompleted As ConsultarNfseServicoTomadoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsultarNfseFaixaCompleted As ConsultarNfseFaixaCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidarXmlCompleted As ValidarXmlCompletedEventHandler
        
        '''<remarks/>
        Public Event TesteCompleted As TesteCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://isseteste.maringa.pr.gov.br/ws/#EnviarLoteRps", RequestNamespace:="https://isseteste.maringa.pr.gov.br/ws/", ResponseNamespace:="https://isseteste.maringa.pr.gov.br/ws/")>  _
        Public Function EnviarLoteRps(ByVal xml As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' Invoke serializes xml as the single RPC parameter of the named method and sends it
            ' to Url; element 0 of the returned array holds the return value, and a SOAP fault
            ' surfaces as an exception instead of a result.
            Dim results() As Object = Me.Invoke("EnviarLoteRps", New Object() {xml})
            ' The cast expects the response to be a String or Nothing; any XML-level error report
            ' from the server arrives inside that string rather than as an exception.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub EnviarLoteRpsAsync(ByVal xml As String)
            ' Passes Nothing as userState, so the completed event cannot tell calls made through
            ' this overload apart, and CancelAsync cannot target one of them by its own token.
            Me.EnviarLoteRpsAsync(xml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub EnviarLoteRpsAsync(ByVal xml As String, ByVal userState As Object)
            ' Lazy creation means the delegate exists only once an asynchronous EnviarLoteRps call
            ' has been made; the synchronous path never needs it.
            If (Me.EnviarLoteRpsOperationCompleted Is Nothing) Then
                Me.EnviarLoteRpsOperationCompleted = AddressOf Me.OnEnviarLoteRpsOperationCompleted
            End If
            ' Returns without waiting; when the call ends, the base class invokes the cached
            ' callback with an InvokeCompletedEventArgs carrying results, error, cancellation and
            ' the caller's userState.
            Me.InvokeAsync("EnviarLoteRps", New Object() {xml}, Me.EnviarLoteRpsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished asynchronous EnviarLoteRps call, whether it succeeded, failed or
        ''' was cancelled.
        ''' </summary>
        Private Sub OnEnviarLoteRpsOperationCompleted(ByVal arg As Object)
            ' With no subscribers, the outcome, including any error, is dropped without notice, so
            ' callers must attach a handler before starting the call.
            If (Not (Me.EnviarLoteRpsCompletedEvent) Is Nothing) Then
                ' The base class always passes InvokeCompletedEventArgs here, so the cast from
                ' Object is expected to succeed.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is handed over unchanged; the typed event args unpack the
                ' first element, and an Error or Cancelled state travels with it instead of being
                ' thrown here.
                RaiseEvent EnviarLoteRpsCompleted(Me, New EnviarLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://isseteste.maringa.pr.gov.br/ws/#EnviarLoteRpsSincrono", RequestNamespace:="https://isseteste.maringa.pr.gov.br/ws/", ResponseNamespace:="https://isseteste.maringa.pr.gov.br/ws/")>  _
        Public Function EnviarLoteRpsSincrono(ByVal xml As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' Same single-parameter RPC pattern as EnviarLoteRps but against the
            ' EnviarLoteRpsSincrono operation, so the server's answer comes back in this one
            ' response string.
            Dim results() As Object = Me.Invoke("EnviarLoteRpsSincrono", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub EnviarLoteRpsSincronoAsync(ByVal xml As String)
            Me.EnviarLoteRpsSincronoAsync(xml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub EnviarLoteRpsSincronoAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.EnviarLoteRpsSincronoOperationCompleted Is Nothing) Then
                Me.EnviarLoteRpsSincronoOperationCompleted = AddressOf Me.OnEnviarLoteRpsSincronoOperationCompleted
            End If
            ' Shares the instance's URL and credentials with every other operation; changing Url
            ' after this call starts does not affect how its completion is reported.
            Me.InvokeAsync("EnviarLoteRpsSincrono", New Object() {xml}, Me.EnviarLoteRpsSincronoOperationCompleted, userState)
        End Sub
        
        Private Sub OnEnviarLoteRpsSincronoOperationCompleted(ByVal arg As Object)
            ' Without subscribers to EnviarLoteRpsSincronoCompleted, the result and any error are
            ' discarded.
            If (Not (Me.EnviarLoteRpsSincronoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent EnviarLoteRpsSincronoCompleted(Me, New EnviarLoteRpsSincronoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://isseteste.maringa.pr.gov.br/ws/#GerarNfse", RequestNamespace:="https://isseteste.maringa.pr.gov.br/ws/", ResponseNamespace:="https://isseteste.maringa.pr.gov.br/ws/")>  _
        Public Function GerarNfse(ByVal xml As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' GerarNfse sends the XML request and returns the server's response text from
            ' results(0), cast to String.
            Dim results() As Object = Me.Invoke("GerarNfse", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GerarNfseAsync(ByVal xml As String)
            Me.GerarNfseAsync(xml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GerarNfseAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.GerarNfseOperationCompleted Is Nothing) Then
                Me.GerarNfseOperationCompleted = AddressOf Me.OnGerarNfseOperationCompleted
            End If
            ' The completion goes to OnGerarNfseOperationCompleted, which raises
            ' GerarNfseCompleted only when a handler is attached.
            Me.InvokeAsync("GerarNfse", New Object() {xml}, Me.GerarNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGerarNfseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GerarNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed on as they are; a handler must check them before
                ' reading the result.
                RaiseEvent GerarNfseCompleted(Me, New GerarNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://isseteste.maringa.pr.gov.br/ws/#CancelarNfse", RequestNamespace:="https://isseteste.maringa.pr.gov.br/ws/", ResponseNamespace:="https://isseteste.maringa.pr.gov.br/ws/")>  _
        Public Function CancelarNfse(ByVal xml As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' CancelarNfse is the remote operation; it is unrelated to CancelAsync, which only
            ' stops a pending local asynchronous call.
            Dim results() As Object = Me.Invoke("CancelarNfse", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CancelarNfseAsync(ByVal xml As String)
            Me.CancelarNfseAsync(xml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CancelarNfseAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.CancelarNfseOperationCompleted Is Nothing) Then
                Me.CancelarNfseOperationCompleted = AddressOf Me.OnCancelarNfseOperationCompleted
            End If
            ' userState comes back unchanged in CancelarNfseCompleted and is the token CancelAsync
            ' uses to cancel this call.
            Me.InvokeAsync("CancelarNfse", New Object() {xml}, Me.CancelarNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelarNfseOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelarNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelarNfseCompleted(Me, New CancelarNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://isseteste.maringa.pr.gov.br/ws/#SubstituirNfse", RequestNamespace:="https://isseteste.maringa.pr.gov.br/ws/", ResponseNamespace:="https://isseteste.maringa.pr.gov.br/ws/")>  _
        Public Function SubstituirNfse(ByVal xml As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' SubstituirNfse follows the same pattern: one XML string out, one response string
            ' back from results(0).
            Dim results() As Object = Me.Invoke("SubstituirNfse", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SubstituirNfseAsync(ByVal xml As String)
            Me.SubstituirNfseAsync(xml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SubstituirNfseAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.SubstituirNfseOperationCompleted Is Nothing) Then
                Me.SubstituirNfseOperationCompleted = AddressOf Me.OnSubstituirNfseOperationCompleted
            End If
            ' The callback field is shared across all SubstituirNfseAsync calls, so overlapping
            ' calls are told apart only by their userState.
            Me.InvokeAsync("SubstituirNfse", New Object() {xml}, Me.SubstituirNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnSubstituirNfseOperationCompleted(ByVal arg As Object)
            If (Not (Me.SubstituirNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SubstituirNfseCompleted(Me, New SubstituirNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://isseteste.maringa.pr.gov.br/ws/#ConsultarLoteRps", RequestNamespace:="https://isseteste.maringa.pr.gov.br/ws/", ResponseNamespace:="https://isseteste.maringa.pr.gov.br/ws/")>  _
        Public Function ConsultarLoteRps(ByVal xml As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' ConsultarLoteRps returns the server's answer for the lot query carried in the XML as
            ' a string.
            Dim results() As Object = Me.Invoke("ConsultarLoteRps", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsultarLoteRpsAsync(ByVal xml As String)
            Me.ConsultarLoteRpsAsync(xml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsultarLoteRpsAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarLoteRpsOperationCompleted Is Nothing) Then
                Me.ConsultarLoteRpsOperationCompleted = AddressOf Me.OnConsultarLoteRpsOperationCompleted
            End If
            ' Queued like the other asynchronous operations; the order of completion events across
            ' different operations depends on the server, not on the order of calls.
            Me.InvokeAsync("ConsultarLoteRps", New Object() {xml}, Me.ConsultarLoteRpsOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarLoteRpsOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarLoteRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarLoteRpsCompleted(Me, New ConsultarLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://isseteste.maringa.pr.gov.br/ws/#ConsultarNfseRps", RequestNamespace:="https://isseteste.maringa.pr.gov.br/ws/", ResponseNamespace:="https://isseteste.maringa.pr.gov.br/ws/")>  _
        Public Function ConsultarNfseRps(ByVal xml As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' ConsultarNfseRps sends the request XML and returns the response string from the
            ' first result slot.
            Dim results() As Object = Me.Invoke("ConsultarNfseRps", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfseRpsAsync(ByVal xml As String)
            Me.ConsultarNfseRpsAsync(xml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfseRpsAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarNfseRpsOperationCompleted Is Nothing) Then
                Me.ConsultarNfseRpsOperationCompleted = AddressOf Me.OnConsultarNfseRpsOperationCompleted
            End If
            ' The cached callback is created on first use only if this operation's field is still
            ' Nothing.
            Me.InvokeAsync("ConsultarNfseRps", New Object() {xml}, Me.ConsultarNfseRpsOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarNfseRpsOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarNfseRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfseRpsCompleted(Me, New ConsultarNfseRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://isseteste.maringa.pr.gov.br/ws/#ConsultarNfseServicoPrestado", RequestNamespace:="https://isseteste.maringa.pr.gov.br/ws/", ResponseNamespace:="https://isseteste.maringa.pr.gov.br/ws/")>  _
        Public Function ConsultarNfseServicoPrestado(ByVal xml As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' ConsultarNfseServicoPrestado uses the same one-parameter RPC shape, with the
            ' response taken from results(0) as a string.
            Dim results() As Object = Me.Invoke("ConsultarNfseServicoPrestado", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfseServicoPrestadoAsync(ByVal xml As String)
            Me.ConsultarNfseServicoPrestadoAsync(xml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfseServicoPrestadoAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarNfseServicoPrestadoOperationCompleted Is Nothing) Then
                Me.ConsultarNfseServicoPrestadoOperationCompleted = AddressOf Me.OnConsultarNfseServicoPrestadoOperationCompleted
            End If
            ' The method name passed here must match the operation name in the RPC attribute
            ' above, or the base class cannot find the method's metadata.
            Me.InvokeAsync("ConsultarNfseServicoPrestado", New Object() {xml}, Me.ConsultarNfseServicoPrestadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarNfseServicoPrestadoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarNfseServicoPrestadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfseServicoPrestadoCompleted(Me, New ConsultarNfseServicoPrestadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://isseteste.maringa.pr.gov.br/ws/#ConsultarNfseServicoTomado", RequestNamespace:="https://isseteste.maringa.pr.gov.br/ws/", ResponseNamespace:="https://isseteste.maringa.pr.gov.br/ws/")>  _
        Public Function ConsultarNfseServicoTomado(ByVal xml As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' ConsultarNfseServicoTomado returns the response text exactly as the server sent it;
            ' no parsing happens in this class.
            Dim results() As Object = Me.Invoke("ConsultarNfseServicoTomado", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfseServicoTomadoAsync(ByVal xml As String)
            Me.ConsultarNfseServicoTomadoAsync(xml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfseServicoTomadoAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarNfseServicoTomadoOperationCompleted Is Nothing) Then
                Me.ConsultarNfseServicoTomadoOperationCompleted = AddressOf Me.OnConsultarNfseServicoTomadoOperationCompleted
            End If
            ' As with every operation, completion is reported only through the matching Completed
            ' event.
            Me.InvokeAsync("ConsultarNfseServicoTomado", New Object() {xml}, Me.ConsultarNfseServicoTomadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarNfseServicoTomadoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarNfseServicoTomadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfseServicoTomadoCompleted(Me, New ConsultarNfseServicoTomadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://isseteste.maringa.pr.gov.br/ws/#ConsultarNfseFaixa", RequestNamespace:="https://isseteste.maringa.pr.gov.br/ws/", ResponseNamespace:="https://isseteste.maringa.pr.gov.br/ws/")>  _
        Public Function ConsultarNfseFaixa(ByVal xml As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' ConsultarNfseFaixa sends the range query XML and casts results(0) to String.
            Dim results() As Object = Me.Invoke("ConsultarNfseFaixa", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfseFaixaAsync(ByVal xml As String)
            Me.ConsultarNfseFaixaAsync(xml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfseFaixaAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarNfseFaixaOperationCompleted Is Nothing) Then
                Me.ConsultarNfseFaixaOperationCompleted = AddressOf Me.OnConsultarNfseFaixaOperationCompleted
            End If
            ' A handler attached after the call finishes misses that result, because the event is
            ' raised only once at completion.
            Me.InvokeAsync("ConsultarNfseFaixa", New Object() {xml}, Me.ConsultarNfseFaixaOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarNfseFaixaOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarNfseFaixaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfseFaixaCompleted(Me, New ConsultarNfseFaixaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://isseteste.maringa.pr.gov.br/ws/#ValidarXml", RequestNamespace:="https://isseteste.maringa.pr.gov.br/ws/", ResponseNamespace:="https://isseteste.maringa.pr.gov.br/ws/")>  _
        Public Function ValidarXml(ByVal xml As String) As <System.Xml.Serialization.SoapElementAttribute("return")> Object
            ' Unlike the string operations, ValidarXml declares Object as its return type, so
            ' whatever the SOAP deserializer produced is passed through.
            Dim results() As Object = Me.Invoke("ValidarXml", New Object() {xml})
            ' No cast: callers must inspect the runtime type of the returned value, which may be
            ' Nothing.
            Return results(0)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidarXmlAsync(ByVal xml As String)
            Me.ValidarXmlAsync(xml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidarXmlAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.ValidarXmlOperationCompleted Is Nothing) Then
                Me.ValidarXmlOperationCompleted = AddressOf Me.OnValidarXmlOperationCompleted
            End If
            ' The ValidarXmlCompleted args receive the same uncast Results array, so the
            ' asynchronous result is also an Object.
            Me.InvokeAsync("ValidarXml", New Object() {xml}, Me.ValidarXmlOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidarXmlOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidarXmlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidarXmlCompleted(Me, New ValidarXmlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("https://isseteste.maringa.pr.gov.br/ws/#Teste", RequestNamespace:="https://isseteste.maringa.pr.gov.br/ws/", ResponseNamespace:="https://isseteste.maringa.pr.gov.br/ws/")>  _
        Public Function Teste(ByVal xml As String) As <System.Xml.Serialization.SoapElementAttribute("return")> Object
            ' Teste also returns Object, taken from results(0) without conversion.
            Dim results() As Object = Me.Invoke("Teste", New Object() {xml})
            Return results(0)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TesteAsync(ByVal xml As String)
            Me.TesteAsync(xml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TesteAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.TesteOperationCompleted Is Nothing) Then
                Me.TesteOperationCompleted = AddressOf Me.OnTesteOperationCompleted
            End If
            ' Uses the same InvokeAsync path as the other operations, so Teste shares the
            ' instance's endpoint and credentials.
            Me.InvokeAsync("Teste", New Object() {xml}, Me.TesteOperationCompleted, userState)
        End Sub
        
        Private Sub OnTesteOperationCompleted(ByVal arg As Object)
            ' No subscribers means the Teste outcome is dropped.
            If (Not (Me.TesteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TesteCompleted(Me, New TesteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending asynchronous call started with this userState; its Completed
            ' event is then raised with Cancelled set instead of a result. Synchronous calls are
            ' not affected.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats a URL as local only when its host is localhost and its port is 1024 or above; the
        ''' constructor and the Url setter use this to decide on default credentials.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or empty returns False before the Uri constructor runs, so the constructor
            ' and setter can handle a missing base URL.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw, which reaches the
            ' caller of the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Host comparison ignores case, so "LOCALHOST" matches; localhost on port 80 gives
            ' False because 80 is below 1024, and a non-localhost host on port 8080 also gives
            ' False.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace

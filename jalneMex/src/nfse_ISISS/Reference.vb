' Wraps a remote SOAP service whose ten operations each send one XML message as a string and
' return the reply as a string, all in the nfse.xsd namespace with literal, wrapped parameters.
' Each operation has a blocking form that calls Invoke and an asynchronous form that calls
' InvokeAsync with a cached completion callback, which turns the base class's completion data into
' an operation-specific event. The constructor reads the endpoint from application settings. The
' Url and UseDefaultCredentials properties share a flag so that default credentials switched on
' for a localhost endpoint are dropped when the address moves elsewhere, unless the caller chose
' them.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_ISISS
    
    ''' <summary>
    ''' The binding attribute names the SOAP binding this client speaks, while each operation's
    ''' SoapDocumentMethod attribute supplies the SOAPAction and the request and response namespaces
    ''' the base class writes into every envelope.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="NotaFiscalServiceSoap", [Namespace]:="http://www.abrasf.org.br/nfse.xsd")>  _
    Public Class NotaFiscalService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One cached completion delegate per operation; each starts as Nothing, is created on the
        ''' first asynchronous call of its operation and is then reused for every later call on this
        ''' instance.
        ''' </summary>
        Private RecepcionarLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RecepcionarLoteRpsSincronoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GerarNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelarNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SubstituirNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfsePorRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfseServicoPrestadoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfseServicoTomadoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfseFaixaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were switched on automatically for a local
        ''' endpoint; any assignment through UseDefaultCredentials, or a non-local endpoint at
        ''' construction, sets it True, and while True the Url setter never touches credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Goes through the shadowed Url setter, which only clears credentials when the
            ' previous address was local and the flag is False, so the settings value becomes the
            ' address before the local check below.
            Me.Url = Global.jalneMex.My.MySettings.Default.jalneMex_nfse_ISISS_NotaFiscalService
            ' Example: a settings address on host localhost, port 8080, counts as local and gets
            ' default credentials; the same host on port 80, or any other host, does not.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' The order matters: the shadowed setter on the line above has just set the flag
                ' to True, and resetting it marks the credentials as automatic so a later move to
                ' a non-local Url clears them.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint leaves credentials at the base default and marks them
                ' settled, so later Url changes never alter them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows rather than overrides, so these rules apply only when the client is used through
        ''' this type; code holding it as the base type reaches the base Url directly.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Clears default credentials only when all three hold: the current address is
                ' local, they were switched on automatically, and the new address is not local.
                ' Example: moving from localhost:8080 to a remote host turns them off; moving from
                ' localhost:8080 to localhost:9090 keeps them. Because AndAlso short-circuits, the
                ' new value is only parsed when the first two conditions are true.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the flag stays False; the shadowed
                    ' setter would record this as the caller's own choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored after the check, because the check must compare against the old address;
                ' a malformed new value that reached the check has already thrown, leaving the old
                ' address in place.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment, even of the current value, marks the choice as explicit, so later Url
        ''' changes leave credentials alone.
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
        
        '''<remarks/>
        Public Event RecepcionarLoteRpsCompleted As RecepcionarLoteRpsCompletedEventHandler
        
        '''<remarks/>
        Public Event RecepcionarLoteRpsSincronoCompleted As RecepcionarLoteRpsSincronoCompletedEventHandler
        
        '''<remarks/>
        Public Event GerarNfseCompleted As GerarNfseCompletedEventHandler
        
        '''<remarks/>
        Public Event CancelarNfseCompleted As CancelarNfseCompletedEventHandler
        
        '''<remarks/>
        Public Event SubstituirNfseCompleted As SubstituirNfseCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsultarLoteRpsCompleted As ConsultarLoteRpsCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsultarNfsePorRpsCompleted As ConsultarNfsePorRpsCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsultarNfseServicoPrestadoCompleted As ConsultarNfseServicoPrestadoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsultarNfseServicoTomadoCompleted As ConsultarNfseServicoTomadoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsultarNfseFaixaCompleted As ConsultarNfseFaixaCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.abrasf.org.br/nfse.xsd/RecepcionarLoteRps", RequestNamespace:="http://www.abrasf.org.br/nfse.xsd", ResponseNamespace:="http://www.abrasf.org.br/nfse.xsd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecepcionarLoteRps(ByVal mensagemXML As String) As String
            ' Invoke serialises the single mensagemXML argument under the namespaces from the
            ' attribute above and blocks until the reply arrives; a SOAP fault or transport
            ' failure comes back as an exception from this call. The name passed must match this
            ' method's own name, because the base class looks up the method's SOAP attributes by
            ' it.
            Dim results() As Object = Me.Invoke("RecepcionarLoteRps", New Object() {mensagemXML})
            ' The wrapped reply carries one value, found in slot 0; if that slot holds Nothing,
            ' CType returns Nothing rather than throwing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RecepcionarLoteRpsAsync(ByVal mensagemXML As String)
            ' Delegates with no user state, so the completion event reports Nothing as its
            ' UserState.
            Me.RecepcionarLoteRpsAsync(mensagemXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RecepcionarLoteRpsAsync(ByVal mensagemXML As String, ByVal userState As Object)
            ' Creates the delegate once and reuses it, so repeated asynchronous calls do not
            ' allocate a new callback each time.
            If (Me.RecepcionarLoteRpsOperationCompleted Is Nothing) Then
                Me.RecepcionarLoteRpsOperationCompleted = AddressOf Me.OnRecepcionarLoteRpsOperationCompleted
            End If
            ' Returns at once; when the exchange ends, the base class calls the cached delegate
            ' with an InvokeCompletedEventArgs, posted through the synchronization context of the
            ' thread that started the call.
            Me.InvokeAsync("RecepcionarLoteRps", New Object() {mensagemXML}, Me.RecepcionarLoteRpsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs on every completion, success or not; faults and cancellation arrive inside arg
        ''' rather than being thrown here.
        ''' </summary>
        Private Sub OnRecepcionarLoteRpsOperationCompleted(ByVal arg As Object)
            ' RecepcionarLoteRpsCompletedEvent is the event's hidden backing delegate; when nobody
            ' has subscribed, the event arguments are never built and the reply is dropped.
            If (Not (Me.RecepcionarLoteRpsCompletedEvent) Is Nothing) Then
                ' The cast holds because InvokeAsync hands this callback an
                ' InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState pass through unchanged; reading the
                ' reply string out of the results is left to the event arguments and the handler.
                RaiseEvent RecepcionarLoteRpsCompleted(Me, New RecepcionarLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.abrasf.org.br/nfse.xsd/RecepcionarLoteRpsSincrono", RequestNamespace:="http://www.abrasf.org.br/nfse.xsd", ResponseNamespace:="http://www.abrasf.org.br/nfse.xsd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecepcionarLoteRpsSincrono(ByVal mensagemXML As String) As String
            ' Same blocking exchange as RecepcionarLoteRps; only the operation name differs, and
            ' it must stay equal to this method's name.
            Dim results() As Object = Me.Invoke("RecepcionarLoteRpsSincrono", New Object() {mensagemXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RecepcionarLoteRpsSincronoAsync(ByVal mensagemXML As String)
            ' Forwards with Nothing as the user state.
            Me.RecepcionarLoteRpsSincronoAsync(mensagemXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RecepcionarLoteRpsSincronoAsync(ByVal mensagemXML As String, ByVal userState As Object)
            ' Lazily caches this operation's own callback; sharing one delegate between operations
            ' would raise the wrong event.
            If (Me.RecepcionarLoteRpsSincronoOperationCompleted Is Nothing) Then
                Me.RecepcionarLoteRpsSincronoOperationCompleted = AddressOf Me.OnRecepcionarLoteRpsSincronoOperationCompleted
            End If
            ' The operation name and the callback must belong to the same operation, or the
            ' completion would be reported under another event.
            Me.InvokeAsync("RecepcionarLoteRpsSincrono", New Object() {mensagemXML}, Me.RecepcionarLoteRpsSincronoOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecepcionarLoteRpsSincronoOperationCompleted(ByVal arg As Object)
            ' Skips building arguments when no handler is attached to
            ' RecepcionarLoteRpsSincronoCompleted.
            If (Not (Me.RecepcionarLoteRpsSincronoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecepcionarLoteRpsSincronoCompleted(Me, New RecepcionarLoteRpsSincronoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.abrasf.org.br/nfse.xsd/GerarNfse", RequestNamespace:="http://www.abrasf.org.br/nfse.xsd", ResponseNamespace:="http://www.abrasf.org.br/nfse.xsd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GerarNfse(ByVal mensagemXML As String) As String
            ' Blocking call that waits for the reply and returns slot 0 as a string, throwing on
            ' fault or transport failure.
            Dim results() As Object = Me.Invoke("GerarNfse", New Object() {mensagemXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GerarNfseAsync(ByVal mensagemXML As String)
            ' Forwards with Nothing as the user state.
            Me.GerarNfseAsync(mensagemXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GerarNfseAsync(ByVal mensagemXML As String, ByVal userState As Object)
            ' Lazily caches the completion delegate on the first asynchronous call.
            If (Me.GerarNfseOperationCompleted Is Nothing) Then
                Me.GerarNfseOperationCompleted = AddressOf Me.OnGerarNfseOperationCompleted
            End If
            ' Starts the exchange without waiting; the result arrives through GerarNfseCompleted.
            Me.InvokeAsync("GerarNfse", New Object() {mensagemXML}, Me.GerarNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGerarNfseOperationCompleted(ByVal arg As Object)
            ' No subscribers means no event arguments are built and the reply is discarded.
            If (Not (Me.GerarNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GerarNfseCompleted(Me, New GerarNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.abrasf.org.br/nfse.xsd/CancelarNfse", RequestNamespace:="http://www.abrasf.org.br/nfse.xsd", ResponseNamespace:="http://www.abrasf.org.br/nfse.xsd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelarNfse(ByVal mensagemXML As String) As String
            ' Blocking call; the returned string is the service's reply message, or Nothing if
            ' slot 0 is empty.
            Dim results() As Object = Me.Invoke("CancelarNfse", New Object() {mensagemXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CancelarNfseAsync(ByVal mensagemXML As String)
            ' Forwards with Nothing as the user state.
            Me.CancelarNfseAsync(mensagemXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CancelarNfseAsync(ByVal mensagemXML As String, ByVal userState As Object)
            ' Lazily caches the completion delegate on the first asynchronous call.
            If (Me.CancelarNfseOperationCompleted Is Nothing) Then
                Me.CancelarNfseOperationCompleted = AddressOf Me.OnCancelarNfseOperationCompleted
            End If
            ' Returns immediately; completion is reported through CancelarNfseCompleted.
            Me.InvokeAsync("CancelarNfse", New Object() {mensagemXML}, Me.CancelarNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelarNfseOperationCompleted(ByVal arg As Object)
            ' Raises the event only when a handler is attached; errors are delivered in the event
            ' arguments, not thrown.
            If (Not (Me.CancelarNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelarNfseCompleted(Me, New CancelarNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.abrasf.org.br/nfse.xsd/SubstituirNfse", RequestNamespace:="http://www.abrasf.org.br/nfse.xsd", ResponseNamespace:="http://www.abrasf.org.br/nfse.xsd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SubstituirNfse(ByVal mensagemXML As String) As String
            ' Blocking call following the same Invoke and slot 0 pattern as the other operations.
            Dim results() As Object = Me.Invoke("SubstituirNfse", New Object() {mensagemXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SubstituirNfseAsync(ByVal mensagemXML As String)
            ' Forwards with Nothing as the user state.
            Me.SubstituirNfseAsync(mensagemXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SubstituirNfseAsync(ByVal mensagemXML As String, ByVal userState As Object)
            ' Lazily caches the completion delegate on the first asynchronous call.
            If (Me.SubstituirNfseOperationCompleted Is Nothing) Then
                Me.SubstituirNfseOperationCompleted = AddressOf Me.OnSubstituirNfseOperationCompleted
            End If
            ' Returns immediately; completion is reported through SubstituirNfseCompleted.
            Me.InvokeAsync("SubstituirNfse", New Object() {mensagemXML}, Me.SubstituirNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnSubstituirNfseOperationCompleted(ByVal arg As Object)
            ' Skips work when no handler is attached to SubstituirNfseCompleted.
            If (Not (Me.SubstituirNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SubstituirNfseCompleted(Me, New SubstituirNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.abrasf.org.br/nfse.xsd/ConsultarLoteRps", RequestNamespace:="http://www.abrasf.org.br/nfse.xsd", ResponseNamespace:="http://www.abrasf.org.br/nfse.xsd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarLoteRps(ByVal mensagemXML As String) As String
            ' Blocking call; waits for the reply and returns the string in slot 0.
            Dim results() As Object = Me.Invoke("ConsultarLoteRps", New Object() {mensagemXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsultarLoteRpsAsync(ByVal mensagemXML As String)
            ' Forwards with Nothing as the user state.
            Me.ConsultarLoteRpsAsync(mensagemXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsultarLoteRpsAsync(ByVal mensagemXML As String, ByVal userState As Object)
            ' Lazily caches the completion delegate on the first asynchronous call.
            If (Me.ConsultarLoteRpsOperationCompleted Is Nothing) Then
                Me.ConsultarLoteRpsOperationCompleted = AddressOf Me.OnConsultarLoteRpsOperationCompleted
            End If
            ' Returns immediately; completion is reported through ConsultarLoteRpsCompleted.
            Me.InvokeAsync("ConsultarLoteRps", New Object() {mensagemXML}, Me.ConsultarLoteRpsOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarLoteRpsOperationCompleted(ByVal arg As Object)
            ' Raises the event only when a handler is attached.
            If (Not (Me.ConsultarLoteRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarLoteRpsCompleted(Me, New ConsultarLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.abrasf.org.br/nfse.xsd/ConsultarNfsePorRps", RequestNamespace:="http://www.abrasf.org.br/nfse.xsd", ResponseNamespace:="http://www.abrasf.org.br/nfse.xsd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarNfsePorRps(ByVal mensagemXML As String) As String
            ' Blocking call; waits for the reply and returns the string in slot 0.
            Dim results() As Object = Me.Invoke("ConsultarNfsePorRps", New Object() {mensagemXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfsePorRpsAsync(ByVal mensagemXML As String)
            ' Forwards with Nothing as the user state.
            Me.ConsultarNfsePorRpsAsync(mensagemXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfsePorRpsAsync(ByVal mensagemXML As String, ByVal userState As Object)
            ' Lazily caches the completion delegate on the first asynchronous call.
            If (Me.ConsultarNfsePorRpsOperationCompleted Is Nothing) Then
                Me.ConsultarNfsePorRpsOperationCompleted = AddressOf Me.OnConsultarNfsePorRpsOperationCompleted
            End If
            ' Returns immediately; completion is reported through ConsultarNfsePorRpsCompleted.
            Me.InvokeAsync("ConsultarNfsePorRps", New Object() {mensagemXML}, Me.ConsultarNfsePorRpsOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarNfsePorRpsOperationCompleted(ByVal arg As Object)
            ' Raises the event only when a handler is attached.
            If (Not (Me.ConsultarNfsePorRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfsePorRpsCompleted(Me, New ConsultarNfsePorRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.abrasf.org.br/nfse.xsd/ConsultarNfseServicoPrestado", RequestNamespace:="http://www.abrasf.org.br/nfse.xsd", ResponseNamespace:="http://www.abrasf.org.br/nfse.xsd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarNfseServicoPrestado(ByVal mensagemXML As String) As String
            ' Blocking call; waits for the reply and returns the string in slot 0.
            Dim results() As Object = Me.Invoke("ConsultarNfseServicoPrestado", New Object() {mensagemXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfseServicoPrestadoAsync(ByVal mensagemXML As String)
            ' Forwards with Nothing as the user state.
            Me.ConsultarNfseServicoPrestadoAsync(mensagemXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfseServicoPrestadoAsync(ByVal mensagemXML As String, ByVal userState As Object)
            ' Lazily caches the completion delegate on the first asynchronous call.
            If (Me.ConsultarNfseServicoPrestadoOperationCompleted Is Nothing) Then
                Me.ConsultarNfseServicoPrestadoOperationCompleted = AddressOf Me.OnConsultarNfseServicoPrestadoOperationCompleted
            End If
            ' Returns immediately; completion is reported through
            ' ConsultarNfseServicoPrestadoCompleted.
            Me.InvokeAsync("ConsultarNfseServicoPrestado", New Object() {mensagemXML}, Me.ConsultarNfseServicoPrestadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarNfseServicoPrestadoOperationCompleted(ByVal arg As Object)
            ' Raises the event only when a handler is attached.
            If (Not (Me.ConsultarNfseServicoPrestadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfseServicoPrestadoCompleted(Me, New ConsultarNfseServicoPrestadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.abrasf.org.br/nfse.xsd/ConsultarNfseServicoTomado", RequestNamespace:="http://www.abrasf.org.br/nfse.xsd", ResponseNamespace:="http://www.abrasf.org.br/nfse.xsd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarNfseServicoTomado(ByVal mensagemXML As String) As String
            ' Blocking call; waits for the reply and returns the string in slot 0.
            Dim results() As Object = Me.Invoke("ConsultarNfseServicoTomado", New Object() {mensagemXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfseServicoTomadoAsync(ByVal mensagemXML As String)
            ' Forwards with Nothing as the user state.
            Me.ConsultarNfseServicoTomadoAsync(mensagemXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfseServicoTomadoAsync(ByVal mensagemXML As String, ByVal userState As Object)
            ' Lazily caches the completion delegate on the first asynchronous call.
            If (Me.ConsultarNfseServicoTomadoOperationCompleted Is Nothing) Then
                Me.ConsultarNfseServicoTomadoOperationCompleted = AddressOf Me.OnConsultarNfseServicoTomadoOperationCompleted
            End If
            ' Returns immediately; completion is reported through
            ' ConsultarNfseServicoTomadoCompleted.
            Me.InvokeAsync("ConsultarNfseServicoTomado", New Object() {mensagemXML}, Me.ConsultarNfseServicoTomadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarNfseServicoTomadoOperationCompleted(ByVal arg As Object)
            ' Raises the event only when a handler is attached.
            If (Not (Me.ConsultarNfseServicoTomadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfseServicoTomadoCompleted(Me, New ConsultarNfseServicoTomadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.abrasf.org.br/nfse.xsd/ConsultarNfseFaixa", RequestNamespace:="http://www.abrasf.org.br/nfse.xsd", ResponseNamespace:="http://www.abrasf.org.br/nfse.xsd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarNfseFaixa(ByVal mensagemXML As String) As String
            ' Blocking call; waits for the reply and returns the string in slot 0.
            Dim results() As Object = Me.Invoke("ConsultarNfseFaixa", New Object() {mensagemXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfseFaixaAsync(ByVal mensagemXML As String)
            ' Forwards with Nothing as the user state.
            Me.ConsultarNfseFaixaAsync(mensagemXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsultarNfseFaixaAsync(ByVal mensagemXML As String, ByVal userState As Object)
            ' Lazily caches the completion delegate on the first asynchronous call.
            If (Me.ConsultarNfseFaixaOperationCompleted Is Nothing) Then
                Me.ConsultarNfseFaixaOperationCompleted = AddressOf Me.OnConsultarNfseFaixaOperationCompleted
            End If
            ' Returns immediately; completion is reported through ConsultarNfseFaixaCompleted.
            Me.InvokeAsync("ConsultarNfseFaixa", New Object() {mensagemXML}, Me.ConsultarNfseFaixaOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarNfseFaixaOperationCompleted(ByVal arg As Object)
            ' Raises the event only when a handler is attached.
            If (Not (Me.ConsultarNfseFaixaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfseFaixaCompleted(Me, New ConsultarNfseFaixaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only forwards to the base method: the userState passed to one of the Async calls
            ' selects the call to cancel, whose completion event then reports Cancelled as True.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an address counts as local for the automatic credential rules used by
        ''' the constructor and the Url setter.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or an empty address counts as non-local, and the early return keeps
            ' System.Uri from being built from it.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Only absolute addresses parse; a relative or malformed string makes this throw
            ' UriFormatException, which reaches the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Every address that fails either test, including remote hosts on high ports, counts
            ' as non-local.
            Return false
        End Function
    End Class
    
End Namespace

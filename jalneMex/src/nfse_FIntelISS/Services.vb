' Wraps a remote SOAP service in one class whose operations each send two strings and get one
' string back. A blocking method passes its parameters to the base class's Invoke, which builds
' the envelope from that method's SOAP attributes and returns the reply parts. An Async method
' passes the same parameters to InvokeAsync with a per-operation callback, and that callback turns
' the base class's completion arguments into the operation's own event. The constructor and the
' shadowed Url and UseDefaultCredentials properties share one flag, so default credentials follow
' the endpoint until a caller sets them.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_FIntelISS
    
    ''' <summary>
    ''' A SOAP-over-HTTP client for the invoice service. Every operation takes the same two strings,
    ''' cabecalho and xml, and returns one string. Each operation appears three ways: as a blocking
    ''' call, as two Async overloads, and as a completion event. The binding namespace must match
    ''' the service's, or requests are rejected as unknown operations. The debugger steps over all
    ''' of these members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServicesSoap", [Namespace]:="https://iss.pontagrossa.pr.gov.br")>  _
    Public Class Services
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' There is one completion delegate per operation. Each stays Nothing until that operation
        ''' is first called asynchronously.
        ''' </summary>
        Private RecepcionarLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Each delegate field here belongs to exactly one operation. Pairing a field with another
        ''' operation's completion method would raise the wrong event when a call finishes, so the
        ''' name triple of field, On method and event must stay matched.
        ''' </summary>
        Private RecepcionarLoteRpsSincronoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelarNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SubstituirNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GerarNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These are instance fields bound through AddressOf Me, so two Services objects never
        ''' share a callback, and each object raises events only for asynchronous calls it started
        ''' itself.
        ''' </summary>
        Private ConsultarLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfsePorRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfseServicoPrestadoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfseServicoTomadoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNfseFaixaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private EnviarImportacaoNotasFiscaisOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarLoteNotasFiscaisOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeclararServicoTomadoAutomatizadoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RecepcionarDeclaracoesSemMovimentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarDeclaracoesSemMovimentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarNotasFiscaisOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RecepcionarLoteCfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarDadosCadastroOperationCompleted As System.Threading.SendOrPostCallback
        
        Private InformarManutencaoTerminalOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConfigurarTerminalOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarLoteCupomOperationCompleted As System.Threading.SendOrPostCallback
        
        Private InformeTrasmissaoSemMovimentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelarCupomOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RecepcionarLoteCfseSincronoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Nothing resets these fields to Nothing. After the first asynchronous call of an
        ''' operation, its delegate stays in place for the life of the instance and is reused by
        ''' every later call.
        ''' </summary>
        Private ConsultarCfseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is False only while UseDefaultCredentials holds the value the constructor chose for
        ''' a local URL. Once a caller sets the property, or the constructor sees a non-local URL,
        ''' it becomes True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Construction reads the endpoint from application settings and decides from that URL
        ''' alone whether default credentials start on. No request is sent here, so an unreachable
        ''' endpoint fails only at the first operation call.
        ''' </summary>
        Public Sub New()
            ' The base constructor has to run first, because the shadowed Url setter called next
            ' reads MyBase.Url and writes base properties. During that assignment the flag still
            ' holds its Boolean default of False.
            MyBase.New
            ' The assignment goes through the shadowed Url property so that its credential rule
            ' runs. The setting is read once per instance, so changing the setting later does not
            ' redirect clients that already exist.
            Me.Url = My.MySettings.Default.jalneMex_nfse_FIntelISS_Services
            ' Worked cases: a setting with host localhost and port 8080 makes the helper return
            ' True and takes this branch. A remote host, or localhost on the default port 80,
            ' takes the Else branch instead.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Assigning through the shadowed UseDefaultCredentials property also marks the
                ' flag as explicit, so the flag must be cleared on the next line and not before.
                ' Swapping the two lines would leave the flag true, and the Url setter would then
                ' never switch default credentials off again.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Marking a non-local address as explicit means later Url changes never touch
                ' UseDefaultCredentials on this instance, even a change to a local address.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This is declared Shadows, not Overrides, so the credential rule runs only when the
        ''' object is reached through a Services reference. Code that holds it as a
        ''' SoapHttpClientProtocol sets the base Url directly and skips this setter entirely.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' There is no separate backing field. Reads and writes both go to the base
                ' property, so the shadowed view and the base view never disagree on the address.
                Return MyBase.Url
            End Get
            Set
                ' Trace: built with host localhost and port 8080, the flag is False and default
                ' credentials are on. Assigning a remote address makes all three tests true and
                ' turns them off. Assigning localhost again later leaves them off, because this
                ' setter can switch them off but never on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes to MyBase directly so that useDefaultCredentialsSetExplicitly
                    ' stays false. Going through the shadowed property would mark this automatic
                    ' change as a caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base URL is replaced only after the check, because the check must see the
                ' URL being left behind.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is also Shadows. Setting UseDefaultCredentials through a base-typed reference
        ''' changes the value without raising the flag, so a later Url change through this class may
        ''' still switch it off.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' This reads straight from the base, so it also reports a value that the Url
                ' setter wrote to the base directly without passing through this property.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any caller assignment freezes the automatic credential handling for the life of
                ' the instance, even one that sets the value it already had.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each event is raised only for calls started with the matching Async method, never for
        ''' the blocking calls.
        ''' </summary>
        Public Event RecepcionarLoteRpsCompleted As RecepcionarLoteRpsCompletedEventHandler
        
        ''' <summary>
        ''' Visual Basic backs each event with a hidden field named after the event plus Event, here
        ''' RecepcionarLoteRpsSincronoCompletedEvent. The matching completion method tests that
        ''' field before raising.
        ''' </summary>
        Public Event RecepcionarLoteRpsSincronoCompleted As RecepcionarLoteRpsSincronoCompletedEventHandler
        
        ''' <summary>
        ''' Handlers receive this instance as the sender, so one handler method attached to several
        ''' clients can still tell which client finished.
        ''' </summary>
        Public Event CancelarNfseCompleted As CancelarNfseCompletedEventHandler
        
        Public Event SubstituirNfseCompleted As SubstituirNfseCompletedEventHandler
        
        Public Event GerarNfseCompleted As GerarNfseCompletedEventHandler
        
        Public Event ConsultarLoteRpsCompleted As ConsultarLoteRpsCompletedEventHandler
        
        Public Event ConsultarNfsePorRpsCompleted As ConsultarNfsePorRpsCompletedEventHandler
        
        Public Event ConsultarNfseServicoPrestadoCompleted As ConsultarNfseServicoPrestadoCompletedEventHandler
        
        Public Event ConsultarNfseServicoTomadoCompleted As ConsultarNfseServicoTomadoCompletedEventHandler
        
        ''' <summary>
        ''' Renaming any of these events also renames its hidden backing field, so the Is Nothing
        ''' test in the matching completion method must be renamed along with it, or the code no
        ''' longer compiles.
        ''' </summary>
        Public Event ConsultarNfseFaixaCompleted As ConsultarNfseFaixaCompletedEventHandler
        
        Public Event EnviarImportacaoNotasFiscaisCompleted As EnviarImportacaoNotasFiscaisCompletedEventHandler
        
        Public Event ConsultarLoteNotasFiscaisCompleted As ConsultarLoteNotasFiscaisCompletedEventHandler
        
        Public Event DeclararServicoTomadoAutomatizadoCompleted As DeclararServicoTomadoAutomatizadoCompletedEventHandler
        
        Public Event RecepcionarDeclaracoesSemMovimentoCompleted As RecepcionarDeclaracoesSemMovimentoCompletedEventHandler
        
        Public Event ConsultarDeclaracoesSemMovimentoCompleted As ConsultarDeclaracoesSemMovimentoCompletedEventHandler
        
        Public Event ConsultarNotasFiscaisCompleted As ConsultarNotasFiscaisCompletedEventHandler
        
        Public Event RecepcionarLoteCfseCompleted As RecepcionarLoteCfseCompletedEventHandler
        
        Public Event ConsultarDadosCadastroCompleted As ConsultarDadosCadastroCompletedEventHandler
        
        Public Event InformarManutencaoTerminalCompleted As InformarManutencaoTerminalCompletedEventHandler
        
        Public Event ConfigurarTerminalCompleted As ConfigurarTerminalCompletedEventHandler
        
        Public Event ConsultarLoteCupomCompleted As ConsultarLoteCupomCompletedEventHandler
        
        Public Event InformeTrasmissaoSemMovimentoCompleted As InformeTrasmissaoSemMovimentoCompletedEventHandler
        
        Public Event CancelarCupomCompleted As CancelarCupomCompletedEventHandler
        
        Public Event RecepcionarLoteCfseSincronoCompleted As RecepcionarLoteCfseSincronoCompletedEventHandler
        
        ''' <summary>
        ''' Handlers run through the synchronization context captured when the Async call started.
        ''' In a user-interface app whose call began on the UI thread, they therefore run on that
        ''' thread and may touch controls directly.
        ''' </summary>
        Public Event ConsultarCfseCompleted As ConsultarCfseCompletedEventHandler
        
        ''' <summary>
        ''' With the Wrapped parameter style, the parameter names cabecalho and xml become the
        ''' element names in the request. Renaming a parameter therefore changes the message the
        ''' service receives. Both arguments are strings, so any XML passed in travels as escaped
        ''' text inside the envelope, not as child elements. The first attribute argument is the
        ''' SOAPAction value and must match the service's operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/RecepcionarLoteRps", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecepcionarLoteRps(ByVal cabecalho As String, ByVal xml As String) As String
            ' The first argument must equal this method's own name. Invoke looks up the method's
            ' attributes by that name, so renaming either side without the other makes the call
            ' fail at run time.
            Dim results() As Object = Me.Invoke("RecepcionarLoteRps", New Object() {cabecalho, xml})
            ' The response carries a single string, which is element 0. If the reply holds no
            ' value, Nothing comes back and CType passes it through. A SOAP fault surfaces as an
            ' exception from Invoke, so execution never reaches this line in that case.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards to the three-argument one, so callback setup and the InvokeAsync
        ''' call exist in one place per operation. Every operation below repeats this two-overload
        ''' arrangement.
        ''' </summary>
        Public Overloads Sub RecepcionarLoteRpsAsync(ByVal cabecalho As String, ByVal xml As String)
            ' Calls without a state object pass Nothing, so CancelAsync(Nothing) is the only way
            ' to target them.
            Me.RecepcionarLoteRpsAsync(cabecalho, xml, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes back unchanged in the completed event. It is also the key that
        ''' CancelAsync uses to pick this call out among others in flight.
        ''' </summary>
        Public Overloads Sub RecepcionarLoteRpsAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            ' The callback delegate is created on the first asynchronous call of this operation
            ' and reused by every later one.
            If (Me.RecepcionarLoteRpsOperationCompleted Is Nothing) Then
                ' AddressOf Me binds the delegate to this instance, so the completion arrives in
                ' this object's own On method and raises this object's own event.
                Me.RecepcionarLoteRpsOperationCompleted = AddressOf Me.OnRecepcionarLoteRpsOperationCompleted
            End If
            ' InvokeAsync returns at once. Network or SOAP errors do not throw here. They reach
            ' the caller only through the Error property of the event arguments.
            Me.InvokeAsync("RecepcionarLoteRps", New Object() {cabecalho, xml}, Me.RecepcionarLoteRpsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class calls this once per asynchronous call, whether the call succeeded, failed
        ''' or was cancelled. The parameter is typed Object only because SendOrPostCallback takes an
        ''' Object.
        ''' </summary>
        Private Sub OnRecepcionarLoteRpsOperationCompleted(ByVal arg As Object)
            ' Handlers are checked when the call completes, not when it starts. A handler added
            ' after the call began still receives the result. If none is attached, the result and
            ' any error are discarded without notice.
            If (Not (Me.RecepcionarLoteRpsCompletedEvent) Is Nothing) Then
                ' The base class always hands the completion callback an InvokeCompletedEventArgs,
                ' which is what makes this cast valid.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied unchanged into the
                ' operation's own event arguments, and this instance is passed as the sender.
                RaiseEvent RecepcionarLoteRpsCompleted(Me, New RecepcionarLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This method and RecepcionarLoteRps are identical on the client side: both block inside
        ''' Invoke, and both have Async forms. The difference lies only in which operation the
        ''' service runs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/RecepcionarLoteRpsSincrono", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecepcionarLoteRpsSincrono(ByVal cabecalho As String, ByVal xml As String) As String
            ' The Invoke name selects this method's SoapDocumentMethod attribute, so the request
            ' carries the RecepcionarLoteRpsSincrono SOAPAction. The calling thread waits here
            ' until the reply arrives or the base class's Timeout ends the call with an exception.
            Dim results() As Object = Me.Invoke("RecepcionarLoteRpsSincrono", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RecepcionarLoteRpsSincronoAsync(ByVal cabecalho As String, ByVal xml As String)
            ' This returns before any network work completes. The reply can only be collected from
            ' the RecepcionarLoteRpsSincronoCompleted event, so a handler should be attached
            ' before this call if the result matters.
            Me.RecepcionarLoteRpsSincronoAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub RecepcionarLoteRpsSincronoAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            ' The Is Nothing test and the assignment take no lock, so two threads making the first
            ' call together may each create a delegate. Both point at the same method, so either
            ' one serves.
            If (Me.RecepcionarLoteRpsSincronoOperationCompleted Is Nothing) Then
                Me.RecepcionarLoteRpsSincronoOperationCompleted = AddressOf Me.OnRecepcionarLoteRpsSincronoOperationCompleted
            End If
            ' The argument array lists cabecalho and then xml, in the order of the blocking
            ' method's parameters, because the base class matches the values to that method's
            ' signature by position.
            Me.InvokeAsync("RecepcionarLoteRpsSincrono", New Object() {cabecalho, xml}, Me.RecepcionarLoteRpsSincronoOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecepcionarLoteRpsSincronoOperationCompleted(ByVal arg As Object)
            ' In Visual Basic, Not binds more loosely than Is, so this reads as Not (field Is
            ' Nothing), which means the event is raised only when at least one handler is
            ' subscribed.
            If (Not (Me.RecepcionarLoteRpsSincronoCompletedEvent) Is Nothing) Then
                ' When the call failed or was cancelled, the base class still passes an
                ' InvokeCompletedEventArgs, with Error or Cancelled set, so this cast holds on
                ' every completion path.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array is handed over here, unlike the blocking method, which
                ' pulls out element 0 itself before returning.
                RaiseEvent RecepcionarLoteRpsSincronoCompleted(Me, New RecepcionarLoteRpsSincronoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The result arrives as a string, and this class does not inspect it. Any rejection the
        ''' service reports inside that string comes back as a normal return value, not as an
        ''' exception.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/CancelarNfse", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelarNfse(ByVal cabecalho As String, ByVal xml As String) As String
            ' Nothing here catches exceptions, so a SOAP fault or a network failure raised by
            ' Invoke leaves CancelarNfse directly and reaches the caller unchanged.
            Dim results() As Object = Me.Invoke("CancelarNfse", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload supplies Nothing as the state. Use the three-argument overload when
        ''' results from several concurrent cancellations must be matched to their requests.
        ''' </summary>
        Public Overloads Sub CancelarNfseAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.CancelarNfseAsync(cabecalho, xml, Nothing)
        End Sub
        
        ''' <summary>
        ''' The three-argument overload of each operation has this same shape and differs only in
        ''' the operation name string, the delegate field and the completion method. Adding an
        ''' operation means keeping all three in step.
        ''' </summary>
        Public Overloads Sub CancelarNfseAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.CancelarNfseOperationCompleted Is Nothing) Then
                Me.CancelarNfseOperationCompleted = AddressOf Me.OnCancelarNfseOperationCompleted
            End If
            ' The name string must match the CancelarNfse function above, because the base class
            ' looks up that method's SOAP attributes by name to build the request.
            Me.InvokeAsync("CancelarNfse", New Object() {cabecalho, xml}, Me.CancelarNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelarNfseOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelarNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled is copied as the base class reports it. After CancelAsync with the
                ' matching state, handlers see Cancelled set to True, and the reply string should
                ' not be relied on.
                RaiseEvent CancelarNfseCompleted(Me, New CancelarNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Like CancelarNfse, this only forwards the two strings. Whatever replacement data the
        ''' service expects must already be inside xml.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/SubstituirNfse", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SubstituirNfse(ByVal cabecalho As String, ByVal xml As String) As String
            ' Both strings are handed to the serializer as given. This method neither trims nor
            ' checks them, so an empty or malformed xml is sent as it is and judged only by the
            ' service.
            Dim results() As Object = Me.Invoke("SubstituirNfse", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub SubstituirNfseAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.SubstituirNfseAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub SubstituirNfseAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.SubstituirNfseOperationCompleted Is Nothing) Then
                Me.SubstituirNfseOperationCompleted = AddressOf Me.OnSubstituirNfseOperationCompleted
            End If
            ' Nothing is returned to the caller here. The reply string reaches only handlers of
            ' SubstituirNfseCompleted, through the event arguments built in the completion method.
            Me.InvokeAsync("SubstituirNfse", New Object() {cabecalho, xml}, Me.SubstituirNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnSubstituirNfseOperationCompleted(ByVal arg As Object)
            If (Not (Me.SubstituirNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event is raised synchronously inside this callback, so an exception thrown
                ' by a handler propagates into the base class's completion path, not back to the
                ' code that called SubstituirNfseAsync.
                RaiseEvent SubstituirNfseCompleted(Me, New SubstituirNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This call returns the service's reply directly, with no separate batch step on the
        ''' client side.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/GerarNfse", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GerarNfse(ByVal cabecalho As String, ByVal xml As String) As String
            ' This call blocks for the full round trip. Made on a user-interface thread, it
            ' freezes the interface until the reply or an exception arrives, which the
            ' GerarNfseAsync overloads avoid.
            Dim results() As Object = Me.Invoke("GerarNfse", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GerarNfseAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.GerarNfseAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub GerarNfseAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.GerarNfseOperationCompleted Is Nothing) Then
                Me.GerarNfseOperationCompleted = AddressOf Me.OnGerarNfseOperationCompleted
            End If
            ' Concurrent GerarNfse calls share this single cached delegate and all complete
            ' through OnGerarNfseOperationCompleted. Only the state object passed in separates one
            ' completion from another.
            Me.InvokeAsync("GerarNfse", New Object() {cabecalho, xml}, Me.GerarNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGerarNfseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GerarNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GerarNfseCompleted(Me, New GerarNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This reads back the outcome of a batch sent earlier. The batch to query must be
        ''' identified inside xml, because nothing is kept between calls.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/ConsultarLoteRps", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarLoteRps(ByVal cabecalho As String, ByVal xml As String) As String
            ' Each call makes its own request, and the class keeps no per-operation data between
            ' calls, so repeated status queries can run on one instance without any reset in
            ' between.
            Dim results() As Object = Me.Invoke("ConsultarLoteRps", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarLoteRpsAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.ConsultarLoteRpsAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarLoteRpsAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarLoteRpsOperationCompleted Is Nothing) Then
                Me.ConsultarLoteRpsOperationCompleted = AddressOf Me.OnConsultarLoteRpsOperationCompleted
            End If
            Me.InvokeAsync("ConsultarLoteRps", New Object() {cabecalho, xml}, Me.ConsultarLoteRpsOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarLoteRpsOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarLoteRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarLoteRpsCompleted(Me, New ConsultarLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Literal use with the Wrapped style places cabecalho and xml as child elements of a
        ''' ConsultarNfsePorRps wrapper in the service namespace, and the reply is read from a
        ''' ConsultarNfsePorRpsResponse wrapper in that same namespace.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/ConsultarNfsePorRps", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarNfsePorRps(ByVal cabecalho As String, ByVal xml As String) As String
            ' The returned string is exactly what the service sent. This class does no parsing or
            ' validation, so any XML in it must be read by the caller.
            Dim results() As Object = Me.Invoke("ConsultarNfsePorRps", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarNfsePorRpsAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.ConsultarNfsePorRpsAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarNfsePorRpsAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarNfsePorRpsOperationCompleted Is Nothing) Then
                Me.ConsultarNfsePorRpsOperationCompleted = AddressOf Me.OnConsultarNfsePorRpsOperationCompleted
            End If
            Me.InvokeAsync("ConsultarNfsePorRps", New Object() {cabecalho, xml}, Me.ConsultarNfsePorRpsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class calls this completion handler only for calls started by the
        ''' ConsultarNfsePorRpsAsync overload above, once for each such call.
        ''' </summary>
        Private Sub OnConsultarNfsePorRpsOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarNfsePorRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfsePorRpsCompleted(Me, New ConsultarNfsePorRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This follows the same SOAP shape as the other operations: a SOAPAction ending in the
        ''' method name, with request and response both in the service namespace.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/ConsultarNfseServicoPrestado", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarNfseServicoPrestado(ByVal cabecalho As String, ByVal xml As String) As String
            Dim results() As Object = Me.Invoke("ConsultarNfseServicoPrestado", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarNfseServicoPrestadoAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.ConsultarNfseServicoPrestadoAsync(cabecalho, xml, Nothing)
        End Sub
        
        ''' <summary>
        ''' Two calls started back to back may complete in either order. The events follow the order
        ''' of the replies, not the order of the calls, so the state object is the way to pair them.
        ''' </summary>
        Public Overloads Sub ConsultarNfseServicoPrestadoAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarNfseServicoPrestadoOperationCompleted Is Nothing) Then
                Me.ConsultarNfseServicoPrestadoOperationCompleted = AddressOf Me.OnConsultarNfseServicoPrestadoOperationCompleted
            End If
            Me.InvokeAsync("ConsultarNfseServicoPrestado", New Object() {cabecalho, xml}, Me.ConsultarNfseServicoPrestadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarNfseServicoPrestadoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarNfseServicoPrestadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfseServicoPrestadoCompleted(Me, New ConsultarNfseServicoPrestadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/ConsultarNfseServicoTomado", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarNfseServicoTomado(ByVal cabecalho As String, ByVal xml As String) As String
            ' Because cabecalho is a plain string, whatever header content the service needs must
            ' be built by the caller. This method does not wrap, sign or alter it.
            Dim results() As Object = Me.Invoke("ConsultarNfseServicoTomado", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarNfseServicoTomadoAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.ConsultarNfseServicoTomadoAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarNfseServicoTomadoAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarNfseServicoTomadoOperationCompleted Is Nothing) Then
                Me.ConsultarNfseServicoTomadoOperationCompleted = AddressOf Me.OnConsultarNfseServicoTomadoOperationCompleted
            End If
            Me.InvokeAsync("ConsultarNfseServicoTomado", New Object() {cabecalho, xml}, Me.ConsultarNfseServicoTomadoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs on the context captured at the start of ConsultarNfseServicoTomadoAsync. If no
        ''' synchronization context was present there, the handlers run on a thread-pool thread.
        ''' </summary>
        Private Sub OnConsultarNfseServicoTomadoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarNfseServicoTomadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfseServicoTomadoCompleted(Me, New ConsultarNfseServicoTomadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/ConsultarNfseFaixa", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarNfseFaixa(ByVal cabecalho As String, ByVal xml As String) As String
            ' Url, credentials and timeout are read from this instance at the moment of the call,
            ' so changing Url between calls redirects only the requests made afterwards.
            Dim results() As Object = Me.Invoke("ConsultarNfseFaixa", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarNfseFaixaAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.ConsultarNfseFaixaAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarNfseFaixaAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarNfseFaixaOperationCompleted Is Nothing) Then
                Me.ConsultarNfseFaixaOperationCompleted = AddressOf Me.OnConsultarNfseFaixaOperationCompleted
            End If
            ' Changing Url after this call starts does not move the call already in flight,
            ' because its request has been set up by the time InvokeAsync returns.
            Me.InvokeAsync("ConsultarNfseFaixa", New Object() {cabecalho, xml}, Me.ConsultarNfseFaixaOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarNfseFaixaOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarNfseFaixaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNfseFaixaCompleted(Me, New ConsultarNfseFaixaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/EnviarImportacaoNotasFiscais", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EnviarImportacaoNotasFiscais(ByVal cabecalho As String, ByVal xml As String) As String
            ' The xml travels as escaped text, so characters such as < and & are sent as entities,
            ' and the request body can be noticeably larger than the string passed in.
            Dim results() As Object = Me.Invoke("EnviarImportacaoNotasFiscais", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub EnviarImportacaoNotasFiscaisAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.EnviarImportacaoNotasFiscaisAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub EnviarImportacaoNotasFiscaisAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.EnviarImportacaoNotasFiscaisOperationCompleted Is Nothing) Then
                Me.EnviarImportacaoNotasFiscaisOperationCompleted = AddressOf Me.OnEnviarImportacaoNotasFiscaisOperationCompleted
            End If
            ' Like the blocking form, this sends the xml payload as text. Only the timing of the
            ' reply differs, and the reply arrives through EnviarImportacaoNotasFiscaisCompleted.
            Me.InvokeAsync("EnviarImportacaoNotasFiscais", New Object() {cabecalho, xml}, Me.EnviarImportacaoNotasFiscaisOperationCompleted, userState)
        End Sub
        
        Private Sub OnEnviarImportacaoNotasFiscaisOperationCompleted(ByVal arg As Object)
            If (Not (Me.EnviarImportacaoNotasFiscaisCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent EnviarImportacaoNotasFiscaisCompleted(Me, New EnviarImportacaoNotasFiscaisCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/ConsultarLoteNotasFiscais", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarLoteNotasFiscais(ByVal cabecalho As String, ByVal xml As String) As String
            ' Like the other query operations, this sends the same two-string request shape as the
            ' submissions. The client code makes no distinction between reading and writing
            ' operations.
            Dim results() As Object = Me.Invoke("ConsultarLoteNotasFiscais", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarLoteNotasFiscaisAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.ConsultarLoteNotasFiscaisAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarLoteNotasFiscaisAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarLoteNotasFiscaisOperationCompleted Is Nothing) Then
                Me.ConsultarLoteNotasFiscaisOperationCompleted = AddressOf Me.OnConsultarLoteNotasFiscaisOperationCompleted
            End If
            ' The state object is stored by the base class and comes back as UserState in
            ' ConsultarLoteNotasFiscaisCompleted. This class never reads it.
            Me.InvokeAsync("ConsultarLoteNotasFiscais", New Object() {cabecalho, xml}, Me.ConsultarLoteNotasFiscaisOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarLoteNotasFiscaisOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarLoteNotasFiscaisCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarLoteNotasFiscaisCompleted(Me, New ConsultarLoteNotasFiscaisCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/DeclararServicoTomadoAutomatizado", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeclararServicoTomadoAutomatizado(ByVal cabecalho As String, ByVal xml As String) As String
            ' The SOAPAction attribute above and this name string both spell
            ' DeclararServicoTomadoAutomatizado. A change to one of them has to be made to the
            ' other as well.
            Dim results() As Object = Me.Invoke("DeclararServicoTomadoAutomatizado", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DeclararServicoTomadoAutomatizadoAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.DeclararServicoTomadoAutomatizadoAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub DeclararServicoTomadoAutomatizadoAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.DeclararServicoTomadoAutomatizadoOperationCompleted Is Nothing) Then
                Me.DeclararServicoTomadoAutomatizadoOperationCompleted = AddressOf Me.OnDeclararServicoTomadoAutomatizadoOperationCompleted
            End If
            ' No validation happens before the request starts, so bad input shows up only later,
            ' as an Error in the completion arguments or as a rejection inside the reply string.
            Me.InvokeAsync("DeclararServicoTomadoAutomatizado", New Object() {cabecalho, xml}, Me.DeclararServicoTomadoAutomatizadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeclararServicoTomadoAutomatizadoOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeclararServicoTomadoAutomatizadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeclararServicoTomadoAutomatizadoCompleted(Me, New DeclararServicoTomadoAutomatizadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The declaration itself travels entirely inside xml, and this class adds nothing to the
        ''' message.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/RecepcionarDeclaracoesSemMovimento", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecepcionarDeclaracoesSemMovimento(ByVal cabecalho As String, ByVal xml As String) As String
            ' A successful return means only that the service replied. Whether it accepted the
            ' declaration has to be read from the returned string.
            Dim results() As Object = Me.Invoke("RecepcionarDeclaracoesSemMovimento", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RecepcionarDeclaracoesSemMovimentoAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.RecepcionarDeclaracoesSemMovimentoAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub RecepcionarDeclaracoesSemMovimentoAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.RecepcionarDeclaracoesSemMovimentoOperationCompleted Is Nothing) Then
                Me.RecepcionarDeclaracoesSemMovimentoOperationCompleted = AddressOf Me.OnRecepcionarDeclaracoesSemMovimentoOperationCompleted
            End If
            Me.InvokeAsync("RecepcionarDeclaracoesSemMovimento", New Object() {cabecalho, xml}, Me.RecepcionarDeclaracoesSemMovimentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecepcionarDeclaracoesSemMovimentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RecepcionarDeclaracoesSemMovimentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecepcionarDeclaracoesSemMovimentoCompleted(Me, New RecepcionarDeclaracoesSemMovimentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/ConsultarDeclaracoesSemMovimento", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarDeclaracoesSemMovimento(ByVal cabecalho As String, ByVal xml As String) As String
            ' This blocking query holds the calling thread until the service answers.
            ' ConsultarDeclaracoesSemMovimentoAsync offers the same query without blocking.
            Dim results() As Object = Me.Invoke("ConsultarDeclaracoesSemMovimento", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarDeclaracoesSemMovimentoAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.ConsultarDeclaracoesSemMovimentoAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarDeclaracoesSemMovimentoAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarDeclaracoesSemMovimentoOperationCompleted Is Nothing) Then
                Me.ConsultarDeclaracoesSemMovimentoOperationCompleted = AddressOf Me.OnConsultarDeclaracoesSemMovimentoOperationCompleted
            End If
            ' The delegate cached in the field above is the one passed here. It routes completion
            ' to OnConsultarDeclaracoesSemMovimentoOperationCompleted and nowhere else.
            Me.InvokeAsync("ConsultarDeclaracoesSemMovimento", New Object() {cabecalho, xml}, Me.ConsultarDeclaracoesSemMovimentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarDeclaracoesSemMovimentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarDeclaracoesSemMovimentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarDeclaracoesSemMovimentoCompleted(Me, New ConsultarDeclaracoesSemMovimentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/ConsultarNotasFiscais", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarNotasFiscais(ByVal cabecalho As String, ByVal xml As String) As String
            ' The reply string goes back to the caller exactly as received. An empty result
            ' element gives Nothing, so callers parsing the string must allow for it.
            Dim results() As Object = Me.Invoke("ConsultarNotasFiscais", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarNotasFiscaisAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.ConsultarNotasFiscaisAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarNotasFiscaisAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarNotasFiscaisOperationCompleted Is Nothing) Then
                Me.ConsultarNotasFiscaisOperationCompleted = AddressOf Me.OnConsultarNotasFiscaisOperationCompleted
            End If
            Me.InvokeAsync("ConsultarNotasFiscais", New Object() {cabecalho, xml}, Me.ConsultarNotasFiscaisOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarNotasFiscaisOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarNotasFiscaisCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarNotasFiscaisCompleted(Me, New ConsultarNotasFiscaisCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/RecepcionarLoteCfse", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecepcionarLoteCfse(ByVal cabecalho As String, ByVal xml As String) As String
            ' Submitting through this operation sends the RecepcionarLoteCfse SOAPAction, which is
            ' the only thing that distinguishes it on the wire from RecepcionarLoteCfseSincrono.
            Dim results() As Object = Me.Invoke("RecepcionarLoteCfse", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RecepcionarLoteCfseAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.RecepcionarLoteCfseAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub RecepcionarLoteCfseAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.RecepcionarLoteCfseOperationCompleted Is Nothing) Then
                Me.RecepcionarLoteCfseOperationCompleted = AddressOf Me.OnRecepcionarLoteCfseOperationCompleted
            End If
            ' Errors from this asynchronous submission appear only in the Error property of
            ' RecepcionarLoteCfseCompleted. Without a handler attached, they are lost.
            Me.InvokeAsync("RecepcionarLoteCfse", New Object() {cabecalho, xml}, Me.RecepcionarLoteCfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecepcionarLoteCfseOperationCompleted(ByVal arg As Object)
            If (Not (Me.RecepcionarLoteCfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The sender argument is Me, so a handler shared by several client instances can
                ' find out which instance submitted the batch.
                RaiseEvent RecepcionarLoteCfseCompleted(Me, New RecepcionarLoteCfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/ConsultarDadosCadastro", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarDadosCadastro(ByVal cabecalho As String, ByVal xml As String) As String
            ' Like every operation here, the method takes no typed parameters, so every query
            ' criterion has to be encoded by the caller inside xml.
            Dim results() As Object = Me.Invoke("ConsultarDadosCadastro", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarDadosCadastroAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.ConsultarDadosCadastroAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarDadosCadastroAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarDadosCadastroOperationCompleted Is Nothing) Then
                Me.ConsultarDadosCadastroOperationCompleted = AddressOf Me.OnConsultarDadosCadastroOperationCompleted
            End If
            Me.InvokeAsync("ConsultarDadosCadastro", New Object() {cabecalho, xml}, Me.ConsultarDadosCadastroOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarDadosCadastroOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarDadosCadastroCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarDadosCadastroCompleted(Me, New ConsultarDadosCadastroCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/InformarManutencaoTerminal", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function InformarManutencaoTerminal(ByVal cabecalho As String, ByVal xml As String) As String
            ' The result array holds the single reply part declared for this operation, and that
            ' part is returned as a string.
            Dim results() As Object = Me.Invoke("InformarManutencaoTerminal", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub InformarManutencaoTerminalAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.InformarManutencaoTerminalAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub InformarManutencaoTerminalAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.InformarManutencaoTerminalOperationCompleted Is Nothing) Then
                Me.InformarManutencaoTerminalOperationCompleted = AddressOf Me.OnInformarManutencaoTerminalOperationCompleted
            End If
            ' The operation name string has to stay identical to the InformarManutencaoTerminal
            ' function, or the base class cannot find the SOAP attributes it needs for the
            ' request.
            Me.InvokeAsync("InformarManutencaoTerminal", New Object() {cabecalho, xml}, Me.InformarManutencaoTerminalOperationCompleted, userState)
        End Sub
        
        Private Sub OnInformarManutencaoTerminalOperationCompleted(ByVal arg As Object)
            If (Not (Me.InformarManutencaoTerminalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent InformarManutencaoTerminalCompleted(Me, New InformarManutencaoTerminalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/ConfigurarTerminal", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConfigurarTerminal(ByVal cabecalho As String, ByVal xml As String) As String
            ' This blocks like the other synchronous methods. The service's Timeout setting on
            ' this instance limits how long it waits.
            Dim results() As Object = Me.Invoke("ConfigurarTerminal", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConfigurarTerminalAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.ConfigurarTerminalAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub ConfigurarTerminalAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.ConfigurarTerminalOperationCompleted Is Nothing) Then
                Me.ConfigurarTerminalOperationCompleted = AddressOf Me.OnConfigurarTerminalOperationCompleted
            End If
            ' The callback runs later through the captured synchronization context. This method
            ' itself finishes as soon as the request has been queued.
            Me.InvokeAsync("ConfigurarTerminal", New Object() {cabecalho, xml}, Me.ConfigurarTerminalOperationCompleted, userState)
        End Sub
        
        Private Sub OnConfigurarTerminalOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConfigurarTerminalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConfigurarTerminalCompleted(Me, New ConfigurarTerminalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/ConsultarLoteCupom", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarLoteCupom(ByVal cabecalho As String, ByVal xml As String) As String
            ' An exception from Invoke means no reply string was obtained. A rejection reported by
            ' the service comes back as a normal string instead.
            Dim results() As Object = Me.Invoke("ConsultarLoteCupom", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultarLoteCupomAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.ConsultarLoteCupomAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarLoteCupomAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.ConsultarLoteCupomOperationCompleted Is Nothing) Then
                Me.ConsultarLoteCupomOperationCompleted = AddressOf Me.OnConsultarLoteCupomOperationCompleted
            End If
            ' The same delegate instance serves every ConsultarLoteCupom call on this object. Each
            ' completion is told apart only by its UserState.
            Me.InvokeAsync("ConsultarLoteCupom", New Object() {cabecalho, xml}, Me.ConsultarLoteCupomOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarLoteCupomOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarLoteCupomCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarLoteCupomCompleted(Me, New ConsultarLoteCupomCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The operation name is spelled InformeTrasmissaoSemMovimento, and the method name, the
        ''' Invoke string and the SOAPAction must all keep that exact spelling. Correcting it in one
        ''' place alone breaks the call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/InformeTrasmissaoSemMovimento", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function InformeTrasmissaoSemMovimento(ByVal cabecalho As String, ByVal xml As String) As String
            ' The name string keeps the same spelling as the method and the SOAPAction, as the
            ' note on this method requires.
            Dim results() As Object = Me.Invoke("InformeTrasmissaoSemMovimento", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub InformeTrasmissaoSemMovimentoAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.InformeTrasmissaoSemMovimentoAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub InformeTrasmissaoSemMovimentoAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.InformeTrasmissaoSemMovimentoOperationCompleted Is Nothing) Then
                Me.InformeTrasmissaoSemMovimentoOperationCompleted = AddressOf Me.OnInformeTrasmissaoSemMovimentoOperationCompleted
            End If
            ' The asynchronous form uses the same spelling again. The Invoke string, this
            ' InvokeAsync string and the SOAPAction must stay identical.
            Me.InvokeAsync("InformeTrasmissaoSemMovimento", New Object() {cabecalho, xml}, Me.InformeTrasmissaoSemMovimentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnInformeTrasmissaoSemMovimentoOperationCompleted(ByVal arg As Object)
            ' Because Visual Basic adds Event to the event's name for its hidden field, this field
            ' also carries the InformeTrasmissaoSemMovimento spelling.
            If (Not (Me.InformeTrasmissaoSemMovimentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent InformeTrasmissaoSemMovimentoCompleted(Me, New InformeTrasmissaoSemMovimentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This is a separate operation from CancelarNfse, sent under its own SOAPAction, even
        ''' though both take the same two strings.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/CancelarCupom", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelarCupom(ByVal cabecalho As String, ByVal xml As String) As String
            ' The request is routed by the CancelarCupom SOAPAction and wrapper element. Passing
            ' the same strings to CancelarNfse would reach a different operation on the service.
            Dim results() As Object = Me.Invoke("CancelarCupom", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CancelarCupomAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.CancelarCupomAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub CancelarCupomAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.CancelarCupomOperationCompleted Is Nothing) Then
                Me.CancelarCupomOperationCompleted = AddressOf Me.OnCancelarCupomOperationCompleted
            End If
            ' Cancelling this call with CancelAsync stops only the client's wait for the reply.
            ' Whether the service already acted on the request is not known here.
            Me.InvokeAsync("CancelarCupom", New Object() {cabecalho, xml}, Me.CancelarCupomOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelarCupomOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelarCupomCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelarCupomCompleted(Me, New CancelarCupomCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Like the other Sincrono operation, this one differs from RecepcionarLoteCfse only in the
        ''' operation name sent to the service. The client-side behavior is the same.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/RecepcionarLoteCfseSincrono", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecepcionarLoteCfseSincrono(ByVal cabecalho As String, ByVal xml As String) As String
            ' The client waits here just as it does for RecepcionarLoteCfse. The suffix in the
            ' name changes only the SOAPAction, not how this method behaves.
            Dim results() As Object = Me.Invoke("RecepcionarLoteCfseSincrono", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RecepcionarLoteCfseSincronoAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.RecepcionarLoteCfseSincronoAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub RecepcionarLoteCfseSincronoAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            If (Me.RecepcionarLoteCfseSincronoOperationCompleted Is Nothing) Then
                Me.RecepcionarLoteCfseSincronoOperationCompleted = AddressOf Me.OnRecepcionarLoteCfseSincronoOperationCompleted
            End If
            ' The asynchronous form of the Sincrono operation still runs without blocking on the
            ' client side. The suffix affects only which operation the service runs.
            Me.InvokeAsync("RecepcionarLoteCfseSincrono", New Object() {cabecalho, xml}, Me.RecepcionarLoteCfseSincronoOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecepcionarLoteCfseSincronoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RecepcionarLoteCfseSincronoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecepcionarLoteCfseSincronoCompleted(Me, New RecepcionarLoteCfseSincronoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://iss.pontagrossa.pr.gov.br/ConsultarCfse", RequestNamespace:="https://iss.pontagrossa.pr.gov.br", ResponseNamespace:="https://iss.pontagrossa.pr.gov.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarCfse(ByVal cabecalho As String, ByVal xml As String) As String
            ' This is the last operation in the class, and it follows the same blocking pattern,
            ' with the reply string returned from element 0.
            Dim results() As Object = Me.Invoke("ConsultarCfse", New Object() {cabecalho, xml})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload always passes Nothing as the state, so two of these calls in flight at
        ''' once cannot be told apart in the completed event.
        ''' </summary>
        Public Overloads Sub ConsultarCfseAsync(ByVal cabecalho As String, ByVal xml As String)
            Me.ConsultarCfseAsync(cabecalho, xml, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarCfseAsync(ByVal cabecalho As String, ByVal xml As String, ByVal userState As Object)
            ' A newly added operation needs this same trio: a delegate field, lazy creation of
            ' that delegate here, and a completion method that raises the event.
            If (Me.ConsultarCfseOperationCompleted Is Nothing) Then
                Me.ConsultarCfseOperationCompleted = AddressOf Me.OnConsultarCfseOperationCompleted
            End If
            Me.InvokeAsync("ConsultarCfse", New Object() {cabecalho, xml}, Me.ConsultarCfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarCfseOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarCfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As in every completion method, the event is raised only when a handler is
                ' attached, so nothing observes an unhandled result or error.
                RaiseEvent ConsultarCfseCompleted(Me, New ConsultarCfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The base CancelAsync is protected, and this exposes it publicly. A cancelled call still
        ''' runs its completion callback, with Cancelled set, so any subscribed handler is still
        ''' raised.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' This cancels only the asynchronous call whose state matches userState. Blocking
            ' calls made through Invoke cannot be cancelled this way.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether the constructor should switch on default credentials automatically. The
        ''' name aside, only the host name and port are tested, never a file path.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and String.Empty return False before parsing, because System.Uri would throw
            ' on them.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Returning False here means a missing URL never turns default credentials on, and
                ' in the Url setter it stops the rule from firing when the previous or new value
                ' is absent.
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed URL. In the Url
            ' setter, the new value is only parsed when the old URL was local and the credentials
            ' were automatic, because AndAlso stops early. In every other case a malformed value
            ' passes through to the base unchecked.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Only this return makes the constructor enable default credentials, and in the
                ' Url setter only the old URL being local can trigger the switch-off.
                Return true
            End If
            ' Any remote host, or localhost on a port below 1024, ends here. That leaves
            ' credentials to the caller or to their current value.
            Return false
        End Function
    End Class
    
End Namespace

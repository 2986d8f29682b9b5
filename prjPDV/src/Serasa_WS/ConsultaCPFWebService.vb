' Wraps ten operations of the ConsultaCPF SOAP service in one client proxy, and every operation
' takes the same EMail and Senha pair followed by its own arguments. A blocking call goes through
' Invoke, which serializes the argument array into a document/literal wrapped request and casts
' element 0 of the reply to the typed result. The async path goes through InvokeAsync with a
' callback field created on first use. Its private handler repackages InvokeCompletedEventArgs
' into that operation's own Completed event. The constructor and the shadowed Url and
' UseDefaultCredentials properties share the useDefaultCredentialsSetExplicitly flag, so Windows
' credentials that were turned on for a localhost endpoint are dropped when the endpoint moves
' elsewhere, unless the caller set them.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Serasa_WS

    ''' <summary>
    ''' Client proxy for the ConsultaCPF SOAP service. Each operation has a blocking function that
    ''' returns the typed result, plus a pair of Async subs that report through the matching
    ''' Completed event. The binding name and namespace must match the service contract, or the
    ''' server will not recognise requests.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ConsultaCPFWebServiceSoap", [Namespace]:="ConsultaCPF"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Serialization))>  _
    Public Class ConsultaCPFWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' This field and the nine below each hold the delegate that one operation passes to
        ''' InvokeAsync. A proxy that only ever uses the blocking functions leaves all ten as
        ''' Nothing and allocates no delegates.
        ''' </summary>
        Private ConsultaSaldoClienteOperationCompleted As System.Threading.SendOrPostCallback

        Private ConsultaHistoricoOperationCompleted As System.Threading.SendOrPostCallback

        Private ConsultaHistoricoPorTokenOperationCompleted As System.Threading.SendOrPostCallback

        Private ConsultaSinteseCadastralSERASAOperationCompleted As System.Threading.SendOrPostCallback

        Private ConsultaSimplesSERASAOperationCompleted As System.Threading.SendOrPostCallback

        Private ConsultaDetalhadaSERASAOperationCompleted As System.Threading.SendOrPostCallback

        Private ConsultaDetalhadaPlusSERASAOperationCompleted As System.Threading.SendOrPostCallback

        Private ConsultaConcentreSERASAOperationCompleted As System.Threading.SendOrPostCallback

        Private ConsultaChequeSERASAOperationCompleted As System.Threading.SendOrPostCallback

        Private ConsultaTelefoneEnderecoSERASAOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only while UseDefaultCredentials is still the value the constructor chose for a
        ''' localhost endpoint. Once it is True, the Url setter leaves credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' Reads the endpoint from application settings. A different endpoint can be set afterwards
        ''' through Url.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first, because the shadowed Url setter called on the next
            ' line reads MyBase.Url and writes base properties.
            MyBase.New
            ' Assigns through the shadowed Url setter rather than MyBase.Url, so the same
            ' local-to-remote credential check runs here as on any later assignment. Every new
            ' proxy connects to whatever endpoint the application settings hold at that moment.
            Me.Url = My.MySettings.Default.prj_PDV_Serasa_WS_ConsultaCPFWebService
            ' A localhost address on port 1024 or higher sends the current Windows identity. The
            ' flag stays False, so a later move to a non-local Url turns this back off.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed UseDefaultCredentials setter, which sets the flag
                ' to True as a side effect. The next line must therefore come after it to put the
                ' flag back to False. Reversing the two lines would leave the flag True, and a
                ' later move to a remote Url would then keep sending Windows credentials.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint the flag is pinned to True, so later Url changes never
                ' touch UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Declared with Shadows rather than Overrides, so the credential check runs only when Url
        ''' is reached through a ConsultaCPFWebService reference. An assignment through a
        ''' SoapHttpClientProtocol reference goes straight to the base with no check. Example: the
        ''' old address is localhost on port 8080, the flag is False, and the new host is another
        ''' machine. All three tests pass, so credentials are cleared before the new address is
        ''' stored.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reads straight from the base. The shadowing adds behaviour only on assignment.
                Return MyBase.Url
            End Get
            Set
                ' All three conditions are required: the old address was local, the setting was
                ' not chosen by the caller, and the new address is not local. A move from one
                ' local address to another keeps the credentials.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes MyBase directly instead of Me.UseDefaultCredentials, so the flag
                    ' stays False. A later move back to localhost does not turn credentials on
                    ' again, because only the constructor turns them on without the caller asking.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned only after the check, because the check reads the previous address from
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Shadows the base property so that any assignment, even of the value already in place,
        ''' counts as the caller's choice.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' From here on, Url changes never alter the credential setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Each of these ten events pairs with one Async operation. A handler attached after an
        ''' async call has started still receives that call's completion, because the handler list
        ''' is read only when the callback runs.
        ''' </summary>
        Public Event ConsultaSaldoClienteCompleted As ConsultaSaldoClienteCompletedEventHandler

        Public Event ConsultaHistoricoCompleted As ConsultaHistoricoCompletedEventHandler

        Public Event ConsultaHistoricoPorTokenCompleted As ConsultaHistoricoPorTokenCompletedEventHandler

        Public Event ConsultaSinteseCadastralSERASACompleted As ConsultaSinteseCadastralSERASACompletedEventHandler

        Public Event ConsultaSimplesSERASACompleted As ConsultaSimplesSERASACompletedEventHandler

        Public Event ConsultaDetalhadaSERASACompleted As ConsultaDetalhadaSERASACompletedEventHandler

        Public Event ConsultaDetalhadaPlusSERASACompleted As ConsultaDetalhadaPlusSERASACompletedEventHandler

        Public Event ConsultaConcentreSERASACompleted As ConsultaConcentreSERASACompletedEventHandler

        Public Event ConsultaChequeSERASACompleted As ConsultaChequeSERASACompletedEventHandler

        Public Event ConsultaTelefoneEnderecoSERASACompleted As ConsultaTelefoneEnderecoSERASACompletedEventHandler

        ''' <summary>
        ''' The SOAP action, namespaces and document/literal wrapped style must match the service.
        ''' In wrapped style the parameter names become the element names on the wire, so renaming
        ''' EMail or Senha changes the request the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ConsultaCPF/ConsultaSaldoCliente", RequestNamespace:="ConsultaCPF", ResponseNamespace:="ConsultaCPF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaSaldoCliente(ByVal EMail As String, ByVal Senha As String) As Cliente
            ' The string must equal this function's own name, because Invoke uses it to find the
            ' SOAP attribute above. The array order must follow the parameter order of the
            ' signature. A SOAP fault surfaces as an exception from Invoke, so the next line does
            ' not run.
            Dim results() As Object = Me.Invoke("ConsultaSaldoCliente", New Object() {EMail, Senha})
            ' The wrapped response holds a single return value, which is element 0.
            Return CType(results(0),Cliente)
        End Function

        ''' <summary>
        ''' Passes Nothing as userState. CancelAsync can only target a call by the userState it was
        ''' started with.
        ''' </summary>
        Public Overloads Sub ConsultaSaldoClienteAsync(ByVal EMail As String, ByVal Senha As String)
            ' Every call started through this overload carries Nothing as UserState, so a
            ' Completed handler cannot tell such calls apart from one another.
            Me.ConsultaSaldoClienteAsync(EMail, Senha, Nothing)
        End Sub

        ''' <summary>
        ''' userState travels beside the request rather than inside it. It is never sent to the
        ''' server and comes back unchanged as UserState in the Completed args.
        ''' </summary>
        Public Overloads Sub ConsultaSaldoClienteAsync(ByVal EMail As String, ByVal Senha As String, ByVal userState As Object)
            ' The callback delegate is created once, on the first async call, and then reused by
            ' every later call to this operation.
            If (Me.ConsultaSaldoClienteOperationCompleted Is Nothing) Then
                Me.ConsultaSaldoClienteOperationCompleted = AddressOf Me.OnConsultaSaldoClienteOperationCompleted
            End If
            ' Returns at once. The completion callback is posted through the synchronization
            ' context in force when the call starts. From a Windows Forms UI thread, the Completed
            ' event therefore runs on that UI thread.
            Me.InvokeAsync("ConsultaSaldoCliente", New Object() {EMail, Senha}, Me.ConsultaSaldoClienteOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Serves as the SendOrPostCallback handed to InvokeAsync. The cast inside relies on arg
        ''' always being the InvokeCompletedEventArgs that the base class builds when the call
        ''' finishes, fails or is cancelled.
        ''' </summary>
        Private Sub OnConsultaSaldoClienteOperationCompleted(ByVal arg As Object)
            ' ConsultaSaldoClienteCompletedEvent is the backing field that Visual Basic creates
            ' for the event. With no handler attached, the result and any error of the call are
            ' discarded.
            If (Not (Me.ConsultaSaldoClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are handed on unchanged. Handlers must
                ' check Error and Cancelled before using the result.
                RaiseEvent ConsultaSaldoClienteCompleted(Me, New ConsultaSaldoClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' DataInicio and DataTermino are Date values, which XmlSerializer writes as xs:dateTime
        ''' text. Their Kind (Local, Utc or Unspecified) therefore decides whether and which offset
        ''' appears on the wire, and the server may read the same clock time differently.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ConsultaCPF/ConsultaHistorico", RequestNamespace:="ConsultaCPF", ResponseNamespace:="ConsultaCPF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaHistorico(ByVal EMail As String, ByVal Senha As String, ByVal DataInicio As Date, ByVal DataTermino As Date) As Historicos
            ' The four values go in signature order. The two Date values are boxed into the Object
            ' array.
            Dim results() As Object = Me.Invoke("ConsultaHistorico", New Object() {EMail, Senha, DataInicio, DataTermino})
            ' The serializer builds element 0 from the return type declared on this function, so
            ' the cast target and that type must be changed together. A mismatch would make CType
            ' throw InvalidCastException after a successful round trip.
            Return CType(results(0),Historicos)
        End Function

        ''' <summary>
        ''' Convenience overload. A caller that needs to cancel this particular call must use the
        ''' overload below and supply a distinctive userState.
        ''' </summary>
        Public Overloads Sub ConsultaHistoricoAsync(ByVal EMail As String, ByVal Senha As String, ByVal DataInicio As Date, ByVal DataTermino As Date)
            Me.ConsultaHistoricoAsync(EMail, Senha, DataInicio, DataTermino, Nothing)
        End Sub

        ''' <summary>
        ''' Same pattern as ConsultaSaldoClienteAsync. Only the operation name and the argument list
        ''' differ.
        ''' </summary>
        Public Overloads Sub ConsultaHistoricoAsync(ByVal EMail As String, ByVal Senha As String, ByVal DataInicio As Date, ByVal DataTermino As Date, ByVal userState As Object)
            If (Me.ConsultaHistoricoOperationCompleted Is Nothing) Then
                Me.ConsultaHistoricoOperationCompleted = AddressOf Me.OnConsultaHistoricoOperationCompleted
            End If
            ' Several ConsultaHistorico calls may be pending at once. All of them finish through
            ' the one shared callback field, and only userState tells them apart.
            Me.InvokeAsync("ConsultaHistorico", New Object() {EMail, Senha, DataInicio, DataTermino}, Me.ConsultaHistoricoOperationCompleted, userState)
        End Sub

        Private Sub OnConsultaHistoricoOperationCompleted(ByVal arg As Object)
            ' Tests the backing field before doing any work, so when no handler is attached the
            ' cast and the event args object are skipped entirely. RaiseEvent alone would also do
            ' nothing with no handler, but only after building the args.
            If (Not (Me.ConsultaHistoricoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaHistoricoCompleted(Me, New ConsultaHistoricoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Returns Historico, not the Historicos type that ConsultaHistorico returns, so the
        ''' results of the two operations are not interchangeable in calling code.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ConsultaCPF/ConsultaHistoricoPorToken", RequestNamespace:="ConsultaCPF", ResponseNamespace:="ConsultaCPF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaHistoricoPorToken(ByVal EMail As String, ByVal Senha As String, ByVal Token As String) As Historico
            Dim results() As Object = Me.Invoke("ConsultaHistoricoPorToken", New Object() {EMail, Senha, Token})
            Return CType(results(0),Historico)
        End Function

        Public Overloads Sub ConsultaHistoricoPorTokenAsync(ByVal EMail As String, ByVal Senha As String, ByVal Token As String)
            Me.ConsultaHistoricoPorTokenAsync(EMail, Senha, Token, Nothing)
        End Sub

        Public Overloads Sub ConsultaHistoricoPorTokenAsync(ByVal EMail As String, ByVal Senha As String, ByVal Token As String, ByVal userState As Object)
            If (Me.ConsultaHistoricoPorTokenOperationCompleted Is Nothing) Then
                Me.ConsultaHistoricoPorTokenOperationCompleted = AddressOf Me.OnConsultaHistoricoPorTokenOperationCompleted
            End If
            ' The operation name passed to InvokeAsync must also match this class's blocking
            ' method name exactly, because that method's SOAP attribute supplies the action and
            ' namespaces. A misspelling surfaces only at run time.
            Me.InvokeAsync("ConsultaHistoricoPorToken", New Object() {EMail, Senha, Token}, Me.ConsultaHistoricoPorTokenOperationCompleted, userState)
        End Sub

        Private Sub OnConsultaHistoricoPorTokenOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultaHistoricoPorTokenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaHistoricoPorTokenCompleted(Me, New ConsultaHistoricoPorTokenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Documento is sent as text exactly as the caller gives it. Nothing here strips or adds
        ''' punctuation, so any format the service expects must be produced before the call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ConsultaCPF/ConsultaSinteseCadastralSERASA", RequestNamespace:="ConsultaCPF", ResponseNamespace:="ConsultaCPF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaSinteseCadastralSERASA(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String) As SinteseCadastral
            Dim results() As Object = Me.Invoke("ConsultaSinteseCadastralSERASA", New Object() {EMail, Senha, Documento})
            Return CType(results(0),SinteseCadastral)
        End Function

        Public Overloads Sub ConsultaSinteseCadastralSERASAAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String)
            Me.ConsultaSinteseCadastralSERASAAsync(EMail, Senha, Documento, Nothing)
        End Sub

        Public Overloads Sub ConsultaSinteseCadastralSERASAAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String, ByVal userState As Object)
            If (Me.ConsultaSinteseCadastralSERASAOperationCompleted Is Nothing) Then
                Me.ConsultaSinteseCadastralSERASAOperationCompleted = AddressOf Me.OnConsultaSinteseCadastralSERASAOperationCompleted
            End If
            Me.InvokeAsync("ConsultaSinteseCadastralSERASA", New Object() {EMail, Senha, Documento}, Me.ConsultaSinteseCadastralSERASAOperationCompleted, userState)
        End Sub

        Private Sub OnConsultaSinteseCadastralSERASAOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultaSinteseCadastralSERASACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaSinteseCadastralSERASACompleted(Me, New ConsultaSinteseCadastralSERASACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This operation has the same three-argument shape as ConsultaSinteseCadastralSERASA,
        ''' ConsultaDetalhadaSERASA and ConsultaConcentreSERASA. Only the SOAP action and the result
        ''' type differ, so calling the wrong one still compiles and sends a valid request for a
        ''' different report.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ConsultaCPF/ConsultaSimplesSERASA", RequestNamespace:="ConsultaCPF", ResponseNamespace:="ConsultaCPF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaSimplesSERASA(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String) As SERASAConsultaSimples
            Dim results() As Object = Me.Invoke("ConsultaSimplesSERASA", New Object() {EMail, Senha, Documento})
            Return CType(results(0),SERASAConsultaSimples)
        End Function

        Public Overloads Sub ConsultaSimplesSERASAAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String)
            Me.ConsultaSimplesSERASAAsync(EMail, Senha, Documento, Nothing)
        End Sub

        Public Overloads Sub ConsultaSimplesSERASAAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String, ByVal userState As Object)
            If (Me.ConsultaSimplesSERASAOperationCompleted Is Nothing) Then
                Me.ConsultaSimplesSERASAOperationCompleted = AddressOf Me.OnConsultaSimplesSERASAOperationCompleted
            End If
            Me.InvokeAsync("ConsultaSimplesSERASA", New Object() {EMail, Senha, Documento}, Me.ConsultaSimplesSERASAOperationCompleted, userState)
        End Sub

        Private Sub OnConsultaSimplesSERASAOperationCompleted(ByVal arg As Object)
            ' Runs on the synchronization context captured when ConsultaSimplesSERASAAsync was
            ' started. A handler that touches controls therefore depends on that call having been
            ' made from the UI thread.
            If (Not (Me.ConsultaSimplesSERASACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaSimplesSERASACompleted(Me, New ConsultaSimplesSERASACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ConsultaCPF/ConsultaDetalhadaSERASA", RequestNamespace:="ConsultaCPF", ResponseNamespace:="ConsultaCPF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaDetalhadaSERASA(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String) As SERASAConsultaDetalhada
            Dim results() As Object = Me.Invoke("ConsultaDetalhadaSERASA", New Object() {EMail, Senha, Documento})
            Return CType(results(0),SERASAConsultaDetalhada)
        End Function

        Public Overloads Sub ConsultaDetalhadaSERASAAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String)
            Me.ConsultaDetalhadaSERASAAsync(EMail, Senha, Documento, Nothing)
        End Sub

        Public Overloads Sub ConsultaDetalhadaSERASAAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String, ByVal userState As Object)
            If (Me.ConsultaDetalhadaSERASAOperationCompleted Is Nothing) Then
                Me.ConsultaDetalhadaSERASAOperationCompleted = AddressOf Me.OnConsultaDetalhadaSERASAOperationCompleted
            End If
            Me.InvokeAsync("ConsultaDetalhadaSERASA", New Object() {EMail, Senha, Documento}, Me.ConsultaDetalhadaSERASAOperationCompleted, userState)
        End Sub

        Private Sub OnConsultaDetalhadaSERASAOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultaDetalhadaSERASACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaDetalhadaSERASACompleted(Me, New ConsultaDetalhadaSERASACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Differs from the Detalhada operation by the extra Estado argument. Estado comes after
        ''' Documento in the blocking and async argument arrays alike, and the wrapped request lays
        ''' out its child elements in that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ConsultaCPF/ConsultaDetalhadaPlusSERASA", RequestNamespace:="ConsultaCPF", ResponseNamespace:="ConsultaCPF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaDetalhadaPlusSERASA(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String, ByVal Estado As String) As SERASAConsultaDetalhadaPlus
            Dim results() As Object = Me.Invoke("ConsultaDetalhadaPlusSERASA", New Object() {EMail, Senha, Documento, Estado})
            Return CType(results(0),SERASAConsultaDetalhadaPlus)
        End Function

        Public Overloads Sub ConsultaDetalhadaPlusSERASAAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String, ByVal Estado As String)
            Me.ConsultaDetalhadaPlusSERASAAsync(EMail, Senha, Documento, Estado, Nothing)
        End Sub

        Public Overloads Sub ConsultaDetalhadaPlusSERASAAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String, ByVal Estado As String, ByVal userState As Object)
            If (Me.ConsultaDetalhadaPlusSERASAOperationCompleted Is Nothing) Then
                ' Each callback field must point at the On handler of the same operation. Wiring
                ' it to another handler would raise that other operation's event carrying this
                ' operation's result, which its args class would then cast.
                Me.ConsultaDetalhadaPlusSERASAOperationCompleted = AddressOf Me.OnConsultaDetalhadaPlusSERASAOperationCompleted
            End If
            Me.InvokeAsync("ConsultaDetalhadaPlusSERASA", New Object() {EMail, Senha, Documento, Estado}, Me.ConsultaDetalhadaPlusSERASAOperationCompleted, userState)
        End Sub

        Private Sub OnConsultaDetalhadaPlusSERASAOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultaDetalhadaPlusSERASACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaDetalhadaPlusSERASACompleted(Me, New ConsultaDetalhadaPlusSERASACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ConsultaCPF/ConsultaConcentreSERASA", RequestNamespace:="ConsultaCPF", ResponseNamespace:="ConsultaCPF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaConcentreSERASA(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String) As SERASAConsultaConcentre
            Dim results() As Object = Me.Invoke("ConsultaConcentreSERASA", New Object() {EMail, Senha, Documento})
            Return CType(results(0),SERASAConsultaConcentre)
        End Function

        Public Overloads Sub ConsultaConcentreSERASAAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String)
            Me.ConsultaConcentreSERASAAsync(EMail, Senha, Documento, Nothing)
        End Sub

        Public Overloads Sub ConsultaConcentreSERASAAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String, ByVal userState As Object)
            If (Me.ConsultaConcentreSERASAOperationCompleted Is Nothing) Then
                Me.ConsultaConcentreSERASAOperationCompleted = AddressOf Me.OnConsultaConcentreSERASAOperationCompleted
            End If
            Me.InvokeAsync("ConsultaConcentreSERASA", New Object() {EMail, Senha, Documento}, Me.ConsultaConcentreSERASAOperationCompleted, userState)
        End Sub

        Private Sub OnConsultaConcentreSERASAOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultaConcentreSERASACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaConcentreSERASACompleted(Me, New ConsultaConcentreSERASACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Banco, Agencia, ContaCorrente and ChequeInicial are Strings, so any leading zeros
        ''' survive serialization unchanged. ChequeInicialDigito is the only Integer argument in
        ''' this class and is written as plain number text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ConsultaCPF/ConsultaChequeSERASA", RequestNamespace:="ConsultaCPF", ResponseNamespace:="ConsultaCPF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaChequeSERASA(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String, ByVal Banco As String, ByVal Agencia As String, ByVal ContaCorrente As String, ByVal ChequeInicial As String, ByVal ChequeInicialDigito As Integer) As SERASAConsultaCheques
            Dim results() As Object = Me.Invoke("ConsultaChequeSERASA", New Object() {EMail, Senha, Documento, Banco, Agencia, ContaCorrente, ChequeInicial, ChequeInicialDigito})
            Return CType(results(0),SERASAConsultaCheques)
        End Function

        Public Overloads Sub ConsultaChequeSERASAAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String, ByVal Banco As String, ByVal Agencia As String, ByVal ContaCorrente As String, ByVal ChequeInicial As String, ByVal ChequeInicialDigito As Integer)
            Me.ConsultaChequeSERASAAsync(EMail, Senha, Documento, Banco, Agencia, ContaCorrente, ChequeInicial, ChequeInicialDigito, Nothing)
        End Sub

        ''' <summary>
        ''' The argument array must list the same eight values, in the same order, as the blocking
        ''' ConsultaChequeSERASA.
        ''' </summary>
        Public Overloads Sub ConsultaChequeSERASAAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String, ByVal Banco As String, ByVal Agencia As String, ByVal ContaCorrente As String, ByVal ChequeInicial As String, ByVal ChequeInicialDigito As Integer, ByVal userState As Object)
            If (Me.ConsultaChequeSERASAOperationCompleted Is Nothing) Then
                Me.ConsultaChequeSERASAOperationCompleted = AddressOf Me.OnConsultaChequeSERASAOperationCompleted
            End If
            ' The userState is passed to InvokeAsync separately from the eight-value array, so
            ' adding or reordering arguments here never shifts it.
            Me.InvokeAsync("ConsultaChequeSERASA", New Object() {EMail, Senha, Documento, Banco, Agencia, ContaCorrente, ChequeInicial, ChequeInicialDigito}, Me.ConsultaChequeSERASAOperationCompleted, userState)
        End Sub

        Private Sub OnConsultaChequeSERASAOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultaChequeSERASACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaChequeSERASACompleted(Me, New ConsultaChequeSERASACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This is the only operation whose third argument is Telefone rather than Documento, and
        ''' the element name sent on the wire follows that parameter name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ConsultaCPF/ConsultaTelefoneEnderecoSERASA", RequestNamespace:="ConsultaCPF", ResponseNamespace:="ConsultaCPF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaTelefoneEnderecoSERASA(ByVal EMail As String, ByVal Senha As String, ByVal Telefone As String) As SERASAConsultaTelefoneEndereco
            Dim results() As Object = Me.Invoke("ConsultaTelefoneEnderecoSERASA", New Object() {EMail, Senha, Telefone})
            Return CType(results(0),SERASAConsultaTelefoneEndereco)
        End Function

        Public Overloads Sub ConsultaTelefoneEnderecoSERASAAsync(ByVal EMail As String, ByVal Senha As String, ByVal Telefone As String)
            Me.ConsultaTelefoneEnderecoSERASAAsync(EMail, Senha, Telefone, Nothing)
        End Sub

        Public Overloads Sub ConsultaTelefoneEnderecoSERASAAsync(ByVal EMail As String, ByVal Senha As String, ByVal Telefone As String, ByVal userState As Object)
            If (Me.ConsultaTelefoneEnderecoSERASAOperationCompleted Is Nothing) Then
                Me.ConsultaTelefoneEnderecoSERASAOperationCompleted = AddressOf Me.OnConsultaTelefoneEnderecoSERASAOperationCompleted
            End If
            Me.InvokeAsync("ConsultaTelefoneEnderecoSERASA", New Object() {EMail, Senha, Telefone}, Me.ConsultaTelefoneEnderecoSERASAOperationCompleted, userState)
        End Sub

        Private Sub OnConsultaTelefoneEnderecoSERASAOperationCompleted(ByVal arg As Object)
            ' Like the other handlers, it raises the event on the context that InvokeAsync posted
            ' to, and it does nothing when no handler is attached.
            If (Not (Me.ConsultaTelefoneEnderecoSERASACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaTelefoneEnderecoSERASACompleted(Me, New ConsultaTelefoneEnderecoSERASACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Passes the call through to the base class. userState identifies which pending async call
        ''' to cancel.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Because it is declared with Shadows, a call through a base-type reference skips this
            ' method, but the outcome is the same since the method only forwards. Passing Nothing
            ' refers to calls started through the overloads that take no userState.
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Decides whether an endpoint counts as local for the credential rule. It compares host
        ''' text, not resolved addresses, so an address given as the loopback IP is not local, while
        ''' localhost in any letter case on port 8080 is.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing means no endpoint is set, so it is not treated as local.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A string that is not an absolute URI makes this constructor throw
            ' UriFormatException. In the Url setter, AndAlso parses the new address here only when
            ' the old address was local and the flag is False. The constructor's own check on the
            ' settings value is always evaluated.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Port falls back to the scheme's default when the address gives none. For example, a
            ' localhost address on plain http with no port reports 80, which is below 1024, so it
            ' returns False and credentials stay off.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

End Namespace

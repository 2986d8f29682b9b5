' Client-side SOAP proxy that sends one string argument to each of fourteen remote operations and
' returns the one string the service replies with, either by blocking or through completion
' events. Every operation follows one pattern. A blocking method calls the base Invoke with the
' operation name, and a pair of Async overloads start the same call through InvokeAsync. A private
' handler then turns the base class's completion data into that operation's own event. The
' endpoint address is read from application settings at construction, and the shadowed Url and
' UseDefaultCredentials properties share one flag that decides whether the current user's default
' credentials are dropped when the address moves off a local host.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_Proprio_Santana_AP
    
    ''' <summary>
    ''' Binds the class to the service's named port binding and XML namespace, and every
    ''' SoapDocumentMethod attribute below repeats that namespace as its request and response
    ''' namespace. If the service namespace changes, all fourteen attribute copies must change with
    ''' it. DebuggerStepThrough makes the debugger step over these members instead of into them, so
    ''' breakpoints belong in calling code.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="nfseWebServicePortBinding", [Namespace]:="http://impl.nfse.services.l3grp.link3.com.br/")>  _
    Public Class nfseWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Cached completion delegate for recepcionarLoteRpsSincronoAsync. It stays Nothing until
        ''' the first asynchronous call and is then reused, so repeated calls do not allocate a new
        ''' delegate. The thirteen fields after it play the same role for their own operations.
        ''' </summary>
        Private recepcionarLoteRpsSincronoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private recepcionarLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private gerarNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private substituirNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarNfseServicoPrestadoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarNfseServicoTomadoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarNfseFaixaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarSituacaoLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarNfsePorRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private cancelarNfseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private recepcionarDesTomadosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private recepcionarDesPrestadosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether UseDefaultCredentials was chosen by a caller rather than switched on
        ''' implicitly for a local address. The Url setter reads it to decide whether leaving a
        ''' local host should turn default credentials back off. Only the constructor ever sets it
        ''' to False.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigning through Me.Url rather than MyBase.Url routes the configured address
            ' through the shadowed setter, so its credential rule applies from the start.
            Me.Url = My.MySettings.Default.jalneMex_nfse_Proprio_Santana_AP_NfseWSService
            ' A configured address on localhost with a port of 1024 or above gets default
            ' credentials automatically. Any other address leaves the base default in place and
            ' marks the choice as explicit, so later Url changes never alter the credentials.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed UseDefaultCredentials setter, which
                ' sets the explicit flag to True. The next line must therefore come after it, to
                ' mark the choice as implicit again. Swapping the two lines would leave the flag
                ' True and disable the automatic reset in the Url setter.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Declared Shadows rather than Overrides, so the credential rule below runs only when the
        ''' address is set through a reference typed as this class. Code holding the object as
        ''' SoapHttpClientProtocol sets the base Url directly and skips the rule.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are withdrawn only when three things hold: the current
                ' address is local, the constructor switched them on implicitly, and the new
                ' address is not local. For example, moving from localhost on port 8080 to a
                ' remote host turns them off. Moving between two localhost addresses on port 8080
                ' leaves them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new address is stored only after the check, because the check must read the
                ' previous address from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property, even one that repeats the current value, counts as
        ''' an explicit choice. From then on the Url setter never turns default credentials off.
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
        Public Event recepcionarLoteRpsSincronoCompleted As recepcionarLoteRpsSincronoCompletedEventHandler
        
        '''<remarks/>
        Public Event recepcionarLoteRpsCompleted As recepcionarLoteRpsCompletedEventHandler
        
        '''<remarks/>
        Public Event gerarNfseCompleted As gerarNfseCompletedEventHandler
        
        '''<remarks/>
        Public Event substituirNfseCompleted As substituirNfseCompletedEventHandler
        
        '''<remarks/>
        Public Event consultarNfseServicoPrestadoCompleted As consultarNfseServicoPrestadoCompletedEventHandler
        
        '''<remarks/>
        Public Event consultarNfseServicoTomadoCompleted As consultarNfseServicoTomadoCompletedEventHandler
        
        '''<remarks/>
        Public Event consultarNfseFaixaCompleted As consultarNfseFaixaCompletedEventHandler
        
        '''<remarks/>
        Public Event consultarSituacaoLoteRpsCompleted As consultarSituacaoLoteRpsCompletedEventHandler
        
        '''<remarks/>
        Public Event consultarNfsePorRpsCompleted As consultarNfsePorRpsCompletedEventHandler
        
        '''<remarks/>
        Public Event consultarNfseCompleted As consultarNfseCompletedEventHandler
        
        '''<remarks/>
        Public Event consultarLoteRpsCompleted As consultarLoteRpsCompletedEventHandler
        
        '''<remarks/>
        Public Event cancelarNfseCompleted As cancelarNfseCompletedEventHandler
        
        '''<remarks/>
        Public Event recepcionarDesTomadosCompleted As recepcionarDesTomadosCompletedEventHandler
        
        '''<remarks/>
        Public Event recepcionarDesPrestadosCompleted As recepcionarDesPrestadosCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("recepcionarLoteRpsSincrono", RequestNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", ResponseNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function recepcionarLoteRpsSincrono(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' Blocks until the service answers. Invoke serializes arg0 as an unqualified element
            ' inside a wrapper named after the operation and returns the response parts in order,
            ' so results(0) is the unqualified return element. The name passed to Invoke must
            ' match this method's own name, because the base class finds the SOAP mapping by it. A
            ' SOAP fault from the service surfaces as a SoapException thrown from here.
            Dim results() As Object = Me.Invoke("recepcionarLoteRpsSincrono", New Object() {arg0})
            ' CType passes a Nothing element through unchanged, so this method can return Nothing
            ' rather than an empty string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub recepcionarLoteRpsSincronoAsync(ByVal arg0 As String)
            ' Passes Nothing as userState. Calls started this way cannot be told apart through the
            ' UserState of their completion arguments.
            Me.recepcionarLoteRpsSincronoAsync(arg0, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub recepcionarLoteRpsSincronoAsync(ByVal arg0 As String, ByVal userState As Object)
            ' The completion delegate is created on first use and kept in its field, so every
            ' later call for this operation hands the same delegate to InvokeAsync.
            If (Me.recepcionarLoteRpsSincronoOperationCompleted Is Nothing) Then
                Me.recepcionarLoteRpsSincronoOperationCompleted = AddressOf Me.OnrecepcionarLoteRpsSincronoOperationCompleted
            End If
            ' InvokeAsync returns at once. The base class records userState with the pending call
            ' and later invokes the cached delegate, posting it through the synchronization
            ' context captured when the call began. In a UI application, the handler therefore
            ' runs on the UI thread.
            Me.InvokeAsync("recepcionarLoteRpsSincrono", New Object() {arg0}, Me.recepcionarLoteRpsSincronoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the completion data typed as Object. It is an InvokeCompletedEventArgs whose
        ''' Results array holds the return value on success and whose Error property carries the
        ''' exception on failure, instead of that exception being thrown.
        ''' </summary>
        Private Sub OnrecepcionarLoteRpsSincronoOperationCompleted(ByVal arg As Object)
            ' The implicit backing field recepcionarLoteRpsSincronoCompletedEvent is Nothing when
            ' no handler is attached. Testing it skips building the event arguments, and a result
            ' that arrives with no subscriber is dropped.
            If (Not (Me.recepcionarLoteRpsSincronoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are handed over in that order to the
                ' operation-specific arguments class. The result string is not unpacked here.
                RaiseEvent recepcionarLoteRpsSincronoCompleted(Me, New recepcionarLoteRpsSincronoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("recepcionarLoteRps", RequestNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", ResponseNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function recepcionarLoteRps(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' Same wrapped literal exchange as recepcionarLoteRpsSincrono, but under the
            ' recepcionarLoteRps operation name. The reply is returned unparsed, whatever its
            ' content.
            Dim results() As Object = Me.Invoke("recepcionarLoteRps", New Object() {arg0})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub recepcionarLoteRpsAsync(ByVal arg0 As String)
            ' The one-argument overload exists only to supply Nothing for userState. All real work
            ' happens in the two-argument overload.
            Me.recepcionarLoteRpsAsync(arg0, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub recepcionarLoteRpsAsync(ByVal arg0 As String, ByVal userState As Object)
            ' The check-then-assign on the delegate field is not synchronized, so two threads
            ' starting the first call together may each assign a delegate. Both target the same
            ' handler, so whichever one is stored behaves the same.
            If (Me.recepcionarLoteRpsOperationCompleted Is Nothing) Then
                Me.recepcionarLoteRpsOperationCompleted = AddressOf Me.OnrecepcionarLoteRpsOperationCompleted
            End If
            ' Each operation carries its own completion delegate, so finishing a
            ' recepcionarLoteRps call raises only recepcionarLoteRpsCompleted and never another
            ' operation's event.
            Me.InvokeAsync("recepcionarLoteRps", New Object() {arg0}, Me.recepcionarLoteRpsOperationCompleted, userState)
        End Sub
        
        Private Sub OnrecepcionarLoteRpsOperationCompleted(ByVal arg As Object)
            ' Handlers attached after the call starts still receive the event, because the
            ' subscriber check happens only when the call finishes.
            If (Not (Me.recepcionarLoteRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent recepcionarLoteRpsCompleted(Me, New recepcionarLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("gerarNfse", RequestNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", ResponseNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function gerarNfse(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' The argument array has exactly one element because the signature declares only arg0.
            ' Adding a parameter to the method means extending this array in the same position
            ' order.
            Dim results() As Object = Me.Invoke("gerarNfse", New Object() {arg0})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub gerarNfseAsync(ByVal arg0 As String)
            Me.gerarNfseAsync(arg0, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub gerarNfseAsync(ByVal arg0 As String, ByVal userState As Object)
            If (Me.gerarNfseOperationCompleted Is Nothing) Then
                Me.gerarNfseOperationCompleted = AddressOf Me.OngerarNfseOperationCompleted
            End If
            ' userState flows unchanged into the completion arguments. A caller issuing several
            ' gerarNfse calls can use it to match each event to its request.
            Me.InvokeAsync("gerarNfse", New Object() {arg0}, Me.gerarNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OngerarNfseOperationCompleted(ByVal arg As Object)
            ' RaiseEvent calls the attached handlers in the order they were attached, on whichever
            ' thread the base class posted the callback to.
            If (Not (Me.gerarNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent gerarNfseCompleted(Me, New gerarNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("substituirNfse", RequestNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", ResponseNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function substituirNfse(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' Each blocking call uses the Url, Timeout and credentials that are current on this
            ' instance when the call starts.
            Dim results() As Object = Me.Invoke("substituirNfse", New Object() {arg0})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub substituirNfseAsync(ByVal arg0 As String)
            Me.substituirNfseAsync(arg0, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub substituirNfseAsync(ByVal arg0 As String, ByVal userState As Object)
            If (Me.substituirNfseOperationCompleted Is Nothing) Then
                Me.substituirNfseOperationCompleted = AddressOf Me.OnsubstituirNfseOperationCompleted
            End If
            ' Passing this same userState object to CancelAsync later targets this pending
            ' substituirNfse request.
            Me.InvokeAsync("substituirNfse", New Object() {arg0}, Me.substituirNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnsubstituirNfseOperationCompleted(ByVal arg As Object)
            If (Not (Me.substituirNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Whether the call succeeded, failed or was cancelled, the event is raised the
                ' same way. Handlers must inspect the error and cancellation values before reading
                ' any result.
                RaiseEvent substituirNfseCompleted(Me, New substituirNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("consultarNfseServicoPrestado", RequestNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", ResponseNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarNfseServicoPrestado(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' Query operations use the same single-string contract as the submission ones. This
            ' class does not distinguish reads from writes, so validating arg0 and interpreting
            ' the reply are left to the caller.
            Dim results() As Object = Me.Invoke("consultarNfseServicoPrestado", New Object() {arg0})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub consultarNfseServicoPrestadoAsync(ByVal arg0 As String)
            Me.consultarNfseServicoPrestadoAsync(arg0, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub consultarNfseServicoPrestadoAsync(ByVal arg0 As String, ByVal userState As Object)
            If (Me.consultarNfseServicoPrestadoOperationCompleted Is Nothing) Then
                Me.consultarNfseServicoPrestadoOperationCompleted = AddressOf Me.OnconsultarNfseServicoPrestadoOperationCompleted
            End If
            ' The operation name string here must stay identical to the one the blocking method
            ' uses, since both address the same SOAP operation.
            Me.InvokeAsync("consultarNfseServicoPrestado", New Object() {arg0}, Me.consultarNfseServicoPrestadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarNfseServicoPrestadoOperationCompleted(ByVal arg As Object)
            If (Not (Me.consultarNfseServicoPrestadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent consultarNfseServicoPrestadoCompleted(Me, New consultarNfseServicoPrestadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("consultarNfseServicoTomado", RequestNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", ResponseNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarNfseServicoTomado(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' Literal use with unqualified elements means the request carries no SOAP encoding
            ' type attributes and the child element names have no namespace prefix. The service
            ' must expect exactly that shape.
            Dim results() As Object = Me.Invoke("consultarNfseServicoTomado", New Object() {arg0})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub consultarNfseServicoTomadoAsync(ByVal arg0 As String)
            Me.consultarNfseServicoTomadoAsync(arg0, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub consultarNfseServicoTomadoAsync(ByVal arg0 As String, ByVal userState As Object)
            If (Me.consultarNfseServicoTomadoOperationCompleted Is Nothing) Then
                Me.consultarNfseServicoTomadoOperationCompleted = AddressOf Me.OnconsultarNfseServicoTomadoOperationCompleted
            End If
            ' Starting an asynchronous call here does not block on the network. Any transport or
            ' fault error is reported later through the completion arguments rather than thrown
            ' from this method.
            Me.InvokeAsync("consultarNfseServicoTomado", New Object() {arg0}, Me.consultarNfseServicoTomadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarNfseServicoTomadoOperationCompleted(ByVal arg As Object)
            If (Not (Me.consultarNfseServicoTomadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The sender passed to handlers is this proxy instance, so a handler can start a
                ' follow-up call on the same object.
                RaiseEvent consultarNfseServicoTomadoCompleted(Me, New consultarNfseServicoTomadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("consultarNfseFaixa", RequestNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", ResponseNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarNfseFaixa(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' The whole request and response travel as text inside arg0 and the return element.
            ' Any structured content, such as XML, is therefore escaped by the serializer on the
            ' way out and unescaped on the way back.
            Dim results() As Object = Me.Invoke("consultarNfseFaixa", New Object() {arg0})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub consultarNfseFaixaAsync(ByVal arg0 As String)
            Me.consultarNfseFaixaAsync(arg0, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub consultarNfseFaixaAsync(ByVal arg0 As String, ByVal userState As Object)
            If (Me.consultarNfseFaixaOperationCompleted Is Nothing) Then
                Me.consultarNfseFaixaOperationCompleted = AddressOf Me.OnconsultarNfseFaixaOperationCompleted
            End If
            ' Like the other Async overloads, this shares the instance's Url and credentials with
            ' any blocking calls made on the same object.
            Me.InvokeAsync("consultarNfseFaixa", New Object() {arg0}, Me.consultarNfseFaixaOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarNfseFaixaOperationCompleted(ByVal arg As Object)
            If (Not (Me.consultarNfseFaixaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event arguments are built only when a subscriber exists, so the cost of
                ' wrapping the result is paid only when someone listens.
                RaiseEvent consultarNfseFaixaCompleted(Me, New consultarNfseFaixaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("consultarSituacaoLoteRps", RequestNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", ResponseNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarSituacaoLoteRps(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' Returns the service's reply to the status query unchanged. A reply that reports an
            ' error inside its text still returns normally here, because only SOAP faults raise
            ' exceptions.
            Dim results() As Object = Me.Invoke("consultarSituacaoLoteRps", New Object() {arg0})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub consultarSituacaoLoteRpsAsync(ByVal arg0 As String)
            Me.consultarSituacaoLoteRpsAsync(arg0, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub consultarSituacaoLoteRpsAsync(ByVal arg0 As String, ByVal userState As Object)
            If (Me.consultarSituacaoLoteRpsOperationCompleted Is Nothing) Then
                Me.consultarSituacaoLoteRpsOperationCompleted = AddressOf Me.OnconsultarSituacaoLoteRpsOperationCompleted
            End If
            ' The cached delegate is passed on every call, so a call started before another
            ' finishes still reaches the same handler, and the calls are told apart only by
            ' userState.
            Me.InvokeAsync("consultarSituacaoLoteRps", New Object() {arg0}, Me.consultarSituacaoLoteRpsOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarSituacaoLoteRpsOperationCompleted(ByVal arg As Object)
            If (Not (Me.consultarSituacaoLoteRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent consultarSituacaoLoteRpsCompleted(Me, New consultarSituacaoLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("consultarNfsePorRps", RequestNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", ResponseNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarNfsePorRps(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' Runs synchronously on the calling thread. Called from a UI thread, it freezes that
            ' thread for the whole round trip, which is what the Async pair avoids.
            Dim results() As Object = Me.Invoke("consultarNfsePorRps", New Object() {arg0})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub consultarNfsePorRpsAsync(ByVal arg0 As String)
            Me.consultarNfsePorRpsAsync(arg0, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub consultarNfsePorRpsAsync(ByVal arg0 As String, ByVal userState As Object)
            If (Me.consultarNfsePorRpsOperationCompleted Is Nothing) Then
                Me.consultarNfsePorRpsOperationCompleted = AddressOf Me.OnconsultarNfsePorRpsOperationCompleted
            End If
            ' Nothing here limits how many calls may be pending at once; each call's bookkeeping
            ' lives in the base class, keyed by its userState.
            Me.InvokeAsync("consultarNfsePorRps", New Object() {arg0}, Me.consultarNfsePorRpsOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarNfsePorRpsOperationCompleted(ByVal arg As Object)
            If (Not (Me.consultarNfsePorRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent consultarNfsePorRpsCompleted(Me, New consultarNfsePorRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("consultarNfse", RequestNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", ResponseNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarNfse(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' Shares the wrapped-literal pattern; results always holds one entry per declared
            ' return value, so index 0 is the only one read.
            Dim results() As Object = Me.Invoke("consultarNfse", New Object() {arg0})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub consultarNfseAsync(ByVal arg0 As String)
            Me.consultarNfseAsync(arg0, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub consultarNfseAsync(ByVal arg0 As String, ByVal userState As Object)
            If (Me.consultarNfseOperationCompleted Is Nothing) Then
                Me.consultarNfseOperationCompleted = AddressOf Me.OnconsultarNfseOperationCompleted
            End If
            ' The handler bound here runs once per completed call, never before InvokeAsync has
            ' returned to the caller.
            Me.InvokeAsync("consultarNfse", New Object() {arg0}, Me.consultarNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarNfseOperationCompleted(ByVal arg As Object)
            If (Not (Me.consultarNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent consultarNfseCompleted(Me, New consultarNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("consultarLoteRps", RequestNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", ResponseNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarLoteRps(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' A null arg0 is passed to the serializer as is. What the service then receives
            ' depends on the serializer, not on this class.
            Dim results() As Object = Me.Invoke("consultarLoteRps", New Object() {arg0})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub consultarLoteRpsAsync(ByVal arg0 As String)
            Me.consultarLoteRpsAsync(arg0, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub consultarLoteRpsAsync(ByVal arg0 As String, ByVal userState As Object)
            If (Me.consultarLoteRpsOperationCompleted Is Nothing) Then
                Me.consultarLoteRpsOperationCompleted = AddressOf Me.OnconsultarLoteRpsOperationCompleted
            End If
            ' Completion for consultarLoteRps is delivered to OnconsultarLoteRpsOperationCompleted
            ' through the cached field, never directly from this method.
            Me.InvokeAsync("consultarLoteRps", New Object() {arg0}, Me.consultarLoteRpsOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarLoteRpsOperationCompleted(ByVal arg As Object)
            If (Not (Me.consultarLoteRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent consultarLoteRpsCompleted(Me, New consultarLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("cancelarNfse", RequestNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", ResponseNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function cancelarNfse(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' The reply is returned as is. This class does not check it for success, so the caller
            ' must read the returned text to know whether the request was accepted.
            Dim results() As Object = Me.Invoke("cancelarNfse", New Object() {arg0})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub cancelarNfseAsync(ByVal arg0 As String)
            Me.cancelarNfseAsync(arg0, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub cancelarNfseAsync(ByVal arg0 As String, ByVal userState As Object)
            If (Me.cancelarNfseOperationCompleted Is Nothing) Then
                Me.cancelarNfseOperationCompleted = AddressOf Me.OncancelarNfseOperationCompleted
            End If
            ' A cancellation request for this call must use the identical userState object; an
            ' equal but different object does not match.
            Me.InvokeAsync("cancelarNfse", New Object() {arg0}, Me.cancelarNfseOperationCompleted, userState)
        End Sub
        
        Private Sub OncancelarNfseOperationCompleted(ByVal arg As Object)
            If (Not (Me.cancelarNfseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent cancelarNfseCompleted(Me, New cancelarNfseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("recepcionarDesTomados", RequestNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", ResponseNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function recepcionarDesTomados(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' As with every blocking call here, exceptions propagate to the caller, and no retry
            ' is attempted.
            Dim results() As Object = Me.Invoke("recepcionarDesTomados", New Object() {arg0})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub recepcionarDesTomadosAsync(ByVal arg0 As String)
            Me.recepcionarDesTomadosAsync(arg0, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub recepcionarDesTomadosAsync(ByVal arg0 As String, ByVal userState As Object)
            If (Me.recepcionarDesTomadosOperationCompleted Is Nothing) Then
                Me.recepcionarDesTomadosOperationCompleted = AddressOf Me.OnrecepcionarDesTomadosOperationCompleted
            End If
            ' userState may be any object, including a request identifier chosen by the caller,
            ' and it is returned untouched in the completion arguments.
            Me.InvokeAsync("recepcionarDesTomados", New Object() {arg0}, Me.recepcionarDesTomadosOperationCompleted, userState)
        End Sub
        
        Private Sub OnrecepcionarDesTomadosOperationCompleted(ByVal arg As Object)
            If (Not (Me.recepcionarDesTomadosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent recepcionarDesTomadosCompleted(Me, New recepcionarDesTomadosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("recepcionarDesPrestados", RequestNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", ResponseNamespace:="http://impl.nfse.services.l3grp.link3.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function recepcionarDesPrestados(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal arg0 As String) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' Last of the fourteen operations, with the same one-string-in, one-string-out
            ' contract as the rest.
            Dim results() As Object = Me.Invoke("recepcionarDesPrestados", New Object() {arg0})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub recepcionarDesPrestadosAsync(ByVal arg0 As String)
            Me.recepcionarDesPrestadosAsync(arg0, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub recepcionarDesPrestadosAsync(ByVal arg0 As String, ByVal userState As Object)
            If (Me.recepcionarDesPrestadosOperationCompleted Is Nothing) Then
                Me.recepcionarDesPrestadosOperationCompleted = AddressOf Me.OnrecepcionarDesPrestadosOperationCompleted
            End If
            ' The event for this operation fires on the posted context, so a handler that updates
            ' shared state must account for that thread.
            Me.InvokeAsync("recepcionarDesPrestados", New Object() {arg0}, Me.recepcionarDesPrestadosOperationCompleted, userState)
        End Sub
        
        Private Sub OnrecepcionarDesPrestadosOperationCompleted(ByVal arg As Object)
            If (Not (Me.recepcionarDesPrestadosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This handler is reached only through the delegate cached in
                ' recepcionarDesPrestadosOperationCompleted, which recepcionarDesPrestadosAsync
                ' sets on first use.
                RaiseEvent recepcionarDesPrestadosCompleted(Me, New recepcionarDesPrestadosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards unchanged to the base CancelAsync, which looks up the pending call by the
            ' userState object given to one of the Async methods.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing address counts as not local, so the Url setter can test the old address
            ' before one has been stored.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Building a Uri requires an absolute address. A relative or malformed string throws
            ' UriFormatException here, and that exception reaches whoever set Url, including the
            ' constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Port is the explicit port or, when none is given, the scheme's default, so a
            ' localhost address without a port never passes the 1024 test for http or https.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace

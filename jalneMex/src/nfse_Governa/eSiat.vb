' Client-side proxy for a SOAP web service with seven operations. Each operation sends one XML
' document as a string and returns a string. Every operation has a blocking form that calls Invoke
' and reads the first result. It also has an event-based form that calls InvokeAsync with a
' per-operation callback; that callback wraps the completion data in a typed event-args object and
' raises the matching event. The constructor reads the endpoint from application settings. The
' shadowed Url and UseDefaultCredentials properties share one flag, so default credentials that
' were switched on automatically for a localhost endpoint are switched off again when the URL
' moves away from localhost. The event-args classes keep the raw result array, and their Result
' property rethrows any error or cancellation before casting element 0.
Option Strict Off
Option Explicit On

Namespace nfse_Governa
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="eSiatSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class eSiat
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callbacks, one per operation. Each stays Nothing until the first asynchronous
        ''' call of its operation creates it. Later calls on the same instance reuse it, so no new
        ''' delegate is allocated per call.
        ''' </summary>
        Private RecepcionarConsultaRPSOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RecepcionarNFSeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RecepcionarLoteRpsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RecepcionarConsultaNotaCanceladaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RecepcionarLoteNotasCanceladasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarTomadorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificarExistenciaNotaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor switched default credentials on by itself for a local
        ''' URL. The Url setter may then undo that choice. Any write through the shadowed
        ''' UseDefaultCredentials property, or a non-local starting URL, sets it to True, and after
        ''' that the Url setter never touches the credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigns through the shadowed Url property rather than MyBase.Url, so the setting's
            ' value passes through the same credential check as any later assignment.
            Me.Url = Global.jalneMex.My.MySettings.Default.jalneMex_nfse_Governa_eSiat
            ' A URL counts as local when its host is localhost and its port is at least 1024. For
            ' example, a localhost URL on port 8080 takes this branch. A localhost URL on the
            ' default HTTP port 80 does not, because 80 < 1024.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This write goes through the shadowed property, which sets the flag to True as a
                ' side effect. The next line must therefore come after it to mark the credentials
                ' as automatic; swapping the two lines would leave the flag True.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local starting URL, nothing was switched on automatically, so the
                ' current credential setting counts as the caller's and is left alone by the Url
                ' setter.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, the credentials were
                ' turned on automatically, and the new URL is not local. The check reads
                ' MyBase.Url, so it sees the old URL; the value is stored only afterwards. Writing
                ' MyBase.UseDefaultCredentials directly bypasses the shadowed setter, so the flag
                ' stays False.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed so that every assignment, even one that repeats the current value, is recorded
        ''' as an explicit choice that the Url setter must respect.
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
        Public Event RecepcionarConsultaRPSCompleted As RecepcionarConsultaRPSCompletedEventHandler
        
        '''<remarks/>
        Public Event RecepcionarNFSeCompleted As RecepcionarNFSeCompletedEventHandler
        
        '''<remarks/>
        Public Event RecepcionarLoteRpsCompleted As RecepcionarLoteRpsCompletedEventHandler
        
        '''<remarks/>
        Public Event RecepcionarConsultaNotaCanceladaCompleted As RecepcionarConsultaNotaCanceladaCompletedEventHandler
        
        '''<remarks/>
        Public Event RecepcionarLoteNotasCanceladasCompleted As RecepcionarLoteNotasCanceladasCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsultarTomadorCompleted As ConsultarTomadorCompletedEventHandler
        
        '''<remarks/>
        Public Event VerificarExistenciaNotaCompleted As VerificarExistenciaNotaCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecepcionarConsultaRPS", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecepcionarConsultaRPS(ByVal pArquivoXML As String) As String
            ' Invoke finds this method's SOAP attribute by name, sends a document/literal wrapped
            ' request, and blocks until the reply arrives. A SOAP fault or transport failure comes
            ' back as an exception from Invoke, not as a return value. On success, element 0 of
            ' the array holds the single return value.
            Dim results() As Object = Me.Invoke("RecepcionarConsultaRPS", New Object() {pArquivoXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RecepcionarConsultaRPSAsync(ByVal pArquivoXML As String)
            ' Calls made through this overload carry Nothing as their state. They cannot be told
            ' apart later by CancelAsync or by the UserState of the completed event.
            Me.RecepcionarConsultaRPSAsync(pArquivoXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RecepcionarConsultaRPSAsync(ByVal pArquivoXML As String, ByVal userState As Object)
            ' The callback is created lazily on the first call and then kept in the field, so
            ' every later call of this operation on the instance passes the same delegate.
            If (Me.RecepcionarConsultaRPSOperationCompleted Is Nothing) Then
                Me.RecepcionarConsultaRPSOperationCompleted = AddressOf Me.OnRecepcionarConsultaRPSOperationCompleted
            End If
            ' Returns at once. When the call finishes, fails or is cancelled, the base class calls
            ' the callback with an InvokeCompletedEventArgs that carries results, error,
            ' cancellation and the userState given here.
            Me.InvokeAsync("RecepcionarConsultaRPS", New Object() {pArquivoXML}, Me.RecepcionarConsultaRPSOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecepcionarConsultaRPSOperationCompleted(ByVal arg As Object)
            ' RecepcionarConsultaRPSCompletedEvent is the backing field Visual Basic creates for
            ' the event. If no handler is attached, the completion is dropped without building an
            ' args object.
            If (Not (Me.RecepcionarConsultaRPSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results are passed even when Error is set or the call was cancelled. The Result
                ' property of the args class checks those first and rethrows, so a handler should
                ' read Error or Cancelled before touching Result.
                RaiseEvent RecepcionarConsultaRPSCompleted(Me, New RecepcionarConsultaRPSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecepcionarNFSe", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecepcionarNFSe(ByVal pArquivoXML As String) As String
            ' Same blocking pattern as RecepcionarConsultaRPS, under the RecepcionarNFSe action:
            ' one XML string in, the first element of the reply cast to String out.
            Dim results() As Object = Me.Invoke("RecepcionarNFSe", New Object() {pArquivoXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RecepcionarNFSeAsync(ByVal pArquivoXML As String)
            Me.RecepcionarNFSeAsync(pArquivoXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RecepcionarNFSeAsync(ByVal pArquivoXML As String, ByVal userState As Object)
            ' RecepcionarNFSeOperationCompleted is filled only once per instance, on the first
            ' asynchronous call of this operation.
            If (Me.RecepcionarNFSeOperationCompleted Is Nothing) Then
                Me.RecepcionarNFSeOperationCompleted = AddressOf Me.OnRecepcionarNFSeOperationCompleted
            End If
            Me.InvokeAsync("RecepcionarNFSe", New Object() {pArquivoXML}, Me.RecepcionarNFSeOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecepcionarNFSeOperationCompleted(ByVal arg As Object)
            ' Checks the RecepcionarNFSeCompleted backing field so that no event args are created
            ' while nobody listens.
            If (Not (Me.RecepcionarNFSeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecepcionarNFSeCompleted(Me, New RecepcionarNFSeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecepcionarLoteRps", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecepcionarLoteRps(ByVal pArquivoXML As String) As String
            ' Sends the document under the RecepcionarLoteRps action and blocks until the reply;
            ' any failure is thrown by Invoke.
            Dim results() As Object = Me.Invoke("RecepcionarLoteRps", New Object() {pArquivoXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RecepcionarLoteRpsAsync(ByVal pArquivoXML As String)
            Me.RecepcionarLoteRpsAsync(pArquivoXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RecepcionarLoteRpsAsync(ByVal pArquivoXML As String, ByVal userState As Object)
            If (Me.RecepcionarLoteRpsOperationCompleted Is Nothing) Then
                Me.RecepcionarLoteRpsOperationCompleted = AddressOf Me.OnRecepcionarLoteRpsOperationCompleted
            End If
            ' The userState given here reaches handlers unchanged through the UserState of
            ' RecepcionarLoteRpsCompletedEventArgs.
            Me.InvokeAsync("RecepcionarLoteRps", New Object() {pArquivoXML}, Me.RecepcionarLoteRpsOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecepcionarLoteRpsOperationCompleted(ByVal arg As Object)
            ' Raising is skipped when no handler is attached to RecepcionarLoteRpsCompleted.
            If (Not (Me.RecepcionarLoteRpsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecepcionarLoteRpsCompleted(Me, New RecepcionarLoteRpsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecepcionarConsultaNotaCancelada", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecepcionarConsultaNotaCancelada(ByVal pArquivoXML As String) As String
            ' Blocking call under the RecepcionarConsultaNotaCancelada action; element 0 of the
            ' result array is the reply string.
            Dim results() As Object = Me.Invoke("RecepcionarConsultaNotaCancelada", New Object() {pArquivoXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RecepcionarConsultaNotaCanceladaAsync(ByVal pArquivoXML As String)
            Me.RecepcionarConsultaNotaCanceladaAsync(pArquivoXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RecepcionarConsultaNotaCanceladaAsync(ByVal pArquivoXML As String, ByVal userState As Object)
            If (Me.RecepcionarConsultaNotaCanceladaOperationCompleted Is Nothing) Then
                Me.RecepcionarConsultaNotaCanceladaOperationCompleted = AddressOf Me.OnRecepcionarConsultaNotaCanceladaOperationCompleted
            End If
            ' Started calls run side by side with calls of other operations on the same instance,
            ' because each operation has its own callback field and event.
            Me.InvokeAsync("RecepcionarConsultaNotaCancelada", New Object() {pArquivoXML}, Me.RecepcionarConsultaNotaCanceladaOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecepcionarConsultaNotaCanceladaOperationCompleted(ByVal arg As Object)
            ' Skips building RecepcionarConsultaNotaCanceladaCompletedEventArgs when the event has
            ' no subscriber.
            If (Not (Me.RecepcionarConsultaNotaCanceladaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecepcionarConsultaNotaCanceladaCompleted(Me, New RecepcionarConsultaNotaCanceladaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecepcionarLoteNotasCanceladas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecepcionarLoteNotasCanceladas(ByVal pArquivoXML As String) As String
            ' Blocking call under the RecepcionarLoteNotasCanceladas action, following the same
            ' Invoke and cast-of-element-0 steps as the other operations.
            Dim results() As Object = Me.Invoke("RecepcionarLoteNotasCanceladas", New Object() {pArquivoXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RecepcionarLoteNotasCanceladasAsync(ByVal pArquivoXML As String)
            Me.RecepcionarLoteNotasCanceladasAsync(pArquivoXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RecepcionarLoteNotasCanceladasAsync(ByVal pArquivoXML As String, ByVal userState As Object)
            If (Me.RecepcionarLoteNotasCanceladasOperationCompleted Is Nothing) Then
                Me.RecepcionarLoteNotasCanceladasOperationCompleted = AddressOf Me.OnRecepcionarLoteNotasCanceladasOperationCompleted
            End If
            ' Completion arrives at OnRecepcionarLoteNotasCanceladasOperationCompleted, which
            ' turns it into the typed event.
            Me.InvokeAsync("RecepcionarLoteNotasCanceladas", New Object() {pArquivoXML}, Me.RecepcionarLoteNotasCanceladasOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecepcionarLoteNotasCanceladasOperationCompleted(ByVal arg As Object)
            If (Not (Me.RecepcionarLoteNotasCanceladasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecepcionarLoteNotasCanceladasCompleted(Me, New RecepcionarLoteNotasCanceladasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ConsultarTomador", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarTomador(ByVal pArquivoXML As String) As String
            ' Blocking call under the ConsultarTomador action; the XML request string is sent as
            ' the single wrapped parameter.
            Dim results() As Object = Me.Invoke("ConsultarTomador", New Object() {pArquivoXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsultarTomadorAsync(ByVal pArquivoXML As String)
            Me.ConsultarTomadorAsync(pArquivoXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsultarTomadorAsync(ByVal pArquivoXML As String, ByVal userState As Object)
            If (Me.ConsultarTomadorOperationCompleted Is Nothing) Then
                Me.ConsultarTomadorOperationCompleted = AddressOf Me.OnConsultarTomadorOperationCompleted
            End If
            ' The callback field checked above guarantees that a delegate exists before
            ' InvokeAsync receives it.
            Me.InvokeAsync("ConsultarTomador", New Object() {pArquivoXML}, Me.ConsultarTomadorOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarTomadorOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarTomadorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies all four completion values into ConsultarTomadorCompletedEventArgs so the
                ' handler sees error, cancellation and caller state together.
                RaiseEvent ConsultarTomadorCompleted(Me, New ConsultarTomadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificarExistenciaNota", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificarExistenciaNota(ByVal pArquivoXML As String) As String
            ' Blocking call under the VerificarExistenciaNota action; the reply is returned as a
            ' string, not as a Boolean.
            Dim results() As Object = Me.Invoke("VerificarExistenciaNota", New Object() {pArquivoXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VerificarExistenciaNotaAsync(ByVal pArquivoXML As String)
            Me.VerificarExistenciaNotaAsync(pArquivoXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VerificarExistenciaNotaAsync(ByVal pArquivoXML As String, ByVal userState As Object)
            If (Me.VerificarExistenciaNotaOperationCompleted Is Nothing) Then
                Me.VerificarExistenciaNotaOperationCompleted = AddressOf Me.OnVerificarExistenciaNotaOperationCompleted
            End If
            ' Each call passes the same cached VerificarExistenciaNotaOperationCompleted delegate
            ' and carries its own userState.
            Me.InvokeAsync("VerificarExistenciaNota", New Object() {pArquivoXML}, Me.VerificarExistenciaNotaOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificarExistenciaNotaOperationCompleted(ByVal arg As Object)
            ' As with the other operations, the event is raised only while at least one handler is
            ' attached.
            If (Not (Me.VerificarExistenciaNotaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificarExistenciaNotaCompleted(Me, New VerificarExistenciaNotaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Passes the userState to the base class, which cancels the pending call started with
            ' that same state. Its completed event then reports Cancelled as True.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL points at a local development endpoint. The constructor and the
        ''' Url setter use it to decide whether default credentials are switched on or cleared.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or empty input counts as not local and never reaches the Uri constructor.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed string, so a bad
            ' settings value or Url assignment fails here.
            Dim wsUri As System.Uri = New System.Uri(url)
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
    Public Class RecepcionarConsultaRPSCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The raw result array from the completed call, kept as received. It holds the reply at
        ''' index 0 when the call succeeded.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, in practice the proxy's completion callback, can
        ''' create these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws instead of returning a value when the call failed or was cancelled. The
                ' error is wrapped in a TargetInvocationException, and cancellation gives an
                ' InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                ' Reached only for a successful call, where element 0 of the array is the reply
                ' string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RecepcionarNFSeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the result array of a RecepcionarNFSe call; it is read only through Result.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Reading Result after a failed or cancelled RecepcionarNFSe call throws here
                ' rather than returning Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RecepcionarLoteRpsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result array of a RecepcionarLoteRps call, stored without copying or checking.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Rethrows a stored error or cancellation before the cast below is tried.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RecepcionarConsultaNotaCanceladaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result array of a RecepcionarConsultaNotaCancelada call, read by Result.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Same guard as the other args classes: Error or Cancelled turns into an exception
                ' on reading Result.
                Me.RaiseExceptionIfNecessary
                ' On success, returns the first element cast to String; the other elements of the
                ' array are never read.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace

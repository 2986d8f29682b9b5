' Calls a SOAP service over HTTP with two operations, Emitir and Cancelar, each available as a
' blocking call or as an asynchronous call that reports through an event. The client class
' serializes a request object into a wrapped, literal SOAP body, posts it to the URL read from
' application settings, and reads the reply into a ResponseBase subclass. The remaining classes
' are XML-serializable data holders: NotaFiscalDTO, with nested PessoaDTO and EnderecoDTO, rides
' in the Emitir request. Several optional values travel only while a paired Specified flag is
' true. Asynchronous results reach handlers through two event-argument classes whose Result
' rethrows failures.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_Proprio_Osasco_SP
    
    ''' <summary>
    ''' Proxy for the service binding: each public operation hands its method name and argument
    ''' array to the inherited Invoke or InvokeAsync, which builds the SOAP message from the
    ''' attributes on that method. The XmlInclude entries let the serializer recognize the request
    ''' and response subclasses where they appear typed as their base classes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpBinding_INotaFiscalEletronicaServico", [Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResponseBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RequestBase))>  _
    Public Class NotaFiscalEletronicaServico
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegate for asynchronous Emitir calls, created on first use and reused for
        ''' every later call; CancelarOperationCompleted plays the same role for Cancelar.
        ''' </summary>
        Private EmitirOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelarOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has assigned UseDefaultCredentials, or when the constructor found a
        ''' non-local URL; while it is false, the Url setter may switch default credentials back
        ''' off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Reads the endpoint from settings and turns on the default credentials of the current
        ''' security context only when that endpoint is localhost on port 1024 or above. In that
        ''' case the explicit flag stays false, so a later non-local Url can undo the automatic
        ''' choice.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Assigns through the shadowed Url setter, so the credential check in that setter runs
            ' for the configured value too.
            Me.Url = My.MySettings.Default.jalneMex_nfse_Proprio_Osasco_SP_NotaFiscalEletronicaServico
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Marking a non-local endpoint as explicit means the Url setter never resets
                ' UseDefaultCredentials on this instance afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that moving away from a local endpoint drops the default
        ''' credentials this class switched on by itself.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' The reset needs all three conditions: the current URL is local, the caller never
                ' set the credentials, and the new URL is not local. Example: moving from host
                ' localhost port 8080 to a remote host turns default credentials off. Moving from
                ' localhost 8080 to localhost 9090 keeps them. Once the caller has assigned
                ' UseDefaultCredentials, nothing changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly rather than through the shadowed one, so
                    ' the explicit flag stays false.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property, even of the current value, marks the credentials
        ''' as chosen by the caller, which stops the Url setter from changing them later.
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
        
        ''' <summary>
        ''' Raised once per finished EmitirAsync call, through the completion callback below, and
        ''' only when at least one handler is attached.
        ''' </summary>
        Public Event EmitirCompleted As EmitirCompletedEventHandler
        
        Public Event CancelarCompleted As CancelarCompletedEventHandler
        
        ''' <summary>
        ''' Blocking Emitir call: the attribute fixes the SOAPAction and the wrapped, literal body,
        ''' and a request of Nothing is sent as a nil element rather than left out.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/INotaFiscalEletronicaServico/Emitir", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Emitir(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal request As EmissaoNotaFiscalRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> EmissaoNotaFiscalResponse
            ' Invoke finds this method by name to read its attributes, serializes the argument
            ' array, posts it and returns the deserialized reply parts; a SOAP fault surfaces here
            ' as an exception.
            Dim results() As Object = Me.Invoke("Emitir", New Object() {request})
            ' Element 0 holds the return value, or Nothing for a nil reply. A reply with Erro set
            ' still returns normally, so callers must inspect the response themselves.
            Return CType(results(0),EmissaoNotaFiscalResponse)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as the user state.
        ''' </summary>
        Public Overloads Sub EmitirAsync(ByVal request As EmissaoNotaFiscalRequest)
            Me.EmitirAsync(request, Nothing)
        End Sub
        
        ''' <summary>
        ''' Queues Emitir in the background and returns at once. The userState comes back unchanged
        ''' in the completed event args and is the value CancelAsync matches to cancel this call.
        ''' </summary>
        Public Overloads Sub EmitirAsync(ByVal request As EmissaoNotaFiscalRequest, ByVal userState As Object)
            ' The delegate is created once and kept in the field, so repeated calls reuse the same
            ' callback.
            If (Me.EmitirOperationCompleted Is Nothing) Then
                Me.EmitirOperationCompleted = AddressOf Me.OnEmitirOperationCompleted
            End If
            Me.InvokeAsync("Emitir", New Object() {request}, Me.EmitirOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback the base class runs when an asynchronous Emitir finishes, whether it succeeded,
        ''' failed or was cancelled; it turns the base completion data into
        ''' EmitirCompletedEventArgs.
        ''' </summary>
        Private Sub OnEmitirOperationCompleted(ByVal arg As Object)
            ' EmitirCompletedEvent is the hidden backing field of the EmitirCompleted event, so
            ' this test skips the work when nobody has subscribed.
            If (Not (Me.EmitirCompletedEvent) Is Nothing) Then
                ' The base class passes InvokeCompletedEventArgs here. Results, Error, Cancelled
                ' and UserState are handed on so that the handler's Result can rethrow Error.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent EmitirCompleted(Me, New EmitirCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Blocking Cancelar call, built like Emitir: a request of Nothing is sent as a nil
        ''' element, and element 0 of the reply array is cast to CancelamentoNotaFiscalResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/INotaFiscalEletronicaServico/Cancelar", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Cancelar(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal request As CancelamentoNotaFiscalRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CancelamentoNotaFiscalResponse
            Dim results() As Object = Me.Invoke("Cancelar", New Object() {request})
            Return CType(results(0),CancelamentoNotaFiscalResponse)
        End Function
        
        Public Overloads Sub CancelarAsync(ByVal request As CancelamentoNotaFiscalRequest)
            Me.CancelarAsync(request, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous Cancelar, mirroring EmitirAsync with its own lazily created completion
        ''' delegate and its own event.
        ''' </summary>
        Public Overloads Sub CancelarAsync(ByVal request As CancelamentoNotaFiscalRequest, ByVal userState As Object)
            If (Me.CancelarOperationCompleted Is Nothing) Then
                Me.CancelarOperationCompleted = AddressOf Me.OnCancelarOperationCompleted
            End If
            Me.InvokeAsync("Cancelar", New Object() {request}, Me.CancelarOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CancelarCompleted only when it has subscribers, handing on the same four
        ''' completion values as OnEmitirOperationCompleted.
        ''' </summary>
        Private Sub OnCancelarOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelarCompleted(Me, New CancelarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending asynchronous call that was started with this userState. That call's
        ''' completed event then reports Cancelled, and reading its Result throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL points at the local machine from its text alone: the host must be
        ''' named localhost in any letter case and the port must be 1024 or above.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and String.Empty are reported as not local before any parsing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed string. When the
            ' earlier conditions in the Url setter already hold, an invalid new value therefore
            ' throws from here.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Body of the Emitir call; it adds the note to RequestBase, which carries no members of its
    ''' own.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Rgm.Eissnfe.Negocio.WebServices.Mensagem")>  _
    Public Class EmissaoNotaFiscalRequest
        Inherits RequestBase
        
        Private notaFiscalField As NotaFiscalDTO
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NotaFiscal() As NotaFiscalDTO
            Get
                Return Me.notaFiscalField
            End Get
            Set
                Me.notaFiscalField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Data for the note sent with Emitir. Reference and Nullable members marked IsNullable are
    ''' written as nil elements when Nothing. Boolean and Decimal members with no Specified partner
    ''' are always written, as False or 0 if never set. Members with a Specified partner are written
    ''' only while that flag is True.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Rgm.Eissnfe.Dominio.DataTransferObject." & _ 
        "Prestador")>  _
    Public Class NotaFiscalDTO
        
        Private aliquotaField As System.Nullable(Of Decimal)
        
        Private atividadeField As String
        
        Private chaveAutenticacaoField As String
        
        Private homologacaoField As Boolean
        
        Private informacoesAdicionaisField As String
        
        Private notificarTomadorPorEmailField As Boolean
        
        Private substituicaoTributariaField As Boolean
        
        Private tomadorField As PessoaDTO
        
        Private tomadorEstrangeiroField As Boolean
        
        ''' <summary>
        ''' Pairs with TomadorEstrangeiro; like every Specified flag in this class it starts False,
        ''' so the matching element is left out until the caller sets it.
        ''' </summary>
        Private tomadorEstrangeiroFieldSpecified As Boolean
        
        Private valorField As Decimal
        
        Private valorCSLLField As System.Nullable(Of Decimal)
        
        Private valorCSLLFieldSpecified As Boolean
        
        Private valorCofinsField As System.Nullable(Of Decimal)
        
        Private valorCofinsFieldSpecified As Boolean
        
        Private valorDeducaoField As System.Nullable(Of Decimal)
        
        Private valorINSSField As System.Nullable(Of Decimal)
        
        Private valorINSSFieldSpecified As Boolean
        
        Private valorIRField As System.Nullable(Of Decimal)
        
        Private valorIRFieldSpecified As Boolean
        
        Private valorOutrosImpostosField As System.Nullable(Of Decimal)
        
        Private valorOutrosImpostosFieldSpecified As Boolean
        
        Private valorPisPasepField As System.Nullable(Of Decimal)
        
        Private valorPisPasepFieldSpecified As Boolean
        
        ''' <summary>
        ''' Has no Specified partner, so an unset Aliquota is still sent, as a nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Aliquota() As System.Nullable(Of Decimal)
            Get
                Return Me.aliquotaField
            End Get
            Set
                Me.aliquotaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Atividade() As String
            Get
                Return Me.atividadeField
            End Get
            Set
                Me.atividadeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ChaveAutenticacao() As String
            Get
                Return Me.chaveAutenticacaoField
            End Get
            Set
                Me.chaveAutenticacaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Value type with no Specified flag: always written, False by default.
        ''' </summary>
        Public Property Homologacao() As Boolean
            Get
                Return Me.homologacaoField
            End Get
            Set
                Me.homologacaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property InformacoesAdicionais() As String
            Get
                Return Me.informacoesAdicionaisField
            End Get
            Set
                Me.informacoesAdicionaisField = value
            End Set
        End Property
        
        Public Property NotificarTomadorPorEmail() As Boolean
            Get
                Return Me.notificarTomadorPorEmailField
            End Get
            Set
                Me.notificarTomadorPorEmailField = value
            End Set
        End Property
        
        Public Property SubstituicaoTributaria() As Boolean
            Get
                Return Me.substituicaoTributariaField
            End Get
            Set
                Me.substituicaoTributariaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Tomador() As PessoaDTO
            Get
                Return Me.tomadorField
            End Get
            Set
                Me.tomadorField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written only while TomadorEstrangeiroSpecified is True; setting this property alone does
        ''' not change that flag.
        ''' </summary>
        Public Property TomadorEstrangeiro() As Boolean
            Get
                Return Me.tomadorEstrangeiroField
            End Get
            Set
                Me.tomadorEstrangeiroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property TomadorEstrangeiroSpecified() As Boolean
            Get
                Return Me.tomadorEstrangeiroFieldSpecified
            End Get
            Set
                Me.tomadorEstrangeiroFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always written; a note built without setting Valor is sent with 0.
        ''' </summary>
        Public Property Valor() As Decimal
            Get
                Return Me.valorField
            End Get
            Set
                Me.valorField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Two switches control this element. With ValorCSLLSpecified False it is omitted whatever
        ''' the value: ValorCSLL = 12.5 sends nothing. With the flag True and Nothing it sends a nil
        ''' element; with the flag True and 12.5 it sends 12.5. The other values below that have
        ''' Specified partners follow the same rule.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorCSLL() As System.Nullable(Of Decimal)
            Get
                Return Me.valorCSLLField
            End Get
            Set
                Me.valorCSLLField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Never written as an element itself; on deserialization the serializer sets it True when
        ''' the ValorCSLL element is present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorCSLLSpecified() As Boolean
            Get
                Return Me.valorCSLLFieldSpecified
            End Get
            Set
                Me.valorCSLLFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorCofins() As System.Nullable(Of Decimal)
            Get
                Return Me.valorCofinsField
            End Get
            Set
                Me.valorCofinsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorCofinsSpecified() As Boolean
            Get
                Return Me.valorCofinsFieldSpecified
            End Get
            Set
                Me.valorCofinsFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike its neighbours, ValorDeducao has no Specified partner, so it is always sent, as
        ''' nil when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorDeducao() As System.Nullable(Of Decimal)
            Get
                Return Me.valorDeducaoField
            End Get
            Set
                Me.valorDeducaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorINSS() As System.Nullable(Of Decimal)
            Get
                Return Me.valorINSSField
            End Get
            Set
                Me.valorINSSField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorINSSSpecified() As Boolean
            Get
                Return Me.valorINSSFieldSpecified
            End Get
            Set
                Me.valorINSSFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorIR() As System.Nullable(Of Decimal)
            Get
                Return Me.valorIRField
            End Get
            Set
                Me.valorIRField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorIRSpecified() As Boolean
            Get
                Return Me.valorIRFieldSpecified
            End Get
            Set
                Me.valorIRFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorOutrosImpostos() As System.Nullable(Of Decimal)
            Get
                Return Me.valorOutrosImpostosField
            End Get
            Set
                Me.valorOutrosImpostosField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorOutrosImpostosSpecified() As Boolean
            Get
                Return Me.valorOutrosImpostosFieldSpecified
            End Get
            Set
                Me.valorOutrosImpostosFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorPisPasep() As System.Nullable(Of Decimal)
            Get
                Return Me.valorPisPasepField
            End Get
            Set
                Me.valorPisPasepField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorPisPasepSpecified() As Boolean
            Get
                Return Me.valorPisPasepFieldSpecified
            End Get
            Set
                Me.valorPisPasepFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Party data nested in NotaFiscalDTO.Tomador. Every member is a nullable reference written as
    ''' a nil element when Nothing, so an empty PessoaDTO still sends all eight elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Rgm.Eissnfe.Dominio.DataTransferObject." & _ 
        "Contribuinte")>  _
    Public Class PessoaDTO
        
        Private cNPJField As String
        
        Private cPFField As String
        
        Private dDDField As String
        
        Private emailField As String
        
        ''' <summary>
        ''' Nested address; when left as Nothing it is sent as a nil Endereco element rather than as
        ''' an empty address.
        ''' </summary>
        Private enderecoField As EnderecoDTO
        
        Private inscricaoMunicipalField As String
        
        Private nomeField As String
        
        Private telefoneField As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CNPJ() As String
            Get
                Return Me.cNPJField
            End Get
            Set
                Me.cNPJField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CPF() As String
            Get
                Return Me.cPFField
            End Get
            Set
                Me.cPFField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DDD() As String
            Get
                Return Me.dDDField
            End Get
            Set
                Me.dDDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Endereco() As EnderecoDTO
            Get
                Return Me.enderecoField
            End Get
            Set
                Me.enderecoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property InscricaoMunicipal() As String
            Get
                Return Me.inscricaoMunicipalField
            End Get
            Set
                Me.inscricaoMunicipalField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Telefone() As String
            Get
                Return Me.telefoneField
            End Get
            Set
                Me.telefoneField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Address nested in PessoaDTO.Endereco. All nine members are strings sent as nil elements when
    ''' Nothing, and the code checks none of them for format.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Rgm.Eissnfe.Dominio.DataTransferObject." & _ 
        "Contribuinte")>  _
    Public Class EnderecoDTO
        
        Private bairroField As String
        
        Private cEPField As String
        
        Private cidadeField As String
        
        Private complementoField As String
        
        Private estadoField As String
        
        Private logradouroField As String
        
        Private numeroField As String
        
        Private paisField As String
        
        Private tipoLogradouroField As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Bairro() As String
            Get
                Return Me.bairroField
            End Get
            Set
                Me.bairroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CEP() As String
            Get
                Return Me.cEPField
            End Get
            Set
                Me.cEPField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Cidade() As String
            Get
                Return Me.cidadeField
            End Get
            Set
                Me.cidadeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Complemento() As String
            Get
                Return Me.complementoField
            End Get
            Set
                Me.complementoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Estado() As String
            Get
                Return Me.estadoField
            End Get
            Set
                Me.estadoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Logradouro() As String
            Get
                Return Me.logradouroField
            End Get
            Set
                Me.logradouroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set
                Me.numeroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Pais() As String
            Get
                Return Me.paisField
            End Get
            Set
                Me.paisField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property TipoLogradouro() As String
            Get
                Return Me.tipoLogradouroField
            End Get
            Set
                Me.tipoLogradouroField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Filled from the Emitir reply through EmissaoNotaFiscalResponse.NotaFiscalGerada; both values
    ''' are kept as strings just as the service returns them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Rgm.Eissnfe.Dominio.DataTransferObject." & _ 
        "Prestador")>  _
    Public Class NotaFiscalGeradaDTO
        
        Private autenticadorField As String
        
        Private numeroField As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Autenticador() As String
            Get
                Return Me.autenticadorField
            End Get
            Set
                Me.autenticadorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set
                Me.numeroField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Shared reply shape for both operations; the XmlInclude entries let a reply typed as this
    ''' base be read back as either subclass.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Rgm.Eissnfe.Negocio.WebServices.Mensagem"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EmissaoNotaFiscalResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CancelamentoNotaFiscalResponse))>  _
    Public Class ResponseBase
        
        Private erroField As Boolean
        
        Private erroFieldSpecified As Boolean
        
        Private mensagemErroField As String
        
        ''' <summary>
        ''' Erro reads False both when the reply said false and when it had no Erro element;
        ''' ErroSpecified, which the serializer sets True when the element is present, tells the two
        ''' apart.
        ''' </summary>
        Public Property Erro() As Boolean
            Get
                Return Me.erroField
            End Get
            Set
                Me.erroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ErroSpecified() As Boolean
            Get
                Return Me.erroFieldSpecified
            End Get
            Set
                Me.erroFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Text that accompanies Erro; Nothing when the element is absent or nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MensagemErro() As String
            Get
                Return Me.mensagemErroField
            End Get
            Set
                Me.mensagemErroField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Reply to Cancelar; it carries only the Erro and MensagemErro members inherited from
    ''' ResponseBase.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Rgm.Eissnfe.Negocio.WebServices.Mensagem")>  _
    Public Class CancelamentoNotaFiscalResponse
        Inherits ResponseBase
    End Class
    
    ''' <summary>
    ''' Reply to Emitir; NotaFiscalGerada is Nothing when the reply leaves it out or sends it as
    ''' nil.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Rgm.Eissnfe.Negocio.WebServices.Mensagem")>  _
    Public Class EmissaoNotaFiscalResponse
        Inherits ResponseBase
        
        Private notaFiscalGeradaField As NotaFiscalGeradaDTO
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NotaFiscalGerada() As NotaFiscalGeradaDTO
            Get
                Return Me.notaFiscalGeradaField
            End Get
            Set
                Me.notaFiscalGeradaField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Empty base for both request bodies, so the serializer can map each subclass through its
    ''' XmlInclude entries.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Rgm.Eissnfe.Negocio.WebServices.Mensagem"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EmissaoNotaFiscalRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CancelamentoNotaFiscalRequest))>  _
    Public Class RequestBase
    End Class
    
    ''' <summary>
    ''' Body of the Cancelar call, naming the note by NumeroNota. Homologacao has no Specified
    ''' partner, so it is always sent, as False unless set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Rgm.Eissnfe.Negocio.WebServices.Mensagem")>  _
    Public Class CancelamentoNotaFiscalRequest
        Inherits RequestBase
        
        Private chaveAutenticacaoField As String
        
        Private homologacaoField As Boolean
        
        Private numeroNotaField As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ChaveAutenticacao() As String
            Get
                Return Me.chaveAutenticacaoField
            End Get
            Set
                Me.chaveAutenticacaoField = value
            End Set
        End Property
        
        Public Property Homologacao() As Boolean
            Get
                Return Me.homologacaoField
            End Get
            Set
                Me.homologacaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NumeroNota() As String
            Get
                Return Me.numeroNotaField
            End Get
            Set
                Me.numeroNotaField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Delivered to EmitirCompleted handlers; it keeps the raw result array from the base
    ''' completion data and unpacks it only when Result is read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class EmitirCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As EmissaoNotaFiscalResponse
            Get
                ' Throws the stored error inside a TargetInvocationException, or an
                ' InvalidOperationException when the call was cancelled, so element 0 is read only
                ' for a completed call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),EmissaoNotaFiscalResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern as EmitirCompletedEventArgs, except that Result casts element 0 to
    ''' CancelamentoNotaFiscalResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CancelarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CancelamentoNotaFiscalResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CancelamentoNotaFiscalResponse)
            End Get
        End Property
    End Class
End Namespace

' Provides CDC, a SOAP client for four document lookups, along with the typed objects that the
' response XML is read into. Each lookup takes the same three strings. It can be called in a
' blocking form, which uses Invoke and casts the first result, or in an Async form, which queues
' InvokeAsync with a cached callback. That callback wraps the framework's completion data in a
' per-operation args class and raises the matching Completed event; the args' Result property
' rethrows any error or cancellation before it casts. The endpoint comes from application
' settings, and a flag shared by the constructor, Url and UseDefaultCredentials decides when
' default credentials are dropped. Each result class derives from an empty base whose XmlInclude
' and namespace let XmlSerializer map the response element to it.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Serasa_CDC
    
    ''' <summary>
    ''' One instance holds one endpoint URL and one credential setting for every call it makes. The
    ''' XmlInclude entries name the four empty base classes, so the serializer built for this client
    ''' also reaches their derived response types and, through Serialization2, the nested Endereco
    ''' type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CDCSoap", [Namespace]:="ConsultaCPF"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(prj_PDV.Serasa_CDC.Serialization3)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(prj_PDV.Serasa_CDC.Serialization2)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(prj_PDV.Serasa_CDC.Serialization1)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(prj_PDV.Serasa_CDC.Serialization))>  _
    Public Class CDC
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for PessoaFisicaSimplificadaAsync. It is created on the first async
        ''' call and reused by every later one on this instance.
        ''' </summary>
        Private PessoaFisicaSimplificadaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion callback for PessoaJuridicaSimplificadaAsync, created lazily like the
        ''' one above.
        ''' </summary>
        Private PessoaJuridicaSimplificadaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion callback for PessoaJuridicaNFeAsync, created lazily like the one
        ''' above.
        ''' </summary>
        Private PessoaJuridicaNFeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion callback for PessoaFisicaNFeAsync, created lazily like the one above.
        ''' </summary>
        Private PessoaFisicaNFeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only right after the constructor has turned on default credentials for a local
        ''' URL. Any use of the UseDefaultCredentials setter, or a non-local starting URL, makes it
        ''' True. The Url setter clears credentials only while it is False.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Assigning through the shadowed Url property runs its credential check before the
            ' settings value is stored.
            Me.Url = Global.prj_PDV.My.MySettings.Default.prj_PDV_Serasa_CDC_CDC
            ' The flag must be reset after the property assignment. The UseDefaultCredentials
            ' setter has just made it True, and if it stayed True a later move to a remote URL
            ' would keep sending default credentials.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local start address the credential choice is treated as explicit, so
                ' later Url changes never alter it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Because this is Shadows and not Overrides, the credential logic runs only when Url is
        ''' set through a reference typed as CDC. Setting it through a base-class reference skips
        ''' the check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: the constructor starts on localhost at port 8080, so default
                ' credentials are True and the flag is False. Setting Url to a remote host then
                ' clears credentials. Moving to localhost at port 9090 keeps them, because the new
                ' address is still local.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored only after the check, because the check reads the previous MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Also Shadows, so only sets made through a CDC reference mark the choice as explicit.
        ''' Setting it marks it even when the value does not change; after that, Url changes never
        ''' touch credentials again.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' From here on the Url setter leaves credentials alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised only after an Async call finishes, and only if a handler is attached when
        ''' completion arrives. In the event-based async pattern it is delivered through the
        ''' synchronization context that was current when the Async method was called.
        ''' </summary>
        Public Event PessoaFisicaSimplificadaCompleted As PessoaFisicaSimplificadaCompletedEventHandler
        
        Public Event PessoaJuridicaSimplificadaCompleted As PessoaJuridicaSimplificadaCompletedEventHandler
        
        Public Event PessoaJuridicaNFeCompleted As PessoaJuridicaNFeCompletedEventHandler
        
        Public Event PessoaFisicaNFeCompleted As PessoaFisicaNFeCompletedEventHandler
        
        ''' <summary>
        ''' Wrapped literal style sends the three arguments as child elements named after the
        ''' parameters EMail, Senha and Documento. Renaming a parameter therefore changes the
        ''' request XML. The response element is nullable, so the result can be Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ConsultaCPF/PessoaFisicaSimplificada", RequestNamespace:="ConsultaCPF", ResponseNamespace:="ConsultaCPF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PessoaFisicaSimplificada(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="urn:PessoaFisicaSimplificada", IsNullable:=true)> PessoaFisicaSimplificada
            ' The name passed to Invoke must match this method, since the base class finds the
            ' SOAP attributes through it. The array order must follow the parameter order. The
            ' call blocks, and a SOAP fault surfaces as a SoapException.
            Dim results() As Object = Me.Invoke("PessoaFisicaSimplificada", New Object() {EMail, Senha, Documento})
            ' Element 0 holds the return value. CType of Nothing yields Nothing when the service
            ' sends a nil element.
            Return CType(results(0),PessoaFisicaSimplificada)
        End Function
        
        Public Overloads Sub PessoaFisicaSimplificadaAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String)
            ' Passes Nothing as userState, which the Completed event then reports as its
            ' UserState.
            Me.PessoaFisicaSimplificadaAsync(EMail, Senha, Documento, Nothing)
        End Sub
        
        Public Overloads Sub PessoaFisicaSimplificadaAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String, ByVal userState As Object)
            ' The delegate is created once and then cached, so repeated calls share the same
            ' callback.
            If (Me.PessoaFisicaSimplificadaOperationCompleted Is Nothing) Then
                Me.PessoaFisicaSimplificadaOperationCompleted = AddressOf Me.OnPessoaFisicaSimplificadaOperationCompleted
            End If
            ' Returns at once; the outcome is reported only through
            ' OnPessoaFisicaSimplificadaOperationCompleted.
            Me.InvokeAsync("PessoaFisicaSimplificada", New Object() {EMail, Senha, Documento}, Me.PessoaFisicaSimplificadaOperationCompleted, userState)
        End Sub
        
        Private Sub OnPessoaFisicaSimplificadaOperationCompleted(ByVal arg As Object)
            ' PessoaFisicaSimplificadaCompletedEvent is the hidden backing field Visual Basic
            ' creates for the event. With no handler attached, the result, and any error, is
            ' discarded without notice.
            If (Not (Me.PessoaFisicaSimplificadaCompletedEvent) Is Nothing) Then
                ' The base protocol always passes InvokeCompletedEventArgs here, which carries the
                ' results array together with the error, cancellation and state values.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The error is not thrown here. It is stored in the args and thrown only when the
                ' handler reads Result.
                RaiseEvent PessoaFisicaSimplificadaCompleted(Me, New PessoaFisicaSimplificadaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same request shape as PessoaFisicaSimplificada. The response element is read from the
        ''' urn:PessoaJuridicaSimplificada namespace instead.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ConsultaCPF/PessoaJuridicaSimplificada", RequestNamespace:="ConsultaCPF", ResponseNamespace:="ConsultaCPF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PessoaJuridicaSimplificada(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="urn:PessoaJuridicaSimplificada", IsNullable:=true)> PessoaJuridicaSimplificada
            Dim results() As Object = Me.Invoke("PessoaJuridicaSimplificada", New Object() {EMail, Senha, Documento})
            ' Nothing when the service returns a nil element.
            Return CType(results(0),PessoaJuridicaSimplificada)
        End Function
        
        Public Overloads Sub PessoaJuridicaSimplificadaAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String)
            Me.PessoaJuridicaSimplificadaAsync(EMail, Senha, Documento, Nothing)
        End Sub
        
        Public Overloads Sub PessoaJuridicaSimplificadaAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String, ByVal userState As Object)
            If (Me.PessoaJuridicaSimplificadaOperationCompleted Is Nothing) Then
                Me.PessoaJuridicaSimplificadaOperationCompleted = AddressOf Me.OnPessoaJuridicaSimplificadaOperationCompleted
            End If
            ' The operation name must match the one used by the blocking call so that the same
            ' SOAP attributes apply.
            Me.InvokeAsync("PessoaJuridicaSimplificada", New Object() {EMail, Senha, Documento}, Me.PessoaJuridicaSimplificadaOperationCompleted, userState)
        End Sub
        
        Private Sub OnPessoaJuridicaSimplificadaOperationCompleted(ByVal arg As Object)
            ' If no handler is attached when the call finishes, the outcome is dropped.
            If (Not (Me.PessoaJuridicaSimplificadaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PessoaJuridicaSimplificadaCompleted(Me, New PessoaJuridicaSimplificadaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The response is a PessoaJuridicaNFe, which can contain a nested Endereco read from the
        ''' same urn:PessoaJuridicaNFe namespace.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ConsultaCPF/PessoaJuridicaNFe", RequestNamespace:="ConsultaCPF", ResponseNamespace:="ConsultaCPF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PessoaJuridicaNFe(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="urn:PessoaJuridicaNFe", IsNullable:=true)> PessoaJuridicaNFe
            Dim results() As Object = Me.Invoke("PessoaJuridicaNFe", New Object() {EMail, Senha, Documento})
            ' A missing or nil element yields Nothing instead of an exception.
            Return CType(results(0),PessoaJuridicaNFe)
        End Function
        
        Public Overloads Sub PessoaJuridicaNFeAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String)
            Me.PessoaJuridicaNFeAsync(EMail, Senha, Documento, Nothing)
        End Sub
        
        Public Overloads Sub PessoaJuridicaNFeAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String, ByVal userState As Object)
            If (Me.PessoaJuridicaNFeOperationCompleted Is Nothing) Then
                Me.PessoaJuridicaNFeOperationCompleted = AddressOf Me.OnPessoaJuridicaNFeOperationCompleted
            End If
            ' Queued on the base protocol; the cached callback below reports completion.
            Me.InvokeAsync("PessoaJuridicaNFe", New Object() {EMail, Senha, Documento}, Me.PessoaJuridicaNFeOperationCompleted, userState)
        End Sub
        
        Private Sub OnPessoaJuridicaNFeOperationCompleted(ByVal arg As Object)
            ' Checks the hidden event backing field before it builds any args.
            If (Not (Me.PessoaJuridicaNFeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PessoaJuridicaNFeCompleted(Me, New PessoaJuridicaNFeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The response element uses the urn:PessoaFisicaNFe namespace, where PessoaFisicaNFe's
        ''' Date field is parsed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ConsultaCPF/PessoaFisicaNFe", RequestNamespace:="ConsultaCPF", ResponseNamespace:="ConsultaCPF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PessoaFisicaNFe(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="urn:PessoaFisicaNFe", IsNullable:=true)> PessoaFisicaNFe
            Dim results() As Object = Me.Invoke("PessoaFisicaNFe", New Object() {EMail, Senha, Documento})
            ' Element 0 is the deserialized PessoaFisicaNFe, or Nothing.
            Return CType(results(0),PessoaFisicaNFe)
        End Function
        
        Public Overloads Sub PessoaFisicaNFeAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String)
            Me.PessoaFisicaNFeAsync(EMail, Senha, Documento, Nothing)
        End Sub
        
        Public Overloads Sub PessoaFisicaNFeAsync(ByVal EMail As String, ByVal Senha As String, ByVal Documento As String, ByVal userState As Object)
            If (Me.PessoaFisicaNFeOperationCompleted Is Nothing) Then
                Me.PessoaFisicaNFeOperationCompleted = AddressOf Me.OnPessoaFisicaNFeOperationCompleted
            End If
            ' Same pattern as the other async calls; userState travels through unchanged.
            Me.InvokeAsync("PessoaFisicaNFe", New Object() {EMail, Senha, Documento}, Me.PessoaFisicaNFeOperationCompleted, userState)
        End Sub
        
        Private Sub OnPessoaFisicaNFeOperationCompleted(ByVal arg As Object)
            ' Without a handler the completion, including any error, is ignored.
            If (Not (Me.PessoaFisicaNFeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PessoaFisicaNFeCompleted(Me, New PessoaFisicaNFeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The userState must be the same object passed to the Async call. When a cancelled call
        ''' completes, its event args report Cancelled, and reading Result throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' True only for an absolute URI whose host text equals localhost, ignoring case, and whose
        ''' port is 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and the String.Empty instance return False before any parsing is attempted.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws UriFormatException for relative or malformed text, so
            ' such a URL makes the constructor or the Url setter fail.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Response of PessoaFisicaSimplificada. The XmlType namespace must match the response
    ''' element's namespace, or the properties stay at their defaults.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:PessoaFisicaSimplificada")>  _
    Public Class PessoaFisicaSimplificada
        Inherits Serialization
        
        ''' <summary>
        ''' Filled from the Nome element; stays Nothing when that element is absent.
        ''' </summary>
        Private nomeField As String
        
        Private mensagemField As String
        
        ''' <summary>
        ''' A Boolean value field, so it reads False when the response leaves out Status.
        ''' </summary>
        Private statusField As Boolean
        
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
        
        Public Property Mensagem() As String
            Get
                Return Me.mensagemField
            End Get
            Set
                Me.mensagemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' False both when the service sends false and when the element is missing; the two cases
        ''' cannot be told apart here.
        ''' </summary>
        Public Property Status() As Boolean
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Empty base class that exists so XmlInclude can tie PessoaFisicaSimplificada into the
    ''' serializer. With no TypeName given, its XML type name is the class name Serialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PessoaFisicaSimplificada)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:PessoaFisicaSimplificada")>  _
    Public Class Serialization
    End Class
    
    ''' <summary>
    ''' Uses TypeName Serialization in its own namespace, so it shares the XML type name of the
    ''' other bases while keeping a distinct class name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PessoaFisicaNFe)),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="Serialization", [Namespace]:="urn:PessoaFisicaNFe")>  _
    Public Class Serialization3
    End Class
    
    ''' <summary>
    ''' Response of PessoaFisicaNFe. It carries more fields than the simplified form, including a
    ''' Date.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:PessoaFisicaNFe")>  _
    Public Class PessoaFisicaNFe
        Inherits Serialization3
        
        Private documentoField As String
        
        Private nomeField As String
        
        Private situacaoRFBField As String
        
        ''' <summary>
        ''' Parsed as an XML date-time. If the element is absent it keeps Date's default value, and
        ''' text that cannot be parsed fails the whole deserialization.
        ''' </summary>
        Private dataConsultaRFBField As Date
        
        Private protocoloRFBField As String
        
        Private digitoVerificadorField As String
        
        Private mensagemField As String
        
        ''' <summary>
        ''' Reads False when the element is missing.
        ''' </summary>
        Private statusField As Boolean
        
        Public Property Documento() As String
            Get
                Return Me.documentoField
            End Get
            Set
                Me.documentoField = value
            End Set
        End Property
        
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
        
        Public Property SituacaoRFB() As String
            Get
                Return Me.situacaoRFBField
            End Get
            Set
                Me.situacaoRFBField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Holds the parsed Date value from dataConsultaRFBField.
        ''' </summary>
        Public Property DataConsultaRFB() As Date
            Get
                Return Me.dataConsultaRFBField
            End Get
            Set
                Me.dataConsultaRFBField = value
            End Set
        End Property
        
        Public Property ProtocoloRFB() As String
            Get
                Return Me.protocoloRFBField
            End Get
            Set
                Me.protocoloRFBField = value
            End Set
        End Property
        
        Public Property DigitoVerificador() As String
            Get
                Return Me.digitoVerificadorField
            End Get
            Set
                Me.digitoVerificadorField = value
            End Set
        End Property
        
        Public Property Mensagem() As String
            Get
                Return Me.mensagemField
            End Get
            Set
                Me.mensagemField = value
            End Set
        End Property
        
        Public Property Status() As Boolean
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Includes both Endereco and PessoaJuridicaNFe, since the latter contains the former and both
    ''' share the urn:PessoaJuridicaNFe namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Endereco)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PessoaJuridicaNFe)),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="Serialization", [Namespace]:="urn:PessoaJuridicaNFe")>  _
    Public Class Serialization2
    End Class
    
    ''' <summary>
    ''' Address nested inside PessoaJuridicaNFe. Its namespace must match the parent's so that the
    ''' nested element is recognized.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:PessoaJuridicaNFe")>  _
    Public Class Endereco
        Inherits Serialization2
        
        ''' <summary>
        ''' Typed as TiposEnderecos, so its XML text must match one of that type's serialized
        ''' values, or deserialization fails.
        ''' </summary>
        Private tipoField As TiposEnderecos
        
        Private logradouroField As String
        
        Private numeroField As String
        
        Private complementoField As String
        
        Private bairroField As String
        
        Private cidadeField As String
        
        Private estadoField As String
        
        Private cEPField As String
        
        ''' <summary>
        ''' Parsed as a Date; keeps the default value when absent.
        ''' </summary>
        Private dataAtualizacaoField As Date
        
        ''' <summary>
        ''' A value type, so it reads 0 when the element is missing.
        ''' </summary>
        Private codigoIBGEField As Integer
        
        Public Property Tipo() As TiposEnderecos
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
            End Set
        End Property
        
        Public Property Logradouro() As String
            Get
                Return Me.logradouroField
            End Get
            Set
                Me.logradouroField = value
            End Set
        End Property
        
        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set
                Me.numeroField = value
            End Set
        End Property
        
        Public Property Complemento() As String
            Get
                Return Me.complementoField
            End Get
            Set
                Me.complementoField = value
            End Set
        End Property
        
        Public Property Bairro() As String
            Get
                Return Me.bairroField
            End Get
            Set
                Me.bairroField = value
            End Set
        End Property
        
        Public Property Cidade() As String
            Get
                Return Me.cidadeField
            End Get
            Set
                Me.cidadeField = value
            End Set
        End Property
        
        Public Property Estado() As String
            Get
                Return Me.estadoField
            End Get
            Set
                Me.estadoField = value
            End Set
        End Property
        
        Public Property CEP() As String
            Get
                Return Me.cEPField
            End Get
            Set
                Me.cEPField = value
            End Set
        End Property
        
        Public Property DataAtualizacao() As Date
            Get
                Return Me.dataAtualizacaoField
            End Get
            Set
                Me.dataAtualizacaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' 0 here can mean either an absent element or a real 0.
        ''' </summary>
        Public Property CodigoIBGE() As Integer
            Get
                Return Me.codigoIBGEField
            End Get
            Set
                Me.codigoIBGEField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Response of PessoaJuridicaNFe. It holds one nested Endereco plus string fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:PessoaJuridicaNFe")>  _
    Public Class PessoaJuridicaNFe
        Inherits Serialization2
        
        Private documentoField As String
        
        Private razaoSocialField As String
        
        Private nomeFantasiaField As String
        
        ''' <summary>
        ''' Kept as String rather than Date, so its text passes through unparsed, unlike the Date
        ''' fields elsewhere in the namespace.
        ''' </summary>
        Private dataFundacaoField As String
        
        ''' <summary>
        ''' Nothing when the response has no address element, so callers must check it before
        ''' reading its fields.
        ''' </summary>
        Private enderecoField As Endereco
        
        Private cNAEField As String
        
        Private cNAEDescricaoField As String
        
        Private situacaoRFBField As String
        
        Private mensagemField As String
        
        ''' <summary>
        ''' Reads False when the element is missing.
        ''' </summary>
        Private statusField As Boolean
        
        Public Property Documento() As String
            Get
                Return Me.documentoField
            End Get
            Set
                Me.documentoField = value
            End Set
        End Property
        
        Public Property RazaoSocial() As String
            Get
                Return Me.razaoSocialField
            End Get
            Set
                Me.razaoSocialField = value
            End Set
        End Property
        
        Public Property NomeFantasia() As String
            Get
                Return Me.nomeFantasiaField
            End Get
            Set
                Me.nomeFantasiaField = value
            End Set
        End Property
        
        Public Property DataFundacao() As String
            Get
                Return Me.dataFundacaoField
            End Get
            Set
                Me.dataFundacaoField = value
            End Set
        End Property
        
        Public Property Endereco() As Endereco
            Get
                Return Me.enderecoField
            End Get
            Set
                Me.enderecoField = value
            End Set
        End Property
        
        Public Property CNAE() As String
            Get
                Return Me.cNAEField
            End Get
            Set
                Me.cNAEField = value
            End Set
        End Property
        
        Public Property CNAEDescricao() As String
            Get
                Return Me.cNAEDescricaoField
            End Get
            Set
                Me.cNAEDescricaoField = value
            End Set
        End Property
        
        Public Property SituacaoRFB() As String
            Get
                Return Me.situacaoRFBField
            End Get
            Set
                Me.situacaoRFBField = value
            End Set
        End Property
        
        Public Property Mensagem() As String
            Get
                Return Me.mensagemField
            End Get
            Set
                Me.mensagemField = value
            End Set
        End Property
        
        Public Property Status() As Boolean
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Empty base class in the urn:PessoaJuridicaSimplificada namespace that brings
    ''' PessoaJuridicaSimplificada into the serializer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PessoaJuridicaSimplificada)),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="Serialization", [Namespace]:="urn:PessoaJuridicaSimplificada")>  _
    Public Class Serialization1
    End Class
    
    ''' <summary>
    ''' Response of PessoaJuridicaSimplificada, with the same three-field layout as the simplified
    ''' person form except that RazaoSocial replaces Nome.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:PessoaJuridicaSimplificada")>  _
    Public Class PessoaJuridicaSimplificada
        Inherits Serialization1
        
        Private razaoSocialField As String
        
        Private mensagemField As String
        
        ''' <summary>
        ''' A missing element leaves this False.
        ''' </summary>
        Private statusField As Boolean
        
        Public Property RazaoSocial() As String
            Get
                Return Me.razaoSocialField
            End Get
            Set
                Me.razaoSocialField = value
            End Set
        End Property
        
        Public Property Mensagem() As String
            Get
                Return Me.mensagemField
            End Get
            Set
                Me.mensagemField = value
            End Set
        End Property
        
        Public Property Status() As Boolean
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Only CDC can build these args, because the constructor is Friend. It keeps the raw results
    ''' array until Result is read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PessoaFisicaSimplificadaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The array taken from InvokeCompletedEventArgs; element 0 holds the response object.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As PessoaFisicaSimplificada
            Get
                ' Throws the stored error wrapped in a TargetInvocationException, or an
                ' InvalidOperationException if the call was cancelled, before any cast is
                ' attempted.
                Me.RaiseExceptionIfNecessary
                ' Reached only for a successful call; yields Nothing when the response element was
                ' nil.
                Return CType(Me.results(0),PessoaFisicaSimplificada)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern for the PessoaJuridicaSimplificada operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PessoaJuridicaSimplificadaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As PessoaJuridicaSimplificada
            Get
                ' Reading Result after a failure or cancellation throws instead of returning.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),PessoaJuridicaSimplificada)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern for the PessoaJuridicaNFe operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PessoaJuridicaNFeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As PessoaJuridicaNFe
            Get
                Me.RaiseExceptionIfNecessary
                ' The returned object can carry a nested Endereco, which may be Nothing.
                Return CType(Me.results(0),PessoaJuridicaNFe)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern for the PessoaFisicaNFe operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PessoaFisicaNFeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As PessoaFisicaNFe
            Get
                ' Any failure surfaces here, not when the event is raised.
                Me.RaiseExceptionIfNecessary
                ' Cast from the first result element; Nothing when the service returned nil.
                Return CType(Me.results(0),PessoaFisicaNFe)
            End Get
        End Property
    End Class
    
End Namespace

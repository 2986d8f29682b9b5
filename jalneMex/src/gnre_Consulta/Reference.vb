' Client proxy for the GnreResultadoLote service, which posts an XmlNode through consultar over
' SOAP 1.2 to an endpoint URL read from application settings. Before calling, a caller fills
' gnreCabecMsgValue, and its versaoDados goes out as a SOAP header. consultar waits for the reply
' and returns the gnreRespostaMsg node. consultarAsync returns at once and later raises
' consultarCompleted, whose Result yields the same node or rethrows the failure. The constructor,
' the Url setter and the UseDefaultCredentials setter share one flag, so default credentials
' turned on for a local host are dropped on moving to a remote host only if nobody set them by
' hand.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace gnre_Consulta
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="GnreResultadoLote", [Namespace]:="http://www.gnre.pe.gov.br/webservice/GnreResultadoLote")>  _
    Public Class GnreResultadoLote
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Header sent with each consultar request; stays Nothing until gnreCabecMsgValue is
        ''' assigned.
        ''' </summary>
        Private gnreCabecMsgValueField As gnreCabecMsg
        
        ''' <summary>
        ''' Completion delegate, created lazily by the first consultarAsync call.
        ''' </summary>
        Private consultarOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Guards the Url setter: while False, moving from a local URL to a remote one turns
        ''' default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' SOAP 1.2 applies to requests unless SoapVersion is changed later.
            Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
            ' Assigning through the shadowed setter is harmless here: MyBase.Url has no address
            ' yet, so the old URL is not local and nothing changes.
            Me.Url = My.MySettings.Default.jalneMex_gnre_Consulta_GnreResultadoLote
            ' For localhost on port 1024 or above, default credentials are switched on and the
            ' flag is then put back to False. That order matters because the setter call just
            ' marked the choice explicit, which would otherwise block the Url setter from undoing
            ' it.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' The SoapHeaderAttribute on consultar names this property, so its value at call time
        ''' becomes the header.
        ''' </summary>
        Public Shadows Property gnreCabecMsgValue() As gnreCabecMsg
            Get
                Return Me.gnreCabecMsgValueField
            End Get
            Set
                Me.gnreCabecMsgValueField = value
            End Set
        End Property
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' The old URL is tested before MyBase.Url changes. With localhost port 5000 as the
                ' old URL, a remote new URL and the flag False, default credentials are cleared;
                ' if the flag is True, they stay as set.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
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
                ' Setting either value marks credentials as chosen, which stops the Url setter
                ' from overriding them.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event consultarCompleted As consultarCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("gnreCabecMsgValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.gnre.pe.gov.br/webservice/GnreResultadoLote/consultar", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function consultar(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.gnre.pe.gov.br/webservice/GnreResultadoLote")> ByVal gnreDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("gnreRespostaMsg", [Namespace]:="http://www.gnre.pe.gov.br/webservice/GnreResultadoLote")> System.Xml.XmlNode
            ' Invoke sends the node as the bare body, blocks for the response and throws on a SOAP
            ' fault; the first element of results is the response node.
            Dim results() As Object = Me.Invoke("consultar", New Object() {gnreDadosMsg})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub consultarAsync(ByVal gnreDadosMsg As System.Xml.XmlNode)
            Me.consultarAsync(gnreDadosMsg, Nothing)
        End Sub
        
        Public Overloads Sub consultarAsync(ByVal gnreDadosMsg As System.Xml.XmlNode, ByVal userState As Object)
            ' The callback is created once per instance and shared by every async call after it.
            If (Me.consultarOperationCompleted Is Nothing) Then
                Me.consultarOperationCompleted = AddressOf Me.OnconsultarOperationCompleted
            End If
            ' Does not wait; the reply, error or cancellation reaches the callback together with
            ' userState.
            Me.InvokeAsync("consultar", New Object() {gnreDadosMsg}, Me.consultarOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarOperationCompleted(ByVal arg As Object)
            ' consultarCompletedEvent is the event's implicit backing field; when no handler is
            ' attached, nothing is raised and the outcome is lost.
            If (Not (Me.consultarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Failures are carried inside the event arguments, not thrown here.
                RaiseEvent consultarCompleted(Me, New consultarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the outstanding async call whose userState is the given object.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for host localhost in any letter case with port 1024 or higher. For
        ''' example, localhost:8080 is local, while localhost:80 and any other host are not.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Throws UriFormatException when the string is not an absolute URI.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' SOAP header type for consultar, carrying versaoDados as an element of the service namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.gnre.pe.gov.br/webservice/GnreResultadoLote"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.gnre.pe.gov.br/webservice/GnreResultadoLote", IsNullable:=false)>  _
    Public Class gnreCabecMsg
        Inherits System.Web.Services.Protocols.SoapHeader
        
        Private versaoDadosField As String
        
        Public Property versaoDados() As String
            Get
                Return Me.versaoDadosField
            End Get
            Set
                Me.versaoDadosField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for consultarCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub consultarCompletedEventHandler(ByVal sender As Object, ByVal e As consultarCompletedEventArgs)
    
    ''' <summary>
    ''' Holds one async call's raw result array alongside the error, cancelled flag and userState
    ''' kept by the base class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Rethrows a failure or cancellation before any value is returned; after success,
                ' results(0) is the response node.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
End Namespace

' The client class of the tax-integration web service, in the form the web-service proxy
' generator writes it, with the operations the module calls.
Namespace nMivorioTributario

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Integracao_Mivorio_TributarioSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Integracao_Mivorio_Tributario
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Private validationSoapHeaderValueField As ValidationSoapHeader

        Public Sub New()
            MyBase.New
            Me.Url = Global.jalneMex.My.MySettings.Default.jalneMex_nMivorioTributario_Integracao_Mivorio_Tributario
        End Sub

        Public Property ValidationSoapHeaderValue() As ValidationSoapHeader
            Get
                Return Me.validationSoapHeaderValueField
            End Get
            Set
                Me.validationSoapHeaderValueField = value
            End Set
        End Property

        <System.Web.Services.Protocols.SoapHeaderAttribute("ValidationSoapHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Lancamentos_Contabeis", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Lancamentos_Contabeis(ByVal xml As System.Xml.XmlNode) As String
            Dim results() As Object = Me.Invoke("Lancamentos_Contabeis", New Object() {xml})
            Return CType(results(0),String)
        End Function

        <System.Web.Services.Protocols.SoapHeaderAttribute("ValidationSoapHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Lancamentos_Reducao_Z", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Lancamentos_Reducao_Z(ByVal xml As System.Xml.XmlNode) As String
            Dim results() As Object = Me.Invoke("Lancamentos_Reducao_Z", New Object() {xml})
            Return CType(results(0),String)
        End Function

        <System.Web.Services.Protocols.SoapHeaderAttribute("ValidationSoapHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Lancamento_Inventario", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Lancamento_Inventario(ByVal xml As System.Xml.XmlNode) As String
            Dim results() As Object = Me.Invoke("Lancamento_Inventario", New Object() {xml})
            Return CType(results(0),String)
        End Function

        <System.Web.Services.Protocols.SoapHeaderAttribute("ValidationSoapHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Pessoa_Conta_Ctb", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Pessoa_Conta_Ctb(ByVal xml As System.Xml.XmlNode) As String
            Dim results() As Object = Me.Invoke("Pessoa_Conta_Ctb", New Object() {xml})
            Return CType(results(0),String)
        End Function

    End Class

End Namespace

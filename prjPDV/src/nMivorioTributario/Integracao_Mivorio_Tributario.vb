' The client proxy of the tax-integration web service (the generated file left it out), with
' the operations the program calls: each sends one XML document under the ValidationSoapHeader
' token and returns the service's text reply (OK... on success). Written from its callers.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nMivorioTributario

    <System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Web.Services.WebServiceBindingAttribute(Name:="Integracao_Mivorio_TributarioSoap", [Namespace]:="http://tempuri.org/")>
    Public Class Integracao_Mivorio_Tributario
        Inherits SoapHttpClientProtocol

        Public ValidationSoapHeaderValue As ValidationSoapHeader

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.prj_PDV_nMivorioTributario_Integracao_Mivorio_Tributario
        End Sub

        <SoapHeaderAttribute("ValidationSoapHeaderValue"),
         SoapDocumentMethodAttribute("http://tempuri.org/Lancamentos_Contabeis", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function Lancamentos_Contabeis(ByVal Xml As System.Xml.XmlNode) As String
            Dim results() As Object = Me.Invoke("Lancamentos_Contabeis", New Object() {Xml})
            Return CType(results(0), String)
        End Function

        <SoapHeaderAttribute("ValidationSoapHeaderValue"),
         SoapDocumentMethodAttribute("http://tempuri.org/Pessoa_Conta_Ctb", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function Pessoa_Conta_Ctb(ByVal Xml As System.Xml.XmlNode) As String
            Dim results() As Object = Me.Invoke("Pessoa_Conta_Ctb", New Object() {Xml})
            Return CType(results(0), String)
        End Function

        <SoapHeaderAttribute("ValidationSoapHeaderValue"),
         SoapDocumentMethodAttribute("http://tempuri.org/Lancamentos_Fiscal_Entradas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function Lancamentos_Fiscal_Entradas(ByVal Xml As System.Xml.XmlNode) As String
            Dim results() As Object = Me.Invoke("Lancamentos_Fiscal_Entradas", New Object() {Xml})
            Return CType(results(0), String)
        End Function

        <SoapHeaderAttribute("ValidationSoapHeaderValue"),
         SoapDocumentMethodAttribute("http://tempuri.org/Lancamentos_Fiscal_Saidas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function Lancamentos_Fiscal_Saidas(ByVal Xml As System.Xml.XmlNode) As String
            Dim results() As Object = Me.Invoke("Lancamentos_Fiscal_Saidas", New Object() {Xml})
            Return CType(results(0), String)
        End Function

        <SoapHeaderAttribute("ValidationSoapHeaderValue"),
         SoapDocumentMethodAttribute("http://tempuri.org/Lancamentos_Reducao_Z", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function Lancamentos_Reducao_Z(ByVal Xml As System.Xml.XmlNode) As String
            Dim results() As Object = Me.Invoke("Lancamentos_Reducao_Z", New Object() {Xml})
            Return CType(results(0), String)
        End Function

        <SoapHeaderAttribute("ValidationSoapHeaderValue"),
         SoapDocumentMethodAttribute("http://tempuri.org/Lancamento_Inventario", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function Lancamento_Inventario(ByVal Xml As System.Xml.XmlNode) As String
            Dim results() As Object = Me.Invoke("Lancamento_Inventario", New Object() {Xml})
            Return CType(results(0), String)
        End Function

    End Class

End Namespace

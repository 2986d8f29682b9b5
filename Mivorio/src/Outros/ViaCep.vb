Imports System.Configuration
Imports System.Net
Imports System.Web.Script.Serialization

Namespace Mivorio.ViaCep

    ''' <summary>An address as the CEP service returns it.</summary>
    Public Class Endereco
        Public Property Cep As String
        Public Property Logradouro As String
        Public Property Complemento As String
        Public Property Bairro As String
        Public Property Localidade As String
        Public Property UF As String
        Public Property IBGE As String
    End Class

    ''' <summary>
    ''' Client of the CEP web service (GET {url}{cep}/json/). The address of the service comes
    ''' from the appSettings key "ViaCep.Url" and defaults to the public service.
    ''' </summary>
    Public NotInheritable Class ApiViaCep

        Public Const UrlPadrao As String = "https://viacep.com.br/ws/"

        Private Sub New()
        End Sub

        ''' <summary>The address of the CEP, or Nothing when the service does not know it.</summary>
        Public Shared Function ConsultarEndereco(ByVal cep As String) As Endereco
            Dim numero = New String(If(cep, "").Where(Function(c) Char.IsDigit(c)).ToArray())
            If numero.Length <> 8 Then Throw New ArgumentException("CEP inválido: " & cep)
            Dim url = If(ConfigurationManager.AppSettings("ViaCep.Url"), UrlPadrao)
            If Not url.EndsWith("/") Then url &= "/"
            Dim json As String
            Using cliente As New WebClient()
                cliente.Encoding = Text.Encoding.UTF8
                json = cliente.DownloadString(url & numero & "/json/")
            End Using
            Dim dados = New JavaScriptSerializer().Deserialize(Of Dictionary(Of String, Object))(json)
            If dados Is Nothing OrElse dados.ContainsKey("erro") Then Return Nothing
            Dim valor = Function(chave As String) If(dados.ContainsKey(chave) AndAlso dados(chave) IsNot Nothing, dados(chave).ToString(), "")
            Return New Endereco With {
                .Cep = valor("cep"), .Logradouro = valor("logradouro"), .Complemento = valor("complemento"),
                .Bairro = valor("bairro"), .Localidade = valor("localidade"), .UF = valor("uf"), .IBGE = valor("ibge")}
        End Function

    End Class

End Namespace

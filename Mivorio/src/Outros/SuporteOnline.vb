Imports System.Configuration
Imports System.Net
Imports System.Web.Script.Serialization
Imports Mivorio.Empresarial.Entities.Usuarios
Imports Mivorio.SuporteOnline.Exceptions

Namespace Mivorio.Empresarial.Negocios.Integracoes.Movidesk

    ''' <summary>The support desk's person of a system user, with the address that opens his support session.</summary>
    Public Class UsuarioSuporteOnline
        Public Property Id As String
        Public Property Url As String
    End Class

    ''' <summary>
    ''' Client of the online support desk of the reseller: GET {url}usuarios?revenda=…&amp;id=…&amp;nome=…&amp;login=…
    ''' answers {"id": …, "url": …} or, on a refusal, {"mensagem": …}. The address of the desk comes
    ''' from the appSettings key "SuporteOnline.Url".
    ''' </summary>
    Public Class SuporteOnlineServico

        Private ReadOnly _codigoRevenda As String

        Public Sub New(ByVal codigoRevenda As String)
            _codigoRevenda = codigoRevenda
        End Sub

        ''' <summary>The desk's person of the user (registered there by his code in the system); a refusal raises ResponseErroException.</summary>
        Public Function BuscarUsuarioMivorioId(ByVal usuario As Usuario, ByVal codigoRevenda As String) As UsuarioSuporteOnline
            Dim url = ConfigurationManager.AppSettings("SuporteOnline.Url")
            If String.IsNullOrWhiteSpace(url) Then Throw New ResponseErroException("O endereço do suporte online não foi configurado.")
            If Not url.EndsWith("/") Then url &= "/"
            Dim consulta = String.Format("usuarios?revenda={0}&id={1}&nome={2}&login={3}",
                                         Uri.EscapeDataString(If(codigoRevenda, _codigoRevenda)), usuario.Codigo,
                                         Uri.EscapeDataString(If(usuario.Nome, "")), Uri.EscapeDataString(If(usuario.Login, "")))
            Dim json As String
            Try
                Using cliente As New WebClient()
                    cliente.Encoding = Text.Encoding.UTF8
                    json = cliente.DownloadString(url & consulta)
                End Using
            Catch ex As WebException When ex.Response IsNot Nothing
                Using leitor As New IO.StreamReader(ex.Response.GetResponseStream())
                    json = leitor.ReadToEnd()
                End Using
            Catch ex As WebException
                Throw New ResponseErroException("O suporte online não respondeu: " & ex.Message, ex)
            End Try
            Dim dados As Dictionary(Of String, Object) = Nothing
            Try
                dados = New JavaScriptSerializer().Deserialize(Of Dictionary(Of String, Object))(json)
            Catch ex As ArgumentException
                Throw New ResponseErroException("Resposta inválida do suporte online.", ex)
            End Try
            Dim valor = Function(chave As String) If(dados IsNot Nothing AndAlso dados.ContainsKey(chave) AndAlso dados(chave) IsNot Nothing, dados(chave).ToString(), "")
            If valor("mensagem") <> "" Then Throw New ResponseErroException(valor("mensagem"))
            Return New UsuarioSuporteOnline With {.Id = valor("id"), .Url = valor("url")}
        End Function

    End Class

End Namespace

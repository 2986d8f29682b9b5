Imports System.Net
Imports System.Text
Imports System.Web.Script.Serialization
Imports Mivorio.Empresaria.DBO.Repositorios

Namespace Mivorio.Empresarial.Negocios.Integracoes.Stone

    ''' <summary>
    ''' Client of the Stone POS orders API (Stone Connect): an order sent to the branch's POS
    ''' terminal, read back until it is paid, then closed. The API address and the secret key are
    ''' the branch's invoicing settings (TBL_CONFIGURACOES_FATURAMENTO.DS_URL_API_STONE and
    ''' DS_CHAVE_STONE); the key goes as HTTP Basic user.
    ''' </summary>
    Friend Class ClienteStone

        Private ReadOnly _url As String
        Private ReadOnly _chave As String
        Private ReadOnly _json As New JavaScriptSerializer

        Friend Sub New(ByVal repositorio As RepositorioBaseAdodb, ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer)
            Dim configuracao As Object = repositorio.BuscarPorQuery(Of Object)(
                "SELECT DS_URL_API_STONE, DS_CHAVE_STONE FROM DBO.TBL_CONFIGURACOES_FATURAMENTO WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", codigoEmpresa, codigoFilial)
            If configuracao Is Nothing OrElse String.IsNullOrEmpty(configuracao.DS_URL_API_STONE) OrElse String.IsNullOrEmpty(configuracao.DS_CHAVE_STONE) Then
                Throw New InvalidOperationException("Integração Stone não configurada para a filial (endereço da API e chave).")
            End If
            _url = CStr(configuracao.DS_URL_API_STONE).TrimEnd("/"c)
            _chave = CStr(configuracao.DS_CHAVE_STONE)
        End Sub

        ''' <summary>Sends a request and returns the JSON answer read into dictionaries.</summary>
        Friend Function Enviar(ByVal metodo As String, ByVal caminho As String, Optional ByVal corpo As Object = Nothing) As Dictionary(Of String, Object)
            Dim requisicao = CType(WebRequest.Create(_url & caminho), HttpWebRequest)
            requisicao.Method = metodo
            requisicao.Accept = "application/json"
            requisicao.Headers(HttpRequestHeader.Authorization) = "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(_chave & ":"))
            If corpo IsNot Nothing Then
                Dim dados = Encoding.UTF8.GetBytes(_json.Serialize(corpo))
                requisicao.ContentType = "application/json"
                requisicao.ContentLength = dados.Length
                Using fluxo = requisicao.GetRequestStream()
                    fluxo.Write(dados, 0, dados.Length)
                End Using
            End If
            Using resposta = requisicao.GetResponse(), leitor As New IO.StreamReader(resposta.GetResponseStream(), Encoding.UTF8)
                Dim texto = leitor.ReadToEnd()
                Return If(String.IsNullOrWhiteSpace(texto), New Dictionary(Of String, Object), _json.Deserialize(Of Dictionary(Of String, Object))(texto))
            End Using
        End Function

        ''' <summary>The brand and the acquirer's NSU of a paid order, Nothing while it is not paid.</summary>
        Friend Function ObterPagamento(ByVal codigoPedido As String) As Tuple(Of String, String)
            Dim pedido = Enviar("GET", "/orders/" & Uri.EscapeDataString(codigoPedido))
            If Not String.Equals(TryCast(Valor(pedido, "status"), String), "paid", StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Dim cobrancas = TryCast(Valor(pedido, "charges"), ArrayList)
            Dim transacao = If(cobrancas Is Nothing OrElse cobrancas.Count = 0, Nothing, TryCast(Valor(TryCast(cobrancas(0), Dictionary(Of String, Object)), "last_transaction"), Dictionary(Of String, Object)))
            Dim cartao = TryCast(Valor(transacao, "card"), Dictionary(Of String, Object))
            Return Tuple.Create(TryCast(Valor(cartao, "brand"), String), CStr(If(Valor(transacao, "acquirer_nsu"), "")))
        End Function

        Private Shared Function Valor(ByVal objeto As Dictionary(Of String, Object), ByVal chave As String) As Object
            Dim resultado As Object = Nothing
            If objeto IsNot Nothing Then objeto.TryGetValue(chave, resultado)
            Return resultado
        End Function

    End Class

End Namespace

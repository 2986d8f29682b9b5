' Lists a branch's agronomic prescriptions and pesticide movements from two database views, and
' sends or cancels each one on the CIDASC server over HTTP with JSON bodies. ApiCidasc holds the
' branch's login, logs in lazily and reuses the session token until a 401 answer clears it. Cidasc
' reads one record's row from a view and passes it to ApiCidasc.Enviar. When the server answers
' with a protocol, Cidasc records that protocol in a "transmitted" table. Cancelling reads the
' stored protocol back, sends a DELETE for it, and removes the local row only when the server
' returns its exact success message. The listing queries select on the views' StatusTransmissao
' column: 0 for records to send and 1 for records to cancel.
Imports System.ComponentModel
Imports System.Configuration
Imports System.Net
Imports System.Web.Script.Serialization
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Dominio.Entidades.Cidasc

' The client of CIDASC, Santa Catarina's agricultural defence agency, that receives the
' agronomic prescriptions (receituários) and the pesticide movements of the branch. The agency's
' server is outside the program: its address is the "UrlApiCidasc" application setting.

Namespace Mivorio.Empresarial.Dominio.Entidades.Cidasc

    ''' <summary>Whether the screen sends the records or cancels the ones sent.</summary>
    Public Enum CidascTipoExportacao
        ''' <summary>
        ''' Transmitir and Enviar share the value 0, so they are one value at run time and the
        ''' queries below can only tell Cancelar (1) apart; reading the name or Description of 0
        ''' gives one of the two.
        ''' </summary>
        <Description("Transmitir")> Transmitir = 0
        <Description("Enviar")> Enviar = 0
        <Description("Cancelar")> Cancelar = 1
    End Enum

    ''' <summary>The branch has no CIDASC login and password registered.</summary>
    Public Class LoginSenhaNaoCadastrado
        Inherits Exception
        Public Sub New(ByVal mensagem As String)
            MyBase.New(mensagem)
        End Sub
    End Class

    ''' <summary>The server refused the session (expired or absent login): log in and repeat.</summary>
    Public Class UsuarioNaoAutenticado
        Inherits Exception
        Public Sub New(ByVal mensagem As String)
            MyBase.New(mensagem)
        End Sub
    End Class

    ''' <summary>The server's answer: the protocol of the record it took, or its messages.</summary>
    Public Class ResponseCidasc
        ''' <summary>
        ''' Codigo is the protocol the server gives a record it accepted, or the session token for
        ''' the login call. When it is empty or Nothing, the call was not accepted and Mensagem
        ''' holds the server's texts. Mensagem starts as an empty list so callers can read it when
        ''' the answer had no body.
        ''' </summary>
        Public Property Codigo As String
        Public Property Mensagem As New List(Of String)
    End Class

    ''' <summary>A locality of a municipality, as the server lists them.</summary>
    Public Class Localidade
        Public Property nrCodigoIBGE As Integer
        Public Property nmMunicipio As String
        Public Property idLocalidade As Integer
        Public Property nmlocalidade As String
    End Class

    ''' <summary>A sold item under an agronomic prescription (DBO.SEL_CIDASC_RECEITUARIOS).</summary>
    Public Class Receituario
        Public Property X_TRANSMITIR As Boolean
        Public Property CodigoReceituario As Long
        Public Property CodigoLancamento As Integer
        Public Property CodigoMaterial As Integer
        Public Property DescricaoMaterial As String
        Public Property ReponsavelTecnico As String
        Public Property CreaSC As String
        Public Property CodigoEmpresa As Integer
        Public Property CodigoFilial As Integer
        Public Property Registro As String
        Public Property NumeroReceituario As Long
        Public Property DocumentoProdutor As String
        Public Property responseError As String
        ''' <summary>
        ''' 0 for rows still to send and 1 for rows already sent; BuscarReceituarios and
        ''' BuscarMovimentacoes filter on it.
        ''' </summary>
        Public Property StatusTransmissao As Integer
        Public Property OrigemLancamento As String
    End Class

    ''' <summary>A pesticide item bought or sold (DBO.SEL_CIDASC_MOVIMENTACOES_AGROTOXICOS).</summary>
    Public Class MovimentacaoAgrotoxico
        Public Property X_TRANSMITIR As Boolean
        Public Property CodigoLancamento As Integer
        Public Property ItemLancamento As Integer
        Public Property CodigoMaterial As Integer
        Public Property DescricaoMaterial As String
        Public Property DataOperacao As Date?
        Public Property TipoOperacao As String
        Public Property Operacao As String
        Public Property NotaFiscal As String
        Public Property CodigoEmpresa As Integer
        Public Property CodigoFilial As Integer
        Public Property QuantidadeMovimentada As Decimal
        Public Property CodigoAgrotoxico As String
        Public Property responseError As String
        Public Property StatusTransmissao As Integer
    End Class

End Namespace

Namespace Mivorio.Empresarial.Servico.Cidasc

    ''' <summary>
    ''' The HTTP conversation with the CIDASC server: log in with the branch's login (table
    ''' TBL_CONFIGURACOES_CIDASC) and send JSON with the session's token.
    ''' </summary>
    Public Class ApiCidasc

        ''' <summary>
        ''' The constructor reads the credentials once. _token stays Nothing until Login stores one,
        ''' and a 401 answer resets it to Nothing, which makes the next authenticated call log in
        ''' again.
        ''' </summary>
        Private ReadOnly _login As String
        Private ReadOnly _senha As String
        Private _token As String

        Public Sub New(ByVal codigoEmpresa As Long, ByVal codigoFilial As Long)
            ' The row is handled as a dictionary of column name to value. The SELECT aliases the
            ' columns as Login and Senha, and Valor finds them whatever their case.
            Dim credencial = CType(RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Object)(
                "SELECT DS_LOGIN AS Login, DS_SENHA AS Senha FROM DBO.TBL_CONFIGURACOES_CIDASC WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", CInt(codigoEmpresa), CInt(codigoFilial)), IDictionary(Of String, Object))
            ' A missing row, or a blank login or password, stops construction, so an ApiCidasc
            ' instance holds both credentials.
            If credencial Is Nothing OrElse String.IsNullOrWhiteSpace(CStr(Valor(credencial, "login"))) OrElse String.IsNullOrWhiteSpace(CStr(Valor(credencial, "senha"))) Then
                Throw New LoginSenhaNaoCadastrado(String.Format("Login e senha da CIDASC não cadastrados para a filial {0}.", codigoFilial))
            End If
            _login = CStr(Valor(credencial, "login"))
            _senha = CStr(Valor(credencial, "senha"))
        End Sub

        ''' <summary>
        ''' Finds the key case-insensitively, so the name "login" finds a key "Login". An absent
        ''' name gives Nothing, which CStr keeps as Nothing and IsNullOrWhiteSpace then rejects.
        ''' </summary>
        Private Shared Function Valor(ByVal linha As IDictionary(Of String, Object), ByVal nome As String) As Object
            Dim chave = linha.Keys.FirstOrDefault(Function(k) String.Equals(k, nome, StringComparison.OrdinalIgnoreCase))
            Return If(chave Is Nothing, Nothing, linha(chave))
        End Function

        Private Shared ReadOnly Property Url As String
            Get
                Dim endereco = ConfigurationManager.AppSettings("UrlApiCidasc")
                If String.IsNullOrWhiteSpace(endereco) Then Throw New ConfigurationErrorsException("O endereço do servidor da CIDASC (UrlApiCidasc) não foi configurado.")
                ' Trailing slashes are trimmed and exactly one is added, so "srv/api" and
                ' "srv/api//" both become "srv/api/" and a resource name can be appended directly.
                ' A blank setting throws before any request is made.
                Return endereco.TrimEnd("/"c) & "/"
            End Get
        End Property

        Public Sub Login()
            ' The login call itself goes unauthenticated (False), and the session token comes back
            ' in the answer's Codigo.
            Dim resposta = Enviar("POST", "login", New Dictionary(Of String, Object) From {{"login", _login}, {"senha", _senha}}, False)
            _token = resposta.Codigo
            If String.IsNullOrEmpty(_token) Then Throw New UsuarioNaoAutenticado(String.Join(" ", resposta.Mensagem))
        End Sub

        ''' <summary>The localities of the municipality (its IBGE code) in the state.</summary>
        Public Function Localidade(ByVal uf As String, ByVal codigoIbge As Integer) As List(Of Localidade)
            ' Logs in on first use. The answer is read as a JSON array of localities; uf is
            ' escaped for the query string, and Nothing is sent as empty.
            If _token Is Nothing Then Login()
            Return New JavaScriptSerializer().Deserialize(Of List(Of Localidade))(Requisitar("GET", String.Format("localidades?uf={0}&codigoIbge={1}", Uri.EscapeDataString(If(uf, "")), codigoIbge), Nothing, True))
        End Function

        ''' <summary>Sends (or, with DELETE, cancels) a record; an answer without protocol carries the server's messages.</summary>
        Public Function Enviar(ByVal metodo As String, ByVal recurso As String, ByVal dados As Object, Optional ByVal autenticado As Boolean = True) As ResponseCidasc
            ' Only authenticated calls start the lazy login. Because Login's own call passes
            ' False, Login does not call itself again.
            If autenticado AndAlso _token Is Nothing Then Login()
            Dim texto = Requisitar(metodo, recurso, dados, autenticado)
            ' A blank body becomes an empty ResponseCidasc whose Codigo is Nothing, so callers
            ' treat it as not accepted.
            Return If(String.IsNullOrWhiteSpace(texto), New ResponseCidasc(), New JavaScriptSerializer().Deserialize(Of ResponseCidasc)(texto))
        End Function

        ''' <summary>
        ''' Returns the body text both for success and for HTTP errors other than 401, so Enviar
        ''' reads the server's error messages the same way as a success. Failures with no HTTP
        ''' response, such as no connection, leave the method as the original WebException.
        ''' </summary>
        Private Function Requisitar(ByVal metodo As String, ByVal recurso As String, ByVal dados As Object, ByVal autenticado As Boolean) As String
            Using cliente As New WebClient()
                cliente.Encoding = Text.Encoding.UTF8
                cliente.Headers(HttpRequestHeader.ContentType) = "application/json"
                If autenticado Then cliente.Headers(HttpRequestHeader.Authorization) = "Bearer " & _token
                Try
                    ' A GET sends no body, and dados is ignored.
                    If metodo = "GET" Then Return cliente.DownloadString(Url & recurso)
                    ' A database row read as an IDictionary is copied into a Dictionary(Of String,
                    ' Object), which JavaScriptSerializer writes as a JSON object of column names
                    ' to values. Other objects are serialized as they are, and Nothing sends an
                    ' empty body, as the DELETE calls do.
                    If TypeOf dados Is IDictionary(Of String, Object) Then dados = New Dictionary(Of String, Object)(CType(dados, IDictionary(Of String, Object)))
                    Return cliente.UploadString(Url & recurso, metodo, If(dados Is Nothing, "", New JavaScriptSerializer().Serialize(dados)))
                Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse
                    Dim http = CType(ex.Response, HttpWebResponse)
                    ' A 401 clears the token before throwing, so after the caller catches
                    ' UsuarioNaoAutenticado a repeated call logs in afresh.
                    If http.StatusCode = HttpStatusCode.Unauthorized Then
                        _token = Nothing
                        Throw New UsuarioNaoAutenticado("Sessão da CIDASC expirada.")
                    End If
                    ' The body of any other HTTP error is returned, and its Mensagem list explains
                    ' the refusal.
                    Using leitor As New IO.StreamReader(http.GetResponseStream())
                        Return leitor.ReadToEnd()
                    End Using
                End Try
            End Using
        End Function

    End Class

    ''' <summary>
    ''' The prescriptions and pesticide movements of the branch to send to CIDASC (or to cancel
    ''' there), and their sending. Without a branch (SIGA integration) it only lists them.
    ''' </summary>
    Public Class Cidasc

        ''' <summary>
        ''' Nothing when the parameterless constructor is used. Such an instance can only list
        ''' records, because Login and the Transmitir and Cancelar methods all go through _api.
        ''' </summary>
        Private ReadOnly _api As ApiCidasc

        Public Sub New()
        End Sub

        Public Sub New(ByVal codigoEmpresa As Long, ByVal codigoFilial As Long)
            _api = New ApiCidasc(codigoEmpresa, codigoFilial)
        End Sub

        ''' <summary>
        ''' Every query and command of this class goes through the program's shared repository
        ''' instance.
        ''' </summary>
        Private Shared ReadOnly Property Repositorio As RepositorioBaseEmpresarial
            Get
                Return RepositorioBaseEmpresarial.ObterInstancia
            End Get
        End Property

        Public Sub Login()
            _api.Login()
        End Sub

        ''' <summary>The prescriptions the filter (a WHERE clause) selects: not yet sent, or sent (to cancel).</summary>
        Public Function BuscarReceituarios(ByVal filtro As String, ByVal tipo As CidascTipoExportacao) As List(Of Receituario)
            ' filtro is pasted into the SQL just before " AND StatusTransmissao", so it must begin
            ' with WHERE and hold at least one condition. For example, filtro "WHERE CodigoFilial
            ' = 2" with tipo Enviar gives "... R WHERE CodigoFilial = 2 AND StatusTransmissao = 0
            ' ORDER BY CodigoLancamento". Tipo Cancelar selects status 1, the records already
            ' sent.
            Return Repositorio.BuscarTodosPorQuery(Of Receituario)(String.Format("SELECT * FROM (SELECT * FROM DBO.SEL_CIDASC_RECEITUARIOS) R {0} AND StatusTransmissao = {1} ORDER BY CodigoLancamento", filtro, If(tipo = CidascTipoExportacao.Cancelar, 1, 0)))
        End Function

        Public Function BuscarMovimentacoes(ByVal filtro As String, ByVal tipo As CidascTipoExportacao) As List(Of MovimentacaoAgrotoxico)
            ' filtro follows the same rule as for prescriptions. Movements are ordered by entry
            ' and then by item within the entry.
            Return Repositorio.BuscarTodosPorQuery(Of MovimentacaoAgrotoxico)(String.Format("SELECT * FROM (SELECT * FROM DBO.SEL_CIDASC_MOVIMENTACOES_AGROTOXICOS) M {0} AND StatusTransmissao = {1} ORDER BY CodigoLancamento, ItemLancamento", filtro, If(tipo = CidascTipoExportacao.Cancelar, 1, 0)))
        End Function

        Public Function TransmitirReceituario(ByVal codigoEmpresa As Long, ByVal codigoFilial As Long, ByVal codigoLancamento As Integer, ByVal numeroReceita As Long, ByVal codigoMaterial As Integer, ByVal codigoUsuario As Long, ByVal origem As String) As ResponseCidasc
            ' The whole view row is read and sent as the JSON body, so the view's column names
            ' become the field names the server receives. The six values identify one material of
            ' one prescription in one entry.
            Dim dados = Repositorio.BuscarPorQuery(Of Object)("SELECT * FROM DBO.SEL_CIDASC_RECEITUARIOS WHERE CodigoEmpresa = ? AND CodigoFilial = ? AND CodigoLancamento = ? AND NumeroReceituario = ? AND CodigoMaterial = ? AND OrigemLancamento = ?",
                                                             CInt(codigoEmpresa), CInt(codigoFilial), codigoLancamento, numeroReceita, codigoMaterial, origem)
            If dados Is Nothing Then Throw New InvalidOperationException("Receituário não encontrado.")
            Dim resposta = _api.Enviar("POST", "receituarios", dados)
            ' Only an answer with a protocol is recorded, together with the user and the local
            ' time. A refused record leaves the table untouched, and its messages reach the caller
            ' in the returned response.
            If Not String.IsNullOrEmpty(resposta.Codigo) Then
                Repositorio.ExecutarComando("INSERT INTO DBO.TBL_RECEITUARIOS_TRANSMITIDOS (CD_EMPRESA, CD_FILIAL, CD_LANCAMENTO, NR_RECEITUARIO, CD_MATERIAL, DS_ORIGEM, DS_PROTOCOLO, CD_USUARIO, DT_TRANSMISSAO) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                            CInt(codigoEmpresa), CInt(codigoFilial), codigoLancamento, numeroReceita, codigoMaterial, origem, resposta.Codigo, CInt(codigoUsuario), Now)
            End If
            Return resposta
        End Function

        Public Function CancelarReceituario(ByVal codigoEmpresa As Long, ByVal codigoFilial As Long, ByVal codigoLancamento As Integer, ByVal numeroReceita As Long, ByVal codigoUsuario As Long, ByVal origem As String) As ResponseCidasc
            Dim condicao = "CD_EMPRESA = ? AND CD_FILIAL = ? AND CD_LANCAMENTO = ? AND NR_RECEITUARIO = ? AND DS_ORIGEM = ?"
            ' condicao has no material column, so it matches every material of that prescription
            ' and entry. The lookup takes one protocol, and the DELETE below removes all the
            ' matching rows.
            Dim protocolo = Repositorio.BuscarPorQuery(Of String)("SELECT DS_PROTOCOLO FROM DBO.TBL_RECEITUARIOS_TRANSMITIDOS WHERE " & condicao, CInt(codigoEmpresa), CInt(codigoFilial), codigoLancamento, numeroReceita, origem)
            ' A cancellation has no body; the stored protocol is escaped into the path.
            Dim resposta = _api.Enviar("DELETE", "receituarios/" & Uri.EscapeDataString(If(protocolo, "")), Nothing)
            ' Success is recognised only by an empty Codigo together with this exact first
            ' message. Any other wording keeps the local row, so the record keeps its stored
            ' protocol.
            If String.IsNullOrEmpty(resposta.Codigo) AndAlso resposta.Mensagem.FirstOrDefault() = "Registro Excluido Com Sucesso" Then
                Repositorio.ExecutarComando("DELETE FROM DBO.TBL_RECEITUARIOS_TRANSMITIDOS WHERE " & condicao, CInt(codigoEmpresa), CInt(codigoFilial), codigoLancamento, numeroReceita, origem)
            End If
            Return resposta
        End Function

        Public Function TransmitirMovimentacaoAgrotoxico(ByVal codigoEmpresa As Long, ByVal codigoFilial As Long, ByVal codigoLancamento As Integer, ByVal item As Integer, ByVal tipoOperacao As String, ByVal codigoUsuario As Long) As ResponseCidasc
            ' Same steps as for prescriptions. The movement row is found by entry, item and
            ' operation type, and sent whole.
            Dim dados = Repositorio.BuscarPorQuery(Of Object)("SELECT * FROM DBO.SEL_CIDASC_MOVIMENTACOES_AGROTOXICOS WHERE Empresa = ? AND Filial = ? AND CodigoLancamento = ? AND ItemLancamento = ? AND TipoOperacao = ?",
                                                             CInt(codigoEmpresa), CInt(codigoFilial), codigoLancamento, item, tipoOperacao)
            If dados Is Nothing Then Throw New InvalidOperationException("Movimentação de agrotóxico não encontrada.")
            Dim resposta = _api.Enviar("POST", "movimentacoes", dados)
            ' The item's protocol is stored with its operation type, and
            ' CancelarMovimentacaoAgrotoxico later uses both to find the row again.
            If Not String.IsNullOrEmpty(resposta.Codigo) Then
                Repositorio.ExecutarComando("INSERT INTO DBO.TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS (CD_EMPRESA, CD_FILIAL, CD_LANCAMENTO, CD_ITEM, DS_TIPO_OPERACAO, DS_PROTOCOLO, CD_USUARIO, DT_TRANSMISSAO) VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
                                            CInt(codigoEmpresa), CInt(codigoFilial), codigoLancamento, item, tipoOperacao, resposta.Codigo, CInt(codigoUsuario), Now)
            End If
            Return resposta
        End Function

        Public Function CancelarMovimentacaoAgrotoxico(ByVal codigoEmpresa As Long, ByVal codigoFilial As Long, ByVal codigoLancamento As Integer, ByVal item As Integer, ByVal tipoOperacao As String, ByVal codigoUsuario As Long) As ResponseCidasc
            Dim condicao = "CD_EMPRESA = ? AND CD_FILIAL = ? AND CD_LANCAMENTO = ? AND CD_ITEM = ? AND DS_TIPO_OPERACAO = ?"
            ' This condition includes the item, so it matches a single movement line.
            Dim protocolo = Repositorio.BuscarPorQuery(Of String)("SELECT DS_PROTOCOLO FROM DBO.TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS WHERE " & condicao, CInt(codigoEmpresa), CInt(codigoFilial), codigoLancamento, item, tipoOperacao)
            Dim resposta = _api.Enviar("DELETE", "movimentacoes/" & Uri.EscapeDataString(If(protocolo, "")), Nothing)
            ' The movement success text differs from the prescription one and must match exactly,
            ' or the local row stays.
            If String.IsNullOrEmpty(resposta.Codigo) AndAlso resposta.Mensagem.FirstOrDefault() = "Movimentação de agrotóxico cancelada com sucesso" Then
                Repositorio.ExecutarComando("DELETE FROM DBO.TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS WHERE " & condicao, CInt(codigoEmpresa), CInt(codigoFilial), codigoLancamento, item, tipoOperacao)
            End If
            Return resposta
        End Function

    End Class

End Namespace

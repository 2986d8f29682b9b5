' Sends a branch's selected prescriptions and pesticide movements to SIGA, or cancels them, with
' one HTTP request per record, and reports the outcome of each record. The four public service
' methods differ only in the lambdas they give Processar: how to read a record's body, which keys
' to echo back, the HTTP method and path, and how to record or remove the stored protocol.
' Processar reads the SIGA address and the branch's active token once, then sends the records in
' order. It catches each record's failure so that the remaining records are still sent.
' Prescription origins travel as their Description text, which UtilitarioEnumerador converts
' between text and enum value.
Imports System.ComponentModel
Imports System.Configuration
Imports System.Net.Http
Imports System.Reflection
Imports System.Web.Script.Serialization
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Enumerador
Imports Mivorio.Empresarial.Negocios.Dtos

' The client of SIGA, CIDASC's agricultural defence system, that takes the prescriptions and
' pesticide movements of the branches whose integration is configured. SIGA's server is outside
' the program: its address is the "UrlApiSiga" application setting, the branch's access token is
' in DBO.TBL_CONFIGURACOES_INTEGRACAO_SIGA.

Namespace Mivorio.Empresarial.Enumerador

    ''' <summary>Which note a prescription was sold on (the OrigemLancamento text of the prescription view).</summary>
    Public Enum EOrigemNotaFiscalIntegracaoReceituario
        ''' <summary>
        ''' These Description texts are compared with the view's OrigemLancamento and stored as
        ''' DS_ORIGEM, so a changed text no longer matches saved rows. No member has the value 0.
        ''' </summary>
        <Description("NOTA FATURAMENTO")> NotaFaturamento = 1
        <Description("PDV")> Pdv = 2
        <Description("NOTA EMITIDA")> NotaEmitida = 3
    End Enum

End Namespace

Namespace Mivorio.Empresarial.Utilitarios

    Public NotInheritable Class UtilitarioEnumerador

        Private Sub New()
        End Sub

        ''' <summary>The value of the enum whose Description (or name) is the text; its default when none is.</summary>
        Public Shared Function BuscarValorEnumDescricao(Of T As Structure)(ByVal descricao As String) As T
            ' The public static fields of an enum type are its members, so the loop visits each
            ' named value.
            For Each campo In GetType(T).GetFields(BindingFlags.Public Or BindingFlags.Static)
                Dim atributo = campo.GetCustomAttribute(Of DescriptionAttribute)()
                ' The text is trimmed and compared, ignoring case, with the Description when there
                ' is one, otherwise with the name, and also with the name itself. So " pdv " gives
                ' Pdv, and both "NOTA EMITIDA" and "notaemitida" give NotaEmitida.
                If String.Equals(If(atributo?.Description, campo.Name), If(descricao, "").Trim(), StringComparison.OrdinalIgnoreCase) OrElse
                   String.Equals(campo.Name, If(descricao, "").Trim(), StringComparison.OrdinalIgnoreCase) Then
                    Return CType(campo.GetValue(Nothing), T)
                End If
            Next
            ' When nothing matches, the result is T's zero value, and for
            ' EOrigemNotaFiscalIntegracaoReceituario that is not a named member.
            Return Nothing
        End Function

        Public Shared Function BuscarDescricao(ByVal valor As [Enum]) As String
            ' A value without a field of its own, such as 7 cast to the enum, makes GetField
            ' return Nothing, so its ToString text "7" is returned. A member without a Description
            ' gives its name.
            Dim atributo = valor.GetType().GetField(valor.ToString())?.GetCustomAttribute(Of DescriptionAttribute)()
            Return If(atributo?.Description, valor.ToString())
        End Function

    End Class

End Namespace

Namespace Mivorio.Empresarial.Negocios.Dtos

    Public Class ServicoErro
        Public Property MensagemErro As String
    End Class

    ''' <summary>The outcome of a service call: its data, or the errors that stopped it.</summary>
    Public Class ServicoResposta(Of T)
        Public Property Dados As T
        Public Property Erros As New List(Of ServicoErro)
        Public ReadOnly Property IsSucesso As Boolean
            Get
                ' Success means that no error was added; Dados can still hold data when this is
                ' False.
                Return Erros.Count = 0
            End Get
        End Property
    End Class

    ''' <summary>What SIGA answered for one record.</summary>
    Public Class IntegracaoSigaRetornoDto
        ''' <summary>
        ''' Echoes the keys of the record it reports on. CodigoItem is set for movements, and
        ''' CodigoMaterial and Origem for prescriptions; the other fields keep their zero value.
        ''' </summary>
        Public Property CodigoLancamento As Long
        Public Property CodigoMaterial As Long
        Public Property CodigoItem As Long
        Public Property Origem As EOrigemNotaFiscalIntegracaoReceituario
        ''' <summary>
        ''' False when SIGA answered with a non-success status or the record threw. MensagemErro
        ''' then holds the server's messages or the exception text, and on success it holds a fixed
        ''' confirmation.
        ''' </summary>
        Public Property IsSucesso As Boolean
        Public Property MensagemErro As String
    End Class

    Public Class ReceituarioAgronomicoSigaEnvioNotaFiscalDto
        Public Sub New(ByVal codigoLancamento As Integer, ByVal numeroReceituario As Long, ByVal codigoMaterial As Integer, ByVal origem As EOrigemNotaFiscalIntegracaoReceituario)
            Me.CodigoLancamento = codigoLancamento : Me.NumeroReceituario = numeroReceituario : Me.CodigoMaterial = codigoMaterial : Me.Origem = origem
        End Sub
        Public Property CodigoLancamento As Integer
        Public Property NumeroReceituario As Long
        Public Property CodigoMaterial As Integer
        Public Property Origem As EOrigemNotaFiscalIntegracaoReceituario
    End Class

    Public Class CadastrarReceituariosAgronomicoSigaEnvioDto
        Public Sub New(ByVal codigoEmpresa As Long, ByVal codigoFilial As Long, ByVal codigoUsuario As Long, ByVal notasFiscais As List(Of ReceituarioAgronomicoSigaEnvioNotaFiscalDto))
            ' CInt narrows the Long codes here, so a value outside the Integer range throws
            ' OverflowException when the DTO is built, before anything is sent.
            Me.CodigoEmpresa = CInt(codigoEmpresa) : Me.CodigoFilial = CInt(codigoFilial) : Me.CodigoUsuario = CInt(codigoUsuario) : Me.NotasFiscais = notasFiscais
        End Sub
        Public Property CodigoEmpresa As Integer
        Public Property CodigoFilial As Integer
        Public Property CodigoUsuario As Integer
        Public Property NotasFiscais As List(Of ReceituarioAgronomicoSigaEnvioNotaFiscalDto)
    End Class

    Public Class CancelarReceituarioAgronomicoSigaEnvioDto
        Public Sub New(ByVal codigoEmpresa As Long, ByVal codigoFilial As Long, ByVal notasFiscais As List(Of ReceituarioAgronomicoSigaEnvioNotaFiscalDto))
            Me.CodigoEmpresa = CInt(codigoEmpresa) : Me.CodigoFilial = CInt(codigoFilial) : Me.NotasFiscais = notasFiscais
        End Sub
        Public Property CodigoEmpresa As Integer
        Public Property CodigoFilial As Integer
        Public Property NotasFiscais As List(Of ReceituarioAgronomicoSigaEnvioNotaFiscalDto)
    End Class

    Public Class MovimentacaoAgrotoxicoSigaEnvioNotaFiscalDto
        Public Sub New(ByVal codigoLancamento As Integer, ByVal codigoItem As Integer, ByVal tipoOperacao As String)
            Me.CodigoLancamento = codigoLancamento : Me.CodigoItem = codigoItem : Me.TipoOperacao = tipoOperacao
        End Sub
        Public Property CodigoLancamento As Integer
        Public Property CodigoItem As Integer
        Public Property TipoOperacao As String
    End Class

    Public Class RegistrarMovimentacoesAgrotoxicoSigaEnvioDto
        Public Sub New(ByVal codigoEmpresa As Long, ByVal codigoFilial As Long, ByVal codigoUsuario As Long, ByVal movimentacoes As List(Of MovimentacaoAgrotoxicoSigaEnvioNotaFiscalDto))
            Me.CodigoEmpresa = CInt(codigoEmpresa) : Me.CodigoFilial = CInt(codigoFilial) : Me.CodigoUsuario = CInt(codigoUsuario) : Me.Movimentacoes = movimentacoes
        End Sub
        Public Property CodigoEmpresa As Integer
        Public Property CodigoFilial As Integer
        Public Property CodigoUsuario As Integer
        Public Property Movimentacoes As List(Of MovimentacaoAgrotoxicoSigaEnvioNotaFiscalDto)
    End Class

    Public Class CancelarMovimentacaoAgrotoxicoSigaEnvioDto
        Public Sub New(ByVal codigoEmpresa As Long, ByVal codigoFilial As Long, ByVal movimentacoes As List(Of MovimentacaoAgrotoxicoSigaEnvioNotaFiscalDto))
            Me.CodigoEmpresa = CInt(codigoEmpresa) : Me.CodigoFilial = CInt(codigoFilial) : Me.Movimentacoes = movimentacoes
        End Sub
        Public Property CodigoEmpresa As Integer
        Public Property CodigoFilial As Integer
        Public Property Movimentacoes As List(Of MovimentacaoAgrotoxicoSigaEnvioNotaFiscalDto)
    End Class

End Namespace

Namespace Mivorio.Empresarial.Negocios.Servicos.Interfaces

    ''' <summary>
    ''' Each sending method's task yields one IntegracaoSigaRetornoDto per record; Erros is filled
    ''' only when the integration itself is not configured.
    ''' </summary>
    Public Interface IIntegracaoSigaServico
        Function IsIntegracaoConfigurada(ByVal codigoFilial As Long) As ServicoResposta(Of Boolean)
        Function CadastrarReceituariosAgronomicoApiAsync(ByVal dto As CadastrarReceituariosAgronomicoSigaEnvioDto) As Task(Of ServicoResposta(Of List(Of IntegracaoSigaRetornoDto)))
        Function CancelarReceituariosAgronomicosApiAsync(ByVal dto As CancelarReceituarioAgronomicoSigaEnvioDto) As Task(Of ServicoResposta(Of List(Of IntegracaoSigaRetornoDto)))
        Function RegistrarMovimentacoesAgrotoxicoApiAsync(ByVal dto As RegistrarMovimentacoesAgrotoxicoSigaEnvioDto) As Task(Of ServicoResposta(Of List(Of IntegracaoSigaRetornoDto)))
        Function CancelarMovimentacaoAgrotoxicoApiAsync(ByVal dto As CancelarMovimentacaoAgrotoxicoSigaEnvioDto) As Task(Of ServicoResposta(Of List(Of IntegracaoSigaRetornoDto)))
    End Interface

End Namespace

Namespace Mivorio.Empresarial.Negocios.Servicos

    ''' <summary>
    ''' Sends the selected prescriptions and pesticide movements to SIGA one by one, with the
    ''' branch's token, records the protocol of each one taken (TBL_RECEITUARIOS_TRANSMITIDOS,
    ''' TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS) and answers per record.
    ''' </summary>
    Public Class IntegracaoSigaServico
        Implements Interfaces.IIntegracaoSigaServico

        ''' <summary>
        ''' One HttpClient is shared by all instances. The token is set on each request message, not
        ''' on the client's default headers, so concurrent calls for different branches do not mix
        ''' tokens.
        ''' </summary>
        Private Shared ReadOnly _http As New HttpClient()

        Private Shared ReadOnly Property Repositorio As RepositorioBaseEmpresarial
            Get
                Return RepositorioBaseEmpresarial.ObterInstancia
            End Get
        End Property

        ''' <summary>
        ''' Gives Nothing when the branch has no active configuration row (X_ATIVO = 1).
        ''' </summary>
        Private Shared Function Token(ByVal codigoFilial As Long) As String
            Return Repositorio.BuscarPorQuery(Of String)("SELECT DS_TOKEN FROM DBO.TBL_CONFIGURACOES_INTEGRACAO_SIGA WHERE CD_FILIAL = ? AND X_ATIVO = 1", CInt(codigoFilial))
        End Function

        Public Function IsIntegracaoConfigurada(ByVal codigoFilial As Long) As ServicoResposta(Of Boolean) Implements Interfaces.IIntegracaoSigaServico.IsIntegracaoConfigurada
            ' Dados is True when a non-blank active token exists. It does not check the UrlApiSiga
            ' setting, which Processar also needs.
            Return New ServicoResposta(Of Boolean) With {.Dados = Not String.IsNullOrWhiteSpace(Token(codigoFilial))}
        End Function

        ''' <summary>
        ''' Not declared Async; it returns Processar's task. Each prescription's body is its full
        ''' view row, found by the record's keys and by its origin's Description text. A record SIGA
        ''' accepts is inserted with SIGA's protocol, the user and the local time.
        ''' </summary>
        Public Function CadastrarReceituariosAgronomicoApiAsync(ByVal dto As CadastrarReceituariosAgronomicoSigaEnvioDto) As Task(Of ServicoResposta(Of List(Of IntegracaoSigaRetornoDto))) Implements Interfaces.IIntegracaoSigaServico.CadastrarReceituariosAgronomicoApiAsync
            Return Processar(dto.CodigoFilial, dto.NotasFiscais,
                             Function(n) Repositorio.BuscarPorQuery(Of Object)("SELECT * FROM DBO.SEL_CIDASC_RECEITUARIOS WHERE CodigoEmpresa = ? AND CodigoFilial = ? AND CodigoLancamento = ? AND NumeroReceituario = ? AND CodigoMaterial = ? AND OrigemLancamento = ?",
                                                                           dto.CodigoEmpresa, dto.CodigoFilial, n.CodigoLancamento, n.NumeroReceituario, n.CodigoMaterial, Utilitarios.UtilitarioEnumerador.BuscarDescricao(n.Origem)),
                             Function(n) New IntegracaoSigaRetornoDto With {.CodigoLancamento = n.CodigoLancamento, .CodigoMaterial = n.CodigoMaterial, .Origem = n.Origem},
                             HttpMethod.Post, Function(n) "receituarios",
                             Sub(n, protocolo) Repositorio.ExecutarComando("INSERT INTO DBO.TBL_RECEITUARIOS_TRANSMITIDOS (CD_EMPRESA, CD_FILIAL, CD_LANCAMENTO, NR_RECEITUARIO, CD_MATERIAL, DS_ORIGEM, DS_PROTOCOLO, CD_USUARIO, DT_TRANSMISSAO) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                                                           dto.CodigoEmpresa, dto.CodigoFilial, n.CodigoLancamento, n.NumeroReceituario, n.CodigoMaterial, Utilitarios.UtilitarioEnumerador.BuscarDescricao(n.Origem), protocolo, dto.CodigoUsuario, Now))
        End Function

        ''' <summary>
        ''' dados returns Nothing, so no body is sent. The path is built per record from the
        ''' protocol stored at transmission. chave gives the same parameter array to that lookup and
        ''' to the DELETE in gravar, so both reach the same row, and CD_MATERIAL narrows the row to
        ''' one material of the prescription.
        ''' </summary>
        Public Function CancelarReceituariosAgronomicosApiAsync(ByVal dto As CancelarReceituarioAgronomicoSigaEnvioDto) As Task(Of ServicoResposta(Of List(Of IntegracaoSigaRetornoDto))) Implements Interfaces.IIntegracaoSigaServico.CancelarReceituariosAgronomicosApiAsync
            Const condicao = "CD_EMPRESA = ? AND CD_FILIAL = ? AND CD_LANCAMENTO = ? AND NR_RECEITUARIO = ? AND CD_MATERIAL = ? AND DS_ORIGEM = ?"
            Dim chave = Function(n As ReceituarioAgronomicoSigaEnvioNotaFiscalDto) New Object() {dto.CodigoEmpresa, dto.CodigoFilial, n.CodigoLancamento, n.NumeroReceituario, n.CodigoMaterial, Utilitarios.UtilitarioEnumerador.BuscarDescricao(n.Origem)}
            Return Processar(dto.CodigoFilial, dto.NotasFiscais, Function(n) Nothing,
                             Function(n) New IntegracaoSigaRetornoDto With {.CodigoLancamento = n.CodigoLancamento, .CodigoMaterial = n.CodigoMaterial, .Origem = n.Origem},
                             HttpMethod.Delete, Function(n) "receituarios/" & Uri.EscapeDataString(If(Repositorio.BuscarPorQuery(Of String)("SELECT DS_PROTOCOLO FROM DBO.TBL_RECEITUARIOS_TRANSMITIDOS WHERE " & condicao, chave(n)), "")),
                             Sub(n, protocolo) Repositorio.ExecutarComando("DELETE FROM DBO.TBL_RECEITUARIOS_TRANSMITIDOS WHERE " & condicao, chave(n)))
        End Function

        ''' <summary>
        ''' Movements are found by entry, item and operation type. The echoed result carries the
        ''' entry and the item.
        ''' </summary>
        Public Function RegistrarMovimentacoesAgrotoxicoApiAsync(ByVal dto As RegistrarMovimentacoesAgrotoxicoSigaEnvioDto) As Task(Of ServicoResposta(Of List(Of IntegracaoSigaRetornoDto))) Implements Interfaces.IIntegracaoSigaServico.RegistrarMovimentacoesAgrotoxicoApiAsync
            Return Processar(dto.CodigoFilial, dto.Movimentacoes,
                             Function(m) Repositorio.BuscarPorQuery(Of Object)("SELECT * FROM DBO.SEL_CIDASC_MOVIMENTACOES_AGROTOXICOS WHERE Empresa = ? AND Filial = ? AND CodigoLancamento = ? AND ItemLancamento = ? AND TipoOperacao = ?",
                                                                           dto.CodigoEmpresa, dto.CodigoFilial, m.CodigoLancamento, m.CodigoItem, m.TipoOperacao),
                             Function(m) New IntegracaoSigaRetornoDto With {.CodigoLancamento = m.CodigoLancamento, .CodigoItem = m.CodigoItem},
                             HttpMethod.Post, Function(m) "movimentacoes",
                             Sub(m, protocolo) Repositorio.ExecutarComando("INSERT INTO DBO.TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS (CD_EMPRESA, CD_FILIAL, CD_LANCAMENTO, CD_ITEM, DS_TIPO_OPERACAO, DS_PROTOCOLO, CD_USUARIO, DT_TRANSMISSAO) VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
                                                                           dto.CodigoEmpresa, dto.CodigoFilial, m.CodigoLancamento, m.CodigoItem, m.TipoOperacao, protocolo, dto.CodigoUsuario, Now))
        End Function

        ''' <summary>
        ''' Cancelling movements follows the prescription pattern: no body, the protocol looked up
        ''' per record, and the local row deleted on success, keyed by entry, item and operation
        ''' type.
        ''' </summary>
        Public Function CancelarMovimentacaoAgrotoxicoApiAsync(ByVal dto As CancelarMovimentacaoAgrotoxicoSigaEnvioDto) As Task(Of ServicoResposta(Of List(Of IntegracaoSigaRetornoDto))) Implements Interfaces.IIntegracaoSigaServico.CancelarMovimentacaoAgrotoxicoApiAsync
            Const condicao = "CD_EMPRESA = ? AND CD_FILIAL = ? AND CD_LANCAMENTO = ? AND CD_ITEM = ? AND DS_TIPO_OPERACAO = ?"
            Dim chave = Function(m As MovimentacaoAgrotoxicoSigaEnvioNotaFiscalDto) New Object() {dto.CodigoEmpresa, dto.CodigoFilial, m.CodigoLancamento, m.CodigoItem, m.TipoOperacao}
            Return Processar(dto.CodigoFilial, dto.Movimentacoes, Function(m) Nothing,
                             Function(m) New IntegracaoSigaRetornoDto With {.CodigoLancamento = m.CodigoLancamento, .CodigoItem = m.CodigoItem},
                             HttpMethod.Delete, Function(m) "movimentacoes/" & Uri.EscapeDataString(If(Repositorio.BuscarPorQuery(Of String)("SELECT DS_PROTOCOLO FROM DBO.TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS WHERE " & condicao, chave(m)), "")),
                             Sub(m, protocolo) Repositorio.ExecutarComando("DELETE FROM DBO.TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS WHERE " & condicao, chave(m)))
        End Function

        ''' <summary>
        ''' Sends each record (its data read by dados, Nothing for a cancellation) and keeps the
        ''' answer per record; a record SIGA took is then recorded by gravar with its protocol.
        ''' </summary>
        Private Async Function Processar(Of T)(ByVal codigoFilial As Integer, ByVal registros As List(Of T), ByVal dados As Func(Of T, Object), ByVal retorno As Func(Of T, IntegracaoSigaRetornoDto),
                                               ByVal metodo As HttpMethod, ByVal recurso As Func(Of T, String), ByVal gravar As Action(Of T, String)) As Task(Of ServicoResposta(Of List(Of IntegracaoSigaRetornoDto)))
            ' Dados starts as an empty list, so a caller can iterate it even after the early
            ' return below.
            Dim resposta As New ServicoResposta(Of List(Of IntegracaoSigaRetornoDto)) With {.Dados = New List(Of IntegracaoSigaRetornoDto)}
            Dim url = ConfigurationManager.AppSettings("UrlApiSiga")
            Dim chave = Token(codigoFilial)
            ' A missing address or token stops before any request is made. The result then holds
            ' one error and reports no records.
            If String.IsNullOrWhiteSpace(url) OrElse String.IsNullOrWhiteSpace(chave) Then
                resposta.Erros.Add(New ServicoErro With {.MensagemErro = "A integração com o SIGA não está configurada para a filial."})
                Return resposta
            End If
            Dim serializador As New JavaScriptSerializer()
            ' A Nothing list counts as empty. Records are sent one at a time, and each answer is
            ' awaited before the next record goes.
            For Each registro In If(registros, New List(Of T))
                ' The echo is built before the Try, so a record whose lookup or request throws is
                ' still reported with its keys.
                Dim item = retorno(registro)
                Try
                    ' Reads the record's row. An exception here, such as a database error, fails
                    ' only this record.
                    Dim corpo = dados(registro)
                    ' The row is copied into a Dictionary(Of String, Object) so that
                    ' JavaScriptSerializer writes it as a JSON object of column names to values.
                    If TypeOf corpo Is IDictionary(Of String, Object) Then corpo = New Dictionary(Of String, Object)(CType(corpo, IDictionary(Of String, Object)))
                    ' recurso runs here, so the cancellation methods' protocol lookup is also
                    ' inside the Try. The base address loses its trailing slashes and gets exactly
                    ' one before the path.
                    Using mensagem As New HttpRequestMessage(metodo, url.TrimEnd("/"c) & "/" & recurso(registro))
                        mensagem.Headers.Authorization = New Headers.AuthenticationHeaderValue("Bearer", chave)
                        If corpo IsNot Nothing Then mensagem.Content = New StringContent(serializador.Serialize(corpo), Text.Encoding.UTF8, "application/json")
                        ' ConfigureAwait(False) lets the method resume on a thread-pool thread
                        ' rather than on the caller's context, so gravar's database calls run
                        ' there too.
                        Using http = Await _http.SendAsync(mensagem).ConfigureAwait(False)
                            Dim texto = Await http.Content.ReadAsStringAsync().ConfigureAwait(False)
                            ' The body is parsed for both outcomes. A body that is not valid JSON
                            ' throws, and the Catch then reports the record as failed even when
                            ' the status was a success.
                            Dim respostaSiga = If(String.IsNullOrWhiteSpace(texto), New Dominio.Entidades.Cidasc.ResponseCidasc(), serializador.Deserialize(Of Dominio.Entidades.Cidasc.ResponseCidasc)(texto))
                            ' Success here is a 2xx status, unlike Cidasc, which judges by Codigo
                            ' or by an exact message text.
                            item.IsSucesso = http.IsSuccessStatusCode
                            item.MensagemErro = If(item.IsSucesso, "Registro Transmitido com Sucesso.", String.Join(vbNewLine, respostaSiga.Mensagem))
                            ' gravar runs only on success, with the protocol taken from Codigo,
                            ' which is Nothing if SIGA sent none; the cancel methods ignore it and
                            ' delete the local row. If gravar throws, the record is reported as
                            ' failed although SIGA accepted it.
                            If item.IsSucesso Then gravar(registro, respostaSiga.Codigo)
                        End Using
                    End Using
                Catch ex As Exception
                    ' Any exception fails just this record, with its message. Erros stays empty,
                    ' so the overall IsSucesso reflects only the configuration check.
                    item.IsSucesso = False
                    item.MensagemErro = ex.Message
                End Try
                ' Each record adds exactly one entry, in the order of the input list.
                resposta.Dados.Add(item)
            Next
            Return resposta
        End Function

    End Class

End Namespace

Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Enumerador

Namespace Mivorio.Empresarial.Enumerador

    ''' <summary>Which accounts of the chart an entity's account is (TBL_CONTABIL_PLANO_CONTAS.X_ATRIBUTO).</summary>
    Public Enum TipoEntidade
        Outros = 0
        Cliente = 1
        Fornecedor = 2
    End Enum

End Namespace

Namespace Mivorio.Empresarial.Dominio.Excecoes

    ''' <summary>A posting (contabilização) that could not be made or removed.</summary>
    Public Class ContabilizacaoException
        Inherits Exception

        Public Sub New(ByVal mensagem As String, Optional ByVal interna As Exception = Nothing)
            MyBase.New(mensagem, interna)
        End Sub
    End Class

End Namespace

Namespace Mivorio.Empresarial.Dominio.Entidades.Contabilizacao

    ''' <summary>What to post: the entry, its origin, installment and item, and how.</summary>
    Public Class ParametrosContabilizacoes
        Public Property CodigoLancamento As Integer
        Public Property OrigemContabilizacao As OrigemContabilizacao
        Public Property CodigoItem As Integer?
        Public Property NumeroParcela As Integer?
        Public Property CodigoUsuario As Integer
        Public Property LimparLancamentosManuais As Boolean = True
        Public Property PermitirContabilizarUtilizandoProcedure As Boolean = True
    End Class

End Namespace

Namespace Mivorio.Empresarial.Servico.Contabilizacao

    ''' <summary>
    ''' Posts an entry of the origins handled by the accounting procedure: removes its earlier
    ''' automatic postings (and the manual ones when asked), then runs SP_CONTABIL_CONTABILIZAR for
    ''' the entry, installment and item, as the program's old routine does for entries without an
    ''' accounting table. Failures come out as ContabilizacaoException.
    ''' </summary>
    Public Class Contabilizacao

        Private ReadOnly _origem As OrigemContabilizacao
        Private ReadOnly _codigoLancamento As Integer
        Private ReadOnly _codigoUsuario As Integer
        Private ReadOnly _numeroParcela As Integer
        Private ReadOnly _codigoItem As Integer
        Private ReadOnly _limparManuais As Boolean = True
        Private ReadOnly _permitirProcedure As Boolean = True
        Private _realizadaProcedure As Boolean

        Public Sub New(ByVal origem As OrigemContabilizacao, ByVal codigoLancamento As Integer, ByVal codigoUsuario As Integer, ByVal numeroParcela As Integer, ByVal codigoItem As Integer)
            _origem = origem
            _codigoLancamento = codigoLancamento
            _codigoUsuario = codigoUsuario
            _numeroParcela = numeroParcela
            _codigoItem = codigoItem
        End Sub

        Public Sub New(ByVal parametros As Dominio.Entidades.Contabilizacao.ParametrosContabilizacoes)
            Me.New(parametros.OrigemContabilizacao, parametros.CodigoLancamento, parametros.CodigoUsuario, parametros.NumeroParcela.GetValueOrDefault(1), parametros.CodigoItem.GetValueOrDefault(1))
            _limparManuais = parametros.LimparLancamentosManuais
            _permitirProcedure = parametros.PermitirContabilizarUtilizandoProcedure
        End Sub

        Private ReadOnly Property Repositorio As RepositorioBaseEmpresarial
            Get
                Return RepositorioBaseEmpresarial.ObterInstancia
            End Get
        End Property

        ''' <summary>Origins posted per whole entry; the others per installment and item.</summary>
        Private ReadOnly Property PorLancamento As Boolean
            Get
                Return _origem = OrigemContabilizacao.NotaEntrada OrElse _origem = OrigemContabilizacao.NotaSaida OrElse
                       _origem = OrigemContabilizacao.ContasPagar OrElse _origem = OrigemContabilizacao.ContasReceber OrElse _origem = OrigemContabilizacao.TransferenciaEntreContasCorrentes
            End Get
        End Property

        Public Sub Contabilizar(ByVal origem As String)
            Try
                Remover(_limparManuais)
                _realizadaProcedure = False
                If Not _permitirProcedure Then Return
                Dim filial = ObterFilial()
                Repositorio.ExecutarComando("EXEC DBO.SP_CONTABIL_CONTABILIZAR ?, ?, ?, ?, ?", _codigoLancamento, CInt(_origem), filial, _numeroParcela, _codigoItem)
                _realizadaProcedure = True
            Catch ex As Exception
                Throw New Dominio.Excecoes.ContabilizacaoException(String.Format("Não foi possível contabilizar o lançamento {0} ({1}): {2}", _codigoLancamento, origem, ex.Message), ex)
            End Try
        End Sub

        ''' <summary>The entry's branch, from the origin's accounting view (0 for an origin without one).</summary>
        Private Function ObterFilial() As Integer
            Dim visao As String
            Select Case _origem
                Case OrigemContabilizacao.NotaSaida : visao = "LANCAMENTOS_DIARIOS_SAIDA"
                Case OrigemContabilizacao.NotaEntrada : visao = "LANCAMENTOS_DIARIOS_ENTRADA"
                Case OrigemContabilizacao.ContasPagarBaixa : visao = "CONTAS_PAGAR_BAIXAS"
                Case OrigemContabilizacao.ContasReceberBaixa : visao = "CONTAS_RECEBER_BAIXAS"
                Case OrigemContabilizacao.ContasReceberNotaFaturamento : visao = "CONTAS_RECEBER_BAIXAS_NFV"
                Case Else : Return 0
            End Select
            Return Repositorio.BuscarPorQuery(Of Integer)("SELECT COALESCE(MAX(CD_FILIAL), 0) FROM DBO.SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_" & visao & " WHERE CD_LANCAMENTO = ?", _codigoLancamento)
        End Function

        Public Function IsContabilizacaoRealizadaProcedure() As Boolean
            Return _realizadaProcedure
        End Function

        ''' <summary>Removes every posting of the entry (of its installment and item, for the origins posted per item).</summary>
        Public Sub ExcluirContabilizacao()
            Try
                Remover(True)
            Catch ex As Exception
                Throw New Dominio.Excecoes.ContabilizacaoException(String.Format("Não foi possível excluir a contabilização do lançamento {0}: {1}", _codigoLancamento, ex.Message), ex)
            End Try
        End Sub

        Private Sub Remover(ByVal incluirManuais As Boolean)
            Dim sql = "DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO = ? AND CD_ORIGEM = ?" &
                      If(PorLancamento, "", " AND NR_PARCELA = ? AND CD_ITEM_PARCELA = ?") &
                      If(incluirManuais, "", " AND (X_CONTABILIZACAO_MANUAL IS NULL OR X_CONTABILIZACAO_MANUAL = 0)")
            If PorLancamento Then
                Repositorio.ExecutarComando(sql, _codigoLancamento, CInt(_origem))
            Else
                Repositorio.ExecutarComando(sql, _codigoLancamento, CInt(_origem), _numeroParcela, _codigoItem)
            End If
        End Sub

    End Class

End Namespace

Namespace Mivorio.Empresarial.Repositorio.Contabilidade

    ''' <summary>An account of the chart of accounts (TBL_CONTABIL_PLANO_CONTAS).</summary>
    Public Class PlanoConta
        Public Property CodigoEmpresa As Integer
        Public Property CodigoConta As Integer
        Public Property DescricaoConta As String
        Public Property NumeroCPFCNPJ As String
    End Class

    ''' <summary>A standard message of an operation nature (TBL_CME_MENSAGEM_PADRAO with TBL_MENSAGENS).</summary>
    Public Class MensagemPadrao
        Public Property CodigoCme As Integer
        Public Property CodigoMensagem As Integer
        Public Property DescricaoMensagem As String
    End Class

    ''' <summary>The accounting lookups of the postings and exports.</summary>
    Public Class BuscaContabilidade
        Inherits RepositorioBasico

        Public Sub New(ByVal contexto As BancoContexto)
            MyBase.New(contexto.RepositorioBase)
        End Sub

        ''' <summary>The ledger account of a bank or cash account (0 when it has none).</summary>
        Public Function ObterContaContabilBaseContaCorrente(ByVal codigoContaCorrente As Integer) As Integer
            Return Repositorio.BuscarPorQuery(Of Integer)("SELECT COALESCE(CD_CONTA_CONTABIL, 0) FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE WHERE CD_CONTA_CORRENTE = ?", codigoContaCorrente)
        End Function

        ''' <summary>
        ''' The company's analytic account of the CPF/CNPJ for the kind of entity (X_ATRIBUTO); an
        ''' empty account (code 0) when there is none.
        ''' </summary>
        Public Function BuscarPlanoConta(ByVal codigoEmpresa As Integer, ByVal numeroCPFCNPJ As String, ByVal tipoEntidade As Integer) As PlanoConta
            Return If(Repositorio.BuscarPorQuery(Of PlanoConta)("SELECT CD_EMPRESA AS CodigoEmpresa, CD_CONTA AS CodigoConta, DS_CONTA AS DescricaoConta, NR_CPFCNPJ AS NumeroCPFCNPJ FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_EMPRESA = ? AND NR_CPFCNPJ = ? AND X_ATRIBUTO = ? ORDER BY CD_CONTA",
                                                              codigoEmpresa, numeroCPFCNPJ, tipoEntidade), New PlanoConta())
        End Function

        ''' <summary>The standard messages of the nature with that message code.</summary>
        Public Function BuscarDadosMensagemPadrao(ByVal codigoCme As Integer, ByVal codigoMensagem As Integer) As List(Of MensagemPadrao)
            Return Repositorio.BuscarTodosPorQuery(Of MensagemPadrao)("SELECT P.CD_CME AS CodigoCme, P.CD_MENSAGEM AS CodigoMensagem, M.DS_MENSAGEM AS DescricaoMensagem FROM DBO.TBL_CME_MENSAGEM_PADRAO P " &
                                                                     "INNER JOIN DBO.TBL_MENSAGENS M ON M.CD_MENSAGEM = P.CD_MENSAGEM WHERE P.CD_CME = ? AND P.CD_MENSAGEM = ?", codigoCme, codigoMensagem)
        End Function

    End Class

End Namespace

Namespace Mivorio.Empresarial.Negocios.Contabilidade

    ''' <summary>The postings the accounting makes on its own, for the session's user, branch and company.</summary>
    Public Class BuscaContabilizacaoServico

        Private ReadOnly _codigoUsuario As Integer
        Private ReadOnly _codigoFilial As Integer
        Private ReadOnly _codigoEmpresa As Integer

        Public Sub New(ByVal codigoUsuario As Long, ByVal codigoFilial As Long, ByVal codigoEmpresa As Long)
            _codigoUsuario = CInt(codigoUsuario)
            _codigoFilial = CInt(codigoFilial)
            _codigoEmpresa = CInt(codigoEmpresa)
        End Sub

        ''' <summary>
        ''' Posts a supplier settlement that no accounting rule covers through the accounting
        ''' procedure, for the entry, installment and item.
        ''' </summary>
        Public Sub ContabilizarFornecedor(ByVal codigoLancamento As Integer, ByVal numeroParcela As Integer, ByVal codigoItem As Integer, ByVal origem As Integer, ByVal codigoFilial As Integer)
            RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando("EXEC DBO.SP_CONTABIL_CONTABILIZAR ?, ?, ?, ?, ?", codigoLancamento, origem, codigoFilial, numeroParcela, codigoItem)
        End Sub

    End Class

End Namespace

Namespace Mivorio.Empresarial.Negocios.Financeiro

    ''' <summary>
    ''' Decides whether a settlement is to be left without posting: True when the system does not
    ''' post (X_CONTABILIZAR off) or the entry has no settlement to post.
    ''' </summary>
    Public Class ValidacaoContabilizacaoBaixaServico

        Private ReadOnly _repositorio As Empresaria.DBO.Repositorios.RepositorioBaseAdodb
        Private ReadOnly _origem As Entities.Faturamento.OrigemPagamento
        Private ReadOnly _codigoLancamento As Integer

        Public Sub New(ByVal repositorio As Empresaria.DBO.Repositorios.RepositorioBaseAdodb, ByVal origem As Entities.Faturamento.OrigemPagamento, ByVal codigoLancamento As Integer)
            _repositorio = repositorio
            _origem = origem
            _codigoLancamento = codigoLancamento
        End Sub

        Public Function Validar() As Boolean
            If Not _repositorio.BuscarPorQuery(Of Boolean)("SELECT X_CONTABILIZAR FROM DBO.SEL_CONFIGURACOES_PADRAO_SISTEMA") Then Return True
            If _origem = Entities.Faturamento.OrigemPagamento.Pagamentos Then
                Return _repositorio.BuscarPorQuery(Of Integer)("SELECT COUNT(*) FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS WHERE CD_LANCAMENTO = ?", _codigoLancamento) = 0
            End If
            Return _repositorio.BuscarPorQuery(Of Integer)("SELECT COUNT(*) FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = ?", _codigoLancamento) = 0
        End Function

    End Class

End Namespace

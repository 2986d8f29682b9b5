' Reads the financial records that sales and cash screens need: users, payment methods, checking
' accounts, wallets, daily entries, receivable installments and their settlements. It also finds a
' user's cash register sessions, with an open session being one whose DT_FECHAMENTO is null. Key
' lookups go through ObterEntidade. Everything else is a filtered read via ObterEntidades, with
' "?" placeholders filled in argument order. The only state is the repository given to the
' constructor.
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Financeiro
Imports Mivorio.Empresarial.Entities.Usuarios

Namespace Mivorio.Empresarial.Repositorio.Financeiro

    ''' <summary>Payment methods, accounts, receivables and the users' cash register sessions.</summary>
    Public Class FinanceiroRepositorio
        Inherits RepositorioBasico

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

        Public Function ObterUsuario(ByVal codigoUsuario As Integer) As Usuario
            Return ObterEntidade(Of Usuario)(codigoUsuario)
        End Function

        Public Function ObterFormaPagamento(ByVal codigoFormaPagamento As Integer) As FormaPagamento
            Return ObterEntidade(Of FormaPagamento)(codigoFormaPagamento)
        End Function

        ''' <summary>The active payment method that imports use for the given standard type.</summary>
        Public Function ObterFormaPagamentoPorTipoPadraoImportacao(ByVal tipoPadrao As Integer) As FormaPagamento
            ' Inactive methods are never returned. If several active methods share the type, the
            ' first row wins, since no order is set.
            Return ObterEntidades(Of FormaPagamento)("NR_TIPO_PADRAO_IMPORTACAO = ? AND X_ATIVO = 1", tipoPadrao).FirstOrDefault()
        End Function

        Public Function ObterContaCorrente(ByVal codigoContaCorrente As Integer) As ContaCorrente
            Return ObterEntidade(Of ContaCorrente)(codigoContaCorrente)
        End Function

        Public Function ObterCarteira(ByVal codigoCarteira As Integer) As Carteira
            Return ObterEntidade(Of Carteira)(codigoCarteira)
        End Function

        Public Function ObterConfiguracao(ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer) As ConfiguracaoFinanceiro
            ' Falls back to a new default ConfiguracaoFinanceiro when the branch has no row, so
            ' callers never get Nothing.
            Return If(ObterEntidades(Of ConfiguracaoFinanceiro)("CD_EMPRESA = ? AND CD_FILIAL = ?", codigoEmpresa, codigoFilial).FirstOrDefault(), New ConfiguracaoFinanceiro())
        End Function

        ''' <summary>The user's open cash register session, Nothing when none is open.</summary>
        Public Function ObterCodigoCaixaEmAberto(ByVal codigoUsuario As Integer) As Integer?
            ' With several open sessions, the most recently opened one is taken. The ?. turns "no
            ' session" into Nothing rather than 0. The query matches ObterHistoricoCaixa with
            ' codigoCaixa 0, so the two should change together.
            Return ObterEntidades(Of HistoricoCaixa)("CD_USUARIO = ? AND DT_FECHAMENTO IS NULL ORDER BY DT_ABERTURA DESC", codigoUsuario).FirstOrDefault()?.Codigo
        End Function

        ''' <summary>
        ''' The user's cash register session: the given one, or with 0 the one still open
        ''' (Nothing when the user has none).
        ''' </summary>
        Public Function ObterHistoricoCaixa(ByVal usuario As Usuario, Optional ByVal codigoCaixa As Integer = 0) As HistoricoCaixa
            ' Returns early because usuario.Codigo is needed by both queries below.
            If usuario Is Nothing Then Return Nothing
            ' A given session is also matched on the user. For example, session 15 opened by user
            ' 3 and asked for with user 4 gives Nothing.
            If codigoCaixa <> 0 Then
                Return ObterEntidades(Of HistoricoCaixa)("CD_CAIXA = ? AND CD_USUARIO = ?", codigoCaixa, usuario.Codigo).FirstOrDefault()
            End If
            ' With codigoCaixa 0, picks the latest open session, as ObterCodigoCaixaEmAberto does.
            Return ObterEntidades(Of HistoricoCaixa)("CD_USUARIO = ? AND DT_FECHAMENTO IS NULL ORDER BY DT_ABERTURA DESC", usuario.Codigo).FirstOrDefault()
        End Function

        Public Function ObterLancamentoDiario(ByVal codigoLancamento As Integer) As LancamentoDiario
            Return ObterEntidade(Of LancamentoDiario)(codigoLancamento)
        End Function

        Public Function ObterTodasParcelasTituloAReceber(ByVal codigoLancamento As Integer) As List(Of TituloReceberParcela)
            ' Installments come back in NR_PARCELA order. An entry with none gives an empty list.
            Return ObterEntidades(Of TituloReceberParcela)("CD_LANCAMENTO = ? ORDER BY NR_PARCELA", codigoLancamento)
        End Function

        Public Function ObterTituloAReceberBaixa(ByVal codigoBaixa As Integer) As TituloReceberBaixa
            Return ObterEntidade(Of TituloReceberBaixa)(codigoBaixa)
        End Function

        ''' <summary>
        ''' This overload finds a settlement by its entry, installment number and item, instead of
        ''' by its own key. It gives Nothing when that combination does not exist.
        ''' </summary>
        Public Function ObterTituloAReceberBaixa(ByVal codigoLancamento As Integer, ByVal numeroParcela As Integer, ByVal item As Integer) As TituloReceberBaixa
            Return ObterEntidades(Of TituloReceberBaixa)("CD_LANCAMENTO = ? AND NR_PARCELA = ? AND CD_ITEM = ?", codigoLancamento, numeroParcela, item).FirstOrDefault()
        End Function

    End Class

End Namespace

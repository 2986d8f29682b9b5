' Serves the invoicing screens with payment methods, their intervals, the per-branch invoicing
' settings, receivable installments and point-of-sale sales looked up by receipt number. All work
' goes through the RepositorioBaseAdodb given to the constructor. Filtered reads use the inherited
' ObterEntidades, which fills each "?" in order from the arguments. Inserts go through
' InserirEntidade, which returns the new identity.
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Faturamento
Imports Mivorio.Empresarial.Entities.Financeiro
Imports PdvVenda = Mivorio.Empresarial.Entities.PDV.Pdv

Namespace Mivorio.Empresarial.Repositorio.Faturamentos

    ''' <summary>Invoicing: payment methods and their intervals, receivables of sales, settings.</summary>
    Public Class FaturamentoRepositorio
        Inherits RepositorioBasico

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

        Public Function ObterFormaPagamento(ByVal codigoFormaPagamento As Integer) As FormaPagamento
            Return ObterEntidade(Of FormaPagamento)(codigoFormaPagamento)
        End Function

        Public Function ObterIntervalosFormaPagamento(ByVal codigoFormaPagamento As Integer) As List(Of IntervaloFormaPagamento)
            ' The ORDER BY is placed inside the filter because ObterEntidades puts the filter
            ' right after WHERE. The intervals come back in CD_ITEM order, and a method with no
            ' intervals gives an empty list.
            Return ObterEntidades(Of IntervaloFormaPagamento)("CD_FORMA_PAGAMENTO = ? ORDER BY CD_ITEM", codigoFormaPagamento)
        End Function

        Public Function ObterConfiguracao(ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer) As FaturamentoConfiguracao
            ' A company and branch with no settings row gives a fresh default object, never
            ' Nothing. With several rows the first one returned wins, since no order is given.
            Return If(ObterEntidades(Of FaturamentoConfiguracao)("CD_EMPRESA = ? AND CD_FILIAL = ?", codigoEmpresa, codigoFilial).FirstOrDefault(), New FaturamentoConfiguracao())
        End Function

        ''' <summary>The receivable installment picked for a TEF payment, by its id.</summary>
        Public Function ObterPdvTituloReceberSelecionado(ByVal codigoIdParcela As Integer) As TituloReceberParcela
            Return ObterEntidade(Of TituloReceberParcela)(codigoIdParcela)
        End Function

        Public Function ObterLancamentoPdvPorNumeroCupomFiscal(ByVal numeroCupomFiscal As Integer) As PdvVenda
            ' Gives Nothing when no sale has that receipt number. With several matches it takes
            ' the first row, in no set order.
            Return ObterEntidades(Of PdvVenda)("NR_CUPOM_FISCAL = ?", numeroCupomFiscal).FirstOrDefault()
        End Function

        ''' <summary>How many order types have that code (0 when it does not exist).</summary>
        Public Function BuscarQuantidadeTipoPedido(ByVal codigoTipoPedido As Integer) As Integer
            ' COUNT(*) always gives a number, so a missing code gives 0 rather than Nothing.
            Return Repositorio.BuscarPorQuery(Of Integer)("SELECT COUNT(*) FROM DBO.TBL_PEDIDOS_TIPOS WHERE CD_TIPO_PEDIDO = ?", codigoTipoPedido)
        End Function

        ''' <summary>The fiscal document of type T (its [Table]) with that key.</summary>
        Public Function ObterLancamentoFiscal(Of T)(ByVal codigoLancamento As Integer) As T
            ' T must carry [Table] and a [Key] mapping, because the lookup goes by the entity's
            ' key.
            Return ObterEntidade(Of T)(codigoLancamento)
        End Function

        Public Function AdicionarParcela(ByVal parcela As TituloReceberParcela) As Integer
            ' The installment's [Key] property is left out of the INSERT. The value returned is
            ' the identity the table assigned.
            Return InserirEntidade(parcela)
        End Function

    End Class

End Namespace

Imports Mivorio.Empresarial.DBO

Namespace Mivorio.Empresarial.Servico

    Public Class CalculoDataVencimentoOpcoes
        ''' <summary>The entity the installments are for.</summary>
        Public Property CodigoCliente As Integer?
        Public Property CodigoFormaPagamento As Integer
        ''' <summary>The date the days of each installment are counted from.</summary>
        Public Property DataBaseVencimento As Date
    End Class

    ''' <summary>
    ''' Due dates of installments: the base date plus the installment's days, moved off a weekend
    ''' as the payment method says (NR_METODO_TITULOS_VENCIDO_FIM_SEMANA: 1 back to Friday,
    ''' 2 on to Monday, 0 left as it is), as the program's Calcula_Vencimento_Titulo_Fim_Semana does.
    ''' </summary>
    Public Class CalculoDataVencimento

        Private ReadOnly _opcoes As CalculoDataVencimentoOpcoes
        Private _metodoFimSemana As Integer?

        Public Sub New(ByVal opcoes As CalculoDataVencimentoOpcoes)
            _opcoes = opcoes
        End Sub

        Public Function ObterProximaDataVencimento(ByVal dias As Integer) As Date
            Dim vencimento = _opcoes.DataBaseVencimento.Date.AddDays(dias)
            If Not _metodoFimSemana.HasValue Then
                _metodoFimSemana = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(
                    "SELECT NR_METODO_TITULOS_VENCIDO_FIM_SEMANA FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = ?", _opcoes.CodigoFormaPagamento)
            End If
            Select Case _metodoFimSemana.Value
                Case 1
                    If vencimento.DayOfWeek = DayOfWeek.Saturday Then Return vencimento.AddDays(-1)
                    If vencimento.DayOfWeek = DayOfWeek.Sunday Then Return vencimento.AddDays(-2)
                Case 2
                    If vencimento.DayOfWeek = DayOfWeek.Saturday Then Return vencimento.AddDays(2)
                    If vencimento.DayOfWeek = DayOfWeek.Sunday Then Return vencimento.AddDays(1)
            End Select
            Return vencimento
        End Function

    End Class

End Namespace

Namespace Mivorio.Empresarial.Enumerador

    ''' <summary>
    ''' The origin of an accounting entry (TBL_CONTABIL_LANCAMENTOS_CTB.CD_ORIGEM): 2 and 3 are the
    ''' daily cash entries out and in, 4 the transfers between accounts, as the program's exports read them.
    ''' </summary>
    Public Enum OrigemContabilizacao
        NotaFaturamento = 1
        ContaCorrenteLancamentoDiarioSaida = 2
        ContaCorrenteLancamentoDiarioEntrada = 3
        TransferenciaEntreContasCorrentes = 4
        ContasPagar = 5
        ContasPagarBaixa = 6
        ContasReceber = 7
        ContasReceberBaixa = 8
        NotaEntrada = 9
        NotaSaida = 10
        ContasReceberNotaFaturamento = 11
        ContasPagarPagamentoAntecipado = 12
        ContasReceberRecebimentoAntecipado = 13
        PagamentoNotaTerceiro = 14
        ProcessosBancarios = 15
    End Enum

    ''' <summary>Where an accounting rule takes the account of its debit or credit side (CD_ORIGEM_DEBITO/CREDITO).</summary>
    Public Enum OrigemEntidade
        Conta_Contabil_Entidade = 1
        Clientes = 2
        Caixa = 3
        Conta_Corrente = 4
    End Enum

    ''' <summary>What a cost split (TBL_CUSTOS_DESDOBRADOS) belongs to.</summary>
    Public Enum OrigemDesdobramentoCusto
        ContasPagar = 1
        Parcelas = 2
        Parcelas_ContasPagar = 3
        Financeiro_ContasAReceber = 4
        LancamentoContabil = 5
    End Enum

End Namespace

Namespace Mivorio.Empresarial.Entities.Financeiro

    ''' <summary>Whether a receivable's installments are looked up by the entry code or by the installment id.</summary>
    Public Enum TipoCodigoBuscaParcela
        Lancamento = 1
        Parcela = 2
    End Enum

End Namespace

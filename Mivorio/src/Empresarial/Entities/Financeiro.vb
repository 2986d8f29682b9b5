' Maps the financial and invoicing tables behind payments, cash sessions and receivables. These
' cover payment methods with their TEF flags and intervals, accounts and wallets, cash sessions,
' daily cash entries, receivable installments and their payments, transfers between accounts, and
' per-branch settings. Each class is a plain row with Column attributes, and only
' TituloReceberParcela adds a computed NotMapped member. Each enum is stored as its integer in the
' mapped column. Several tables carry a CD_CAIXA column, the same name as HistoricoCaixa's key
' column.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Mivorio.Empresarial.Entities

    ''' <summary>A payment method (TBL_FINANCEIRO_FORMAS_PAGAMENTO).</summary>
    <Table("TBL_FINANCEIRO_FORMAS_PAGAMENTO", Schema:="DBO")>
    Public Class FormaPagamento
        <Key><Column("CD_FORMA_PAGAMENTO")> Public Property Codigo As Integer
        <Column("DS_FORMA_PAGAMENTO")> Public Property Descricao As String
        ''' <summary>
        ''' The relative name Faturamento.Enumeradores resolves inside the enclosing namespace to
        ''' the TipoPagamento enum below; an unset value is 0, AVista.
        ''' </summary>
        <Column("CD_TIPO_PAGAMENTO")> Public Property TipoPagamento As Faturamento.Enumeradores.TipoPagamento
        <Column("CD_CARTEIRA_PDV")> Public Property CodigoCarteira As Integer?
        ''' <summary>
        ''' Maps CD_CONTA_CORRENTE, the key column name of ContaCorrente, and is Nothing when no
        ''' account is set.
        ''' </summary>
        <Column("CD_CONTA_CORRENTE")> Public Property CodigoContaCorrente As Integer?
        <Column("X_GERAR_NFCE")> Public Property GerarNFCe As Boolean
        <Column("X_TEF_POS")> Public Property TefPos As Boolean
        <Column("X_DADOS_TRANSACAO_POS")> Public Property DadosTransacaoPos As Boolean
        <Column("PR_JURO_COMPOSTO")> Public Property PercentualJuroComposto As Decimal
        <Column("NR_TIPO_PADRAO_IMPORTACAO")> Public Property TipoPadraoImportacao As Integer?
        <Column("CD_ENTIDADE_TEF")> Public Property CodigoEntidadeTEF As Integer?
        ''' <summary>
        ''' Holds Nenhum (0) when unset; 1 and 2 are the two capture types the enum names.
        ''' </summary>
        <Column("NR_TIPO_PAGAMENTO_TEF_NFE")> Public Property FormaPagamentoNfe As Financeiro.Enumeradores.ETipoPagamentoTefNfe
    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.Faturamento

    ''' <summary>The invoicing settings of a branch (TBL_CONFIGURACOES_FATURAMENTO).</summary>
    <Table("TBL_CONFIGURACOES_FATURAMENTO", Schema:="DBO")>
    Public Class FaturamentoConfiguracao
        ''' <summary>
        ''' The branch alone is the key, so there is at most one settings row per branch;
        ''' CodigoEmpresa is plain data.
        ''' </summary>
        <Key><Column("CD_FILIAL")> Public Property CodigoFilial As Integer
        <Column("CD_EMPRESA")> Public Property CodigoEmpresa As Integer
        <Column("X_IMPRIMIR_NFCE")> Public Property ImprimirNfce As Boolean
        <Column("DS_CHAVE_STONE")> Public Property CodigoChaveStone As String
    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.Faturamento.Enumeradores

    ''' <summary>How a payment is made, and what a cash entry pays.</summary>
    Public Enum TipoPagamento
        ''' <summary>
        ''' AVista is 0, so any TipoPagamento property left unset reads as à vista.
        ''' </summary>
        AVista = 0
        Prazo = 1
        Outros = 2
        LancamentoDiario = 3
        ReceberTitulo = 4
        Credito = 5
        Adiantamento = 6
        Tarifa_TEF = 7
    End Enum

End Namespace

Namespace Mivorio.Empresarial.Entities.Financeiro

    ''' <summary>One interval (days to due date) of a payment method (TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS).</summary>
    <Table("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS", Schema:="DBO")>
    Public Class IntervaloFormaPagamento
        <Column("CD_FORMA_PAGAMENTO")> Public Property CodigoFormaPagamento As Integer
        ''' <summary>
        ''' The class has no Key attribute; CodigoFormaPagamento maps the same CD_FORMA_PAGAMENTO
        ''' column that is FormaPagamento's key.
        ''' </summary>
        <Column("CD_ITEM")> Public Property Item As Integer
        <Column("NR_DIAS")> Public Property Dias As Integer
    End Class

    ''' <summary>A bank or cash account (TBL_FINANCEIRO_CONTA_CORRENTE).</summary>
    <Table("TBL_FINANCEIRO_CONTA_CORRENTE", Schema:="DBO")>
    Public Class ContaCorrente
        <Key><Column("CD_CONTA_CORRENTE")> Public Property Codigo As Integer
        <Column("DS_CONTA_CORRENTE")> Public Property Descricao As String
    End Class

    ''' <summary>A wallet of receivables (TBL_FINANCEIRO_CARTEIRA).</summary>
    <Table("TBL_FINANCEIRO_CARTEIRA", Schema:="DBO")>
    Public Class Carteira
        <Key><Column("CD_CARTEIRA")> Public Property Codigo As Integer
        <Column("DS_CARTEIRA")> Public Property Descricao As String
        <Column("X_EXIBIR_ABERTURA_FECHAMENTO_CAIXA")> Public Property ExibirAberturaFechamentoCaixa As Boolean
    End Class

    ''' <summary>A cash register session of a user (TBL_FINANCEIRO_CAIXA): open while DT_FECHAMENTO is null.</summary>
    <Table("TBL_FINANCEIRO_CAIXA", Schema:="DBO")>
    Public Class HistoricoCaixa
        <Key><Column("CD_CAIXA")> Public Property Codigo As Integer
        <Column("CD_USUARIO")> Public Property CodigoUsuario As Integer
        <Column("CD_EMPRESA")> Public Property CodigoEmpresa As Integer?
        <Column("CD_FILIAL")> Public Property CodigoFilial As Integer?
        <Column("CD_CONTA_CORRENTE")> Public Property CodigoContaCorrente As Integer?
        <Column("DT_ABERTURA")> Public Property DataAbertura As Date?
        <Column("DT_FECHAMENTO")> Public Property DataFechamento As Date?
    End Class

    ''' <summary>A daily entry of a cash account (TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS).</summary>
    <Table("TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS", Schema:="DBO")>
    Public Class LancamentoDiario
        <Key><Column("CD_LANCAMENTO")> Public Property Codigo As Integer
        <Column("CD_CONTA_CORRENTE")> Public Property CodigoContaCorrente As Integer?
        ''' <summary>
        ''' Nullable, so an entry with no incoming value reads Nothing rather than 0.
        ''' </summary>
        <Column("VL_ENTRADA")> Public Property ValorEntrada As Decimal?
        <Column("DS_OBS")> Public Property Observacao As String
        <Column("CD_CAIXA")> Public Property CodigoCaixa As Integer?
    End Class

    ''' <summary>An installment of a receivable (TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS).</summary>
    <Table("TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", Schema:="DBO")>
    Public Class TituloReceberParcela
        ''' <summary>
        ''' Codigo maps CD_ID, the installment's own key, while CodigoTituloReceber and
        ''' NumeroParcela place it within its receivable. TipoCodigoBuscaParcela chooses between
        ''' searching by CD_ID (Parcela) and by CD_LANCAMENTO (Lancamento).
        ''' </summary>
        <Key><Column("CD_ID")> Public Property Codigo As Integer
        <Column("CD_LANCAMENTO")> Public Property CodigoTituloReceber As Integer
        <Column("NR_PARCELA")> Public Property NumeroParcela As Integer
        <Column("NR_DOCUMENTO")> Public Property NumeroDocumento As String
        <Column("DT_VENCIMENTO")> Public Property DataVencimento As Date?
        <Column("VL_PARCELA")> Public Property Valor As Decimal
        <Column("VL_MOEDA")> Public Property ValorMoeda As Decimal
        <Column("VL_COMISSAO")> Public Property ValorComissao As Decimal
        <Column("VL_SALDO")> Public Property ValorSaldo As Decimal
        <Column("NR_ATRASO")> Public Property NrAtraso As Integer
        ''' <summary>
        ''' Maps CD_CARTEIRA, the key column name of Carteira; Nothing when no wallet is set.
        ''' </summary>
        <Column("CD_CARTEIRA")> Public Property CodigoCarteira As Integer?
        <Column("CD_CAIXA")> Public Property CodigoCaixa As Integer?
        <Column("CD_USUARIO")> Public Property CodigoUsuario As Integer?
        <Column("CD_USUARIOAT")> Public Property CodigoUsuarioAtualizou As Integer?
        <Column("DT_CADASTRO")> Public Property DataCadastro As Date?
        <Column("DT_ATUALIZACAO")> Public Property DataAtualizacao As Date?

        ''' <summary>The installment's own id (CD_ID).</summary>
        <NotMapped> Public ReadOnly Property CodigoIdParcela As Integer
            Get
                Return Codigo
            End Get
        End Property
    End Class

    ''' <summary>A payment received on a receivable (TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS).</summary>
    <Table("TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS", Schema:="DBO")>
    Public Class TituloReceberBaixa
        ''' <summary>
        ''' Points at an installment through CodigoLancamento and NumeroParcela, the same
        ''' CD_LANCAMENTO and NR_PARCELA columns TituloReceberParcela has, not through that
        ''' installment's CD_ID.
        ''' </summary>
        <Key><Column("CD_ID")> Public Property Codigo As Integer
        <Column("CD_LANCAMENTO")> Public Property CodigoLancamento As Integer
        <Column("NR_PARCELA")> Public Property NumeroParcela As Integer
        <Column("CD_ITEM")> Public Property Item As Integer
        ''' <summary>
        ''' Payment value and date are nullable, unlike the installment's non-nullable amounts.
        ''' </summary>
        <Column("VL_PAGAMENTO")> Public Property ValorPagamento As Decimal?
        <Column("DT_PAGAMENTO")> Public Property DataPagamento As Date?
        <Column("CD_CAIXA")> Public Property CodigoCaixa As Integer?
    End Class

    ''' <summary>The financial settings of a branch (TBL_CONFIGURACOES_FINANCEIRO).</summary>
    <Table("TBL_CONFIGURACOES_FINANCEIRO", Schema:="DBO")>
    Public Class ConfiguracaoFinanceiro
        ''' <summary>
        ''' As in FaturamentoConfiguracao, the branch alone is the key, giving at most one row per
        ''' branch.
        ''' </summary>
        <Key><Column("CD_FILIAL")> Public Property CodigoFilial As Integer
        <Column("CD_EMPRESA")> Public Property CodigoEmpresa As Integer
        <Column("X_RECALCULAR_PARCELAS")> Public Property RecalcularParcelas As Boolean
    End Class

    ''' <summary>A transfer between two accounts (TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS).</summary>
    <Table("TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS", Schema:="DBO")>
    Public Class ContaCorrenteTransferencia
        ''' <summary>
        ''' OrigemContabilizacao numbers transfers between accounts as 4. Both account sides are
        ''' nullable Integers, while ValorTransferencia is a non-nullable Decimal that stays 0 when
        ''' unset.
        ''' </summary>
        <Key><Column("CD_LANCAMENTO")> Public Property Codigo As Integer
        <Column("CD_EMPRESA")> Public Property CodigoEmpresa As Integer
        <Column("CD_FILIAL")> Public Property CodigoFilial As Integer
        <Column("CD_CONTA_CORRENTE_SAIDA")> Public Property CodigoContaCorrenteSaida As Integer?
        <Column("CD_CONTA_CORRENTE_ENTRADA")> Public Property CodigoContaCorrenteEntrada As Integer?
        <Column("CD_HISTORICO")> Public Property CodigoHistorico As Integer?
        <Column("CD_ENTIDADE")> Public Property CodigoEntidade As Integer?
        <Column("CD_USUARIO")> Public Property CodigoUsuario As Integer?
        <Column("CD_USUARIOAT")> Public Property CodigoUsuarioAtualizou As Integer?
        <Column("CD_OPERACAO")> Public Property CodigoOperacao As Integer?
        <Column("CD_CAIXA")> Public Property CodigoCaixa As Integer?
        <Column("DT_TRANSFERENCIA")> Public Property DataTransferencia As Date?
        <Column("DT_CADASTRO")> Public Property DataCadastro As Date?
        <Column("DT_ATUALIZACAO")> Public Property DataAtualizacao As Date?
        <Column("VL_TRANSFERENCIA")> Public Property ValorTransferencia As Decimal
        <Column("DS_OBS")> Public Property Observacao As String
    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.Financeiro.Enumeradores

    ''' <summary>How a card payment of the method is captured (NF-e tpIntegra: 1 integrated TEF, 2 POS).</summary>
    Public Enum ETipoPagamentoTefNfe
        ''' <summary>
        ''' Nenhum (0) is what an unset FormaPagamentoNfe holds.
        ''' </summary>
        Nenhum = 0
        TEF = 1
        POS_SITEF = 2
    End Enum

End Namespace

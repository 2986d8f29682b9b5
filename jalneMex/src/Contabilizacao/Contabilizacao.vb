' Posts accounting entries (TBL_CONTABIL_LANCAMENTOS_CTB rows) for one financial or invoice
' record, identified by origin, entry code, installment and installment item. ProcessarLancamento
' picks one of two paths. Origins matched by IsOrigemContabilizacaoNova go through the settlement
' check in VerificarContabilizacaApenasBaixa and then to the accounting service. Every other
' origin runs the ADODB routine: delete earlier automatic entries, load the source row from the
' origin's view, then either apply the configured rules or call SP_CONTABIL_CONTABILIZAR. The
' rules path runs ContabilizarLancamento, then GravarContabilizacaoLancamento, then
' RetornarValorRegra with AjustarRegra, then GerarContabilizacaoLancamento. All methods share the
' read-only identity fields set by the constructors, and the ADODB routine also needs the
' connection that only the connection-taking constructors store.
Imports Ninject
Imports Mivorio.Empresarial.Enumerador
Imports Mivorio.Empresarial.Entities.Faturamento

Namespace Contabilizacao
    ''' <summary>
    ''' Each instance is bound for its whole life to one origin, entry, installment, item and user,
    ''' because those fields are ReadOnly; posting another record needs a new instance.
    ''' </summary>
    Public Class Contabilizacao

#Region " Atributos "

        ''' <summary>
        ''' Set by ProcessarLancamento and read through IsContabilizouProcedure. It stays False
        ''' until ProcessarLancamento has run on this instance.
        ''' </summary>
        Private _contabilizouProcedure As Boolean

        ''' <summary>
        ''' Used by the ADODB routine for the rule and source recordsets, the inserts, the DELETE
        ''' and the stored procedure call. Only the constructors that take a connection set it, so
        ''' that routine needs an instance built with one.
        ''' </summary>
        Private _conexaoBanco As ADODB.Connection
        ''' <summary>
        ''' Used only by RetornarContaContabilEntidade, to read the CPF/CNPJ of a domestic entity.
        ''' </summary>
        Private _buscaEntidadeServico As Mivorio.Empresarial.Negocios.Cadastros.BuscaEntidadeServico
        ''' <summary>
        ''' Looks up plan-of-accounts entries by document number, and the ledger account linked to a
        ''' bank account.
        ''' </summary>
        Private _buscaContabilidade As Mivorio.Empresarial.Repositorio.Contabilidade.BuscaContabilidade
        ''' <summary>
        ''' In this class it is called only for the supplier fallback in ContabilizarLancamento,
        ''' when a payable settlement has no configured rules.
        ''' </summary>
        Private _contabilizacaoServico As Mivorio.Empresarial.Negocios.Contabilidade.BuscaContabilizacaoServico
        ''' <summary>
        ''' Performs posting for origins matched by IsOrigemContabilizacaoNova. Every deletion goes
        ''' through it, whatever the origin.
        ''' </summary>
        Private _servicoContabilizacao As Mivorio.Empresarial.Servico.Contabilizacao.Contabilizacao

        ''' <summary>
        ''' Together with _numeroParcela, narrows the source view, the value query and the DELETE to
        ''' one installment item for the per-installment origins.
        ''' </summary>
        Private ReadOnly _codigoItem As Integer
        Private ReadOnly _codigoLancamento As Integer
        Private ReadOnly _codigoUsuario As Integer
        ''' <summary>
        ''' When False, LimparLancamentoContabilizado keeps rows whose X_CONTABILIZACAO_MANUAL is
        ''' set to a non-zero value.
        ''' </summary>
        Private ReadOnly _limparLancamentosManuais As Boolean
        Private ReadOnly _numeroParcela As Integer
        ''' <summary>
        ''' Selects the source view, the value table, the token mapping, the delete scope and the
        ''' choice between service and ADODB routine throughout this class.
        ''' </summary>
        Private ReadOnly _origem As Mivorio.Empresarial.Enumerador.OrigemContabilizacao
        Private ReadOnly _permitirContabilizarUtilizandoProcedure As Boolean

#End Region

#Region " Construtor "

        ''' <summary>
        ''' Every constructor that takes a connection chains to the private full constructor, so all
        ''' of them store the connection and build the same four services.
        ''' </summary>
        Public Sub New(ByVal cnBanco As ADODB.Connection, ByVal Origem As OrigemContabilizacao, ByVal CodigoLancamento As Integer)

            ' The short constructors default to installment 1, item 1, procedure allowed, the
            ' session user, and clearing manual entries.
            Me.New(cnBanco, Origem, CodigoLancamento, 1, 1, True, Variaveis.Codigo_Usuario, True)

        End Sub

        ''' <summary>
        ''' Same defaults as the shortest constructor, with the installment chosen by the caller.
        ''' </summary>
        Public Sub New(ByVal cnBanco As ADODB.Connection, ByVal Origem As OrigemContabilizacao, ByVal CodigoLancamento As Integer, ByVal numeroParcela As Integer)

            Me.New(cnBanco, Origem, CodigoLancamento, numeroParcela, 1, True, Variaveis.Codigo_Usuario, True)

        End Sub

        ''' <summary>
        ''' This overload differs from the next one only by the type of its last argument, Long here
        ''' and Boolean there, so a call must pass a value of the right type to reach the intended
        ''' overload.
        ''' </summary>
        Public Sub New(ByVal cnBanco As ADODB.Connection, ByVal Origem As OrigemContabilizacao, ByVal CodigoLancamento As Integer, ByVal PermitirContabilizarUtilizandoProcedure As Boolean, ByVal codigoUsuario As Long)

            Me.New(cnBanco, Origem, CodigoLancamento, 1, 1, PermitirContabilizarUtilizandoProcedure, codigoUsuario, True)

        End Sub

        ''' <summary>
        ''' Installment and item stay at 1. The caller decides whether manual entries are deleted
        ''' before reposting.
        ''' </summary>
        Public Sub New(ByVal cnBanco As ADODB.Connection, ByVal Origem As OrigemContabilizacao, ByVal CodigoLancamento As Integer, ByVal PermitirContabilizarUtilizandoProcedure As Boolean, ByVal LimparLancamentosManuais As Boolean)

            Me.New(cnBanco, Origem, CodigoLancamento, 1, 1, PermitirContabilizarUtilizandoProcedure, Variaveis.Codigo_Usuario, LimparLancamentosManuais)


        End Sub

        ''' <summary>
        ''' Lets the caller pick installment and item, which the settlement origins use to select
        ''' one installment item.
        ''' </summary>
        Public Sub New(ByVal cnBanco As ADODB.Connection, ByVal Origem As OrigemContabilizacao, ByVal CodigoLancamento As Integer, ByVal NumeroParcela As Integer, ByVal CodigoItem As Integer)
            Me.New(cnBanco, Origem, CodigoLancamento, NumeroParcela, CodigoItem, True, Variaveis.Codigo_Usuario, True)
        End Sub


        ''' <summary>
        ''' Construtor da classe, completado com os valores obrigatórios para contabilização
        ''' </summary>
        Public Sub New(parametrosContabilizacao As Mivorio.Empresarial.Dominio.Entidades.Contabilizacao.ParametrosContabilizacoes)

            _codigoLancamento = parametrosContabilizacao.CodigoLancamento
            _origem = parametrosContabilizacao.OrigemContabilizacao
            ' .Value throws InvalidOperationException when CodigoItem or NumeroParcela is empty,
            ' so both must be set.
            _codigoItem = parametrosContabilizacao.CodigoItem.Value
            _codigoUsuario = parametrosContabilizacao.CodigoUsuario
            _numeroParcela = parametrosContabilizacao.NumeroParcela.Value
            _limparLancamentosManuais = parametrosContabilizacao.LimparLancamentosManuais
            _permitirContabilizarUtilizandoProcedure = parametrosContabilizacao.PermitirContabilizarUtilizandoProcedure


            ' No ADODB connection is stored here, so _conexaoBanco stays Nothing for instances
            ' built from parameters.
            _buscaEntidadeServico = New Mivorio.Empresarial.Negocios.Cadastros.BuscaEntidadeServico(Mivorio.Empresarial.Negocios.IoC.Kernel.Get(Of Mivorio.Empresarial.BD.BancoContexto)())
            _buscaContabilidade = New Mivorio.Empresarial.Repositorio.Contabilidade.BuscaContabilidade(Mivorio.Empresarial.Negocios.IoC.Kernel.Get(Of Mivorio.Empresarial.BD.BancoContexto)())
            ' Built from the session's Variaveis values, not from the user passed in.
            _contabilizacaoServico = New Mivorio.Empresarial.Negocios.Contabilidade.BuscaContabilizacaoServico(Variaveis.Codigo_Usuario, Variaveis.Codigo_Filial, Variaveis.Codigo_Empresa)

            ' The service receives the whole parameter object, not the individual values copied
            ' into the fields above.
            _servicoContabilizacao = New Mivorio.Empresarial.Servico.Contabilizacao.Contabilizacao(parametrosContabilizacao)

        End Sub

        ''' <summary>
        ''' Target of every public constructor that takes a connection. It copies the identity
        ''' values, keeps the connection and builds the same services as the parameter constructor.
        ''' </summary>
        Private Sub New(ByVal cnBanco As ADODB.Connection, ByVal Origem As Mivorio.Empresarial.Enumerador.OrigemContabilizacao, ByVal CodigoLancamento As Integer, ByVal NumeroParcela As Integer, ByVal CodigoItem As Integer, ByVal PermitirContabilizarUtilizandoProcedure As Boolean, ByVal codigoUsuario As Long, ByVal LimparLancamentosManuais As Boolean)
            _codigoLancamento = CodigoLancamento
            _origem = Origem
            _codigoItem = CodigoItem
            ' CInt throws OverflowException if the user code exceeds the Integer range.
            _codigoUsuario = CInt(codigoUsuario)
            _numeroParcela = NumeroParcela
            _limparLancamentosManuais = LimparLancamentosManuais
            _permitirContabilizarUtilizandoProcedure = PermitirContabilizarUtilizandoProcedure


            _conexaoBanco = cnBanco

            ' Each lookup service gets its own BancoContexto resolved from the Ninject kernel.
            _buscaEntidadeServico = New Mivorio.Empresarial.Negocios.Cadastros.BuscaEntidadeServico(Mivorio.Empresarial.Negocios.IoC.Kernel.Get(Of Mivorio.Empresarial.BD.BancoContexto)())
            _buscaContabilidade = New Mivorio.Empresarial.Repositorio.Contabilidade.BuscaContabilidade(Mivorio.Empresarial.Negocios.IoC.Kernel.Get(Of Mivorio.Empresarial.BD.BancoContexto)())
            _contabilizacaoServico = New Mivorio.Empresarial.Negocios.Contabilidade.BuscaContabilizacaoServico(Variaveis.Codigo_Usuario, Variaveis.Codigo_Filial, Variaveis.Codigo_Empresa)

            ' The service receives the narrowed _codigoUsuario, so the user it records matches the
            ' field used elsewhere in this class.
            _servicoContabilizacao = New Mivorio.Empresarial.Servico.Contabilizacao.Contabilizacao(Origem, CodigoLancamento, _codigoUsuario, _numeroParcela, _codigoItem)

        End Sub


#End Region

#Region " Métodos "

        Private Function AjustarRegra(ByVal ValorRegra As String, ByVal ValorTotal As Decimal) As String


            ' Origins with no Case here keep every token as written and only lose the "@" and have
            ' their commas changed below, so their rules must already name real columns.
            Select Case _origem
                Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.NotaEntrada

                    ' Replacement order matters in every branch because Replace matches
                    ' substrings. Each longer token must be replaced before any shorter token that
                    ' is its prefix. Examples: "@VL_BASE_ICMS_SUBST" before "@VL_BASE_ICMS",
                    ' "@VL_ICMS_SUBST" before "@VL_ICMS", "@VL_PIS_RETIDO" before "@VL_PIS", and
                    ' "@VL_OUTRAS_ADICAO" before "@VL_OUTRAS". Reversing a pair would leave
                    ' fragments such as "0_SUBST" in the rule.
                    ValorRegra = ValorRegra.Replace("@VL_ADUANEIRO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS_SUBST", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_II", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_IPI", "0")

                    ValorRegra = ValorRegra.Replace("@VL_COFINS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_COFINS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_CSLL_RETIDO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_BAIXA", "0")
                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_ITENS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_RATEADO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_FRETE_AP", "0")
                    ValorRegra = ValorRegra.Replace("@VL_FRETE_FOB", "0")
                    ValorRegra = ValorRegra.Replace("@VL_FRETE_NF", "0")

                    ValorRegra = ValorRegra.Replace("@VL_ICMS_SUBST", "0")
                    ValorRegra = ValorRegra.Replace("@VL_ICMS", "0")

                    ValorRegra = ValorRegra.Replace("@VL_II", "0")
                    ValorRegra = ValorRegra.Replace("@VL_INSS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IOF", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IPI", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IRRF_RETIDO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_ISS_RETIDO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_JUROS_BAIXA", "0")
                    ValorRegra = ValorRegra.Replace("@VL_MULTA_BAIXA", "0")

                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS_ADICAO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "0")
                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS", "0")

                    ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "0")

                    ValorRegra = ValorRegra.Replace("@VL_PAGAMENTO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PIS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PIS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PRODUTOS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_SEGURO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_SERVICOS", "0")
                    ' For entry invoices the total maps to the entry column. For example
                    ' "@VL_TOTAL * 0,5" ends as "VL_ENTRADA * 0.5" after the final two
                    ' replacements.
                    ValorRegra = ValorRegra.Replace("@VL_TOTAL", "@VL_ENTRADA")

                ' Outgoing invoices zero the same tokens as incoming ones. Only the column that
                ' the total maps to differs.
                Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.NotaSaida

                    ValorRegra = ValorRegra.Replace("@VL_ADUANEIRO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS_SUBST", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_II", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_IPI", "0")

                    ValorRegra = ValorRegra.Replace("@VL_COFINS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_COFINS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_CSLL_RETIDO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_BAIXA", "0")
                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_ITENS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_RATEADO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_FRETE_AP", "0")
                    ValorRegra = ValorRegra.Replace("@VL_FRETE_FOB", "0")
                    ValorRegra = ValorRegra.Replace("@VL_FRETE_NF", "0")

                    ValorRegra = ValorRegra.Replace("@VL_ICMS_SUBST", "0")
                    ValorRegra = ValorRegra.Replace("@VL_ICMS", "0")

                    ValorRegra = ValorRegra.Replace("@VL_II", "0")
                    ValorRegra = ValorRegra.Replace("@VL_INSS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IOF", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IPI", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IRRF_RETIDO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_ISS_RETIDO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_JUROS_BAIXA", "0")
                    ValorRegra = ValorRegra.Replace("@VL_MULTA_BAIXA", "0")

                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS_ADICAO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "0")
                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS", "0")

                    ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "0")

                    ValorRegra = ValorRegra.Replace("@VL_PAGAMENTO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PIS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PIS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PRODUTOS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_SEGURO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_SERVICOS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_TOTAL", "@VL_SAIDA")

                ' A transfer has no taxes, freight or settlement amounts, so all of those tokens
                ' are zeroed and only the transfer amount remains usable.
                Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.TransferenciaEntreContasCorrentes

                    ValorRegra = ValorRegra.Replace("@VL_ADUANEIRO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS_SUBST", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_II", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_IPI", "0")

                    ValorRegra = ValorRegra.Replace("@VL_COFINS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_COFINS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_CSLL_RETIDO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_BAIXA", "0")
                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_ITENS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_RATEADO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_FRETE_AP", "0")
                    ValorRegra = ValorRegra.Replace("@VL_FRETE_FOB", "0")
                    ValorRegra = ValorRegra.Replace("@VL_FRETE_NF", "0")

                    ValorRegra = ValorRegra.Replace("@VL_ICMS_SUBST", "0")
                    ValorRegra = ValorRegra.Replace("@VL_ICMS", "0")

                    ValorRegra = ValorRegra.Replace("@VL_II", "0")
                    ValorRegra = ValorRegra.Replace("@VL_INSS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IOF", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IPI", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IRRF_RETIDO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_ISS_RETIDO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_JUROS_BAIXA", "0")
                    ValorRegra = ValorRegra.Replace("@VL_MULTA_BAIXA", "0")

                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS_ADICAO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "0")
                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS", "0")

                    ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "0")

                    ValorRegra = ValorRegra.Replace("@VL_PAGAMENTO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PIS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PIS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PRODUTOS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_SEGURO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_SERVICOS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_TOTAL", "@VL_TRANSFERENCIA")

                    ' A rule written with either the total or the installment token therefore
                    ' posts the transferred amount.
                    ValorRegra = ValorRegra.Replace("@VL_PARCELA", "@VL_TRANSFERENCIA")

                ' Settlement origins keep the discount, interest, fine and payment amounts, which
                ' the other origins zero out.
                Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasPagarBaixa,
                     Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasReceberBaixa,
                     Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasReceberNotaFaturamento

                    ValorRegra = ValorRegra.Replace("@VL_ADUANEIRO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS_SUBST", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_II", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_IPI", "0")

                    ValorRegra = ValorRegra.Replace("@VL_COFINS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_COFINS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_CSLL_RETIDO", "0")

                    ' Renamed to the settlement table's discount column. Zeroing it, as the other
                    ' origins do, would drop discounts from settlement rules.
                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_BAIXA", "@VL_DESCONTO")
                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_ITENS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_RATEADO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_FRETE_AP", "0")
                    ValorRegra = ValorRegra.Replace("@VL_FRETE_FOB", "0")
                    ValorRegra = ValorRegra.Replace("@VL_FRETE_NF", "0")

                    ValorRegra = ValorRegra.Replace("@VL_ICMS_SUBST", "0")
                    ValorRegra = ValorRegra.Replace("@VL_ICMS", "0")

                    ValorRegra = ValorRegra.Replace("@VL_II", "0")
                    ValorRegra = ValorRegra.Replace("@VL_INSS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IOF", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IPI", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IRRF_RETIDO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_ISS_RETIDO", "0")

                    ' Interest and fine map to their settlement columns, for example
                    ' "@VL_JUROS_BAIXA" becomes "@VL_JURO".
                    ValorRegra = ValorRegra.Replace("@VL_JUROS_BAIXA", "@VL_JURO")
                    ValorRegra = ValorRegra.Replace("@VL_MULTA_BAIXA", "@VL_MULTA")

                    ' The other-additions and other-deductions settlement tokens are not zeroed
                    ' here. They are renamed per origin just below, before the plain "@VL_OUTRAS"
                    ' is zeroed.
                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS_ADICAO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PIS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PIS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PRODUTOS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_SEGURO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_SERVICOS", "0")
                    ' In the settlement origins "@VL_PAGAMENTO" is deliberately not zeroed. Both
                    ' it and "@VL_TOTAL" resolve to the settlement's payment column.
                    ValorRegra = ValorRegra.Replace("@VL_TOTAL", "@VL_PAGAMENTO")


                    ' Payables and receivables map the other-additions and other-deductions tokens
                    ' to their own CP or CR columns.
                    If _origem = Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasPagarBaixa Then
                        ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "@VL_OUTROS_ACRESCIMOS_CP")
                        ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "@VL_OUTRAS_DEDUCOES_CP")
                        ' For payable settlements the installment token is read from the
                        ' settlement's payment column, like the total.
                        ValorRegra = ValorRegra.Replace("@VL_PARCELA", "@VL_PAGAMENTO")
                    ElseIf _origem = Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasReceberBaixa Then
                        ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "@VL_OUTROS_ACRESCIMOS_CR")
                        ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "@VL_OUTRAS_DEDUCOES_CR")
                        ' For receivable settlements, "@VL_PARCELA" is replaced by the installment
                        ' value itself rather than a column name. The value is read from the
                        ' installments table for this entry and installment.
                        ValorRegra = ValorRegra.Replace("@VL_PARCELA", Funcoes.Busca_Campo_Tabela("", "", "VL_PARCELA", "DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "CD_LANCAMENTO = " & _codigoLancamento & " AND NR_PARCELA = " & _numeroParcela))
                    ElseIf _origem = Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasReceberNotaFaturamento Then
                        ' The faturamento origin uses the same CR columns as receivable
                        ' settlements. Its installment value is read from the NFV view instead of
                        ' the installments table.
                        ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "@VL_OUTROS_ACRESCIMOS_CR")
                        ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "@VL_OUTRAS_DEDUCOES_CR")
                        ValorRegra = ValorRegra.Replace("@VL_PARCELA", Funcoes.Busca_Campo_Tabela("", "", "VL_PARCELA", "DBO.SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_RECEBER_BAIXAS_NFV", "CD_LANCAMENTO = " & _codigoLancamento & " AND NR_PARCELA = " & _numeroParcela))
                    End If

                    ' This also hits the tokens written just above: "@VL_OUTRAS_DEDUCOES_CR"
                    ' becomes "0_DEDUCOES_CR". The next two replacements restore it, so these
                    ' three steps must stay in this order. "@VL_OUTROS_ACRESCIMOS_CR" starts with
                    ' "@VL_OUTROS" and is not affected.
                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS", "0")

                    ValorRegra = ValorRegra.Replace("0_DEDUCOES_CR", "@VL_OUTRAS_DEDUCOES_CR")
                    ValorRegra = ValorRegra.Replace("0_DEDUCOES_CP", "@VL_OUTRAS_DEDUCOES_CP")


                ' Titles before settlement zero every settlement, tax and freight token and map
                ' the total to the title value. "@VL_PARCELA" is left in place so
                ' RetornarValorRegra can read it per installment.
                Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasPagar,
                     Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasReceber

                    ValorRegra = ValorRegra.Replace("@VL_ADUANEIRO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS_SUBST", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_II", "0")
                    ValorRegra = ValorRegra.Replace("@VL_BASE_IPI", "0")

                    ValorRegra = ValorRegra.Replace("@VL_COFINS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_COFINS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_CSLL_RETIDO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_BAIXA", "0")
                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_ITENS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_DESCONTO_RATEADO", "0")

                    ValorRegra = ValorRegra.Replace("@VL_FRETE_AP", "0")
                    ValorRegra = ValorRegra.Replace("@VL_FRETE_FOB", "0")
                    ValorRegra = ValorRegra.Replace("@VL_FRETE_NF", "0")

                    ValorRegra = ValorRegra.Replace("@VL_ICMS_SUBST", "0")
                    ValorRegra = ValorRegra.Replace("@VL_ICMS", "0")

                    ValorRegra = ValorRegra.Replace("@VL_II", "0")
                    ValorRegra = ValorRegra.Replace("@VL_INSS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IOF", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IPI", "0")
                    ValorRegra = ValorRegra.Replace("@VL_ISS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_IRRF_RETIDO", "0")


                    ValorRegra = ValorRegra.Replace("@VL_JUROS_BAIXA", "0")
                    ValorRegra = ValorRegra.Replace("@VL_MULTA_BAIXA", "0")

                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS_ADICAO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "0")
                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS", "0")

                    ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "0")

                    ' A title has no payment yet, so the payment token is zeroed, unlike in the
                    ' settlement origins.
                    ValorRegra = ValorRegra.Replace("@VL_PAGAMENTO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PIS_RETIDO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PIS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_PRODUTOS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_SEGURO", "0")
                    ValorRegra = ValorRegra.Replace("@VL_SERVICOS", "0")
                    ValorRegra = ValorRegra.Replace("@VL_TOTAL_ITEM_PRODUTOS_SERVICOS", "0")
                    ' "@VL_TOTAL_ITEM_PRODUTOS_SERVICOS" is zeroed first because "@VL_TOTAL" is
                    ' its prefix.
                    ValorRegra = ValorRegra.Replace("@VL_TOTAL", "@VL_TITULO")

            End Select

            ' After this the rule is a bare SQL expression over column names. RetornarValorRegra
            ' places it directly in a SELECT list. Any token not mapped above must therefore exist
            ' as a column in the queried table.
            ValorRegra = ValorRegra.Replace("@", "")
            ' This turns decimal commas into SQL decimal points, for example a VL_PARCELA read as
            ' "150,75" becomes 150.75. It rewrites every comma in the rule, not only those inside
            ' numbers.
            ValorRegra = ValorRegra.Replace(",", ".")

            Return ValorRegra

        End Function

        ''' <summary>
        ''' Builds the query that loads this entry's source row from the origin's view.
        ''' ProcessarLancamento reads only its first row. Example for ContasPagarBaixa with entry
        ''' 10, item 2 and installment 3: "SELECT * FROM
        ''' SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_PAGAR_BAIXAS WHERE CD_LANCAMENTO = 10 AND
        ''' CD_ITEM_PARCELA = 2 AND NR_PARCELA = 3".
        ''' </summary>
        Private Function CarregarSqlContabilizacao() As String

            Dim strWhere As String = ""
            Dim strSql As String = ""
            Dim tabela As String = ""

            Select Case _origem

                Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.NotaSaida

                    tabela = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_LANCAMENTOS_DIARIOS_SAIDA"

                Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.NotaEntrada

                    tabela = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_LANCAMENTOS_DIARIOS_ENTRADA"

                Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.TransferenciaEntreContasCorrentes

                    tabela = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTA_CORRENTE_TRANSFERENCIAS"

                Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasPagarBaixa

                    tabela = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_PAGAR_BAIXAS"

                Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasPagar

                    tabela = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_PAGAR"

                Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasReceberBaixa

                    tabela = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_RECEBER_BAIXAS"

                Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasReceber

                    tabela = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_RECEBER"
                Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasReceberNotaFaturamento
                    tabela = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_RECEBER_BAIXAS_NFV"
            End Select
            ' Origins not listed leave the table name empty, and an empty SQL string is returned.
            If tabela <> "" Then

                ' Settlement origins are posted per installment item. Their source views are
                ' filtered by item and installment as well as by the entry.
                If Contains(_origem.ToString(), OrigemContabilizacao.ContasPagarBaixa.ToString(), OrigemContabilizacao.ContasReceberBaixa.ToString(), OrigemContabilizacao.ContasReceberNotaFaturamento.ToString()) Then
                    strWhere = String.Format("AND CD_ITEM_PARCELA = {0} AND NR_PARCELA = {1}", _codigoItem, _numeroParcela)
                End If

                ' The values are formatted straight into the SQL text. They are Integer fields, so
                ' no quoting is needed.
                strSql = String.Format("SELECT * FROM {0} WHERE CD_LANCAMENTO = {1} {2}", tabela, _codigoLancamento, strWhere)
            End If


            Return strSql

        End Function

        ''' <summary>
        ''' Walks the configured rules for the source row's accounting table and company. For each
        ''' rule it resolves the credit and debit ledger accounts from the rule's origin codes and
        ''' passes the rule text to GravarContabilizacaoLancamento, which may write several entries.
        ''' Exceptions are not caught here and reach ProcessarLancamento.
        ''' </summary>
        Private Sub ContabilizarLancamento(ByVal TbLancamento As ADODB.Recordset)

            Dim TbRegras As New ADODB.Recordset


            Try

                ' Rules are applied in NR_SEQUENCIA order, so entries for one source record are
                ' written in that order.
                Dim strSql As String = String.Format("Select * FROM DBO.SEL_CONTABIL_TABELA_CONTABIL_CONFIGURACAO_MULTIPLA WHERE CD_TABELA_CONTABIL = {0} And CD_EMPRESA = {1} ORDER BY NR_SEQUENCIA", TbLancamento.Fields("CD_TABELA_CONTABIL").Value, TbLancamento.Fields("CD_EMPRESA").Value)
                TbRegras.ActiveConnection = _conexaoBanco
                ' A client-side cursor gives RecordCount a real count, which the check below
                ' relies on. A server-side forward-only cursor can report -1.
                TbRegras.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Call Funcoes.Abrir_RecordSet(TbRegras, strSql)

                If TbRegras.RecordCount > 0 Then

                    Dim ContaContabilCredito, ContaContabilDebito As Long
                    Dim Regra As String

                    While Not TbRegras.EOF

                        ' Reset for each rule so an account from the previous rule never carries
                        ' over when this rule's origin code matches no Case.
                        ContaContabilCredito = 0
                        ContaContabilDebito = 0
                        ' A NULL DS_REGRA becomes "", which GravarContabilizacaoLancamento
                        ' replaces with "@VL_TOTAL".
                        Regra = StringValue(TbRegras.Fields("DS_REGRA"), "")

                        Dim tipoEntidadeConta As Long

                        ' Origin codes not handled below leave the credit side at 0, which counts
                        ' as no account.
                        Select Case LongValue(TbRegras.Fields("CD_ORIGEM_CREDITO"), 0)

                            Case OrigemEntidade.Conta_Contabil_Entidade

                                ContaContabilCredito = LongValue(TbRegras.Fields("CD_CONTA_CREDITO"), 0)

                            Case OrigemEntidade.Caixa, OrigemEntidade.Clientes

                                ' A cash origin resolves the account of entity type Outros; a
                                ' client origin resolves Fornecedor. Both use the source record's
                                ' CD_ENTIDADE.
                                tipoEntidadeConta = CLng(IIf(TbRegras.Fields("CD_ORIGEM_CREDITO").Value = OrigemEntidade.Caixa, TipoEntidade.Outros, TipoEntidade.Fornecedor))
                                ' The source row must carry CD_EMPRESA and CD_ENTIDADE. A result
                                ' of 0 leaves this side without an account.
                                ContaContabilCredito = RetornarContaContabilEntidade(CInt(TbLancamento.Fields("CD_EMPRESA").Value), CLng(TbLancamento.Fields("CD_ENTIDADE").Value), CInt(tipoEntidadeConta))

                            Case OrigemEntidade.Conta_Corrente
                                ' A transfer has separate credit and debit bank accounts. Every
                                ' other origin has a single CD_CONTA_CORRENTE used for both sides.
                                Dim campoCodigoContaCorrente As String = If(_origem.ToString.Equals(OrigemContabilizacao.TransferenciaEntreContasCorrentes.ToString), "CD_CONTA_CORRENTE_CREDITO", "CD_CONTA_CORRENTE")
                                ' CInt throws InvalidCastException when the chosen bank account
                                ' column is NULL. The error ends the loop and is reported by
                                ' ProcessarLancamento.
                                ContaContabilCredito = _buscaContabilidade.ObterContaContabilBaseContaCorrente(CInt(TbLancamento.Fields(campoCodigoContaCorrente).Value))

                        End Select

                        ' Mirrors the credit side, reading CD_CONTA_DEBITO and, for transfers, the
                        ' debit bank account column.
                        Select Case LongValue(TbRegras.Fields("CD_ORIGEM_DEBITO"), 0)

                            Case OrigemEntidade.Conta_Contabil_Entidade

                                ContaContabilDebito = LongValue(TbRegras.Fields("CD_CONTA_DEBITO"), 0)

                            Case OrigemEntidade.Clientes, OrigemEntidade.Caixa

                                tipoEntidadeConta = CLng(IIf(TbRegras.Fields("CD_ORIGEM_DEBITO").Value = OrigemEntidade.Caixa, TipoEntidade.Outros, TipoEntidade.Fornecedor))
                                ContaContabilDebito = RetornarContaContabilEntidade(CInt(TbLancamento.Fields("CD_EMPRESA").Value), CLng(TbLancamento.Fields("CD_ENTIDADE").Value), CInt(tipoEntidadeConta))

                            Case OrigemEntidade.Conta_Corrente
                                Dim campoCodigoContaCorrente As String = If(_origem.ToString.Equals(OrigemContabilizacao.TransferenciaEntreContasCorrentes.ToString), "CD_CONTA_CORRENTE_DEBITO", "CD_CONTA_CORRENTE")
                                ContaContabilDebito = _buscaContabilidade.ObterContaContabilBaseContaCorrente(CInt(TbLancamento.Fields(campoCodigoContaCorrente).Value))

                        End Select
                        ' A rule is posted when at least one side has an account. The missing side
                        ' is stored as NULL in GerarContabilizacaoLancamento.
                        If (ContaContabilCredito > 0) OrElse (ContaContabilDebito > 0) Then
                            ' CLng and CStr throw on DBNull, so every rule that reaches this call
                            ' needs a non-NULL standard history code and text.
                            GravarContabilizacaoLancamento(TbLancamento, ContaContabilCredito, ContaContabilDebito, Regra, CLng(TbRegras.Fields("CD_HISTORICO_PADRAO").Value), CStr(TbRegras.Fields("DS_HISTORICO_PADRAO").Value))
                        End If


                        TbRegras.MoveNext()

                    End While

                ElseIf _origem = Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasPagarBaixa Then

                    ' With no configured rules, only payable settlements fall back to the supplier
                    ' posting service; other origins post nothing.
                    _contabilizacaoServico.ContabilizarFornecedor(_codigoLancamento, _numeroParcela, _codigoItem, CInt(_origem), CInt(TbLancamento.Fields("CD_FILIAL").Value))

                End If

            Finally

                ' Runs whether or not a rule failed partway, so the recordset is closed while the
                ' exception still propagates.
                If TbRegras.State = ADODB.ObjectStateEnum.adStateOpen Then
                    TbRegras.Close()
                End If

                TbRegras = Nothing

            End Try

        End Sub

        Private Sub GravarContabilizacaoLancamento(ByRef TbLancamento As ADODB.Recordset, ByVal ContaContabilCredito As Long, ByVal ContaContabilDebito As Long, ByVal ValorRegra As String, ByVal CodigoHistorico As Long, ByVal DescricaoHistorico As String)

            ' An empty rule defaults to the whole amount. Because of this, RetornarValorRegra
            ' always receives a non-empty rule from here.
            ValorRegra = If(ValorRegra = "", "@VL_TOTAL", ValorRegra)
            Dim lstRegra As List(Of Double) = RetornarValorRegra(ValorRegra, TbLancamento)

            For i As Integer = 0 To lstRegra.Count - 1
                ' The position i is zero-based. GerarContabilizacaoLancamento adds 1 to it when it
                ' looks up an installment's due date.
                GerarContabilizacaoLancamento(TbLancamento, ContaContabilCredito, ContaContabilDebito, lstRegra.Item(i), CodigoHistorico, DescricaoHistorico, i)
            Next

        End Sub

        ''' <summary>
        ''' Inserts one entry row, copying identity, date, document and users from the source row.
        ''' Here NumeroParcela is the zero-based position of the value in the rule's result list,
        ''' not _numeroParcela.
        ''' </summary>
        Private Sub GerarContabilizacaoLancamento(ByRef TbLancamento As ADODB.Recordset, ByVal ContaContabilCredito As Long, ByVal ContaContabilDebito As Long, ByVal ValorLancamento As Double, ByVal CodigoHistorico As Long, ByVal DescricaoHistorico As String, ByVal NumeroParcela As Integer)

            ' Values of zero or below produce no entry. Rules that resolve to "0" are therefore
            ' skipped silently.
            If ValorLancamento > 0 Then

                Dim TbLancamentoContabil As New ADODB.Recordset
                ' CD_ID = -1 is expected to match nothing. It only yields an empty, updatable
                ' recordset with the table's columns to AddNew into.
                Dim strSql As String = "Select * FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE (CD_ID = -1)"

                Try

                    TbLancamentoContabil.ActiveConnection = _conexaoBanco
                    TbLancamentoContabil.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' Opened updatable with a pessimistic lock so that AddNew and Update can
                    ' insert through this recordset.
                    TbLancamentoContabil.Open(strSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                    ' The insert happens only when the CD_ID = -1 query came back empty.
                    If TbLancamentoContabil.RecordCount <= 0 Then

                        'Defino os dados do credito para o Credito

                        TbLancamentoContabil.AddNew()
                        TbLancamentoContabil.Fields("CD_LANCAMENTO").Value = _codigoLancamento
                        TbLancamentoContabil.Fields("CD_ORIGEM").Value = Convert.ToInt32(_origem)
                        TbLancamentoContabil.Fields("CD_HISTORICO").Value = CodigoHistorico
                        TbLancamentoContabil.Fields("DS_COMPLEMENTO").Value = DescricaoHistorico
                        ' Source values are assigned unchanged, so a NULL in the source row is
                        ' stored as NULL.
                        TbLancamentoContabil.Fields("CD_ENTIDADE").Value = TbLancamento.Fields("CD_ENTIDADE").Value

                        TbLancamentoContabil.Fields("NR_PARCELA").Value = TbLancamento.Fields("NR_PARCELA").Value
                        TbLancamentoContabil.Fields("CD_ITEM_PARCELA").Value = TbLancamento.Fields("CD_ITEM_PARCELA").Value

                        TbLancamentoContabil.Fields("CD_EMPRESA").Value = TbLancamento.Fields("CD_EMPRESA").Value
                        TbLancamentoContabil.Fields("CD_FILIAL").Value = TbLancamento.Fields("CD_FILIAL").Value
                        ' For payable credit entries this date may be replaced below by an
                        ' installment due date.
                        TbLancamentoContabil.Fields("DT_LANCAMENTO").Value = TbLancamento.Fields("DT_LANCAMENTO").Value
                        TbLancamentoContabil.Fields("NR_DOCUMENTO").Value = TbLancamento.Fields("NR_DOCUMENTO").Value
                        TbLancamentoContabil.Fields("CD_USUARIO").Value = TbLancamento.Fields("CD_USUARIO").Value
                        TbLancamentoContabil.Fields("CD_USUARIOAT").Value = TbLancamento.Fields("CD_USUARIOAT").Value
                        TbLancamentoContabil.Fields("DS_REFERENTE").Value = TbLancamento.Fields("DS_REFERENTE").Value

                        ' Marks the entry as automatic. LimparLancamentoContabilizado relies on
                        ' this flag to delete it even when manual entries are kept.
                        TbLancamentoContabil.Fields("X_CONTABILIZACAO_MANUAL").Value = 0

                        ' The amount is the value computed by the rule query for this row, already
                        ' known to be positive.
                        TbLancamentoContabil.Fields("VL_LANCAMENTO").Value = ValorLancamento
                        ' The exchange rate is copied only when the accounting history flags
                        ' X_COTACAO. Otherwise VL_COTACAO is left to the table's default.
                        If (BuscarUsaCotacaoHistoricoContabil(CInt(CodigoHistorico))) Then
                            TbLancamentoContabil.Fields("VL_COTACAO").Value = TbLancamento.Fields("VL_COTACAO").Value
                        End If

                        If ContaContabilCredito > 0 Then

                            TbLancamentoContabil.Fields("CD_CONTA_CREDITO").Value = ContaContabilCredito

                            If (_origem = OrigemContabilizacao.ContasPagar) Then
                                ' When any rule line of the payable's accounting table uses
                                ' "@VL_PARCELA", each credit entry is dated at the due date of the
                                ' installment matching its position. Position 0 reads installment
                                ' 1 and position 1 reads installment 2. Otherwise the source date
                                ' is kept.
                                TbLancamentoContabil.Fields("DT_LANCAMENTO").Value = If(VerificarRegraParcela(_codigoLancamento), BuscarDataVencimentoParcela(_codigoLancamento, NumeroParcela + 1), TbLancamento.Fields("DT_LANCAMENTO").Value())
                            End If

                        Else
                            ' DBNull stores the side with no account as NULL, for a rule that
                            ' resolved only the other side.
                            TbLancamentoContabil.Fields("CD_CONTA_CREDITO").Value = DBNull.Value
                        End If

                        If ContaContabilDebito > 0 Then
                            TbLancamentoContabil.Fields("CD_CONTA_DEBITO").Value = ContaContabilDebito
                        Else
                            TbLancamentoContabil.Fields("CD_CONTA_DEBITO").Value = DBNull.Value
                        End If


                        ' Writes the new row through the open recordset on _conexaoBanco.
                        TbLancamentoContabil.Update()

                    End If

                Catch ex As Exception

                    ' Errors are rethrown, so ProcessarLancamento reports them once and does not
                    ' report the posting as done.
                    Throw

                Finally

                    ' The recordset is closed in Finally, so a failed insert does not leave it
                    ' open.
                    If TbLancamentoContabil.State = ADODB.ObjectStateEnum.adStateOpen Then
                        TbLancamentoContabil.Close()
                    End If
                    TbLancamentoContabil = Nothing

                End Try

            End If

        End Sub


        ''' <summary>
        ''' Reads the history's X_COTACAO flag as a Boolean through the shared repository. The code
        ''' passed in comes from the rule's standard history.
        ''' </summary>
        Private Function BuscarUsaCotacaoHistoricoContabil(ByVal codigoHistorico As Integer) As Boolean

            Dim sql As String = String.Format("SELECT X_COTACAO FROM TBL_CONTABIL_HISTORICO WHERE CD_HISTORICO = {0}", codigoHistorico)
            Return Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Boolean)(sql)

        End Function

        ''' <summary>
        ''' Due date of one payable installment. It is called with the one-based installment number
        ''' derived from the entry's position in the rule results.
        ''' </summary>
        Private Function BuscarDataVencimentoParcela(ByVal codigoLancamento As Integer, ByVal numeroParcela As Integer) As Date

            Dim sql As String = String.Format("SELECT DT_VENCIMENTO FROM TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS WHERE CD_LANCAMENTO = {0} AND NR_PARCELA = {1} ", codigoLancamento, numeroParcela)
            Return Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Date)(sql)

        End Function

        ''' <summary>
        ''' Decides whether the credit entries of a payable take installment due dates instead of
        ''' the source date. It is evaluated on every credit entry of a ContasPagar posting.
        ''' </summary>
        Private Function VerificarRegraParcela(ByVal codigoLancamento As Integer) As Boolean

            Dim sql As New System.Text.StringBuilder
            sql.AppendLine("SELECT 1")
            sql.AppendLine("FROM TBL_CONTABIL_TABELA_CONTABIL_CONFIGURACAO")
            sql.AppendLine("INNER JOIN TBL_FINANCEIRO_TITULOS_APAGAR ON TBL_FINANCEIRO_TITULOS_APAGAR.CD_TABELA_CONTABIL = TBL_CONTABIL_TABELA_CONTABIL_CONFIGURACAO.CD_TABELA_CONTABIL")
            ' Checks the raw configuration, so the token still carries its "@". This is True when
            ' any line of the payable's accounting table uses the installment value.
            sql.AppendLine("WHERE DS_REGRA LIKE '%@VL_PARCELA%'")
            sql.AppendLine(String.Format("  AND TBL_FINANCEIRO_TITULOS_APAGAR.CD_LANCAMENTO = {0}", codigoLancamento))

            Return Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Boolean)(sql.ToString)

        End Function

        Private Function IsLancamentoTabelaContabilMultipla(ByVal TbLancamento As ADODB.Recordset) As Boolean

            ' Existence test only: True when at least one configuration line exists for the table
            ' and company.
            Dim sql As String = String.Format("SELECT TOP(1) 1 FROM DBO.SEL_CONTABIL_TABELA_CONTABIL_CONFIGURACAO_MULTIPLA WHERE CD_TABELA_CONTABIL = {0} AND CD_EMPRESA = {1} ORDER BY NR_SEQUENCIA",
                                             TbLancamento.Fields("CD_TABELA_CONTABIL").Value, TbLancamento.Fields("CD_EMPRESA").Value)

            ' ProcessarLancamento calls this before ContabilizarLancamento, which runs the same
            ' filter again to load the full rule list.
            Return Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Boolean)(sql)

        End Function

        ''' <summary>
        ''' Values 200 and 201 are compared as raw integers. This list and RetornarOrigemPagamento
        ''' must name the same origins, because VerificarContabilizacaApenasBaixa treats an origin
        ''' without a mapping as nothing to post.
        ''' </summary>
        Private Function IsOrigemContabilizacaoNova() As Boolean
            Return _origem = OrigemContabilizacao.ProcessosBancarios OrElse
                _origem = OrigemContabilizacao.NotaFaturamento OrElse
                _origem = OrigemContabilizacao.ContasPagarPagamentoAntecipado OrElse
                _origem = OrigemContabilizacao.ContasReceberRecebimentoAntecipado OrElse
                _origem = OrigemContabilizacao.PagamentoNotaTerceiro OrElse
                CInt(_origem) = 200 OrElse
                CInt(_origem) = 201 OrElse
                _origem = OrigemContabilizacao.NotaEntrada OrElse
                _origem = OrigemContabilizacao.NotaSaida OrElse
                _origem = OrigemContabilizacao.ContasPagarBaixa OrElse
                _origem = OrigemContabilizacao.ContasReceberBaixa OrElse
                _origem = OrigemContabilizacao.ContasReceberNotaFaturamento
        End Function

        ''' <summary>
        ''' Deletes the earlier entries of this record before the ADODB routine posts again, so
        ''' reposting does not duplicate them. Example for ContasPagarBaixa, entry 10, installment
        ''' 3, item 2, flag False: it deletes rows with CD_LANCAMENTO = 10, this origin, NR_PARCELA
        ''' = 3, CD_ITEM_PARCELA = 2, and a NULL or 0 manual flag.
        ''' </summary>
        Private Sub LimparLancamentoContabilizado()

            Dim condicaoLimparManuais As String = ""

            ' Without the flag, rows marked manual are kept. A NULL flag counts as automatic and
            ' is deleted.
            If Not _limparLancamentosManuais Then

                ' The leading space keeps the condition separate from the preceding SQL when it is
                ' appended.
                condicaoLimparManuais = " AND (X_CONTABILIZACAO_MANUAL IS NULL OR X_CONTABILIZACAO_MANUAL = 0) "

            End If

            Select Case _origem

                ' These origins are posted per whole entry, so every entry of the record is
                ' removed. The other origins are posted per installment and item and are deleted
                ' only for that pair.
                Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.NotaEntrada _
                    , Mivorio.Empresarial.Enumerador.OrigemContabilizacao.NotaSaida _
                    , Mivorio.Empresarial.Enumerador.OrigemContabilizacao.TransferenciaEntreContasCorrentes _
                    , Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasPagar _
                    , Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasReceber

                    _conexaoBanco.Execute(String.Format("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO = {0} AND CD_ORIGEM = {1} {2}", _codigoLancamento, Convert.ToInt32(_origem), condicaoLimparManuais))

                Case Else

                    ' The per-installment origins delete only the entries of the current
                    ' installment and item, leaving the entries of other installments untouched.
                    _conexaoBanco.Execute(String.Format("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO = {0} AND CD_ORIGEM = {1} AND NR_PARCELA = {2} AND CD_ITEM_PARCELA = {3} {4}", _codigoLancamento, Convert.ToInt32(_origem), _numeroParcela, _codigoItem, condicaoLimparManuais))

            End Select

        End Sub

        ''' <summary>
        ''' Finds the ledger account of an entity in a company by matching its document number in
        ''' NR_CPFCNPJ and requiring X_ATRIBUTO to equal the entity type. Caixa resolves to type
        ''' Outros and Clientes to Fornecedor, as chosen by ContabilizarLancamento.
        ''' </summary>
        Private Function RetornarContaContabilEntidade(ByVal CodigoEmpresa As Integer, ByVal CodigoEntidade As Long, ByVal TipoEntidade As Integer) As Integer

            Dim ContaContabil As Integer

            ' Foreign entities have no CPF/CNPJ, so their ledger account is matched by the
            ' international registration number stored in NR_CPFCNPJ.
            If verificaEntidadeEstrangeira(CInt(CodigoEntidade)) Then

                ' A missing row or NULL yields the default "", which leads to the "1 = 0" filter
                ' below.
                Dim nrRegistroInternacional As String = retornarValorConsulta(Of String)(String.Format("SELECT NR_REGISTRO_INTERNACIONAL FROM TBL_ENTIDADES WHERE CD_ENTIDADE = {0}", CodigoEntidade), "", False)

                Dim strWhere As New Text.StringBuilder
                If nrRegistroInternacional <> "" Then

                    ' A number already containing "." is taken as formatted. Otherwise both the
                    ' formatted and the raw form are accepted, since the plan of accounts may
                    ' store either.
                    If nrRegistroInternacional.Contains(".") Then

                        ' Single quotes are doubled because the value is embedded in the SQL
                        ' literal.
                        strWhere.Append(String.Format("NR_CPFCNPJ = '{0}'", nrRegistroInternacional.Replace("'", "''")))

                    Else

                        strWhere.Append(String.Format("NR_CPFCNPJ = '{0}'", CStr(Funcoes.Formata_RegistroInternacional(nrRegistroInternacional)).Replace("'", "''")))
                        strWhere.Append(String.Format(" OR NR_CPFCNPJ = '{0}'", nrRegistroInternacional.Replace("'", "''")))

                    End If

                Else

                    ' "1 = 0" keeps the SQL valid while matching no account, so the lookup returns
                    ' its default 0.
                    strWhere.Append("1 = 0")

                End If

                ' If no account is found, the default 0 is returned, which callers treat as no
                ' account.
                ContaContabil = CInt(retornarValorConsulta(Of Long)(String.Format("Select CD_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_EMPRESA = {0} And ({1}) AND X_ATRIBUTO = {2}", CodigoEmpresa, strWhere.ToString(), TipoEntidade), 0, False))

            Else

                ' Domestic entities go through the entity service and BuscarPlanoConta, using the
                ' entity's CPF/CNPJ and the same entity type.
                ContaContabil = _buscaContabilidade.BuscarPlanoConta(CodigoEmpresa, _buscaEntidadeServico.BuscarEntidade(CInt(CodigoEntidade)).NumeroCPFCNPJ, TipoEntidade).CodigoConta

            End If

            Return ContaContabil

        End Function

        ''' <summary>
        ''' Returns one value per row of the origin's value table for this entry. Returns an empty
        ''' list for an empty rule.
        ''' </summary>
        Private Function RetornarValorRegra(ByVal Regra As String, ByVal TbLancamento As ADODB.Recordset) As List(Of Double)

            Dim lista As New List(Of Double)

            If Regra <> "" Then

                ' Key column compared with _codigoLancamento. Only transfers change it.
                Dim _lancamento As String = "CD_LANCAMENTO"
                Dim strWhere As String = ""


                ' The rule is adjusted before the table is chosen, because the "VL_PARCELA" tests
                ' below compare the adjusted text without "@". DecimalValue reads VL_TOTAL with 0
                ' for NULL.
                Regra = AjustarRegra(Regra, DecimalValue(TbLancamento.Fields("VL_TOTAL"), 0))

                Dim _tabelaValorRegra As String = ""

                Select Case _origem

                    Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.NotaSaida

                        ' Both invoice origins read their values from the daily bank-entry table.
                        _tabelaValorRegra = "TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS"

                    Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.NotaEntrada

                        _tabelaValorRegra = "TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS"

                    Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.TransferenciaEntreContasCorrentes

                        _tabelaValorRegra = "TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS"
                        ' Transfers are keyed by CD_TRANSFERENCIA, yet the value compared is still
                        ' _codigoLancamento.
                        _lancamento = "CD_TRANSFERENCIA"

                    Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasPagarBaixa

                        _tabelaValorRegra = "TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS"

                    Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasPagar

                        _tabelaValorRegra = "TBL_FINANCEIRO_TITULOS_APAGAR"
                        ' The comparison runs after AjustarRegra has stripped "@". It matches only
                        ' when the whole rule is the installment value, which is then read per
                        ' installment.
                        If Regra = "VL_PARCELA" Then _tabelaValorRegra = "TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS"

                    Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasReceberBaixa

                        ' Receivable settlements read from the settlement table, where the
                        ' adjusted rule names columns such as VL_PAGAMENTO and VL_JURO.
                        _tabelaValorRegra = "TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS"

                    Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasReceber

                        _tabelaValorRegra = "TBL_FINANCEIRO_TITULOS_ARECEBER"
                        If Regra = "VL_PARCELA" Then _tabelaValorRegra = "TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS"
                    Case Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContasReceberNotaFaturamento
                        _tabelaValorRegra = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_RECEBER_BAIXAS_NFV"

                End Select

                ' An origin not listed leaves the list empty, so no entries are generated for it.
                If _tabelaValorRegra <> "" Then

                    ' Settlement origins are narrowed to one item and installment. Example for
                    ' ContasReceberBaixa with entry 10, item 2, installment 3 and rule "@VL_TOTAL
                    ' + @VL_JUROS_BAIXA": the query is "SELECT VL_PAGAMENTO + VL_JURO FROM
                    ' TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = 10 AND CD_ITEM
                    ' = 2 And NR_PARCELA = 3".
                    If Contains(_origem.ToString(), OrigemContabilizacao.ContasPagarBaixa.ToString(), OrigemContabilizacao.ContasReceberBaixa.ToString(), OrigemContabilizacao.ContasReceberNotaFaturamento.ToString()) Then
                        ' The NFV view identifies the item as CD_ITEM_PARCELA, while the
                        ' settlement tables use CD_ITEM.
                        strWhere = String.Format("AND {0} = {1} And NR_PARCELA = {2}", IIf(_origem = OrigemContabilizacao.ContasReceberNotaFaturamento, "CD_ITEM_PARCELA", "CD_ITEM"), _codigoItem, _numeroParcela)
                    End If

                    ' Every row returned becomes one value and so one entry. A payable title read
                    ' per installment yields one value for each of its installments.
                    lista = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Double)(String.Format("SELECT {0} FROM {1} WHERE {2} = {3} {4}", Regra, _tabelaValorRegra, _lancamento, _codigoLancamento, strWhere))

                End If

            End If

            Return lista

        End Function

        ''' <summary>
        ''' False on a new instance and after the rule-based path. It is True when the ADODB routine
        ''' called SP_CONTABIL_CONTABILIZAR, and after the service path it takes the value the
        ''' service reports.
        ''' </summary>
        Public Function IsContabilizouProcedure() As Boolean
            Return _contabilizouProcedure
        End Function

        ''' <summary>
        ''' Returns True when posting finished or was not needed. Returns False when the ADODB
        ''' routine found no source row, found an accounting table without configuration lines, or
        ''' reported an error. In the service path only ContabilizacaoException is caught; other
        ''' exceptions reach the caller.
        ''' </summary>
        Public Function ProcessarLancamento() As Boolean

            ' Origins listed in IsOrigemContabilizacaoNova are handed to the accounting service.
            ' Only the remaining origins reach the old routine below.
            If IsOrigemContabilizacaoNova() Then

                ' True here means nothing needs posting, so success is reported without calling
                ' the service.
                If VerificarContabilizacaApenasBaixa() Then
                    Return True
                End If

                Try
                    ' The origin is passed to the service by its enum name.
                    _servicoContabilizacao.Contabilizar(_origem.ToString())
                    ' Records whether the service posted through a stored procedure, for
                    ' IsContabilizouProcedure.
                    _contabilizouProcedure = _servicoContabilizacao.IsContabilizacaoRealizadaProcedure()

                    Return True
                Catch ex As Mivorio.Empresarial.Dominio.Excecoes.ContabilizacaoException
                    ' After the report, control leaves the Try and the function ends, returning
                    ' False.
                    Procedures.Trata_Erros(String.Format("{0} {1}Natureza do Evento: {2}", ex.Message, vbCrLf, System.Reflection.MethodBase.GetCurrentMethod().Name), "")
                End Try

            Else

                'rotina antiga
                Dim strSql As String = CarregarSqlContabilizacao()
                Dim Tb_Contabilizacao_Multipla As New ADODB.Recordset

                Try

                    '##############################################
                    'FUNCAO PARA EXCLUIR OS LANCAMENTOS ANTERIORES
                    Call LimparLancamentoContabilizado()
                    '##############################################

                    Tb_Contabilizacao_Multipla.ActiveConnection = _conexaoBanco
                    ' A client-side cursor makes the RecordCount test below return a real count.
                    Tb_Contabilizacao_Multipla.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    Call Abrir_RecordSet(Tb_Contabilizacao_Multipla, strSql)
                    ' Reset on every old-routine run so a previous run's result does not leak
                    ' through.
                    _contabilizouProcedure = False

                    If Tb_Contabilizacao_Multipla.RecordCount > 0 Then

                        ' Only the first returned row is inspected to choose between rule-based
                        ' posting and the stored procedure.
                        Dim possuiTabelaContabil As Boolean = Not IsDBNull(Tb_Contabilizacao_Multipla.Fields("CD_TABELA_CONTABIL").Value)
                        ' CInt throws when CD_FILIAL is NULL, and the Catch below reports the
                        ' error.
                        Dim codigoFilial As Integer = CInt(Tb_Contabilizacao_Multipla.Fields("CD_FILIAL").Value)

                        ' Rule-based posting needs both an accounting table on the record and
                        ' configuration lines for it in this company.
                        If possuiTabelaContabil AndAlso IsLancamentoTabelaContabilMultipla(Tb_Contabilizacao_Multipla) Then
                            ' Returns True even when every rule value is zero or below, in which
                            ' case no entry is written.
                            ContabilizarLancamento(Tb_Contabilizacao_Multipla)
                            Return True
                        Else

                            ' A record with an accounting table but no configuration lines falls
                            ' through. The function returns False without posting.
                            If Not possuiTabelaContabil Then

                                ' Without an accounting table, posting is left entirely to
                                ' SP_CONTABIL_CONTABILIZAR for this entry, installment and item.
                                _conexaoBanco.Execute(String.Format("SP_CONTABIL_CONTABILIZAR {0}, {1}, {2}, {3}, {4}", _codigoLancamento, Convert.ToInt32(_origem), codigoFilial, _numeroParcela, _codigoItem))
                                _contabilizouProcedure = True

                                Return True

                            End If

                        End If


                    End If

                Catch ex As Exception

                    ' Any failure in the old routine is reported and the function returns False,
                    ' the default value of a Boolean function.
                    Procedures.Trata_Erros(String.Format("{0} {1}Natureza do Evento: {2}", ex.Message, vbCrLf, System.Reflection.MethodBase.GetCurrentMethod().Name), "")

                Finally

                    ' Closes the source recordset on every exit path, including the early Return
                    ' statements inside the Try.
                    If Tb_Contabilizacao_Multipla.State = ADODB.ObjectStateEnum.adStateOpen Then
                        Tb_Contabilizacao_Multipla.Close()
                    End If
                    Tb_Contabilizacao_Multipla = Nothing

                End Try

            End If

        End Function

        ''' <summary>
        ''' Deletion always goes through the accounting service, whatever the origin. A
        ''' ContabilizacaoException is reported and yields False.
        ''' </summary>
        Public Function ExluirLancamento() As Boolean


            Try

                ' The service was built with this instance's origin, entry, user, installment and
                ' item, or with the parameter object, and uses them to find the entries to remove.
                _servicoContabilizacao.ExcluirContabilizacao()
                Return True

            Catch ex As Mivorio.Empresarial.Dominio.Excecoes.ContabilizacaoException
                Procedures.Trata_Erros(String.Format("{0} {1}Natureza do Evento: {2}", ex.Message, vbCrLf, System.Reflection.MethodBase.GetCurrentMethod().Name), "")
            End Try

        End Function

        ''' <summary>
        ''' Maps each origin from IsOrigemContabilizacaoNova to the payment origin checked before
        ''' posting. It returns Nothing for any other origin.
        ''' </summary>
        Private Function RetornarOrigemPagamento() As Mivorio.Empresarial.Entities.Faturamento.OrigemPagamento?

            If _origem = OrigemContabilizacao.ProcessosBancarios Then

                Return OrigemPagamento.ComissaoReversao

            ElseIf _origem = OrigemContabilizacao.NotaFaturamento Then

                Return OrigemPagamento.DevolucaoFaturamento

            ElseIf _origem = OrigemContabilizacao.ContasPagarPagamentoAntecipado OrElse _origem = OrigemContabilizacao.ContasReceberRecebimentoAntecipado Then

                Return OrigemPagamento.Antecipacao

            ElseIf _origem = OrigemContabilizacao.PagamentoNotaTerceiro Then

                Return OrigemPagamento.PagamentoNotaTerceiro

            ElseIf CInt(_origem) = 200 Then

                Return OrigemPagamento.PrestacaoConta

            ElseIf CInt(_origem) = 201 Then

                Return OrigemPagamento.ImportacaoNota

            ElseIf _origem = OrigemContabilizacao.NotaEntrada OrElse _origem = OrigemContabilizacao.NotaSaida Then

                Return OrigemPagamento.Transferencias

            ElseIf _origem = OrigemContabilizacao.ContasPagarBaixa Then

                Return OrigemPagamento.Pagamentos

            ElseIf _origem = OrigemContabilizacao.ContasReceberBaixa Then

                Return CType(_origem = OrigemContabilizacao.ContasReceberBaixa, OrigemPagamento)
            ElseIf _origem = OrigemContabilizacao.ContasReceberNotaFaturamento Then
                Return CType(_origem = OrigemContabilizacao.ContasReceberNotaFaturamento, OrigemPagamento)
            End If

            Return Nothing

        End Function

        ''' <summary>
        ''' Returns True, meaning skip posting, when the origin has no payment origin or when the
        ''' settlement validation service says so.
        ''' </summary>
        Private Function VerificarContabilizacaApenasBaixa() As Boolean

            Dim origemPagamentoBaixa As Mivorio.Empresarial.Entities.Faturamento.OrigemPagamento? = RetornarOrigemPagamento()

            If Not origemPagamentoBaixa.HasValue Then
                Return True
            End If

            ' The validator receives the shared repository, the mapped payment origin and the
            ' entry code. Its result is returned unchanged, and True makes ProcessarLancamento
            ' report success without posting.
            Return New Mivorio.Empresarial.Negocios.Financeiro.ValidacaoContabilizacaoBaixaServico(Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia, origemPagamentoBaixa.Value, _codigoLancamento).Validar()

        End Function

#End Region

    End Class

End Namespace

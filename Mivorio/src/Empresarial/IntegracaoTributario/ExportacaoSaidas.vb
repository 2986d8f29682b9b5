' Reads an outgoing other note's tax totals from a view, grouped per CFOP and ICMS rate, and
' checks what sending its duplicates to the tax bookkeeping needs. BuscarTributarioServico runs
' its query through the repository of the BancoContexto it is given. DuplicatasSaidaExportacao
' keeps the note, user and connection code from its constructor for Integrar. The TalneTix classes
' derive from the Mivorio ones and pass their constructor arguments straight on, so code in that
' namespace gets the same behaviour.
Imports Mivorio.Empresarial.BD

Namespace Mivorio.Empresarial.Entities.Exportacoes.Tributario

    ''' <summary>
    ''' The totals of an outgoing other note per CFOP and ICMS rate (DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS_CFOP),
    ''' as the tax bookkeeping's LCTOFISSAICFOP takes them.
    ''' </summary>
    Public Class ImpostoAgrupadoCfopAliquotaIcms
        ''' <summary>
        ''' MIN(CD_ITEM) of the group: the lowest item number stands for all items summed into the
        ''' row.
        ''' </summary>
        Public Property CodigoItem As Integer
        ''' <summary>
        ''' Nullable, so a null branch column comes back as Nothing.
        ''' </summary>
        Public Property CodigoFilialMivorio As Integer?
        Public Property DescricaoCfop As String
        Public Property AliquotaIcms As Decimal
        ''' <summary>
        ''' A grouping key like the rate, not summed.
        ''' </summary>
        Public Property PortentagemFcp As Decimal
        ''' <summary>
        ''' ValorContabil through ValorFcpSt are sums over the group. For example, two items with
        ''' CFOP 5102 at 17% worth 100 and 50 give one row of 150, and a third at 12% gets its own
        ''' row.
        ''' </summary>
        Public Property ValorContabil As Decimal
        Public Property ValorBaseIcms As Decimal
        Public Property ValorIcms As Decimal
        Public Property ValorIcmsSt As Decimal
        Public Property ValorFcpIcms As Decimal
        Public Property ValorFcpSt As Decimal
        Public Property CodigoInternoFiscalBaseIcms As Integer
        Public Property CodigoStatusNfeRetorno As Integer
        Public Property CodigoTipoPagamento As Integer
        Public Property DescricaoExtensaoContabil As String
        Public Property DescricaoExtensaoContabilAVista As String
        Public Property DescricaoExtensaoContabilFormaPagamento As String
        Public Property NumeroTipoImpostoIntegrado As Decimal
        ''' <summary>
        ''' Also a grouping key: items that differ only in this flag give separate rows.
        ''' </summary>
        Public Property CreditaIcmsSt As Boolean
    End Class

End Namespace

Namespace Mivorio.Empresarial.Repositorio.Exportacoes.Tributario

    ''' <summary>The reads of the exports to the tax bookkeeping that the screens do through the services' context.</summary>
    Public Class BuscarTributarioServico

        ''' <summary>
        ''' Its RepositorioBase runs the query.
        ''' </summary>
        Private ReadOnly _contexto As BancoContexto

        Public Sub New(ByVal contexto As BancoContexto)
            _contexto = contexto
        End Sub

        ''' <summary>The note's items summed per CFOP, ICMS rate and the attributes that go with them.</summary>
        Public Function BuscarImpostosAgrupadosCfopAliquotaIcmsOutrasNotasSaida(ByVal codigoLancamento As Integer) As List(Of Entities.Exportacoes.Tributario.ImpostoAgrupadoCfopAliquotaIcms)
            ' Every non-summed column is in GROUP BY, so a difference in payment type or
            ' accounting extension also splits a CFOP/rate row. Rows come ordered by CFOP, then
            ' rate.
            Return _contexto.RepositorioBase.BuscarTodosPorQuery(Of Entities.Exportacoes.Tributario.ImpostoAgrupadoCfopAliquotaIcms)(
                "SELECT MIN(CD_ITEM) AS CodigoItem, CD_FILIAL_MIVORIO AS CodigoFilialMivorio, DS_CFOP AS DescricaoCfop, AL_ICMS AS AliquotaIcms, PR_FCP AS PortentagemFcp, " &
                "SUM(VL_CONTABIL) AS ValorContabil, SUM(VL_BASE_ICMS) AS ValorBaseIcms, SUM(VL_ICMS) AS ValorIcms, SUM(VL_ICMS_ST) AS ValorIcmsSt, " &
                "SUM(VL_FCP_ICMS) AS ValorFcpIcms, SUM(VL_FCP_ST) AS ValorFcpSt, CD_INTERNO_FISCAL_BASE_ICMS AS CodigoInternoFiscalBaseIcms, " &
                "CD_STATUS_NFE_RETORNO AS CodigoStatusNfeRetorno, CD_TIPO_PAGAMENTO AS CodigoTipoPagamento, DS_EXTENSAO_CONTABIL AS DescricaoExtensaoContabil, " &
                "DS_EXTENSAO_CONTABIL_AVISTA AS DescricaoExtensaoContabilAVista, DS_EXTENSAO_CONTABIL_FORMA_PAGAMENTO AS DescricaoExtensaoContabilFormaPagamento, " &
                "NR_TIPO_IMPOSTO_INTEGRADO AS NumeroTipoImpostoIntegrado, X_CREDITA_ICMS_ST AS CreditaIcmsSt " &
                "FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS_CFOP WHERE CD_LANCAMENTO = ? " &
                "GROUP BY CD_FILIAL_MIVORIO, DS_CFOP, AL_ICMS, PR_FCP, CD_INTERNO_FISCAL_BASE_ICMS, CD_STATUS_NFE_RETORNO, CD_TIPO_PAGAMENTO, DS_EXTENSAO_CONTABIL, " &
                "DS_EXTENSAO_CONTABIL_AVISTA, DS_EXTENSAO_CONTABIL_FORMA_PAGAMENTO, NR_TIPO_IMPOSTO_INTEGRADO, X_CREDITA_ICMS_ST ORDER BY DS_CFOP, AL_ICMS", codigoLancamento)
        End Function

    End Class

End Namespace

Namespace Mivorio.Empresarial.IntegracaoTributario.ContextoIntegracaoExportacao

    ''' <summary>
    ''' The billing (duplicates) of an outgoing other note sent to the tax bookkeeping on the
    ''' connection the screen holds. No caller names the tax database's table of outgoing duplicates,
    ''' so it writes none: Integrar checks that the note and the connection exist.
    ''' </summary>
    Public Class DuplicatasSaidaExportacao

        Private ReadOnly _lancamento As Entities.Faturamento.OutrasNotas.OutrasNotas
        Private ReadOnly _codigoUsuario As Integer
        Private ReadOnly _codigoConexao As Integer

        Public Sub New(ByVal lancamento As Entities.Faturamento.OutrasNotas.OutrasNotas, ByVal codigoUsuario As Object, ByVal codigoConexao As Integer)
            _lancamento = lancamento
            ' A numeric value is converted and anything else becomes 0: "12" gives 12, while
            ' Nothing or "abc" give 0.
            _codigoUsuario = If(IsNumeric(codigoUsuario), CInt(codigoUsuario), 0)
            _codigoConexao = codigoConexao
        End Sub

        ''' <summary>
        ''' The note is checked before the connection, so a missing note is reported even when the
        ''' connection is missing too.
        ''' </summary>
        Public Sub Integrar(ByVal exportacaoUnica As Boolean)
            If _lancamento Is Nothing Then Throw New InvalidOperationException("Lançamento fiscal não encontrado para integrar a cobrança.")
            ' A Nothing result from the lookup by code means no connection is registered under it.
            If New UtilitariosBusca(0, 0).BuscarConexaoBancoFireBird(_codigoConexao) Is Nothing Then
                Throw New InvalidOperationException(String.Format("Conexão com o banco de dados tributário não cadastrada: {0}.", _codigoConexao))
            End If
        End Sub

    End Class

End Namespace

Namespace TalneTix.Entities.Faturamento.OutrasNotas

    ''' <summary>
    ''' Adds no members; it only exposes the Mivorio note under this namespace.
    ''' </summary>
    Public Class OutrasNotas
        Inherits Global.Mivorio.Empresarial.Entities.Faturamento.OutrasNotas.OutrasNotas
    End Class

End Namespace

Namespace TalneTix.Repositorio.Exportacoes.Tributario

    ''' <summary>
    ''' Same query as the base class; the constructor only passes the context on.
    ''' </summary>
    Public Class BuscarTributarioServico
        Inherits Global.Mivorio.Empresarial.Repositorio.Exportacoes.Tributario.BuscarTributarioServico

        Public Sub New(ByVal contexto As Global.Mivorio.Empresarial.BD.BancoContexto)
            MyBase.New(contexto)
        End Sub

    End Class

End Namespace

Namespace TalneTix.IntegracaoTributario.ContextoIntegracaoExportacao

    ''' <summary>
    ''' Same checks as the base class; the constructor passes its three arguments on unchanged.
    ''' </summary>
    Public Class DuplicatasSaidaExportacao
        Inherits Global.Mivorio.Empresarial.IntegracaoTributario.ContextoIntegracaoExportacao.DuplicatasSaidaExportacao

        ''' <summary>
        ''' The user code goes through the same numeric-or-0 conversion in the base constructor.
        ''' </summary>
        Public Sub New(ByVal lancamento As Global.Mivorio.Empresarial.Entities.Faturamento.OutrasNotas.OutrasNotas, ByVal codigoUsuario As Object, ByVal codigoConexao As Integer)
            MyBase.New(lancamento, codigoUsuario, codigoConexao)
        End Sub

    End Class

End Namespace

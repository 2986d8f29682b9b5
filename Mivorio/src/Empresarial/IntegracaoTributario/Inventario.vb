' Declares two property-only carriers with no behaviour of their own: a material's stock position
' for one company and branch at the end of the period, and a material's fiscal settings for the
' product register. Nullable properties can hold Nothing, so readers must test HasValue before
' using them. The Integer, Decimal and Boolean properties read 0 or False when a row never sets
' them.
Namespace Mivorio.Empresarial.Dominio.ObjetosDeValor

    ''' <summary>
    ''' A material's stock position at the end of the period (DBO.SEL_MATERIAIS_ESTOQUE), as the
    ''' inventory integration with the tax bookkeeping reads it.
    ''' </summary>
    Public Class IntegracaoTributarioInventario
        Public Property CodigoUsuario As Integer
        ''' <summary>
        ''' Two company codes stand side by side: this one is always a number, while
        ''' CodigoEmpresaMivorio may be Nothing. CodigoFilial and CodigoFilialMivorio follow the
        ''' same pattern.
        ''' </summary>
        Public Property CodigoEmpresa As Integer
        Public Property CodigoEmpresaMivorio As Integer?
        Public Property CodigoMaterial As Integer
        Public Property CodigoReferencia As String
        Public Property CodigoFilial As Integer
        Public Property CodigoFilialMivorio As Integer?
        Public Property CodigoMarca As Integer?
        Public Property DescricaoMarca As String
        Public Property DescricaoMaterial As String
        Public Property DescricaoUnidade As String
        Public Property DescricaoEmpresa As String
        Public Property CodigoGrupo As Integer?
        Public Property DescricaoGrupo As String
        Public Property CodigoSubGrupo As Integer?
        Public Property DescricaoSubGrupo As String
        Public Property CNPJEmpresa As String
        Public Property IEEmpresa As String
        Public Property DescricaoFilial As String
        Public Property IndicadorPropriedade As Integer?
        Public Property CNPJFilial As String
        Public Property IEFilial As String
        ''' <summary>
        ''' The current stock and cost are kept apart from the position pair below (EstoquePosicao,
        ''' ValorCustoMedioPosicao); InventarioH020 carries only the position figures.
        ''' </summary>
        Public Property EstoqueAtual As Decimal
        Public Property ValorCustoMedio As Decimal
        ''' <summary>
        ''' Long rather than Integer, so account codes beyond the Integer range fit.
        ''' </summary>
        Public Property CodigoContaContabil As Long?
        Public Property CodigoPessoalParticipacao As Integer?
        Public Property EstoquePosicao As Decimal
        Public Property ValorCustoMedioPosicao As Decimal
    End Class


    ''' <summary>A material of the inventory with the fiscal data the tax bookkeeping's product register takes.</summary>
    Public Class IntegracaoTributarioProdutoInventario
        Public Property CodigoMaterial As Integer
        Public Property DescricaoMaterial As String
        Public Property CodigoReferencia As String
        Public Property CodigoBarras As String
        Public Property CodigoGrupoMivorio As Integer?
        Public Property CodigoNCM As String
        Public Property DescricaoAbreviaturaUnidade As String
        Public Property TipoItem As Integer?
        ''' <summary>
        ''' Not nullable, unlike the PIS and COFINS rates that follow: an unset flag reads False,
        ''' while an unset rate stays Nothing.
        ''' </summary>
        Public Property GeraDacon As Boolean
        Public Property AliquotaPisDacon As Decimal?
        Public Property AliquotaCofinsDacon As Decimal?
        Public Property AliquotaCofinsDaconEntrada As Decimal?
        Public Property AliquotaPisDaconEntrada As Decimal?
        Public Property TipoApuracaoDacon As Integer?
        Public Property CodigomaterialDacon As String
        Public Property CodigoContaContabilSped As Long?
        Public Property CodigoReceitaEFD As Long?
        Public Property CodigoDespesaEFD As Long?
        ''' <summary>
        ''' These table codes are text, while the CST codes below are Integer?, so these keep any
        ''' leading zeros as given.
        ''' </summary>
        Public Property CodigoTabelaSpedDebitoPisCofins As String
        Public Property CodigoTabelaSpedCreditoPisCofins As String
        Public Property CodigoSituacaoTributariaPisCofinsSaida As Integer?
        Public Property CodigoSituacaoTributariaPisCofinsEntrada As Integer?
        Public Property CodigoCstCofinsEntrada As Integer?
        Public Property CodigoCstCofinsSaida As Integer?
        Public Property CodigoCstCofinsEntradaNatureza As Integer?
        Public Property CodigoCstCofinsSaidaNatureza As Integer?
        Public Property CodigoCstPisEntradaNatureza As Integer?
        Public Property CodigoCstPisSaidaNatureza As Integer?
        Public Property CodigoTabelaCreditoPisCofinsNatureza As String
        Public Property CodigoTabelaDebitoPisCofinsNatureza As String
    End Class

End Namespace

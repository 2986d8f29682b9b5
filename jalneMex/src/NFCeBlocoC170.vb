''' <summary>
''' Plain record for one item line: identification, material description, quantity, unit, total and
''' discount, and payment and accounting extension texts. It then holds the ICMS, ICMS ST, IPI, PIS,
''' COFINS and FCP bases, rates and amounts, plus CodigoLancamento and three Boolean flags. It has
''' no behavior of its own, so every value is whatever the code that fills it assigns.
''' </summary>
Public Class NFCeBlocoC170

#Region "Propriedades"

    Public CodigoItem As Integer
    Public CodigoIdentificacao As String
    Public CodigoMaterial As Integer
    Public DescricaoMaterial As String
    Public QuantidadeMaterial As Double
    Public UnidadeMedidaMaterial As String
    ''' <summary>
    ''' ValorTotal is Double while ValorDesconto and the tax amounts are Decimal, so Visual Basic
    ''' widens any sum or product mixing them to Double.
    ''' </summary>
    Public ValorTotal As Double
    Public ValorDesconto As Decimal
    Public XEstoque As Boolean
    Public SituacaoTributaria As String
    Public DescricaoCfop As String
    Public DescricaoExtensaoContabilFormaPagamento As String
    Public CodigoTipoPagamento As Integer
    Public DescricaoExtensaoContabilAVista As String
    Public DescricaoExtensao As String

#Region "Icms"
    Public ValorBaseIcms As Decimal
    Public AliquotaIcms As Decimal
    Public ValorIcms As Decimal
#End Region

#Region "Icms ST"
    Public ValorBaseIcmsSubst As Decimal
    Public AliquotaIcmsSubst As Decimal
    Public ValorIcmsSubst As Decimal
#End Region

#Region "Ipi"
    Public XApuracaoIpi As Boolean
    Public CodigoSituacaoTribIpi As Integer
    Public ValorBaseIpi As Decimal
    Public AliquotaIpi As Decimal
    Public ValorIpi As Decimal
#End Region

#Region "Pis"
    Public CstPisSaida As String
    Public ValorPis As Decimal
    Public ValorBasePis As Decimal
    Public AliquotaPis As Decimal
#End Region

#Region "Cofins"
    Public ValorCofins As Decimal
    Public ValorBaseCofins As Decimal
    Public AliquotaCofins As Decimal
    Public CstCofinsSaida As Decimal
#End Region

    Public CodigoLancamento As Integer

    '/*FCP*/
    Public AliquotaFcp As Decimal
    Public GeraNfce As Boolean
    Public ValorFcp As Decimal

#End Region

End Class

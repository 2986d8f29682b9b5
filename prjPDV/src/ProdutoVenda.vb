''' <summary>
''' Holds one sold item line, covering quantity, prices, discount, IPI, ICMS, ISS, commission,
''' promotion and fiscal coupon references. All of it sits in private fields that only code inside
''' the class can reach.
''' </summary>
Public Class ProdutoVenda
    Private X_SERVICO As Boolean
    Private VL_IPI_ACRESCIMO As Decimal
    Private AL_IPI As Decimal
    Private VL_IPI As Decimal
    Private VL_BASE_IPI As Decimal
    Private VL_DESCONTO_ITEM As Decimal
    Private PR_DESCONTO As Decimal
    ''' <summary>
    ''' The promotion code and dates are nullable, so each can be Nothing when no value is set.
    ''' </summary>
    Private CD_NOME_PROMOCAO As Integer?
    Private DT_INICIO_PROMOCAO As Date?
    Private DT_FIM_PROMOCAO As Date?
    Private AL_ICMS As Decimal
    Private AL_ISS As Decimal
    Private NR_SITTRIBUTARIA_ECF As String
    Private CD_PDV As Integer
    Private CD_ITEM As Integer
    Private CD_MATERIAL As Integer
    Private CD_CME As Integer
    Private DS_MATERIAL As String
    Private DS_UNIDADE As String
    Private DS_CME As String
    Private NR_SERIE As String
    Private NR_CUPOM_FISCAL As Integer
    Private NR_CONTADOR_CUPOM_FISCAL As Integer

    Private X_PROMOCAO As Boolean

    Private PR_COMISSAO As Decimal
    Private NR_QUANTIDADE As Decimal
    Private VL_UNITARIO As Decimal
    Private VL_TOTAL As Decimal
End Class

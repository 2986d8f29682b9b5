''' <summary>
''' Carries the header of one sale coupon as public fields with no behaviour: identifying codes,
''' launch and fiscal timestamps, discount and surcharge totals and the customer document.
''' </summary>
Public Class Cupom
    Public CD_USUARIO As Integer
    Public CD_USUARIOAT As Integer
    Public CD_EMPRESA As Integer
    Public CD_CLIENTE As Integer
    Public CD_FILIAL As Integer
    Public NR_SERIE As String
    Public CD_FORMA_PAGAMENTO As Integer
    ''' <summary>
    ''' These nullable codes stay Nothing until a value is assigned.
    ''' </summary>
    Public CD_PRE_VENDA As Integer?
    Public CD_DAV As Integer?
    Public CD_DAV_OS As Integer?
    Public CD_VENDEDOR As Integer
    Public CD_STATUS As Integer
    Public CD_IMPRESSORA As Integer
    Public DT_LANCAMENTO As Date
    ''' <summary>
    ''' Date and DateTime are one type in Visual Basic, so the day and hour fields can each hold a
    ''' full timestamp.
    ''' </summary>
    Public HR_LANCAMENTO As DateTime
    Public DT_CUPOM_FISCAL As Date
    Public HR_CUPOM_FISCAL As DateTime
    Public NR_CUPOM_FISCAL As Integer?
    Public NR_CONTADOR_CUPOM_FISCAL As Integer
    Public VL_DESCONTO As Decimal
    Public VL_ACRESCIMO As Decimal
    Public CD_VENDEDOR_INDICADOR As Integer?
    Public X_INFORMOU_CPFCNPJ_CUPOM As Boolean
    Public NR_CPFCNPJ As String
End Class

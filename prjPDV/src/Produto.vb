''' <summary>
''' Holds the catalogue, price, stock and tax data of one product as public fields.
''' </summary>
Public Class Produto

#Region "=> Declaracao de classes auxiliares"

    Public CD_MATERIAL As Integer
    Public NR_PERCENTUAL_COMISSAO As Decimal
    Public DS_MATERIAL_NF As String
    Public VL_VENDA As Decimal
    Public CD_CODBARRA As String
    Public NR_ESTOQUE_DISPONIVEL As Decimal
    ''' <summary>
    ''' Declared without a type, so it holds an Object.
    ''' </summary>
    Public IM_FOTO
    Public X_SERVICO As Boolean
    Public DS_ABREVIATURA As String

    Public CD_CEST As String
    Public CD_NCM As String
    Public CD_CME_DUF As Integer?
    Public DS_CME_DUF As String

    Public NR_SITTRIBUTARIA_ECF As String
    Public AL_ICMS_DENTRO_UF As Decimal?

    Public CodigoProdutoECF As String

    ''' <summary>
    ''' A String initialised from the number 0, so it starts as the text "0".
    ''' </summary>
    Public QuantidadeVendida As String = 0

#End Region

End Class

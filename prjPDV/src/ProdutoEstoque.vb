''' <summary>
''' Identifies a product stock entry through typed codes and a launch date; only the lot code may be
''' Nothing.
''' </summary>
Public Class ProdutoEstoque
    Public CD_PDV As Integer
    Public CD_ID As Integer
    Public CD_LOTE As Integer?
    Public DT_LANCAMENTO As Date

    Public CD_FILIAL As Integer

    Public CD_EMPRESA As Integer
    Public CD_MATERIAL As Integer
End Class

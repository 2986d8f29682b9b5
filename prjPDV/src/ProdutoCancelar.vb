''' <summary>
''' Public fields that identify a product line; all are untyped, so each holds an Object.
''' </summary>
Public Class ProdutoCancelar
    Public CD_PDV
    Public CD_ID
    Public CD_LOTE
    Public CD_ALMOXARIFADO
    Public DT_LANCAMENTO
    Public CD_FILIAL
    Public CD_EMPRESA

    Public CD_MATERIAL
End Class

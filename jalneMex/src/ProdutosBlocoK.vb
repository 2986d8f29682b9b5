''' <summary>
''' Plain record of material master data: codes, descriptions, barcode, import code, unit
''' abbreviation, item type, NCM, EX, CD_GENERO and CEST codes, and the in-state ICMS rate.
''' </summary>
Public Class ProdutosBlocoK

#Region "Atributos"

    Public CD_MATERIAL As Integer
    Public DS_MATERIAL As String
    Public CD_IDENTIFICACAO As String
    Public DS_CODIGO_NFCE As String
    Public CD_CODBARRA As String
    Public CD_IMPORTACAO As String
    Public DS_UNIDADE_ABREVIATURA As String
    Public CD_TIPO_ITEM As String
    Public CD_NCM As String
    Public CD_EX As String
    Public CD_GENERO As String
    Public AL_ICMS_DENTRO_UF As Decimal
    Public CD_CEST As String
    Public DS_MATERIAL_NF As String


#End Region

End Class

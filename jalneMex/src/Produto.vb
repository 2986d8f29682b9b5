''' <summary>
''' Holds one product's record as public fields with no behaviour; the nullable integer and decimal
''' fields can stay Nothing to show that a value is absent, while the non-nullable ones read as zero
''' when never set.
''' </summary>
Public Class Produto

    Public CD_PLANO_CONTA_DESPESA_EFD As Integer?
    Public CD_MATERIAL As Integer
    Public CD_REFERENCIA As String
    Public CD_PLANO_CONTA_RECEITA_EFD As Integer?
    Public CD_CODBARRA As String
    Public DS_MATERIAL As String
    Public CD_GRUPO_MIVORIO_TRIBUTARIO As Integer?
	''' <summary>
	''' CD_NCM and CD_CODBARRA are strings, so any leading zeros they are given are kept as written.
	''' </summary>
	Public CD_NCM As String
    Public DS_ABREVIATURA As String
    Public CD_TIPO_ITEM As String

    Public X_GERA_DACON As Integer
    Public CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS As String
    Public CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS As String
    Public CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA As Integer?
	Public CD_SITTRIBUTARIA_PIS_COFINS_SAIDA As Integer?
	Public AL_PIS_DACON As Decimal?
	Public AL_COFINS_DACON As Decimal?
	Public AL_COFINS_DACON_ENTRADA As Decimal?
	Public AL_PIS_DACON_ENTRADA As Decimal?
    Public CD_TIPO_APURACAO_DACON As Integer
    Public CD_MATERIAL_DACON As String
    Public CD_CONTA_CONTABIL_SPED As Integer

    Public UNIDADEMEDIDA As String

End Class

' Holds one output item's values as public fields with no logic of its own, so whatever fills an
' instance sets each field directly and readers take the values exactly as they were assigned.
Imports System.Xml.Serialization

''' <summary>
''' Guarda dados do item alvo da integração
''' </summary>
''' <remarks></remarks>
Public Class ItemSaida


    Public VL_BASE_ICMS As Decimal
    Public VL_TOTAL As Decimal
    Public CD_INTF_BASE_ICMS As Integer
    Public VL_ICMS_SUBST As Decimal
    Public VL_BASE_IPI As Decimal
    Public CD_SITTRIBUTARIA_IPI_SAIDA As Integer
    Public VL_FRETE As Decimal
    Public DS_CFOP As String
    Public DS_EXTENSAO_CONTABIL_FR_PGTO As String
    Public CD_TIPO_PAGAMENTO As Integer
    Public DS_EXTENSAO_CONTABIL_AVISTA As String
    Public DS_EXTENSAO_CONTABIL As String
    Public CD_ITEM As Integer
    Public CD_FILIAL_MIVORIO As Integer
    Public DT_EMISSAO As Date
    Public CD_MATERIAL As Integer
    Public CD_REFERENCIA As String
    Public CD_SITTRIBUTARIA As String
    Public DS_UNIDADE As String
    Public NR_QUANTIDADE As Decimal
    Public VL_UNITARIO As Decimal
    Public VL_DESCONTO As Decimal
    Public VL_OUTRAS As Decimal
    Public CD_TIPO_ESTOQUE As Integer
    Public AL_ICMS As Decimal
    Public VL_ICMS As Decimal
    Public VL_BASE_ICMS_SUBST As Decimal
    Public AL_ICMS_SUBST As Decimal
    ''' <summary>
    ''' FCP_ST is nullable, unlike PR_FCP_ST and the other FCP amounts, so it can hold Nothing to
    ''' mark an absent value, while the non-nullable numeric fields read as zero when never set.
    ''' </summary>
    Public FCP_ST As Decimal?
    Public AL_IPI As Decimal
    Public VL_IPI As Decimal
    Public VL_SEGURO As Decimal
    Public X_ESTOQUE As Integer
    Public X_CREDITA_ICMS_ST As Integer
    Public VL_ICMS_SUBST_DESCONTAR As Decimal
    Public VL_FCP As Decimal
    Public VL_ICMS_DESONERADO As Decimal
    Public PR_FCP As Decimal
    Public PR_FCP_ST As Decimal
    Public VL_FCP_ICMS As Decimal
    ''' <summary>
    ''' Also nullable, so an item can carry no key at all instead of a zero code.
    ''' </summary>
    Public CD_CHAVE_MIVORIO_TRIBUTARIO As Integer?

End Class

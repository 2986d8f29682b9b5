''' <summary>
''' Carries the search options as settable properties: a date range, branch and company codes, two
''' inventory switches with a nullable inventory date and a reason code, the declaration purpose and
''' a layout version.
''' </summary>
Public Class ParametroPesquisa
    Public Property DataInicio As Date
    Public Property DataFinal As Date
    Public Property CodigoFilial As Integer
    Public Property CodigoEmpresa As Integer
    Public Property GerarRegistroInventario As Boolean
    Public Property GerarInventarioEstoqueTerceiros As Boolean
    Public Property DataInventario As Date?
    Public Property MotivoApresentacaoInventario As Integer
    Public Property Finalidade As TipoDeclaracao
    Public Property VersaoLayout As Integer

End Class

''' <summary>The SPED file's purpose, in the order of frm_Exportar_SPED_Fiscal's cmb_Finalidade.</summary>
Public Enum TipoDeclaracao
    Original = 0
    Retificadora = 1
End Enum

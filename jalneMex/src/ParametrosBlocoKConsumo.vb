''' <summary>
''' Bundles an IntegracaoBlocoKConsumo reference, two integer codes and four Boolean switches as
''' public fields, with no logic of its own.
''' </summary>
Public Class ParametrosBlocoKConsumo
    Public IntegracaoConsumo As IntegracaoBlocoKConsumo
    Public CodigoFilialMivorioTributario As Integer
    Public CodigoEmpresaMivorioTributario As Integer
    Public ExportacaoUnica As Boolean
	Public IntegracaoWebService As Boolean
	Public AtualizaProdutoSaida As Boolean
	Public SaidaProdutoReferencia As Boolean
End Class

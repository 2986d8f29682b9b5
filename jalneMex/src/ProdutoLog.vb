''' <summary>
''' Change record for a product: the table and field changed, the previous and current values, and
''' the current and previous log dates.
''' </summary>
Public Class ProdutoLog

#Region " Atributos "
    Public DataLog As Date
    Public ValorAtual As String
    Public ValorAnterior As String
    Public NomeCampoAlterado As String
    Public NomeTabela As String
    Public CodigoProduto As Integer
    Public DataLogAnterior As Date
#End Region


#Region "Propriedades"


#End Region


End Class

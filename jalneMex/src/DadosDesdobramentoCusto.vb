''' <summary>
''' Plain data holder for one cost split: centre, entry date, amount, percentage and optional
''' account codes.
''' </summary>
Public Class DadosDesdobramentoCusto
    Public CodigoCentroCusto As Integer
    Public DataEntrada As DateTime
    Public ValorCusto As Decimal
    Public Percentual As Decimal
    Public CodigoContaContabil As Integer?
    Public CodigoContaCTB As Integer?
End Class

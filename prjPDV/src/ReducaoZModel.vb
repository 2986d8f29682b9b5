''' <summary>
''' Gathers working state for reading a Z reduction. Its counters start at zero, its two reading
''' flags start False, and its SQL text builders and rate statement list are created along with the
''' object; the date texts stay Nothing until assigned.
''' </summary>
Public Class ReducaoZModel
    Public CodigoLancamentoReducao As Integer = 0
    Public CodigoReducaoZ As Integer = 0
    Public ContadorCupomReducao As Integer = 0
    Public ContadorGeralOperacoesNF As Integer = 0
    Public ContadorReinicio As Integer = 0
    Public DataReducao As String
    Public DataMovimento As String
    Public ItemAliquotas As Integer = 0
    Public LendoAliquota As Boolean = False
    Public LendoReducaoZ As Boolean = False
    Public SqlInsertReducaoZ As New Text.StringBuilder
    Public SqlReducaoZ As New Text.StringBuilder
    Public SqlAliquotas As New List(Of String)
End Class

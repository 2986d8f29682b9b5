''' <summary>
''' Plain holder of public fields, each preset (empty strings, parcelas 0, gerouRegistro False,
''' dataExpiracao "0000") so none is Nothing before being assigned.
''' </summary>
Public Class ListaDadosPOS
    Public autorizacaoPOS As String = ""
    Public descricaoBandeira As String = ""
    Public idPagamento As String = ""
    Public instituicao As String = ""
    Public gerouRegistro As Boolean = False
    Public bin As String = ""
    Public donoCartao As String = ""
    Public dataExpiracao As String = "0000"
    Public ultimosDigitos As String = ""
    Public cdPagamento As String = ""
    Public idFila As String = ""
    Public parcelas As Integer = 0

End Class

''' <summary>
''' One card payment sent to the MF-e integrator (Variaveis.listaDadosTefMfe): its value.
''' </summary>
Public Class ListaDadosCartaoTEF
    Public vlPagamentoMFE As Decimal = 0
End Class

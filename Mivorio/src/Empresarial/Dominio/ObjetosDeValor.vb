Namespace Mivorio.Empresarial.Dominio.ObjetosDeValor

    ''' <summary>An installment the PDV receives in a batch write-off of receivables.</summary>
    Public Class BaixaTitulosPDV
        Public Property cdLancamento As Integer
        Public Property cdCliente As Integer
        Public Property nomeCliente As String
        Public Property nrParcela As Integer
        Public Property vlRecebido As Decimal
        Public Property vlJuroMensal As Decimal
        Public Property vlMultaMensal As Decimal
    End Class

End Namespace

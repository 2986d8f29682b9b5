Namespace Mivorio.TEF.Entidades.Base

    ''' <summary>What the operator chose for a card or PIX payment: kind, term and amount.</summary>
    Public Class DadosTransacao
        Public Property TransacaoCredito As Boolean
        Public Property TransacaoPix As Boolean
        Public Property PagamentoAVista As Boolean
        Public Property QuantidadeParcelas As Integer
        Public Property Valor As Decimal
    End Class

End Namespace

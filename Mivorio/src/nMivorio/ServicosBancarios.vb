Namespace nMivorio.ServicosBancarios.Cobranca

    ''' <summary>The collection wallet (carteira) a bank's boletos are issued under.</summary>
    Public Class CarteiraCobranca
    End Class

End Namespace

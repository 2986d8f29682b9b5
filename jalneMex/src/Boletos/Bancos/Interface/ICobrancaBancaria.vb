Namespace Boletos.Bancos.[Interface]
    ''' <summary>
    ''' The data of one slip that a bank's ProcessarBoleto reads and completes.
    ''' </summary>
    Public Interface ICobrancaBancaria
        Property CodigoDeBarras As String
        Property ContaCorrente As String
        Property DataVencimento As String
        Property DvAgencia As String
        Property DvContaCorrente As String
        Property DvNossoNumero As String
        Property LinhaDigitavel As String
        Property NossoNumero As String
        Property NrAgencia As String
        Property NrConvenio As String
        Property ValorTitulo As Decimal
    End Interface
End Namespace

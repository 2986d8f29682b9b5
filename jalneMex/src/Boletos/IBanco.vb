Namespace Boletos
    ''' <summary>
    ''' A bank or cooperative that BoletoFactory.ObterBanco hands out: its codes, the slip it
    ''' processes and the check digit and layout rules of its barcode and typeable line.
    ''' </summary>
    Public Interface IBanco
        Inherits System.ComponentModel.INotifyPropertyChanged

        Property DvBanco As String
        Property NomeBanco As String
        Property NrAssociado As String
        Property NrBanco As String
        Property NrBancoCorrespondente As String
        Property NrCooperativa As String
        Property Boleto As jalneMex.Boletos.Bancos.[Interface].ICobrancaBancaria

        Function CalcularDAC(Valor As String) As Object
        Function CalcularDVNossoNumero(Valor As String) As Object
        Function CalcularMod10(Valor As String) As String
        Function CalcularMod11(Valor As String) As String
        Function FormatarCodigoDeBarras() As String
        Function FormatarLinhaDigitavel() As String
        Function ObterMotivoOcorrencia(Valor As String) As String
        Function ObterOcorrencia(Valor As String) As String
        Sub ProcessarBoleto()
    End Interface
End Namespace

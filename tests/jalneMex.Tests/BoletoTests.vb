Imports jalneMex.Boletos

Public Class BoletoTests

    ' Bank 756 with cooperative 023 is BluCredi; its slip is laid out under correspondent bank 237.
    ' Due 2024-12-20 is factor 9936; nosso número 12345 gives base 0900000012345, digit 8.
    <Fact>
    Public Sub BluCredi_ProcessarBoleto_CalculaNossoNumeroCodigoDeBarrasELinhaDigitavel()
        Dim banco As IBanco = BoletoFactory.ObterBanco("756", "23")
        banco.Boleto.NossoNumero = "12345"
        banco.Boleto.NrAgencia = "1234"
        banco.Boleto.ContaCorrente = "1234567"
        banco.Boleto.DataVencimento = "2024-12-20"
        banco.Boleto.ValorTitulo = 123.45D

        banco.ProcessarBoleto()

        Assert.Equal("BLUCREDI", banco.NomeBanco)
        Assert.Equal("8", banco.Boleto.DvNossoNumero)
        Assert.Equal("23794993600000123451234090000001234512345670", banco.Boleto.CodigoDeBarras)
        Assert.Equal("23791.23405 90000.001231 45123.456704 4 99360000012345", banco.Boleto.LinhaDigitavel)
    End Sub

    <Fact>
    Public Sub ObterBanco_BancoNaoDisponivel_Recusa()
        Dim ex = Assert.Throws(Of Exception)(Function() BoletoFactory.ObterBanco("341"))
        Assert.Contains("341", ex.Message)
    End Sub

End Class

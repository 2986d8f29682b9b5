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

    ' Sicoob (756): cooperative 4321, client 1234567, nosso número 12345 weighted 3197 gives digit 4;
    ' due 2025-12-20 is factor 1301 (the count restarts at 1000 past 9999).
    <Fact>
    Public Sub Sicoob_ProcessarBoleto_CalculaNossoNumeroCodigoDeBarrasELinhaDigitavel()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Dim banco As IBanco = BoletoFactory.ObterBanco("756")
        banco.Boleto.NossoNumero = "12345"
        banco.Boleto.NrAgencia = "4321"
        banco.Boleto.ContaCorrente = "1234567"
        banco.Boleto.DataVencimento = "2025-12-20"
        banco.Boleto.ValorTitulo = 123.45D

        banco.ProcessarBoleto()

        Assert.Equal("4", banco.Boleto.DvNossoNumero)
        Assert.Equal("75695130100000123459432101123456700123454001", banco.Boleto.CodigoDeBarras)
        Assert.Equal("75699.43215 01123.456707 01234.540019 5 13010000012345", banco.Boleto.LinhaDigitavel)
    End Sub

    ' Uniprime (084): carteira 09 and nosso número 12345 give digit 8; the free field is agency,
    ' carteira, nosso número, account and 0.
    <Fact>
    Public Sub Uniprime_ProcessarBoleto_CalculaNossoNumeroCodigoDeBarrasELinhaDigitavel()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Dim banco As IBanco = BoletoFactory.ObterBanco("84")
        banco.Boleto.NossoNumero = "12345"
        banco.Boleto.NrAgencia = "1234"
        banco.Boleto.ContaCorrente = "1234567"
        banco.Boleto.DataVencimento = "2025-12-20"
        banco.Boleto.ValorTitulo = 123.45D

        banco.ProcessarBoleto()

        Assert.Equal("8", banco.Boleto.DvNossoNumero)
        Assert.Equal("08499130100000123451234090000001234512345670", banco.Boleto.CodigoDeBarras)
        Assert.Equal("08491.23401 90000.001231 45123.456704 9 13010000012345", banco.Boleto.LinhaDigitavel)
    End Sub

    <Fact>
    Public Sub ObterBanco_BancoNaoDisponivel_Recusa()
        Dim ex = Assert.Throws(Of Exception)(Function() BoletoFactory.ObterBanco("341"))
        Assert.Contains("341", ex.Message)
    End Sub

End Class

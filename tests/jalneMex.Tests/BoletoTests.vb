Imports System.IO
Imports System.Windows.Forms
Imports jalneMex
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

' frm_Exportar_SERASA's Relato file of branch 1, run as its Executar button runs it.
Public Class SerasaTests

    ' A company customer's two instalments of October 2025, one paid, give the customer's record,
    ' an operation record each with document, instalment, issue, value, due and payment dates,
    ' and the totals record.
    <Fact>
    Public Sub Relato_GravaClienteECadaParcelaComPagamento()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = ?", 9771)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = ?", 9771)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = ?", 9771)
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9771)
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, DT_CADASTRO) VALUES (?, 'MERCADO 97', '33.444.555/0001-81', '2020-01-02')", 9771)
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, DT_EMISSAO, NR_DOCUMENTO, NR_PARCELAS) VALUES (?, 1, 1, 9771, '2025-10-03', 977, 2)", 9771)
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (CD_LANCAMENTO, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA) VALUES (?, 1, '2025-10-13', 150.25), (?, 2, '2025-11-03', 80.5)", 9771, 9771)
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS (CD_LANCAMENTO, NR_PARCELA, CD_ITEM, DT_PAGAMENTO, VL_PAGAMENTO) VALUES (?, 1, 1, '2025-10-12', 150.25)", 9771)
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_serasa")
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Directory.CreateDirectory(pasta)

        Using New FechaMensagens
            Dim tela As New Frm_Exportar_SERASA
            Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
            Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/10/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/10/2025"
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
            Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = 0
            Campo(Of ComboBox)(tela, "cmb_Movimento").SelectedIndex = 1
            Campo(Of ComboBox)(tela, "cmb_Tipo_Movimento").SelectedIndex = 0
            tela.GetType().GetMethod("btn_Executar_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tela, {Nothing, EventArgs.Empty})
        End Using
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = ?", 9771)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = ?", 9771)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = ?", 9771)
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9771)

        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "Arquivo_SERASARelato.txt"), Text.Encoding.UTF7)
        Assert.StartsWith("00RELATO COMP NEGOCIOS112223330001812025100120251031M", linhas(0))
        Assert.Equal("01334445550001810120200102", linhas(1).Substring(0, 26))
        Assert.Equal({"013344455500018105000977010120251003000000001502520251013", "013344455500018105000977020020251003000000000805020251103"},
                     linhas.Skip(2).Take(2).Select(Function(l) l.Substring(0, 57)))
        Assert.Equal("9900000000001" & Space(44) & "00000000002", linhas(4).Substring(0, 68))
    End Sub

End Class

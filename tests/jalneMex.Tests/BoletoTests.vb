' Checks the numbers that the bank classes from BoletoFactory produce for a slip, and runs the
' SERASA export screen from start to finish. Each slip test fills an IBanco's Boleto and calls
' ProcessarBoleto once. It then reads back the nosso número digit, the 44-digit bar code and the
' typeable line. The SERASA tests open Variaveis.CnBanco and seed rows with Banco's Executar. They
' fill the screen's controls by name through Campo and invoke its click handler by reflection.
' Then they read the file the screen wrote and the rows it marked.
Imports System.IO
Imports System.Windows.Forms
Imports jalneMex
Imports jalneMex.Boletos
Imports Mivorio.Empresarial.DBO

Public Class BoletoTests

    ' Bank 756 with cooperative 023 is BluCredi; its slip is laid out under correspondent bank 237.
    ' Due 2024-12-20 is factor 9936; nosso número 12345 gives base 0900000012345, digit 8.
    <Fact>
    Public Sub BluCredi_ProcessarBoleto_CalculaNossoNumeroCodigoDeBarrasELinhaDigitavel()
        ' Bank code and cooperative together choose the class. NomeBanco reports BLUCREDI, yet the
        ' bar code starts with 237.
        Dim banco As IBanco = BoletoFactory.ObterBanco("756", "23")
        banco.Boleto.NossoNumero = "12345"
        banco.Boleto.NrAgencia = "1234"
        banco.Boleto.ContaCorrente = "1234567"
        banco.Boleto.DataVencimento = "2024-12-20"
        banco.Boleto.ValorTitulo = 123.45D

        ' All outputs are written back into banco.Boleto by this single call.
        banco.ProcessarBoleto()

        Assert.Equal("BLUCREDI", banco.NomeBanco)
        Assert.Equal("8", banco.Boleto.DvNossoNumero)
        ' The bar code reads as bank 237, currency 9, check digit 4, factor 9936, and value 123.45
        ' as 0000012345. Then comes the 25-digit free field: 1234, 09, 00000012345, 1234567, 0.
        Assert.Equal("23794993600000123451234090000001234512345670", banco.Boleto.CodigoDeBarras)
        ' The typeable line regroups the bar code. Bank and currency go with free-field digits 1
        ' to 5 (12340, digit 5), then digits 6 to 15 (9000000123, digit 1), then digits 16 to 25
        ' (4512345670, digit 4). It ends with the bar code's check digit 4 and the factor plus
        ' value.
        Assert.Equal("23791.23405 90000.001231 45123.456704 4 99360000012345", banco.Boleto.LinhaDigitavel)
    End Sub

    ' Sicoob (756): cooperative 4321, client 1234567, nosso número 12345 weighted 3197 gives digit 4;
    ' due 2025-12-20 is factor 1301 (the count restarts at 1000 past 9999).
    <Fact>
    Public Sub Sicoob_ProcessarBoleto_CalculaNossoNumeroCodigoDeBarrasELinhaDigitavel()
        ' The culture is set on the running thread and is not restored afterwards.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        ' Without a cooperative, "756" gives the Sicoob class, while "756" with "23" gave
        ' BluCredi.
        Dim banco As IBanco = BoletoFactory.ObterBanco("756")
        banco.Boleto.NossoNumero = "12345"
        banco.Boleto.NrAgencia = "4321"
        banco.Boleto.ContaCorrente = "1234567"
        ' This due date is 365 days after the BluCredi one. 9936 + 365 = 10301, which is past
        ' 9999, so 9000 comes off and the factor is 1301.
        banco.Boleto.DataVencimento = "2025-12-20"
        banco.Boleto.ValorTitulo = 123.45D

        banco.ProcessarBoleto()

        Assert.Equal("4", banco.Boleto.DvNossoNumero)
        ' Bank 756 with check digit 5 and factor 1301. The free field holds cooperative 4321,
        ' client 1234567, and nosso número 0012345 followed by its digit 4.
        Assert.Equal("75695130100000123459432101123456700123454001", banco.Boleto.CodigoDeBarras)
        Assert.Equal("75699.43215 01123.456707 01234.540019 5 13010000012345", banco.Boleto.LinhaDigitavel)
    End Sub

    ' Uniprime (084): carteira 09 and nosso número 12345 give digit 8; the free field is agency,
    ' carteira, nosso número, account and 0.
    <Fact>
    Public Sub Uniprime_ProcessarBoleto_CalculaNossoNumeroCodigoDeBarrasELinhaDigitavel()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        ' "84" is padded to the three-digit code 084 that opens the bar code.
        Dim banco As IBanco = BoletoFactory.ObterBanco("84")
        banco.Boleto.NossoNumero = "12345"
        banco.Boleto.NrAgencia = "1234"
        banco.Boleto.ContaCorrente = "1234567"
        banco.Boleto.DataVencimento = "2025-12-20"
        banco.Boleto.ValorTitulo = 123.45D

        banco.ProcessarBoleto()

        Assert.Equal("8", banco.Boleto.DvNossoNumero)
        ' The free field matches BluCredi's. Only the bank code, check digit 9 and factor differ.
        Assert.Equal("08499130100000123451234090000001234512345670", banco.Boleto.CodigoDeBarras)
        Assert.Equal("08491.23401 90000.001231 45123.456704 9 13010000012345", banco.Boleto.LinhaDigitavel)
    End Sub

    <Fact>
    Public Sub ObterBanco_BancoNaoDisponivel_Recusa()
        ' Assert.Throws passes only when exactly System.Exception is thrown, not a subclass of it.
        Dim ex = Assert.Throws(Of Exception)(Function() BoletoFactory.ObterBanco("341"))
        Assert.Contains("341", ex.Message)
    End Sub

End Class

' frm_Exportar_SERASA's Relato file of branch 1, run as its Executar button runs it.
Public Class SerasaTests

    ' A company customer (registered as the customer window leaves it, on the day) with two
    ' instalments of October 2025, one paid, give the customer's record,
    ' an operation record each with document, instalment, issue, value, due and payment dates,
    ' and the totals record.
    <Fact>
    Public Sub Relato_GravaClienteECadaParcelaComPagamento()
        ' The screen's date boxes below are filled day first, which pt-BR reads as day/month/year.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        ' The screen runs its SQL on this shared connection, so it must be open before the form is
        ' built.
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        ' Children are deleted before parents: payments, then instalments, then the title, then
        ' the customer. This clears rows left by an earlier run that stopped before its own
        ' cleanup.
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = ?", 9771)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = ?", 9771)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = ?", 9771)
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9771)
        ' The CNPJ is stored with its mask. The file carries only its 14 digits, 33444555000181.
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ) VALUES (?, 'MERCADO 97', '33.444.555/0001-81')", 9771)
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, DT_EMISSAO, NR_DOCUMENTO, NR_PARCELAS) VALUES (?, 1, 1, 9771, '2025-10-03', 977, 2)", 9771)
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (CD_LANCAMENTO, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA) VALUES (?, 1, '2025-10-13', 150.25), (?, 2, '2025-11-03', 80.5)", 9771, 9771)
        ' Only instalment 1 gets a payment, dated the day before it falls due.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS (CD_LANCAMENTO, NR_PARCELA, CD_ITEM, DT_PAGAMENTO, VL_PAGAMENTO) VALUES (?, 1, 1, '2025-10-12', 150.25)", 9771)
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_serasa") ' a folder not made yet: the screen makes it
        ' Deleting the folder makes sure the file read below comes from this run.
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)

        Using New FechaMensagens
            Dim tela As New Frm_Exportar_SERASA
            Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
            Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/10/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/10/2025"
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
            ' Index 0 selects the Relato file. The PEFIN test picks index 1.
            Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = 0
            Campo(Of ComboBox)(tela, "cmb_Movimento").SelectedIndex = 1
            Campo(Of ComboBox)(tela, "cmb_Tipo_Movimento").SelectedIndex = 0
            ' The handler is non-public, so it is reached by reflection with a Nothing sender. It
            ' runs synchronously, so the file exists once Invoke returns.
            tela.GetType().GetMethod("btn_Executar_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tela, {Nothing, EventArgs.Empty})
        End Using
        ' Cleanup runs before the asserts, so a failing assertion still leaves the seeded rows
        ' removed.
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = ?", 9771)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = ?", 9771)
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = ?", 9771)
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9771)

        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "Arquivo_SERASARelato.txt"), Text.Encoding.UTF7)
        ' After the header text come the company's CNPJ digits, then the period's start and end as
        ' yyyyMMdd.
        Assert.StartsWith("00RELATO COMP NEGOCIOS112223330001812025100120251031M", linhas(0))
        ' The 27 characters are 2 + 14 CNPJ digits + 2 + an 8-digit date + 1.
        Assert.Equal("013344455500018101" & Now.ToString("yyyyMMdd") & "2", linhas(1).Substring(0, 27)) ' registered today (the column's default): a customer of under a year
        ' Values have two implied decimals: 150.25 becomes 0000000015025 and 80.5 becomes
        ' 0000000008050. The records are sorted ordinally so their order in the file does not
        ' matter.
        Assert.Equal({"013344455500018105000977010120251003000000001502520251013", "013344455500018105000977020020251003000000000805020251103"},
                     linhas.Skip(2).Take(2).Select(Function(l) l.Substring(0, 57)).OrderBy(Function(l) l, StringComparer.Ordinal))
        ' The trailer carries 1 and 2, matching the single customer record and the two operation
        ' records.
        Assert.Equal("9900000000001" & Space(44) & "00000000002", linhas(4).Substring(0, 68))
    End Sub

    ' Two debts of a company customer included in PEFIN, due in October 2025, give the header with
    ' the branch's contact and the next file number, a record each with the debtor, value and
    ' contract, and the trailer; the debts and the settings are marked with that number. The second
    ' debt's notice carries its slip: a slip record follows it with the bank, the typeable line, the
    ' assignor, agency and account, due date, document and nosso número the slip was printed with
    ' (the typeable line's 47 digits, kept with the slip's dots and spaces).
    <Fact>
    Public Sub Pefin_GravaCadaInclusaoEMarcaARemessa()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        ' User 1 matches CD_USUARIO in the TMP_BOLETOS row below, which is where the slip printed
        ' for parcel 2 is kept.
        Variaveis.Codigo_Usuario = 1
        ' Each table is cleared child first. The settings row goes too, so the sequence starts
        ' from the 4 inserted below.
        Dim limpar = Sub()
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_PEFIN_OCORRENCIAS WHERE CD_ENTIDADE = ?", 9791)
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_PEFIN_CONFIGURACOES WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = ?", 9791)
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = ?", 9791)
                         Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9791)
                         Executar("DELETE FROM DBO.TMP_BOLETOS WHERE CD_LANCAMENTO = ?", 9791)
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_BOLETOS_CONVENIOS WHERE CD_CONVENIO = ?", 97)
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_BACEN WHERE NR_BANCO = '756'")
                     End Sub
        limpar()
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, DS_ENDERECO, DS_BAIRRO, NR_CEP, CD_CIDADE, NR_DDD, NR_TELEFONE) VALUES (?, 'DEVEDORA 97 LTDA', '33.444.555/0001-81', 'RUA 97', 'CENTRO', '01002-000', 3550308, '11', '3333-4444')", 9791)
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE_BACEN (NR_BANCO, DS_BANCO) VALUES ('756', 'SICOOB')")
        ' Agency '3069-1' and account '12345-6' lose their dashes in the slip record and appear
        ' together as 30691123456. Carteira 9 is padded to 5 characters.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_BOLETOS_CONVENIOS (CD_CONVENIO, NR_BANCO, NR_AGENCIA, NR_CONTA_CORRENTE, NR_CARTEIRA) VALUES (?, 756, '3069-1', '12345-6', '9')", 97)
        ' Nosso número 97912 with digit '4' appears as 979124. Stripped of dots and spaces, the
        ' typeable line gives 10 + 11 + 11 + 1 + 14 = 47 digits.
        Executar("INSERT INTO DBO.TMP_BOLETOS (CD_USUARIO, CD_CONVENIO, CD_LANCAMENTO, NR_PARCELA, NR_NOSSO_NUMERO, NR_NOSSO_NUMERO_DV, NR_CABNUMERICO) VALUES (1, 97, ?, 2, 97912, '4', '75691.30690 01234.567890 12345.678901 2 34567890123456')", 9791)
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_CONVENIO, DT_EMISSAO, NR_DOCUMENTO, NR_PARCELAS) VALUES (?, 1, 1, 9791, 97, '2025-09-01', 979, 2)", 9791)
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (CD_LANCAMENTO, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA) VALUES (?, 1, '2025-10-01', 150.25), (?, 2, '2025-10-15', 80.5)", 9791, 9791)
        ' NR_SEQUENCIAL 4 is the last file number, so this run writes number 5 into the header and
        ' back into this row.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_PEFIN_CONFIGURACOES (CD_EMPRESA, CD_FILIAL, NR_SEQUENCIAL, NUMERO_DIAS_VENCIMENTO_TITULO, DS_NOME_CONTATO, DS_RAMAL_CONTATO, DS_LOGON) VALUES (1, 1, 4, 5, 'MARIA', '12', 'LOG97')")
        ' In the records each contract is followed by its instalment number, giving CT9791 and
        ' CT9792.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_PEFIN_OCORRENCIAS (CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_LANCAMENTO, NR_PARCELA, NR_OPERACAO, DS_NATUREZA, NR_CONTRATO, DT_OCORRENCIA, VL_OCORRENCIA) " &
                 "VALUES (1, 1, ?, ?, 1, 1, 'DP', 'CT979', '2025-10-01', 150.25), (1, 1, ?, ?, 2, 1, 'DP', 'CT979', '2025-10-15', 80.5)", 9791, 9791, 9791, 9791)
        ' Only this notice type, set on parcel 2, makes a slip record follow that parcel's debt
        ' record.
        Executar("UPDATE DBO.TBL_FINANCEIRO_PEFIN_OCORRENCIAS SET NR_TIPO_COMUNICADO = 1 WHERE CD_ENTIDADE = ? AND NR_PARCELA = 2", 9791)
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_pefin") ' a folder not made yet: the screen makes it
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)

        Using New FechaMensagens
            Dim tela As New Frm_Exportar_SERASA
            Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
            Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/10/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/10/2025"
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
            Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = 1
            Campo(Of ComboBox)(tela, "cmb_Considerar_Gerados").SelectedIndex = 0
            tela.GetType().GetMethod("btn_Executar_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tela, {Nothing, EventArgs.Empty})
        End Using
        ' Both reads happen before limpar deletes the rows they check.
        Dim sequencia = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)("SELECT NR_SEQUENCIAL FROM DBO.TBL_FINANCEIRO_PEFIN_CONFIGURACOES WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
        Dim remessas = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Integer)("SELECT NR_SEQUENCIAL_REMESSA FROM DBO.TBL_FINANCEIRO_PEFIN_OCORRENCIAS WHERE CD_ENTIDADE = ? AND X_GERADO_REMESSA", 9791)
        limpar()

        ' Single requires exactly one file in the new folder, whatever its name.
        Dim linhas = File.ReadAllLines(Directory.GetFiles(pasta).Single())
        Assert.Equal(6, linhas.Length)
        Assert.StartsWith("0011222333", linhas(0))
        Assert.Contains("MARIA".PadRight(70) & "SERASA-CONVEM04000005E" & Space(7) & "LOG97", linhas(0))
        Assert.Equal({"1I00018120251001" & Space(8) & "DP ", "1I00018120251015" & Space(8) & "DP "}, linhas.Skip(1).Take(2).Select(Function(l) l.Substring(0, 27)))
        Assert.All(linhas.Skip(1).Take(2), Sub(l) Assert.Contains("J1033444555000181", l))
        ' The city code resolves to SAO PAULO and SP. CEP 01002-000 becomes 01002000. Value 150.25
        ' takes 15 digits as 000000000015025.
        Assert.Contains("CENTRO              SAO PAULO                SP01002000000000000015025CT9791 ", linhas(1))
        Assert.Contains("SP01002000000000000008050CT9792 ", linhas(2))
        Assert.StartsWith("27560" & "SICOOB".PadLeft(15) & "75691306900123456789012345678901234567890123456", linhas(3))
        Assert.Contains("J1011222333000181EMPRESA PADRAO LTDA" & "30691123456".PadLeft(25 + 21), linhas(3))
        Assert.Contains("979".PadLeft(25) & Space(5 + 3 + 17 + 3 + 8) & "979124".PadLeft(25) & "9".PadLeft(5), linhas(3))
        Assert.Contains("000000000008050", linhas(3))
        Assert.Contains("J1033444555000181DEVEDORA 97 LTDA ", linhas(3))
        ' Each line ends with its own 7-digit position, so this fourth line ends 0000004.
        Assert.EndsWith("0000004", linhas(3))
        ' A record here is 600 characters: the type, 592 spaces, then the 7-digit position.
        Assert.Equal("3" & Space(592) & "0000005", linhas(4))
        Assert.Equal("9" & Space(592) & "0000006", linhas(5))
        ' The settings row moved from 4 to 5, and both occurrences were marked with that same file
        ' number.
        Assert.Equal(5, sequencia)
        Assert.Equal({5, 5}, remessas)
    End Sub

End Class

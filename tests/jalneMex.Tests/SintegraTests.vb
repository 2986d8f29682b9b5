' Runs the Sintegra export screen end to end against a live database connection and checks the
' fixed-width text file it writes. Each test seeds rows for company 1, branch 1 under codes in the
' 9000s, fills the screen's fields, calls Gera_Arquivo_Sintegra, then reads the file back.
' AbrirTela sets the shared Variaveis state and resets the branch's Sintegra configuration row, so
' it must run before any seeding; each test then turns on only the record flags it checks. Cleanup
' runs inside the Using block after the screen is disposed: it deletes the seeded rows and turns
' the flags off again, so other tests start from the seed data. The assertions run afterwards
' against the file left in the test's own temp folder.
Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' The Sintegra export of company 1, branch 1 (db/seed.sql), run on PostgreSQL through the ADODB
' stand-in, as frm_Exportar_Sintegra's Executar button runs it.
Public Class SintegraTests

    ' The screens parse and write dates as the Brazilian users type them (dd/MM/yyyy).
    Public Sub New()
        ' Only the current thread's culture changes. The screen runs on this same thread, so the
        ' day-first date strings typed into its boxes below are read with the day first.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ''' <summary>
    ''' Returns a screen ready to export into the given folder, left undisposed; callers dispose it
    ''' after Gera_Arquivo_Sintegra. Before building the screen it resets the shared state every
    ''' export reads: a new open connection, a new status label and a new ErrorProvider in
    ''' Variaveis, and company and branch 1.
    ''' </summary>
    Private Shared Function AbrirTela(pasta As String) As frm_Exportar_Sintegra
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        ' A new ErrorProvider for each screen keeps flags raised in an earlier test from leaking
        ' into this one. The empty-period test reads its errors by control.
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Empresa = 1
        Variaveis.Codigo_Filial = 1

        ' The delete followed by the insert leaves exactly one configuration row for the branch,
        ' with X_REGISTRO_74 explicitly 0. Each test therefore turns on its record flags with an
        ' UPDATE after AbrirTela, never before.
        Executar("DELETE FROM DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA (CD_EMPRESA, CD_FILIAL, X_REGISTRO_74) VALUES (?, ?, 0)", 1, 1)
        ' Sets entity 1's telephone to a known value before each export, so every run reads the
        ' same value.
        Executar("UPDATE DBO.TBL_ENTIDADES SET NR_TELEFONE = ? WHERE CD_ENTIDADE = ?", "11-3333-4444", 1)

        ' Removing the folder first means a file from an earlier run can't satisfy the asserts;
        ' any file read back was written by this export.
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Dim tela As New frm_Exportar_Sintegra
        ' The fields are filled by name, as a user would type them. The file name read back in
        ' every test follows the label and branch: "EMPRESA" and "1" give
        ' Sintegra_EMPRESA_Filial_1.txt.
        Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
        Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
        Campo(Of Label)(tela, "lbl_Empresa").Text = "EMPRESA"
        Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
        ' Index 0 stays for the rounding test, which exports sales and purchases together. The
        ' sales tests switch to 2 and the purchase test to 1.
        Campo(Of ComboBox)(tela, "cmb_Tipo_Movimento").SelectedIndex = 0
        Campo(Of ComboBox)(tela, "cmb_Finalidade_Apresentacao").SelectedIndex = 0
        Return tela
    End Function

    ' A month without movements gives the header records 10 and 11 and the closing 90, each of the
    ' layout's 126 characters, 90 counting three records in all.
    <Fact>
    Public Sub Exportacao_PeriodoSemMovimento_GravaRegistros10_11_90()
        ' Each test writes to its own temp folder, so the files of different tests never overwrite
        ' one another.
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra")
        Using New FechaMensagens
            Dim tela = AbrirTela(pasta)
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/01/2024"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/01/2024"
            ' No movements are seeded and no record flag is turned on, so only the header and
            ' closing records can appear.
            tela.Gera_Arquivo_Sintegra()
            tela.Dispose()
        End Using

        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt"))
        Assert.Equal(3, linhas.Length)
        Assert.All(linhas, Sub(linha) Assert.Equal(126, linha.Length))
        ' The 10 opens with the establishment's tax id and "ISENTO". The period follows as the
        ' start and end dates in yyyyMMdd, joined with no separator.
        Assert.StartsWith("1011222333000181ISENTO", linhas(0))
        Assert.Contains("2024010120240131", linhas(0))
        Assert.StartsWith("11PRACA DA SE", linhas(1))
        ' The 99 total counts all three lines, the 90 itself included.
        Assert.StartsWith("9011222333000181ISENTO        99" & "00000003", linhas(2))
        ' The final character of a 90 is the number of 90 records in the file, here one.
        Assert.EndsWith("1", linhas(2))
    End Sub

    ' Two sales notes of October 2025 (CFOP 5.102, 18 %), with what frm_Notas_Faturamento writes (the
    ' issue date, the series' code 1; items of nature 1 with neither company nor situation), each give
    ' a record 50 with the client's UF, the series' number and model, CFOP and rate taken from the
    ' note, its item and the client's city, a 51 with its IPI and a 53 with its ST base and tax; the
    ' first note's second item (CFOP 5.405, 0 %) its own 50 with its part of the note's total; with
    ' record 54 on, each note's item gives a 54 with its product, its nature's situation (0500),
    ' quantity and values, and each product sold gives a 75 with its NCM, unit, rates and price; a
    ' third note, not yet invoiced (status 1), gives none of these.
    <Fact>
    Public Sub Exportacao_NotasDeVenda_GravaRegistros50_51_53_54_75()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra_50")
        Using New FechaMensagens
            Dim tela = AbrirTela(pasta)
            ' Record 75 is never turned on, yet 75s are expected below, so enabling 54 brings the
            ' 75s with it.
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_50 = 1, X_REGISTRO_51 = 1, X_REGISTRO_53 = 1, X_REGISTRO_54 = 1 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
            Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL IN (?, ?, ?)", 9001, 9002, 9003)
            ' These values surface in the 75s: NCM, IPI rate, ICMS rate, reduction and sale price.
            ' Product 9002's 5 % IPI and 10 % reduction appear as 00500 and 01000.
            Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, CD_NCM, AL_IPI, AL_ICMS_DENTRO_UF, NR_PERCENTUAL_RED_ICMS, VL_VENDA) VALUES " &
                     "(?, 'CAFE 90', 1, '09012100', 0, 18, 0, 12.5), (?, 'ACUCAR 90', 1, '17019900', 5, 18, 10, 4), (?, 'SAL 90', 1, '25010020', 0, 18, 0, 2)", 9001, 9002, 9003)
            ' Sets the company's model to 55. Every sales 50, 53 and 54 below expects 55 ahead of
            ' the series.
            Executar("UPDATE DBO.TBL_EMPRESAS SET CD_MODELO = ? WHERE CD_EMPRESA = ?", 55, 1)
            ' Items are removed before their notes, the same order the cleanup uses further down.
            Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO IN (?, ?, ?)", 9001, 9002, 9003)
            Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO IN (?, ?, ?)", 9001, 9002, 9003)
            For Each nota In {9001, 9002, 9003}
                ' Traced per note. 9001 gives document 101, total 118,20, IPI 1,00, ST base 40,00
                ' and ST tax 7,20, status 2. 9002 gives 102, total 100,00, IPI 2,00, ST base 80,00
                ' and tax 14,40, status 2. 9003 gives 103 with status 1, not yet invoiced, so it
                ' must give no record.
                Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, DT_EMISSAO, NR_DOCUMENTO, CD_SERIE_NF, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, " &
                         "VL_IPI, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, CD_STATUS) VALUES (?, 1, 1, 4, '2025-10-10', ?, 1, ?, 100, 18, ?, ?, ?, ?)", nota, nota - 8900, If(nota = 9001, 118.2, 100), nota - 9000, (nota - 9000) * 40, (nota - 9000) * 7.2, If(nota = 9003, 1, 2))
                ' Each note's first item uses the note's own code as its product, with quantities
                ' 3, 4 and 5. Each is under CFOP 5.102 at 18 % on 100,00 and repeats its note's ST
                ' and IPI values.
                Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, CD_CME, DS_CFOP, AL_ICMS, VL_TOTAL, VL_DESCONTO_ITEM, " &
                         "VL_BASE_ICMS, VL_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_IPI) VALUES (?, 1, ?, ?, 1, '5.102', 18, 100, 0, 100, 18, ?, ?, ?)", nota, nota, nota - 8998, (nota - 9000) * 40, (nota - 9000) * 7.2, nota - 9000)
            Next
            ' Note 9001 gets a second item: product 9003 for 10,00 at 0 % under 5.405. This puts
            ' product 9003 into the 54s and 75s even though note 9003 itself stays out.
            Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, CD_CME, DS_CFOP, AL_ICMS, VL_TOTAL, VL_DESCONTO_ITEM, " &
                     "VL_BASE_ICMS, VL_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_IPI) VALUES (?, 2, ?, 1, 1, '5.405', 0, 10, 0, 0, 0, 0, 0, 0)", 9001, 9003)
            ' Index 2 exports sales only.
            Campo(Of ComboBox)(tela, "cmb_Tipo_Movimento").SelectedIndex = 2
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/10/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/10/2025"
            tela.Gera_Arquivo_Sintegra()
            tela.Dispose()
            ' The file is already written at this point, so turning the flags off here can't
            ' change what is asserted.
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_50 = 0, X_REGISTRO_51 = 0, X_REGISTRO_53 = 0, X_REGISTRO_54 = 0 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
            ' The October sales would reach the other exports of that month.
            Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO IN (?, ?, ?)", 9001, 9002, 9003)
            Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO IN (?, ?, ?)", 9001, 9002, 9003)
        End Using

        ' Filtering by record type and sorting keeps the asserts independent of write order. Three
        ' 50s are expected: note 101 under 5.102, note 101 under 5.405, and note 102; note 103
        ' gives none.
        Dim registros = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt")).Where(Function(l) l.StartsWith("50")).OrderBy(Function(l) l).ToList()
        Assert.Equal(3, registros.Count)
        ' Note 101's 5.102 total is 118,20 less the 10,00 of its 5.405 item, written
        ' 0000000010820. Its base is 100,00, ICMS 18,00 and rate 1800. "P" marks the company's own
        ' issue.
        Assert.Equal("5022333444000105ISENTO        20251010SP551  000101" & "5102P" & "0000000010820" & "0000000010000" & "0000000001800" & "0000000000000" & "0000000000000" & "1800N", registros(0))
        ' The 5.405 record takes exactly its item's 10,00, with no base, no ICMS and rate 0000.
        Assert.EndsWith("000101" & "5405P" & "0000000001000" & "0000000000000" & "0000000000000" & "0000000000000" & "0000000000000" & "0000N", registros(1))
        Assert.Contains("000102" & "5102P", registros(2))
        ' The 51 carries each note's IPI, 1,00 and 2,00, against the same total as its 50, with
        ' the series written without the model ("SP1  "). The 53 carries ST base and tax:
        ' 40,00/7,20 and 80,00/14,40, that is (nota − 9000) × 40 and × 7,2.
        Dim impostos = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt")).Where(Function(l) l.StartsWith("51") OrElse l.StartsWith("53")).ToList()
        Assert.All(impostos, Sub(linha) Assert.Equal(126, linha.Length))
        Assert.Equal({"5122333444000105ISENTO        20251010SP1  000101" & "5102" & "0000000010820" & "0000000000100" & "0000000000000" & "0000000000000" & Space(20) & "N",
                      "5122333444000105ISENTO        20251010SP1  000102" & "5102" & "0000000010000" & "0000000000200" & "0000000000000" & "0000000000000" & Space(20) & "N",
                      "5322333444000105ISENTO        20251010SP551  000101" & "5102P" & "0000000004000" & "0000000000720" & "0000000000000" & "N" & Space(30),
                      "5322333444000105ISENTO        20251010SP551  000102" & "5102P" & "0000000008000" & "0000000001440" & "0000000000000" & "N" & Space(30)}, impostos)
        Dim itens = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt")).Where(Function(l) l.StartsWith("54") OrElse l.StartsWith("75")).ToList()
        Assert.All(itens, Sub(linha) Assert.Equal(126, linha.Length))
        ' A 54 holds tax id, model and series, number, CFOP, situation, item number, product
        ' padded to 14 digits, quantity with three decimals (3 → 00000003000), total with two
        ' (100,00 → 000000010000) and the rate last. A 75 holds period start and end, product,
        ' NCM, description padded to 53 and unit padded to 6. It ends with the rates, the
        ' reduction, and the sale price in 13 digits (12,50 → 0000000001250).
        Assert.Equal({"5422333444000105551  000101510250000100000000009001000000030000000000100000000000000000000000100000000000040000000000001001800",
                      "5422333444000105551  000101540550000200000000009003000000010000000000010000000000000000000000000000000000000000000000000000000",
                      "5422333444000105551  000102510250000100000000009002000000040000000000100000000000000000000000100000000000080000000000002001800",
                      "7520251001202510310000000000900109012100" & "CAFE 90".PadRight(53) & "UN    000001800000000000000001250",
                      "7520251001202510310000000000900217019900" & "ACUCAR 90".PadRight(53) & "UN    005001800010000000000000400",
                      "7520251001202510310000000000900325010020" & "SAL 90".PadRight(53) & "UN    000001800000000000000000200"}, itens)
        ' The closing 90 counts the three 50s.
        Assert.StartsWith("9011222333000181ISENTO        50" & "00000003", File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt")).Last())
    End Sub

    ' A sales note and a purchase of March 2025, each of 10,00 at 18 % (CFOP 5.102 / 1.102) and 10,00 at
    ' 0 % (5.405 / 1.403) with a freight of 0,01 its items don't hold (20,01): "Ambos" gives each note two
    ' 50s that add up to its total, the cent to its first CFOP (10,01 and 10,00), and 90 counts four; the sales
    ' note's service (80,00 less 5,00, in its total) is none of its goods and no part of its 50s.
    <Fact>
    Public Sub Exportacao_CentavoDoTotal_Registros50SomamONota()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra_rateio")
        Using New FechaMensagens
            Dim tela = AbrirTela(pasta)
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_50 = 1 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
            ' Runs once before seeding, to clear leftovers of a run that stopped early, and once
            ' after the export. Items and services go before the note headers.
            Dim apagar = Sub()
                             Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 9081)
                             Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = ?", 9081)
                             Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9081)
                             Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = ?", 9082)
                             Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = ?", 9082)
                         End Sub
            apagar()
            ' Total 95,01 is the service's 80,00 less 5,00 (75,00), plus goods of 10,00 + 10,00
            ' and freight of 0,01. The goods part, 20,01, is what this note's 50s must add up to.
            Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, DT_EMISSAO, NR_DOCUMENTO, CD_SERIE_NF, VL_FRETE, VL_TOTAL, CD_STATUS) VALUES (?, 1, 1, 4, '2025-03-10', 81, 1, 0.01, 95.01, 2)", 9081)
            Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_SERVICOS (CD_LANCAMENTO, CD_ITEM, VL_TOTAL, VL_DESCONTO_ITEM) VALUES (?, 1, 80, 5)", 9081)
            Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, CD_CME, DS_CFOP, AL_ICMS, VL_TOTAL, VL_BASE_ICMS, VL_ICMS) VALUES " &
                     "(?, 1, 20, 1, 20, '5.102', 18, 10, 10, 1.8), (?, 2, 1, 1, 20, '5.405', 0, 10, 0, 0)", 9081, 9081)
            ' The purchase total, 20,01, exceeds its two items of 10,00 by the same cent, with no
            ' freight value column set at all.
            Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, DT_ENTRADA, CD_SINTEGRA, DS_SERIE, NR_DOCUMENTO, VL_TOTAL, CD_FRETE, CD_STATUS) VALUES (?, 1, 1, 4, '2025-03-10', 55, '1', 82, 20.01, 1, 2)", 9082)
            Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (CD_ENTRADA, CD_ITEM, CD_MATERIAL, DS_CFOP, NR_QUANTIDADE, AL_ICMS, VL_TOTAL, VL_BASE_ICMS, VL_ICMS) VALUES " &
                     "(?, 1, 20, '1.102', 1, 18, 10, 10, 1.8), (?, 2, 1, '1.403', 1, 0, 10, 0, 0)", 9082, 9082)
            ' Index 0, left by AbrirTela, exports sales and purchases in one file.
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/03/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/03/2025"
            tela.Gera_Arquivo_Sintegra()
            tela.Dispose()
            apagar()
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_50 = 0 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
        End Using

        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt"))
        ' Substring(45, 24) skips the prefix shared by all 50s: type 2, tax id 14, IE 14, date 8,
        ' UF 2, model 2 and series 3, together 45. It keeps number 6, CFOP 4, issuer flag 1 and
        ' total 13. The cent goes to each note's first CFOP: 10,01 + 10,00 = 20,01. "P" marks the
        ' sale and "T" the purchase.
        Assert.Equal({"000081" & "5102P" & "0000000001001", "000081" & "5405P" & "0000000001000", "000082" & "1102T" & "0000000001001", "000082" & "1403T" & "0000000001000"},
                     linhas.Where(Function(l) l.StartsWith("50")).Select(Function(l) l.Substring(45, 24)).OrderBy(Function(l) l))
        ' Two notes with two CFOPs each give four 50s.
        Assert.StartsWith("9011222333000181ISENTO        50" & "00000004", linhas.Last())
    End Sub

    ' A Z reduction of 05/11/2025 on the fiscal-printer till 2 (till number 1) and its two coupons: 60M
    ' with its counters and totals, 60A with the 18 % total and the ST total, 60D each product's day,
    ' 60I each coupon item and 60R each product's month, all of the layout's 126 characters; the
    ' NFC-e till 1's coupon of that day is no 60.
    <Fact>
    Public Sub Exportacao_CuponsEReducaoZ_GravaRegistros60()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra_60")
        Using New FechaMensagens
            Dim tela = AbrirTela(pasta)
            ' Only 60, 60D and 60I are turned on; the 60A and 60R lines expected below come along
            ' with them.
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_60 = 1, X_REGISTRO_60D = 1, X_REGISTRO_60I = 1 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
            Dim apagar = Sub()
                Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN (?, ?, ?)", 9101, 9102, 9103)
                Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV IN (?, ?, ?)", 9101, 9102, 9103)
                Executar("DELETE FROM DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS WHERE CD_LANCAMENTO = ?", 9101)
                Executar("DELETE FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_LANCAMENTO = ?", 9101)
            End Sub
            apagar()
            ' Reduction 9101 belongs to till 2. It holds the printer series, coupons 10 to 11,
            ' reduction counter 25, restart counter 1, gross 42,50 and grand total 5042,50, with
            ' 5,00 under ST.
            Executar("INSERT INTO DBO.TBL_PDV_REDUCAO_Z (CD_LANCAMENTO, CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, DT_MOVIMENTO, NR_SERIE, NR_DOCUMENTO_INICIAL, NR_DOCUMENTO_FINAL, NR_CONTADOR_REDUCAO_Z, NR_CONTADOR_REINICIO, " &
                     "VL_TOTAL_BRUTO, VL_TOTAL_GERAL, VL_ICMS_SUBSTITUICAO_TRIBUTARIA, VL_ICMS_ISENTO, VL_ICMS_NAO_INCIDENCIA, VL_ICMS_CANCELADO, VL_ISSQN_CANCELADO, VL_ICMS_DESCONTO, VL_ISSQN_DESCONTO) " &
                     "VALUES (?, 2, 1, 1, '2025-11-05', 'BE030123456789012345', 10, 11, 25, 1, 42.5, 5042.5, 5, 0, 0, 0, 0, 0, 0)", 9101)
            ' This single 18 % row, base 37,50 and tax 6,75, is what the 1800 60A reports.
            Executar("INSERT INTO DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS (CD_LANCAMENTO, CD_ITEM, NR_ALIQUOTA, VL_BASE_ICMS, VL_ICMS) VALUES (?, 1, 18, 37.5, 6.75)", 9101)
            ' Coupons 10 and 11 are tied to the reduction on till 2. Coupon 12 is on till 1 with
            ' no reduction and must add nothing to any 60.
            Executar("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_IMPRESSORA, CD_REDUCAO_Z, CD_EMPRESA, CD_FILIAL, DT_LANCAMENTO, NR_CUPOM_FISCAL, CD_STATUS) VALUES (?, 2, 9101, 1, 1, '2025-11-05', 10, 2), (?, 2, 9101, 1, 1, '2025-11-05', 11, 2), (?, 1, NULL, 1, 1, '2025-11-05', 12, 2)", 9101, 9102, 9103)
            ' Coupon 10 has two of 9001 at 12,50 (25,00, T at 18 %). Coupon 11 has one 9001
            ' (12,50) and one 9002 (5,00, F). Coupon 12 has another 9001, whose quantity must not
            ' reach the 60D or 60R.
            Executar("INSERT INTO DBO.TBL_PDV_ITENS (CD_PDV, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, NR_SITTRIBUTARIA_ECF, AL_ICMS, X_CANCELADO, X_SERVICO) " &
                     "VALUES (?, 1, 9001, 2, 12.5, 25, 'T', 18, false, false), (?, 1, 9001, 1, 12.5, 12.5, 'T', 18, false, false), (?, 2, 9002, 1, 5, 5, 'F', 0, false, false), (?, 1, 9001, 1, 12.5, 12.5, 'T', 18, false, false)", 9101, 9102, 9102, 9103)
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/11/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "30/11/2025"
            tela.Gera_Arquivo_Sintegra()
            tela.Dispose()
            apagar()
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_60 = 0, X_REGISTRO_60D = 0, X_REGISTRO_60I = 0 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
        End Using

        ' These lines aren't sorted, so the expected list also fixes the write order: 60M, its
        ' 60As, the 60Ds, the 60Is, then the 60Rs.
        Dim registros = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt")).Where(Function(l) l.StartsWith("60")).ToList()
        Assert.All(registros, Sub(linha) Assert.Equal(126, linha.Length))
        ' The 60M holds till number 001, model 2D, first and last coupon 000010/000011, counter
        ' 000025, restart 001, then gross 42,50 and grand total 5042,50 in 16 digits. The 60As
        ' give 37,50 under 1800 and the ST 5,00 under "F   ".
        Dim serie = "BE030123456789012345"
        ' The 60D sums the day per product: 9001 has quantity 2 + 1 = 3, total and base 37,50, and
        ' ICMS 6,75, which is 18 % of 37,50. The 60Is price each item, so 25,00 gives ICMS 4,50
        ' and 12,50 gives 2,25. The 60Rs, keyed by month and year, give 9002 a base equal to its
        ' 5,00 total.
        Assert.Equal({"60M20251105" & serie & "0012D000010000011000025001" & "0000000000004250" & "0000000000504250" & Space(37),
                      "60A20251105" & serie & "1800" & "000000003750" & Space(79),
                      "60A20251105" & serie & "F   " & "000000000500" & Space(79),
                      "60D20251105" & serie & "9001".PadRight(14) & "0000000003000" & "0000000000003750" & "0000000000003750" & "1800" & "0000000006750" & Space(19),
                      "60D20251105" & serie & "9002".PadRight(14) & "0000000001000" & "0000000000000500" & "0000000000000000" & "F   " & "0000000000000" & Space(19),
                      "60I20251105" & serie & "2D" & "10    " & "1  " & "9001".PadRight(14) & "0000000002000" & "0000000012500" & "000000002500" & "1800" & "000000004500" & Space(16),
                      "60I20251105" & serie & "2D" & "11    " & "1  " & "9001".PadRight(14) & "0000000001000" & "0000000012500" & "000000001250" & "1800" & "000000002250" & Space(16),
                      "60I20251105" & serie & "2D" & "11    " & "2  " & "9002".PadRight(14) & "0000000001000" & "0000000005000" & "000000000000" & "F   " & "000000000000" & Space(16),
                      "60R112025" & "00000000009001" & "0000000003000" & "0000000000003750" & "0000000000003750" & "1800" & Space(54),
                      "60R112025" & "00000000009002" & "0000000001000" & "0000000000000500" & "0000000000000500" & "F   " & Space(54)}, registros)
    End Sub

    ' An other note of June 2025 as frm_Outras_Notas saves it (its customer in CD_ENTIDADE, CD_CLIENTE
    ' empty; its sale document type in CD_TIPODOCUMENTO, NR_OPERACAO empty; its items' discount in
    ' VL_DESCONTO_ITEM, VL_DESCONTO empty; the header's discount of 0,50 shared to the second in VL_DESCONTO_RATEADO),
    ' with an item at 18 % and one at 0 % of the same CFOP: "Vendas" gives a 50 for each rate with the customer, the series and that
    ' rate's values, a 54 for each item with its discount and share, and the file ends with its 90 counting them.
    <Fact>
    Public Sub Exportacao_OutraNota_GravaRegistros50PorAliquota_54ComClienteEDesconto()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra_outra")
        Using New FechaMensagens
            Dim tela = AbrirTela(pasta)
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_50 = 1, X_REGISTRO_54 = 1 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
            Dim apagar = Sub()
                             Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = ?", 9621)
                             Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = ?", 9621)
                         End Sub
            apagar()
            ' The header total 56,50 equals the item bases 48,00 + 8,50, with ICMS 8,64. The
            ' header discount of 0,50 is the share carried by item 2.
            Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_TIPODOCUMENTO, CD_SERIE_NF, CD_STATUS, NR_DOCUMENTO, DT_EMISSAO, DT_LANCAMENTO, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_DESCONTO) " &
                     "VALUES (?, 1, 1, 4, 1, 1, 2, 961, '2025-06-10', '2025-06-10', 56.5, 56.5, 8.64, 0.5)", 9621)
            ' Item 1 is 4 of product 20: total 50,00, own discount 2,00, base 48,00, ICMS 8,64 (18
            ' % of 48,00). Item 2 is 2 of product 1: total 9,00, with the 0,50 share, base 8,50 at
            ' 0 %. Both carry CFOP 5102 with no dot.
            Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_NOTA, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, DS_CFOP, DS_SITTRIBUTARIA, AL_ICMS, VL_TOTAL, VL_DESCONTO_ITEM, VL_BASE_ICMS, VL_ICMS, " &
                     "VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_IPI, VL_DESCONTO_RATEADO) VALUES (?, 1, 20, 4, '5102', '00', 18, 50, 2, 48, 8.64, 0, 0, 0, 0), (?, 2, 1, 2, '5102', '00', 0, 9, 0, 8.5, 0, 0, 0, 0, 0.5)", 9621, 9621)
            Campo(Of ComboBox)(tela, "cmb_Tipo_Movimento").SelectedIndex = 2
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/06/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "30/06/2025"
            tela.Gera_Arquivo_Sintegra()
            tela.Dispose()
            apagar()
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_50 = 0, X_REGISTRO_54 = 0 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
        End Using

        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt"))
        ' The 50s split by rate: 0 % gives total and base 8,50 with no ICMS, and 18 % gives total
        ' and base 48,00 with ICMS 8,64. In each 54 the discount field holds the item's own
        ' discount or its share (2,00 and 0,50), and the base is the total less it. Situation "00"
        ' is written as 000.
        Assert.Equal({"5022333444000105ISENTO        20250610SP551  000961" & "5102P" & "0000000000850" & "0000000000850" & "0000000000000" & "0000000000000" & "0000000000000" & "0000N",
                      "5022333444000105ISENTO        20250610SP551  000961" & "5102P" & "0000000004800" & "0000000004800" & "0000000000864" & "0000000000000" & "0000000000000" & "1800N",
                      "5422333444000105551  000961" & "5102" & "000" & "001" & "00000000000020" & "00000004000" & "000000005000" & "000000000200" & "000000004800" & "000000000000" & "000000000000" & "1800",
                      "5422333444000105551  000961" & "5102" & "000" & "002" & "00000000000001" & "00000002000" & "000000000900" & "000000000050" & "000000000850" & "000000000000" & "000000000000" & "0000"},
                     linhas.Where(Function(l) l.StartsWith("50") OrElse l.StartsWith("54")).OrderBy(Function(l) l))
        ' The 90 counts two 50s and two 54s.
        Assert.StartsWith("9011222333000181ISENTO        50" & "00000002" & "54" & "00000002", linhas.Last())
    End Sub

    ' Record 74 on: the products moved in December 2019 (a coupon of two items) give each its stock
    ' and its value at the period's end from the kardex (the last balance and average cost up to
    ' that day), with the owner code 1 and the branch's UF; a product without stock gives none.
    <Fact>
    Public Sub Exportacao_Inventario_GravaRegistro74()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra_74")
        Using New FechaMensagens
            Dim tela = AbrirTela(pasta)
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_74 = 1 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
            Dim apagar = Sub()
                Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL IN (?, ?, ?)", 9401, 9402, 9403)
                Executar("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL IN (?, ?, ?)", 9401, 9402, 9403)
                Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE WHERE CD_MATERIAL IN (?, ?, ?)", 9401, 9402, 9403)
                Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO WHERE CD_MATERIAL IN (?, ?, ?)", 9401, 9402, 9403)
                Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = ?", 9401)
                Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = ?", 9401)
            End Sub
            apagar()
            ' These products have no NCM; the 74 doesn't need one.
            Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, AL_IPI, AL_ICMS_DENTRO_UF, NR_PERCENTUAL_RED_ICMS, VL_VENDA) VALUES " &
                     "(?, 'CAFE 94', 1, 0, 18, 0, 12.5), (?, 'ACUCAR 94', 1, 0, 18, 0, 4), (?, 'SAL 94', 1, 0, 18, 0, 2)", 9401, 9402, 9403)
            ' The current stock figures (8 at 7,00, 3 at 2,50) differ from the kardex on purpose.
            ' The expected 74s match the kardex as of the inventory day, not these rows.
            Executar("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL, VL_CUSTO_MEDIO) VALUES (1, 1, ?, 8, 7), (1, 1, ?, 3, 2.5), (1, 1, ?, 0, 1)", 9401, 9402, 9403)
            ' Product 9401 has balances 12, 10, and then 8 dated after the inventory day, so the
            ' last row up to that day gives 10. Product 9402's balance is 4. Product 9403's
            ' balance is 0, so it gives no 74.
            Executar("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, CD_CONTADOR, DT_LANCAMENTO, NR_SALDO) VALUES " &
                     "(1, 1, ?, 1, '2019-12-02', 12), (1, 1, ?, 2, '2019-12-20', 10), (1, 1, ?, 3, '2020-01-10', 8), (1, 1, ?, 1, '2019-12-02', 4), (1, 1, ?, 1, '2019-12-02', 0)", 9401, 9401, 9401, 9402, 9403)
            ' Product 9401's average cost goes from 6,00 to 6,25, and the last value up to the day
            ' is 6,25. Product 9402's is 2,50.
            Executar("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_CUSTO (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, CD_CONTADOR, DT_LANCAMENTO, VL_CUSTO_MEDIO) VALUES " &
                     "(1, 1, ?, 1, '2019-12-02', 6), (1, 1, ?, 2, '2019-12-20', 6.25), (1, 1, ?, 1, '2019-12-02', 2.5), (1, 1, ?, 1, '2019-12-02', 1)", 9401, 9401, 9402, 9403)
            ' This coupon moves all three products inside the period, which is what puts them up
            ' for a 74.
            Executar("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, DT_LANCAMENTO, NR_CUPOM_FISCAL, CD_STATUS) VALUES (?, 1, 1, 1, '2019-12-20', 40, 2)", 9401)
            Executar("INSERT INTO DBO.TBL_PDV_ITENS (CD_PDV, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, NR_SITTRIBUTARIA_ECF, AL_ICMS) " &
                     "VALUES (?, 1, ?, 2, 12.5, 25, 'T', 18), (?, 2, ?, 1, 4, 4, 'T', 18), (?, 3, ?, 1, 2, 2, 'T', 18)", 9401, 9401, 9401, 9402, 9401, 9403)
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/12/2019"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/12/2019"
            ' The 74's date field repeats this inventory date, and the kardex is read up to it.
            Campo(Of TextBox)(tela, "txt_DtInventario").Text = "31/12/2019"
            tela.Gera_Arquivo_Sintegra()
            tela.Dispose()
            apagar()
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_74 = 0 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
        End Using

        Dim registros = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt")).Where(Function(l) l.StartsWith("74")).ToList()
        Assert.All(registros, Sub(linha) Assert.Equal(126, linha.Length))
        ' Product 9401 gives 10 units at 6,25, so 62,50 (0000000010000, 0000000006250). Product
        ' 9402 gives 4 at 2,50, so 10,00. Then come owner "1", fourteen zeros and fourteen spaces
        ' for the owner's ids, and the branch's UF SP.
        Assert.Equal({"7420191231" & "00000000009401" & "0000000010000" & "0000000006250" & "1" & "00000000000000" & Space(14) & "SP" & Space(45),
                      "7420191231" & "00000000009402" & "0000000004000" & "0000000001000" & "1" & "00000000000000" & Space(14) & "SP" & Space(45)}, registros)
    End Sub

    ' Records 61 and 61R on: two NFC-e coupons of 10/09/2025 on a till whose NFC-e series is model
    ' 65, series 1, give a 61 for each rate of that day (first and last coupon, totals, base, ICMS,
    ' the F item under other values) and a 61R for each product of the month; the fiscal-printer
    ' till 2's coupon of that day is no 61. The items are written as the till writes them, with no
    ' ICMS base or value: their rows give them (a T item's total and 18 % of it, none for the F item).
    <Fact>
    Public Sub Exportacao_CuponsNFCe_GravaRegistros61_61R()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra_61")
        Using New FechaMensagens
            Dim tela = AbrirTela(pasta)
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_61 = 1, X_REGISTRO_61R = 1 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
            Dim apagar = Sub()
                Executar("DELETE FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE CD_SERIE = ?", 9061)
                Executar("DELETE FROM DBO.TBL_PDV_IMPRESSORAS WHERE CD_IMPRESSORA = ?", 9061)
                Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN (?, ?, ?)", 9611, 9612, 9613)
                Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV IN (?, ?, ?)", 9611, 9612, 9613)
            End Sub
            apagar()
            ' The series' CD_SINTEGRA 65 and NR_SERIE_DANFE '1' give the "65" and "001" written in
            ' each 61.
            Executar("INSERT INTO DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS (CD_EMPRESA, CD_FILIAL, CD_SERIE, CD_SINTEGRA, DS_SERIE, DS_ESPECIE_NF, NR_SERIE_DANFE) VALUES (1, 1, ?, 65, 'NFC-E 1', 'NFCE', '1')", 9061)
            ' Till 9061 points its CD_SERIE_NFCE at that series; its coupons are expected as 61s,
            ' while till 2's are not.
            Executar("INSERT INTO DBO.TBL_PDV_IMPRESSORAS (CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, DS_IMPRESSORA, NR_CAIXA, CD_SERIE_NFCE) VALUES (?, 1, 1, 'CAIXA 61', 61, ?)", 9061, 9061)
            ' Coupons 501 and 502 are on till 9061 at different hours of the same day, and both
            ' land in the same 61 date. Coupon 503 is on till 2.
            Executar("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, CD_STATUS, DT_CUPOM_FISCAL, NR_CUPOM_FISCAL) VALUES " &
                     "(?, ?, 1, 1, 2, '2025-09-10 10:00:00', 501), (?, ?, 1, 1, 2, '2025-09-10 18:30:00', 502), (?, 2, 1, 1, 2, '2025-09-10 12:00:00', 503)", 9611, 9061, 9612, 9061, 9613)
            ' Coupon 501 has 2 of 9611 for 20,00 (T, 18 %). Coupon 502 has one 9611 for 10,00 (T)
            ' and one 9612 for 5,00 (F). Coupon 503 has one 9611. No base or ICMS column is
            ' filled.
            Executar("INSERT INTO DBO.TBL_PDV_ITENS (CD_PDV, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL, VL_DESCONTO_ITEM, NR_SITTRIBUTARIA_ECF, AL_ICMS) VALUES " &
                     "(?, 1, 9611, 2, 20, 0, 'T', 18), (?, 1, 9611, 1, 10, 0, 'T', 18), (?, 2, 9612, 1, 5, 0, 'F', 0), (?, 1, 9611, 1, 10, 0, 'T', 18)", 9611, 9612, 9612, 9613)
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/09/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "30/09/2025"
            tela.Gera_Arquivo_Sintegra()
            tela.Dispose()
            apagar()
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_61 = 0, X_REGISTRO_61R = 0 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
        End Using

        ' Both lists are sorted, so only content is compared, not write order.
        Dim registros = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt")).Where(Function(l) l.StartsWith("61")).OrderBy(Function(l) l).ToList()
        Assert.All(registros, Sub(linha) Assert.Equal(126, linha.Length))
        ' At 18 % the range is coupons 501–502, with total and base 30,00 and ICMS 5,40 (18 % of
        ' 30,00). The F rate appears only on 502, so first and last are both 000502, and its 5,00
        ' goes under other values with rate 0000. The 61Rs give 9611 quantity 3 and 30,00, and
        ' 9612 quantity 1 with base 0. Coupon 503's 10,00 appears nowhere.
        Assert.Equal({"61" & Space(28) & "20250910" & "65" & "001" & "  " & "000501" & "000502" & "0000000003000" & "0000000003000" & "000000000540" & "0000000000000" & "0000000000000" & "1800" & " ",
                      "61" & Space(28) & "20250910" & "65" & "001" & "  " & "000502" & "000502" & "0000000000500" & "0000000000000" & "000000000000" & "0000000000000" & "0000000000500" & "0000" & " ",
                      "61R092025" & "00000000009611" & "0000000003000" & "0000000000003000" & "0000000000003000" & "1800" & Space(54),
                      "61R092025" & "00000000009612" & "0000000001000" & "0000000000000500" & "0000000000000000" & "0000" & Space(54)}.OrderBy(Function(l) l).ToList(), registros)
    End Sub

    ' Record 70 on: a CT-e bought (model 57; the goods note of the same supplier is no transport
    ' document and stays out) and a CT-e issued give each a 70 with the sender, model, series,
    ' number, CFOP, values, freight type and cancel flag; the two invoices the issued CT-e carries
    ' give each a 71 with the service taker and the invoice's sender, model, series, number and total.
    <Fact>
    Public Sub Exportacao_Conhecimentos_GravaRegistros70_71()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra_70")
        Using New FechaMensagens
            Dim tela = AbrirTela(pasta)
            ' Only 70 is turned on; the 71s below come with it.
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_70 = 1 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
            Dim apagar = Sub()
                Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA IN (?, ?)", 9701, 9702)
                Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA IN (?, ?)", 9701, 9702)
                Executar("DELETE FROM DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE_NOTAS_FISCAIS WHERE CD_CONHECIMENTO = ?", 9703)
                Executar("DELETE FROM DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE WHERE CD_CONHECIMENTO = ?", 9703)
            End Sub
            apagar()
            ' Entry 9701 is a model 57 document numbered 1234567, with total and base 150,00.
            ' Entry 9702 is a model 55 goods note from the same supplier and must give no 70.
            Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, DT_ENTRADA, CD_SINTEGRA, DS_SERIE, NR_DOCUMENTO, VL_TOTAL, VL_BASE_ICMS, CD_FRETE, CD_STATUS) VALUES " &
                     "(?, 1, 1, 4, '2025-08-12', 57, '1', 1234567, 150, 150, 1, 1), (?, 1, 1, 4, '2025-08-12', 55, '1', 4321, 900, 900, 1, 1)", 9701, 9702)
            ' The CT-e's single item holds the ICMS of 18,00 that its 70 reports.
            Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (CD_ENTRADA, CD_ITEM, VL_TOTAL, VL_BASE_ICMS, VL_ICMS) VALUES (?, 1, 150, 150, 18)", 9701)
            ' The issued CT-e has sender entity 6, recipient entity 4, series '1', number 77, CFOP
            ' 5.353, total and base 80,00, ICMS 9,60, freight type 2 and status 4.
            Executar("INSERT INTO DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE (CD_CONHECIMENTO, CD_EMPRESA, CD_FILIAL, DT_EMISSAO, CD_REMETENTE, CD_DESTINATARIO, NR_SERIE, NR_CONHECIMENTO, DS_CFOP, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, CD_FRETE, CD_STATUS) " &
                     "VALUES (?, 1, 1, '2025-08-20', 6, 4, '1', 77, '5.353', 80, 80, 9.6, 2, 4)", 9703)
            ' The two carried invoices give a punctuated CPF with no IE, UF RJ, model 55, series
            ' '2', numbers 311 and 312, and totals 1000,00 and 250,50.
            Executar("INSERT INTO DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE_NOTAS_FISCAIS (CD_CONHECIMENTO, CD_ITEM, NR_CPFCNPJ, NR_IE, DS_UF, DT_EMISSAO, CD_SINTEGRA, DS_SERIE, NR_DOCUMENTO, VL_TOTAL) VALUES " &
                     "(?, 1, '529.982.247-25', '', 'RJ', '2025-08-19', 55, '2', 311, 1000), (?, 2, '529.982.247-25', '', 'RJ', '2025-08-19', 55, '2', 312, 250.5)", 9703, 9703)
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/08/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/08/2025"
            tela.Gera_Arquivo_Sintegra()
            tela.Dispose()
            apagar()
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_70 = 0 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
        End Using

        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt"))
        ' The bought CT-e's seven-digit number appears as its last six digits, 234567, with CFOP
        ' 0000, its item's values, freight 1 and "N". The issued CT-e gives the sender's CPF
        ' digits padded to 14 (00052998224725), CFOP 5353, ICMS 9,60, freight 2 and "S" for status
        ' 4.
        Dim registros = linhas.Where(Function(l) l.StartsWith("70") OrElse l.StartsWith("71")).ToList()
        Assert.All(registros, Sub(linha) Assert.Equal(126, linha.Length))
        ' Each 71 opens with the recipient's ids and the CT-e's date, UF, model, series and
        ' number. It follows with the invoice's UF, CPF, fourteen spaces for the empty IE, date,
        ' model, series padded to 3, number and a 14-digit total (250,50 → 00000000025050).
        Assert.Equal({"7022333444000105ISENTO        20250812SP571  234567" & "0000" & "0000000015000" & "00000000015000" & "00000000001800" & "00000000000000" & "00000000000000" & "1N",
                      "7000052998224725ISENTO        20250820SP571  000077" & "5353" & "0000000008000" & "00000000008000" & "00000000000960" & "00000000000000" & "00000000000000" & "2S",
                      "7122333444000105ISENTO        20250820SP571  000077" & "RJ" & "00052998224725" & Space(14) & "20250819" & "55" & "2  " & "000311" & "00000000100000" & Space(12),
                      "7122333444000105ISENTO        20250820SP571  000077" & "RJ" & "00052998224725" & Space(14) & "20250819" & "55" & "2  " & "000312" & "00000000025050" & Space(12)}, registros)
        ' Record 90 counts both 70s, the bought CT-e's and the issued one's.
        Assert.Contains("70" & "00000002", linhas.First(Function(l) l.StartsWith("90")))
    End Sub

    ' Records 85 and 86 on: two export sales notes of July 2025 (model 55, series 1), each with its
    ' export declaration, give each an 85 with the declaration, export registration, bill of lading,
    ' country and the note, and their exported items each an 86 with the client, product, quantity
    ' and values.
    <Fact>
    Public Sub Exportacao_NotasDeExportacao_GravaRegistros85_86()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra_85")
        Using New FechaMensagens
            Dim tela = AbrirTela(pasta)
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_85 = 1, X_REGISTRO_86 = 1 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
            Dim apagar = Sub()
                ' The four tables are cleared children first, export items before note headers.
                For Each tabela In {"TBL_NOTAS_FATURAMENTO_ITENS_EXPORTACAO", "TBL_NOTAS_FATURAMENTO_EXPORTACAO", "TBL_NOTAS_FATURAMENTO_ITENS", "TBL_NOTAS_FATURAMENTO"}
                    Executar("DELETE FROM DBO." & tabela & " WHERE CD_LANCAMENTO IN (?, ?)", 9851, 9852)
                Next
            End Sub
            apagar()
            For Each nota In {9851, 9852}
                ' Each note has client 6, document nota − 8900 (951, 952), series '1', model 55
                ' and a header total of 25,00.
                Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, DT_LANCAMENTO, DT_EMISSAO, NR_DOCUMENTO, NR_SERIE_NF, CD_SINTEGRA, VL_TOTAL, CD_STATUS) " &
                         "VALUES (?, 1, 1, 6, '2025-07-15', '2025-07-15', ?, '1', 55, 25, 2)", nota, nota - 8900)
                ' Item 1's product is the note's code, with quantity nota − 9849 (2 and 3) at
                ' 12,50 under CFOP 7.101, so the item totals are 25,00 and 37,50.
                Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_CFOP) VALUES (?, 1, 1, 1, ?, ?, 12.5, ?, '7.101')",
                         nota, nota, nota - 9849, (nota - 9849) * 12.5)
                ' The declaration is "25" & nota (259851). The nature is nota − 9851, storing 0
                ' and 1. The registration is "2512345" & nota. The bill of lading, its type 01 and
                ' country 249 are the same for both notes.
                Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_EXPORTACAO (CD_LANCAMENTO, NR_DECLARACAO, DT_DECLARACAO, DS_NATUREZA_EXPORTACAO, NR_REGISTRO_EXPORTACAO, DT_REGISTRO_EXPORTACAO, NR_CONHECIMENTO_EMBARQUE, " &
                         "DT_CONHECIMENTO_EMBARQUE, DS_TIPO_CONHECIMENTO_EMBARQUE, CD_PAIS_DESTINO, DT_AVERBACAO_DECLARACAO_EXPORTACAO) VALUES (?, ?, '2025-07-14', ?, ?, '2025-07-13', 'BL2025071', '2025-07-16', '01', 249, '2025-07-20')",
                         nota, "25" & nota, nota - 9851, "2512345" & nota)
                ' The item's export row carries the same registration and date that its 86
                ' repeats.
                Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS_EXPORTACAO (CD_LANCAMENTO, CD_ITEM_NF, NR_REGISTRO_EXPORTACAO, DT_REGISTRO_EXPORTACAO) VALUES (?, 1, ?, '2025-07-13')", nota, "2512345" & nota)
            Next
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/07/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/07/2025"
            tela.Gera_Arquivo_Sintegra()
            tela.Dispose()
            apagar()
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_85 = 0, X_REGISTRO_86 = 0 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
        End Using

        Dim registros = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt")).Where(Function(l) l.StartsWith("85") OrElse l.StartsWith("86")).ToList()
        Assert.All(registros, Sub(linha) Assert.Equal(126, linha.Length))
        ' The 85s give the declaration padded to 11 (00000259851), the stored natures 0 and 1
        ' written as 1 and 2, the registration padded to 12, the bill of lading padded to 16 and
        ' country 0249. The 86s give quantities 2 and 3 with three decimals, unit 12,50, and item
        ' totals 25,00 and 37,50; the second differs from the header's 25,00.
        Assert.Equal({"85" & "00000259851" & "20250714" & "1" & "025123459851" & "20250713" & "BL2025071".PadRight(16) & "20250716" & "01" & "0249" & "00000000" & "20250720" & "000951" & "20250715" & "55" & "001" & Space(19),
                      "85" & "00000259852" & "20250714" & "2" & "025123459852" & "20250713" & "BL2025071".PadRight(16) & "20250716" & "01" & "0249" & "00000000" & "20250720" & "000952" & "20250715" & "55" & "001" & Space(19),
                      "86" & "025123459851" & "20250713" & "00052998224725" & "ISENTO        " & "SP" & "000951" & "20250715" & "55" & "001" & "00000000009851" & "00000002000" & "000000001250" & "000000002500" & "0" & Space(5),
                      "86" & "025123459852" & "20250713" & "00052998224725" & "ISENTO        " & "SP" & "000952" & "20250715" & "55" & "001" & "00000000009852" & "00000003000" & "000000001250" & "000000003750" & "0" & Space(5)}, registros)
    End Sub

    ' An empty period is refused: the dates are flagged, the warning is shown and no file is
    ' written.
    <Fact>
    Public Sub Exportacao_SemPeriodo_NaoGravaArquivo()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra_vazio")
        Using mensagens As New FechaMensagens
            Dim tela = AbrirTela(pasta)
            ' Both dates are left blank, which the screen must refuse before writing anything.
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = ""
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = ""
            tela.Gera_Arquivo_Sintegra()

            ' The messages are read from the ErrorProvider that AbrirTela placed in Variaveis, one
            ' for each date box.
            Assert.Equal("A Data Inicial é Obrigatória.", Variaveis.ErrorProvider.GetError(Campo(Of TextBox)(tela, "txt_DtInicial")))
            Assert.Equal("A Data Final é Obrigatória.", Variaveis.ErrorProvider.GetError(Campo(Of TextBox)(tela, "txt_DtFinal")))
            ' Exactly one message is expected to have been closed: the warning about the dates.
            Assert.Equal(1, mensagens.Fechadas)
            tela.Dispose()
        End Using
        ' Directory.GetFiles throws when the folder doesn't exist, so this expects the folder
        ' removed in AbrirTela to be present again and empty.
        Assert.Empty(Directory.GetFiles(pasta))
    End Sub

    ' Purchases (Entradas): a goods note bought (model 55) gives a 50 with the items' CFOP and the
    ' note's model, and its item a 54 with the item's CFOP and tax situation; a CT-e bought (model
    ' 57), a transport document, gives no 50.
    <Fact>
    Public Sub Exportacao_NotasDeCompra_GravaRegistros50_54ComCfopSituacaoEModelo()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra_compras")
        Using New FechaMensagens
            Dim tela = AbrirTela(pasta)
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_50 = 1, X_REGISTRO_54 = 1 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
            Dim apagar = Sub()
                             Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA IN (?, ?)", 9291, 9292)
                             Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA IN (?, ?)", 9291, 9292)
                         End Sub
            apagar()
            ' Entry 9291 is a model 55 goods note numbered 2929, with total, base and goods of
            ' 200,00. Entry 9292 is a model 57 CT-e numbered 2930, total 50,00, which must give
            ' neither a 50 nor a 54.
            Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, DT_ENTRADA, CD_SINTEGRA, DS_SERIE, NR_DOCUMENTO, VL_TOTAL, VL_BASE_ICMS, VL_MATERIAIS, CD_FRETE, CD_STATUS) VALUES " &
                     "(?, 1, 1, 4, '2025-09-12', 55, '1', 2929, 200, 200, 200, 1, 2), (?, 1, 1, 4, '2025-09-13', 57, '1', 2930, 50, 50, 50, 1, 2)", 9291, 9292)
            ' Entry 9291's item is product 1 under CFOP 1.102 with situation '000': 4 units at 12
            ' %, base 200,00, ICMS 24,00. Entry 9292's item has no product and CFOP 1.353.
            Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (CD_ENTRADA, CD_ITEM, CD_MATERIAL, DS_CFOP, CD_SITTRIBUTARIA, NR_QUANTIDADE, AL_ICMS, VL_TOTAL, VL_DESCONTO, VL_BASE_ICMS, VL_ICMS, " &
                     "VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_IPI) VALUES (?, 1, 1, '1.102', '000', 4, 12, 200, 0, 200, 24, 0, 0, 0), (?, 1, NULL, '1.353', '000', 1, 12, 50, 0, 50, 6, 0, 0, 0)", 9291, 9292)
            ' Index 1 exports purchases only.
            Campo(Of ComboBox)(tela, "cmb_Tipo_Movimento").SelectedIndex = 1
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/09/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "30/09/2025"
            tela.Gera_Arquivo_Sintegra()
            tela.Dispose()
            apagar()
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_50 = 0, X_REGISTRO_54 = 0 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
        End Using

        ' Not sorted: exactly these two lines are expected, the 50 before the 54.
        Dim registros = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt")).Where(Function(l) l.StartsWith("50") OrElse l.StartsWith("54")).ToList()
        ' The 50 takes model 55, the item's CFOP 1102, "T", total and base 200,00, ICMS 24,00 and
        ' rate 1200. The 54 gives item 001, product 00000000000001, quantity 4,000, total and base
        ' 200,00 and rate 1200.
        Assert.Equal({"5022333444000105ISENTO        20250912SP551  0029291102T000000002000000000000200000000000002400000000000000000000000000001200N",
                      "5422333444000105551  0029291102000001" & "00000000000001" & "00000004000" & "000000020000" & "000000000000" & "000000020000" & "000000000000" & "000000000000" & "1200"}, registros)
    End Sub

End Class

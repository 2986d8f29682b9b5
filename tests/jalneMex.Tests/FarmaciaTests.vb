' Drives the pharmacy export end to end. Each test sets the shared Variaveis state, seeds rows
' under its own codes (9701 to 9703), and fills the screen and clicks Executar through Exportar.
' It then removes its rows in a Finally block and reads Saidas.txt from the emptied folder,
' comparing its fixed-width records. Exportar returns the number of boxes counted around the click
' alone, which the first test uses to tell a clean run from one that raised an error box. The
' second test cuts each line's sequence prefix and sorts, so it depends only on the discount
' records' content.
Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' The pharmacy export (FARMACIAS SESI, option Saidas) of company 1, branch 1, run on PostgreSQL
' through the ADODB stand-in, as a user runs it: frm_Exportar_Outros, the file type, Executar.
Public Class FarmaciaTests

    Public Sub New()
        ' pt-BR makes the dd/MM/yyyy period typed into the screen read day first, whatever culture
        ' the test machine runs under.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ''' <summary>
    ''' Clears every row code 9701 can leave, installments and items before their note, then the
    ''' material and the entity, and sets company 1's CD_MODELO back to null. It runs both before
    ''' seeding and in Finally, so a failed run still leaves nothing behind.
    ''' </summary>
    Private Shared Sub Limpar()
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_PARCELAS WHERE CD_LANCAMENTO = ?", 9701)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 9701)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9701)
        Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = ?", 9701)
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9701)
        ' The first test sets CD_MODELO to 55, which record 02 ends with as 055; this returns
        ' company 1 to no model for the other tests.
        Executar("UPDATE DBO.TBL_EMPRESAS SET CD_MODELO = NULL WHERE CD_EMPRESA = ?", 1)
    End Sub

    ' The screen's steps into an empty folder: company 1, branch 1, the period, FARMACIAS SESI with
    ' Saidas, Executar. Returns how many message boxes the run showed.
    Private Shared Function Exportar(pasta As String, inicio As String, fim As String) As Integer
        ' Delete then recreate, so the Saidas.txt read later can only come from this run.
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Directory.CreateDirectory(pasta)
        ' Fechadas is read just before the click and again after it, so boxes raised while the
        ' screen was opened and filled are left out of the result.
        Using mensagens As New FechaMensagens
            Dim tela As New frm_Exportar_Outros
            ' Shown first, so the form's Load runs before the boxes are filled and cannot
            ' overwrite what is typed into them.
            tela.Show()
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
            Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
            Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = inicio
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = fim
            Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = 1
            Campo(Of CheckedListBox)(tela, "ckd_Opcoes").SetItemChecked(0, True)
            Dim abertas = mensagens.Fechadas
            ' PerformClick raises the button's Click on this thread and returns when the handler
            ' does, so the file is written and its boxes counted before the next line.
            Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
            ' Closed and disposed inside the Using, before the count is taken, so no form of this
            ' run is left open for the next test.
            tela.Close()
            tela.Dispose()
            ' Example: 2 closed before the click and 3 after give 1, the value the first test
            ' expects.
            Return mensagens.Fechadas - abertas
        End Using
    End Function

    ' April 2023: note 4321 to a CPF customer, 2 x 619.78 with a discount of 5 (18% ICMS), one
    ' installment. Header 01 (the branch's CNPJ, the server's date), the note 02 and its discount
    ' 03, the item 04 and its discount 05, the installment 06, the trailer 99 with the total and
    ' the counts; values are rounded to whole numbers.
    <Fact>
    Public Sub Exportacao_NotaComItemEParcela_GravaRegistrosDoArquivoSaidas()
        ' Variaveis is shared program state: the connection, status label, error provider, company
        ' and branch are all set before Limpar or the screen runs.
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Empresa = 1
        Variaveis.Codigo_Filial = 1

        ' Removes any rows a failed earlier run left under 9701 before inserting them again.
        Limpar()
        Executar("UPDATE DBO.TBL_EMPRESAS SET CD_MODELO = ? WHERE CD_EMPRESA = ?", 55, 1)
        ' The punctuated CPF comes out in records 02 and 03 as digits only, padded to 14:
        ' 00012345678909.
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ) VALUES (?, ?, ?)", 9701, "CLIENTE FARMACIA", "123.456.789-09")
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_CODBARRA) VALUES (?, ?, ?)", 9701, "DIPIRONA 500MG", "7891234567895")
        ' Record 02 rounds to whole numbers: total 1234.56 gives 1235, products 1239.56 give 1240;
        ' base 1000, ICMS 180 and discount 5 stay as they are.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, NR_DOCUMENTO, DT_EMISSAO, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, " &
                 "VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_IPI, VL_PRODUTOS, VL_DESCONTO) VALUES (9701, 1, 1, 9701, 4321, '2023-04-12', 1234.56, 1000, 180, 0, 0, 0, 1239.56, 5)")
        ' Item: quantity 2, unit 619.78 rounds to 620, total 1239.56 to 1240, and CFOP 5.102 is
        ' written without its dot as 5102.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, AL_ICMS, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_ICMS_SUBST, DS_CFOP, " &
                 "AL_MARGEM_SUBST, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, AL_IPI, VL_IPI, VL_DESCONTO_RATEADO) VALUES (9701, 1, 9701, 18, 2, 619.78, 1239.56, 0, '5.102', 0, 1000, 0, 180, 0, 0, 5)")
        ' One installment, number 01, due 12/05/2023, written as 1235.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_PARCELAS (CD_LANCAMENTO, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA) VALUES (9701, 1, '2023-05-12', 1234.56)")

        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_farmacia")
        Try
            ' The confirmation only (an error would add its own box).
            Assert.Equal(1, Exportar(pasta, "01/04/2023", "30/04/2023"))
        Finally
            ' In Finally so the seeded rows go even when the export or the assertion throws; the
            ' file stays on disk and is read afterwards.
            Limpar()
        End Try

        ' Key repeated in records 02 to 06: the note number padded to 6 digits, then its emission
        ' date as ddMMyyyy.
        Dim nota = "004321" & "12042023"
        Dim cliente = "00012345678909"
        ' A zero money field: 17 digits, the width every value in these records takes.
        Dim zero = "00000000000000000"
        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "Saidas.txt"))
        ' Every line opens with a 6-digit sequence and a 2-digit record type; the header's date is
        ' compared with Date.Today formatted ddMMyyyy, so the test holds on whatever day it runs.
        Assert.Equal({"000001" & "01" & "11222333000181" & Format(Date.Today, "ddMMyyyy"),
                      "000002" & "02" & nota & cliente & Space(6) & "00000000000001235" & "00000000000001000" & "00000000000000180" & zero & zero & zero &
                          "00000000000001240" & "00000000000001235" & "00000000000000005" & zero & "055",
                      "000003" & "03" & nota & cliente & "D" & "DESCONTO       " & "00000000000000005",
                      "000004" & "04" & nota & "00000000009701" & "07891234567895" & "T" & "00018" & "0000000002" & "00000000000000620" & zero & zero &
                          "00000000000000620" & "00000000000001240" & "00000000000000620" & zero & "5102" & "000000000000" &
                          "00000000000001000" & zero & "00000000000000180" & "0000000" & zero,
                      "000005" & "05" & nota & "00000000009701" & "07891234567895" & "D" & "DESCONTO       " & "00000000000000005",
                      "000006" & "06" & nota & "01" & "12052023" & "00000000000001235",
                      "000007" & "99" & "00000000000001235" & "000001" & "000001" & "000001" & "000001"}, linhas)
    End Sub

    ' May 2023: notes 4331 and 4332 to two customers, each with a discount: each discount 03 carries
    ' its own note's customer.
    <Fact>
    Public Sub Exportacao_DescontosDeDoisClientes_GravaOClienteDeCadaNota()
        ' Company and branch codes in Variaveis are not set here; Exportar types both into the
        ' screen.
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        ' A cleanup for this test's own codes: only notes and entities are seeded, so no items,
        ' installments or materials need deleting.
        Dim limpar = Sub()
                         Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO IN (?, ?)", 9702, 9703)
                         Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE IN (?, ?)", 9702, 9703)
                         Executar("UPDATE DBO.TBL_EMPRESAS SET CD_MODELO = NULL WHERE CD_EMPRESA = ?", 1)
                     End Sub
        limpar()
        Executar("UPDATE DBO.TBL_EMPRESAS SET CD_MODELO = ? WHERE CD_EMPRESA = ?", 55, 1)
        ' The CPF and the CNPJ become 00012345678909 and 44555666000107, digits only, 14 wide.
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ) VALUES (9702, 'CLIENTE A', '123.456.789-09'), (9703, 'CLIENTE B', '44.555.666/0001-07')")
        ' Discounts 5 and 10 on products of 100 each, against note totals of 95 and 90.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, NR_DOCUMENTO, DT_EMISSAO, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, " &
                 "VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_IPI, VL_PRODUTOS, VL_DESCONTO) VALUES (9702, 1, 1, 9702, 4331, '2023-05-10', 95, 0, 0, 0, 0, 0, 100, 5), " &
                 "(9703, 1, 1, 9703, 4332, '2023-05-11', 90, 0, 0, 0, 0, 0, 100, 10)")

        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_farmacia_descontos")
        Try
            ' The message count is not checked; only the discount records are compared.
            Exportar(pasta, "01/05/2023", "31/05/2023")
        Finally
            limpar()
        End Try

        ' Substring(6) drops the sequence number, so the records match at whatever position they
        ' are written; the ordinal sort then puts note 004331 ahead of 004332.
        Assert.Equal({"03" & "004331" & "10052023" & "00012345678909" & "D" & "DESCONTO       " & "00000000000000005",
                      "03" & "004332" & "11052023" & "44555666000107" & "D" & "DESCONTO       " & "00000000000000010"},
                     File.ReadAllLines(Path.Combine(pasta, "Saidas.txt")).Select(Function(l) l.Substring(6)).Where(Function(l) l.StartsWith("03")).OrderBy(Function(l) l, StringComparer.Ordinal))
    End Sub

End Class

' Drives two import screens end to end against a live database. Each test writes a sample file to
' the temp folder, clears the rows it will count, fills the screen's controls and runs its
' Executar handler, then reads the stored rows back through the shared ADODB connection in
' Variaveis.CnBanco. The extrato runs are wrapped in FechaMensagens, whose Fechadas and Textos the
' tests check. The SITEF run uses a timer that answers modal dialogs with Yes. The pt-BR culture
' set before each run governs how the screens parse numbers and how the read-back values turn into
' text.
Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' frm_Importar_Extrato_Bancario's OFX import into TBL_FINANCEIRO_EXTRATO_BANCARIO, run as its Executar
' button runs it, for the seed's company 1, branch 1 and cash account 1.
Public Class ExtratoBancarioTests

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test here starts with its own open
    ''' connection and its own status label, error provider and user code in the shared Variaveis
    ''' globals that the screens read.
    ''' </summary>
    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Usuario = 1
    End Sub

    ' Two movements of October 2025 whose FITIDs are text: each is kept with its date, value,
    ' nature, document (CHECKNUM) and FITID.
    <Fact>
    Public Sub ImportacaoOFX_GravaCadaMovimentoComSeuFITID()
        ' Every OFX test rewrites this same temp path, so each one writes its file before
        ' importing.
        Dim arquivo = Path.Combine(Path.GetTempPath(), "jalneMex_extrato.ofx")
        File.WriteAllLines(arquivo, {"OFXHEADER:100", "<OFX>", "<BANKMSGSRSV1>", "<STMTTRNRS>", "<STMTRS>", "<BANKACCTFROM>",
            "<BANKID>0341", "<ACCTID>12345-6", "</BANKACCTFROM>", "<BANKTRANLIST>", "<DTSTART>20251001", "<DTEND>20251031",
            "<STMTTRN>", "<TRNTYPE>CREDIT", "<DTPOSTED>20251010", "<TRNAMT>150.25", "<FITID>ABC-2025-0001", "<CHECKNUM>0001001", "<MEMO>DEPOSITO", "</STMTTRN>",
            "<STMTTRN>", "<TRNTYPE>DEBIT", "<DTPOSTED>20251015", "<TRNAMT>-40.10", "<FITID>ABC-2025-0002", "<CHECKNUM>0001002", "<MEMO>TARIFA", "</STMTTRN>",
            "</BANKTRANLIST>", "</STMTRS>", "</STMTTRNRS>", "</BANKMSGSRSV1>", "</OFX>"})
        ' Clearing every row of account 1 first makes the later RecordCount of 2 count only this
        ' file's movements.
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO WHERE CD_CONTA_CORRENTE = ?", 1)

        Using mensagens As New FechaMensagens
            Dim tela As New frm_Importar_Extrato_Bancario
            Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
            Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
            Campo(Of TextBox)(tela, "txt_Conta_Corrente").Text = "1"
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = arquivo
            Campo(Of ComboBox)(tela, "cmb_Tipo_Arquivo").SelectedIndex = 0
            Campo(Of ComboBox)(tela, "cmb_Verificar_ContaCorrente").SelectedIndex = 0
            Campo(Of ComboBox)(tela, "cmb_Importar_Reg_Duplicados").SelectedIndex = 0
            ' The private handler is called by reflection with a Nothing sender, so it runs
            ' without the form being shown; Importar below clicks the toolbar item instead.
            tela.GetType().GetMethod("btn_Executar_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tela, {Nothing, EventArgs.Empty})
            Assert.Equal(1, mensagens.Fechadas)
        End Using

        Dim extrato As New ADODB.Recordset
        ' A client-side cursor makes ADO fill RecordCount with the real row count, where a default
        ' server-side forward-only cursor reports -1.
        extrato.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        extrato.Open("SELECT DT_LANCAMENTO, NR_DOCUMENTO, NR_IDENTIFICADOR, DS_NATUREZA_OPERACAO, VL_LANCAMENTO FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO WHERE CD_CONTA_CORRENTE = 1 ORDER BY DT_LANCAMENTO", Variaveis.CnBanco)
        ' Ordering by DT_LANCAMENTO puts the credit of 10 October first and the debit of 15
        ' October second, which the MoveNext below relies on.
        Assert.Equal(2, extrato.RecordCount)
        Assert.Equal(New Date(2025, 10, 10), CDate(extrato.Fields("DT_LANCAMENTO").Value))
        ' CHECKNUM 0001001 comes back as the number 1001, its leading zeros dropped.
        Assert.Equal(1001, CInt(extrato.Fields("NR_DOCUMENTO").Value))
        Assert.Equal("ABC-2025-0001", extrato.Fields("NR_IDENTIFICADOR").Value)
        Assert.Equal("C", extrato.Fields("DS_NATUREZA_OPERACAO").Value)
        ' Under pt-BR the comma is the decimal separator, yet the TRNAMT text 150.25 must still be
        ' stored as 150.25 and not 15025.
        Assert.Equal(150.25D, CDec(extrato.Fields("VL_LANCAMENTO").Value))
        extrato.MoveNext()
        Assert.Equal("ABC-2025-0002", extrato.Fields("NR_IDENTIFICADOR").Value)
        Assert.Equal("D", extrato.Fields("DS_NATUREZA_OPERACAO").Value)
        ' The debit's TRNAMT of -40.10 is stored as a positive 40.1, its sign carried by the D
        ' nature instead.
        Assert.Equal(40.1D, CDec(extrato.Fields("VL_LANCAMENTO").Value))
    End Sub

    ''' <summary>
    ''' Fills company, branch and account 1 and the file path, then clicks the toolbar's
    ''' btn_Executar item so the import runs through its Click event; tipoArquivo is the
    ''' cmb_Tipo_Arquivo index, left at 0 for the OFX files.
    ''' </summary>
    Private Shared Sub Importar(arquivo As String, Optional tipoArquivo As Integer = 0)
        Dim tela As New frm_Importar_Extrato_Bancario
        Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
        Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
        Campo(Of TextBox)(tela, "txt_Conta_Corrente").Text = "1"
        Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = arquivo
        Campo(Of ComboBox)(tela, "cmb_Tipo_Arquivo").SelectedIndex = tipoArquivo
        Campo(Of ComboBox)(tela, "cmb_Importar_Reg_Duplicados").SelectedIndex = 0
        Campo(Of ComboBox)(tela, "cmb_Verificar_ContaCorrente").SelectedIndex = 0
        Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
    End Sub

    ' A credit of 150.25 is stored as 150,25; importing the same file again finds it (document,
    ' account, date and amount) and adds nothing.
    <Fact>
    Public Sub ImportacaoOFX_GravaValorComDecimaisEIgnoraDuplicado()
        ' Only document 9001 of account 1 is removed, here and again at the end, so the account's
        ' other rows stay untouched.
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO WHERE CD_CONTA_CORRENTE = ? AND NR_DOCUMENTO = ?", 1, 9001)
        Dim arquivo = Path.Combine(Path.GetTempPath(), "jalneMex_extrato.ofx")
        ' This file omits the STMTRS wrappers and holds a single movement, FITID 777 and CHECKNUM
        ' 9001.
        File.WriteAllLines(arquivo, {"OFXHEADER:100", "<OFX>", "<BANKACCTFROM>", "<BANKID>001", "<ACCTID>12345-6", "</BANKACCTFROM>",
                                     "<BANKTRANLIST>", "<DTSTART>20240101", "<DTEND>20240131", "<STMTTRN>", "<TRNTYPE>CREDIT", "<DTPOSTED>20240115",
                                     "<TRNAMT>150.25", "<FITID>777", "<CHECKNUM>9001", "<MEMO>DEPOSITO", "</STMTTRN>", "</BANKTRANLIST>", "</OFX>"})
        Using New FechaMensagens
            Importar(arquivo)
            ' The single row counted below is what proves this second run over the same file added
            ' nothing.
            Importar(arquivo)
        End Using

        Dim linhas As New ADODB.Recordset
        linhas.Open("SELECT VL_LANCAMENTO, DS_NATUREZA_OPERACAO, DT_LANCAMENTO FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO WHERE CD_CONTA_CORRENTE = 1 AND NR_DOCUMENTO = 9001", Variaveis.CnBanco)
        Assert.Equal(1, linhas.RecordCount)
        Assert.Equal(150.25D, CDec(linhas.Fields("VL_LANCAMENTO").Value))
        Assert.Equal("C", linhas.Fields("DS_NATUREZA_OPERACAO").Value)
        ' A VB date literal is read as month/day/year whatever the culture, so this is 15 January
        ' 2024.
        Assert.Equal(#1/15/2024#, CDate(linhas.Fields("DT_LANCAMENTO").Value))
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO WHERE CD_CONTA_CORRENTE = ? AND NR_DOCUMENTO = ?", 1, 9001)
    End Sub

    ' A REAL/SANTANDER file (CNAB, 200 columns) whose last line is its one entry, with no trailer
    ' record: the import ends at the end of the file and keeps the entry's date, amount and nature.
    <Fact>
    Public Sub ImportacaoRealSantander_SemRegistroFinal_TerminaNoFimDoArquivo()
        ' All rows of account 1 go, so the count of 1 below is this file's entry alone.
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO WHERE CD_CONTA_CORRENTE = ?", 1)
        Dim arquivo = Path.Combine(Path.GetTempPath(), "jalneMex_extrato.ret")
        ' The entry is built field by field: 41 + 8 + 25 + 12 + 16 + 2 + 1 = 105 characters. The
        ' amount is split into 16 integer digits and 2 decimals, which the assertions read back as
        ' 150.25 with nature C.
        Dim entrada = "1".PadRight(41, "0"c) & "1001002 " & "DEPOSITO".PadRight(25) & "000123150124" & "0000000000000150" & "25" & "C"
        ' Padding the entry to 194 and appending the six-digit 000001 gives 200 columns, like the
        ' header line; no line follows, so the import has to stop at end of file.
        File.WriteAllLines(arquivo, {"0".PadRight(200), entrada.PadRight(194) & "000001"})

        Using mensagens As New FechaMensagens
            Importar(arquivo, 4)
            ' Textos must hold only the success text, so any extra message, an error included,
            ' fails the test.
            Assert.Equal({"Arquivo de Extrato importado com sucesso!"}, mensagens.Textos)
        End Using

        Dim linhas As New ADODB.Recordset
        linhas.Open("SELECT DT_LANCAMENTO, VL_LANCAMENTO, DS_NATUREZA_OPERACAO FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO WHERE CD_CONTA_CORRENTE = 1", Variaveis.CnBanco)
        Assert.Equal(1, linhas.RecordCount)
        Assert.Equal(#1/15/2024#, CDate(linhas.Fields("DT_LANCAMENTO").Value))
        Assert.Equal(150.25D, CDec(linhas.Fields("VL_LANCAMENTO").Value))
        Assert.Equal("C", linhas.Fields("DS_NATUREZA_OPERACAO").Value)
    End Sub

End Class

' frm_Importar_SITEF's import of a SITEF file into receivable titles, run as its Executar button
' runs it, its questions answered Yes.
Public Class SitefTests

    ' A credit and a debit card sale give a receivable title each with its instalment, in the
    ' wallet and payment form of its kind, and the closing message counts them.
    <Fact>
    Public Sub Importacao_GravaUmTituloPorVendaDoCartao()
        ' SitefTests has no constructor, so the test sets the culture and the Variaveis globals
        ' itself; pt-BR also shapes the decimal commas and dd/MM/yyyy dates expected below.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Dim arquivo = Path.Combine(Path.GetTempPath(), "jalneMex_sitef.txt")
        ' Amounts are in cents: 15025 becomes the 150,25 credit and 4010 the 40,10 debit. The
        ' seventh field ends up as NR_DOCUMENTO, and the eighth, 976001 and 976002, as the
        ' NR_SITEF_NSU used by the cleanup.
        File.WriteAllLines(arquivo, {"0;SITEF",
            "1;1;1;20251030;R1;X;97601;976001;15025;0;15025;20251130;1;C;0;0;0;0;0;0;14725",
            "1;1;1;20251030;R1;X;97602;976002;4010;0;4010;20251031;1;D;0;0;0;0;0;0;3990",
            "9"})
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Usuario = 1
        ' Instalments go first because their delete finds them through the titles' CD_LANCAMENTO;
        ' deleting the titles first would leave the subquery nothing to match.
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE NR_SITEF_NSU IN (976001, 976002))")
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE NR_SITEF_NSU IN (976001, 976002)")

        Dim mensagens As New List(Of String)
        ' A Windows Forms timer ticks on the UI thread, and a modal dialog keeps pumping messages,
        ' so the tick runs while the import waits on a question.
        Dim respostas As New Timer With {.Interval = 50}
        AddHandler respostas.Tick, Sub()
                                       For Each janela As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           If janela.Modal Then
                                               ' The private msgbox_text field is read by
                                               ' reflection, and the ?. adds Nothing for a modal
                                               ' form without that field; setting DialogResult then
                                               ' closes the dialog with Yes.
                                               mensagens.Add(CStr(janela.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(janela)))
                                               janela.DialogResult = DialogResult.Yes
                                           End If
                                       Next
                                   End Sub
        respostas.Start()
        Try
            Dim tela As New frm_Importar_SITEF
            ' Wallets and payment forms for credit, debit and the Diversos kind are all set to 1.
            For Each nome In {"txt_Empresa", "txt_Filial", "txt_Carteira", "txt_FormaPagamento", "txt_Carteira_Debito", "txt_Forma_Pagamento_Debito", "txt_Carteira_Diversos", "txt_Forma_Pagamento_Diversos"}
                Campo(Of TextBox)(tela, nome).Text = "1"
            Next
            Campo(Of TextBox)(tela, "txt_Cliente").Text = "2"
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = arquivo
            Campo(Of ComboBox)(tela, "cmb_AgruparLcto").SelectedIndex = 0
            Campo(Of ComboBox)(tela, "cmb_GeraTaxasCaixaDiario").SelectedIndex = 1
            tela.GetType().GetMethod("btn_Executar_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tela, {Nothing, EventArgs.Empty})
        Finally
            ' Stopping in Finally keeps the timer from ticking on after a failed import.
            respostas.Stop()
        End Try
        Dim titulos As New List(Of String)
        Dim gravados As New ADODB.Recordset
        gravados.Open("SELECT t.NR_DOCUMENTO, t.VL_CARTAO_CREDITO, t.VL_CARTAO_DEBITO, p.NR_PARCELA, p.VL_PARCELA, p.DT_VENCIMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER t " &
                      "JOIN DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS p ON p.CD_LANCAMENTO = t.CD_LANCAMENTO WHERE t.NR_SITEF_NSU IN (976001, 976002) ORDER BY t.NR_DOCUMENTO", Variaveis.CnBanco)
        Do Until gravados.EOF
            ' Value & "" turns a DBNull into an empty string, so the credit title's empty
            ' VL_CARTAO_DEBITO becomes the empty slot in 97601|150,2500||1|150,2500|30/11/2025.
            titulos.Add(String.Join("|", Enumerable.Range(0, gravados.Fields.Count).Select(Function(i) CStr(gravados.Fields(i).Value & ""))))
            gravados.MoveNext()
        Loop
        ' Cleanup runs before the assertions, so a failing assertion still leaves no titles
        ' behind.
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE NR_SITEF_NSU IN (976001, 976002))")
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE NR_SITEF_NSU IN (976001, 976002)")

        Assert.Equal({"97601|150,2500||1|150,2500|30/11/2025", "97602||40,1000|1|40,1000|31/10/2025"}, titulos)
        ' mensagens.Last() is the final dialog's text, the closing summary, which must count one
        ' credit line worth 150,25 and one debit line.
        Assert.Contains("Quantidade Linhas Crédito: 1" & vbCrLf & "Valor dos Lançamentos de Crédito: 150,25" & vbCrLf & "Quantidade Linhas Débito: 1", mensagens.Last())
    End Sub

End Class

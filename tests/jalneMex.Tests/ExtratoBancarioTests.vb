Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' The bank-statement import of an OFX file into account 1 of company 1, branch 1 (db/seed.sql), as
' frm_Importar_Extrato_Bancario's Executar button runs it, on PostgreSQL through the ADODB stand-in.
Public Class ExtratoBancarioTests

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    Private Shared Sub Importar(arquivo As String)
        Dim tela As New frm_Importar_Extrato_Bancario
        Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
        Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
        Campo(Of TextBox)(tela, "txt_Conta_Corrente").Text = "1"
        Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = arquivo
        Campo(Of ComboBox)(tela, "cmb_Tipo_Arquivo").SelectedIndex = 0
        Campo(Of ComboBox)(tela, "cmb_Importar_Reg_Duplicados").SelectedIndex = 0
        Campo(Of ComboBox)(tela, "cmb_Verificar_ContaCorrente").SelectedIndex = 0
        Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
    End Sub

    ' A credit of 150.25 is stored as 150,25; importing the same file again finds it (document,
    ' account, date and amount) and adds nothing.
    <Fact>
    Public Sub ImportacaoOFX_GravaValorComDecimaisEIgnoraDuplicado()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Usuario = 1
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO WHERE CD_CONTA_CORRENTE = ? AND NR_DOCUMENTO = ?", 1, 9001)
        Dim arquivo = Path.Combine(Path.GetTempPath(), "jalneMex_extrato.ofx")
        File.WriteAllLines(arquivo, {"OFXHEADER:100", "<OFX>", "<BANKACCTFROM>", "<BANKID>001", "<ACCTID>12345-6", "</BANKACCTFROM>",
                                     "<BANKTRANLIST>", "<DTSTART>20240101", "<DTEND>20240131", "<STMTTRN>", "<TRNTYPE>CREDIT", "<DTPOSTED>20240115",
                                     "<TRNAMT>150.25", "<FITID>777", "<CHECKNUM>9001", "<MEMO>DEPOSITO", "</STMTTRN>", "</BANKTRANLIST>", "</OFX>"})
        Using New FechaMensagens
            Importar(arquivo)
            Importar(arquivo)
        End Using

        Dim linhas As New ADODB.Recordset
        linhas.Open("SELECT VL_LANCAMENTO, DS_NATUREZA_OPERACAO, DT_LANCAMENTO FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO WHERE CD_CONTA_CORRENTE = 1 AND NR_DOCUMENTO = 9001", Variaveis.CnBanco)
        Assert.Equal(1, linhas.RecordCount)
        Assert.Equal(150.25D, CDec(linhas.Fields("VL_LANCAMENTO").Value))
        Assert.Equal("C", linhas.Fields("DS_NATUREZA_OPERACAO").Value)
        Assert.Equal(#1/15/2024#, CDate(linhas.Fields("DT_LANCAMENTO").Value))
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO WHERE CD_CONTA_CORRENTE = ? AND NR_DOCUMENTO = ?", 1, 9001)
    End Sub

End Class

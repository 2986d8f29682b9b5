Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' frm_Exportar_Outros' product files of company 1, branch 1, run as a user runs them: the screen,
' the file type, Executar.
Public Class OutrosTests

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ' Two weighed products (a unit sold by weight, X_INTEIRA off) with their prices, one with a
    ' bar code and a shelf life: "PREÇOS" (3) writes PRICETAB.txt, a line each with the bar code
    ' (or the code), name and price; "BALANÇA FILIZOLA" (4) writes CADTXT.txt and "BALANÇA TOLEDO
    ' PRIX5" (13) TXITENS.txt, a line each with the code, the weighed flag, the name, the price in
    ' cents and the shelf life in days.
    <Fact>
    Public Sub PrecosEBalancas_GravamCadaProdutoComSeuPreco()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Empresa = 1
        Variaveis.Codigo_Filial = 1
        Executar("DELETE FROM DBO.TBL_MATERIAIS_DADOS_ADICIONAIS WHERE CD_MATERIAL IN (?, ?)", 9921, 9922)
        Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL IN (?, ?)", 9921, 9922)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_UNIDADE WHERE CD_UNIDADE = ?", 9921)
        Executar("INSERT INTO DBO.TBL_MATERIAIS_UNIDADE (CD_UNIDADE, DS_UNIDADE, DS_ABREVIATURA, X_INTEIRA) VALUES (9921, 'QUILO', 'KG', false)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, CD_CODBARRA, VL_VENDA, X_ATIVO, X_SERVICO) VALUES " &
                 "(9921, 'QUEIJO 99', 9921, '7890000099213', 32.9, true, false), (9922, 'PAO 99', 9921, NULL, 12.5, true, false)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_DADOS_ADICIONAIS (CD_MATERIAL, NR_DIAS_VALIDADE) VALUES (9921, 15)")
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_precos")
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Directory.CreateDirectory(pasta)

        Using New FechaMensagens
            Dim tela As New frm_Exportar_Outros
            tela.Show()
            For Each tipo In {3, 4, 13}
                Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = tipo
                Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
                Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
                Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
                Campo(Of TextBox)(tela, "txt_Produto").Text = "9921;9922"
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
            Next
            tela.Close()
        End Using

        ' The files follow no order of their own: their lines are compared sorted.
        Dim Nossos = Function(arquivo As String) File.ReadAllLines(Path.Combine(pasta, arquivo)).Where(Function(l) l.Contains("QUEIJO 99") OrElse l.Contains("PAO 99")).OrderBy(Function(l) l, StringComparer.Ordinal).ToArray()
        Assert.Equal({"0000000009922|PAO 99|12,50|", "7890000099213|QUEIJO 99|32,90|"}, Nossos("PRICETAB.txt"))
        Assert.Equal({"009921P" & "QUEIJO 99".PadRight(22) & "0003290" & "015", "009922P" & "PAO 99".PadRight(22) & "0001250" & "000"}, Nossos("CADTXT.txt"))
        Assert.Equal({"01010" & "009921" & "003290" & "015" & "QUEIJO 99".PadRight(50), "01010" & "009922" & "001250" & "000" & "PAO 99".PadRight(50)}, Nossos("TXITENS.txt"))
    End Sub

End Class

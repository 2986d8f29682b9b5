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
            tela.Dispose()
        End Using

        ' The files follow no order of their own: their lines are compared sorted.
        Dim Nossos = Function(arquivo As String) File.ReadAllLines(Path.Combine(pasta, arquivo)).Where(Function(l) l.Contains("QUEIJO 99") OrElse l.Contains("PAO 99")).OrderBy(Function(l) l, StringComparer.Ordinal).ToArray()
        Assert.Equal({"0000000009922|PAO 99|12,50|", "7890000099213|QUEIJO 99|32,90|"}, Nossos("PRICETAB.txt"))
        Assert.Equal({"009921P" & "QUEIJO 99".PadRight(22) & "0003290" & "015", "009922P" & "PAO 99".PadRight(22) & "0001250" & "000"}, Nossos("CADTXT.txt"))
        Assert.Equal({"01010" & "009921" & "003290" & "015" & "QUEIJO 99".PadRight(50), "01010" & "009922" & "001250" & "000" & "PAO 99".PadRight(50)}, Nossos("TXITENS.txt"))
    End Sub

    ' "LAYOUT GERAL - EXPORTAÇÃO DE CLIENTES" (8): the clients registered in the period (a supplier
    ' and a client of another month left out) give an A line each in Clientes.txt with code, name,
    ' person type, document, address, city, phone, registration and the city's RAIS code; "... DE
    ' PRODUTOS" (9): the
    ' products asked for give a B line each in Produtos.txt with the branch's stock and average cost,
    ' price, name and NCM.
    <Fact>
    Public Sub ClientesEProdutos_GravamCadaCadastroComSeusDados()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Empresa = 1
        Variaveis.Codigo_Filial = 1
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE IN (9931, 9932, 9933, 9934)")
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, NR_IE, DS_ENDERECO, NR_NUMERO, DS_BAIRRO, NR_CEP, CD_CIDADE, NR_DDD, NR_TELEFONE, DS_EMAIL, " &
                 "X_CLIENTE, X_FORNECEDOR, X_PRODUTOR_RURAL, DT_CADASTRO) VALUES " &
                 "(9931, 'MERCADO 993', '44.555.666/0001-07', '111222333444', 'RUA UM', '10', 'CENTRO', '01001-000', 3550308, '11', '3333-4444', 'mercado@exemplo.com', true, false, false, '2027-03-02'), " &
                 "(9932, 'SITIO 993', '123.456.789-09', 'ISENTO', 'ESTRADA DOIS', '200', 'RURAL', '01002-000', 3550308, '11', '5555-6666', NULL, true, false, true, '2027-03-20'), " &
                 "(9933, 'FORNECEDOR 993', '55.666.777/0001-08', 'ISENTO', 'RUA TRES', '3', 'CENTRO', '01003-000', 3550308, '11', NULL, NULL, false, true, false, '2027-03-05'), " &
                 "(9934, 'ABRIL 993', '66.777.888/0001-09', 'ISENTO', 'RUA QUATRO', '4', 'CENTRO', '01004-000', 3550308, '11', NULL, NULL, true, false, false, '2027-04-01')")
        Executar("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL IN (9931, 9932)")
        Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL IN (9931, 9932)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, CD_NCM, VL_VENDA) VALUES (9931, 'ARROZ 993', 1, '10063021', 25.9), (9932, 'FEIJAO 993', 1, NULL, 8.5)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL, VL_CUSTO_MEDIO) VALUES (1, 1, 9931, 40, 18.75), (1, 1, 9932, 12, 6)")
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_cadastros")
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)

        Using New FechaMensagens
            Dim tela As New frm_Exportar_Outros
            tela.Show()
            For Each tipo In {8, 9}
                Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = tipo
                Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
                Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
                Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
                Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/03/2027"
                Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/03/2027"
                Campo(Of TextBox)(tela, "txt_Produto").Text = "9931;9932"
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
            Next
            tela.Close()
            tela.Dispose()
        End Using

        Assert.Equal({"A;9931;MERCADO 993;2;44555666000107; ;RUA UM;10;;CENTRO;SP;SAO PAULO;01001-000;11;33334444;N; ;111222333444;mercado@exemplo.com;;3550308;",
                      "A;9932;SITIO 993;1;12345678909; ;ESTRADA DOIS;200;;RURAL;SP;SAO PAULO;01002-000;11;55556666;S; ;ISENTO;;;3550308;"},
                     File.ReadAllLines(Path.Combine(pasta, "Clientes.txt")))
        Assert.Equal({"B;9931;40,0000;18,7500;25,9000;ARROZ 993;10.063.021;", "B;9932;12,0000;6,0000;8,5000;FEIJAO 993;;"}, File.ReadAllLines(Path.Combine(pasta, "Produtos.txt")))
    End Sub

End Class

Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports jalneMex

' frm_Exportar_Outros' product files of company 1, branch 1, run as a user runs them: the screen,
' the file type, Executar.
Public Class OutrosTests
    Implements IDisposable

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ' Each test's connection ends with it (the server's connections are few).
    Public Sub Dispose() Implements IDisposable.Dispose
        If Variaveis.CnBanco IsNot Nothing AndAlso Variaveis.CnBanco.State = 1 Then Variaveis.CnBanco.Close()
    End Sub

    ' Two weighed products (a unit sold by weight, X_INTEIRA off) with their prices, one with a
    ' bar code, a shelf life and items in two price tables: "PREÇOS" (3) writes PRICETAB.txt, a
    ' line each with the bar code (or the code), name and price; "BALANÇA FILIZOLA" (4) writes
    ' CADTXT.txt and "BALANÇA TOLEDO PRIX5" (13) TXITENS.txt, a line each with the code, the
    ' weighed flag, the name, the base price in cents and the shelf life in days.
    <Fact>
    Public Sub PrecosEBalancas_GravamCadaProdutoComSeuPreco()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Empresa = 1
        Variaveis.Codigo_Filial = 1
        Executar("DELETE FROM DBO.TBL_MATERIAIS_DADOS_ADICIONAIS WHERE CD_MATERIAL IN (?, ?)", 9921, 9922)
        Executar("DELETE FROM DBO.TBL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO IN (?, ?)", 9921, 9922)
        Executar("DELETE FROM DBO.TBL_TABELA_PRECOS WHERE CD_TABELA_PRECO IN (?, ?)", 9921, 9922)
        Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL IN (?, ?)", 9921, 9922)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_UNIDADE WHERE CD_UNIDADE = ?", 9921)
        Executar("INSERT INTO DBO.TBL_MATERIAIS_UNIDADE (CD_UNIDADE, DS_UNIDADE, DS_ABREVIATURA, X_INTEIRA) VALUES (9921, 'QUILO', 'KG', false)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, CD_CODBARRA, VL_VENDA, X_ATIVO, X_SERVICO) VALUES " &
                 "(9921, 'QUEIJO 99', 9921, '7890000099213', 32.9, true, false), (9922, 'PAO 99', 9921, NULL, 12.5, true, false)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_DADOS_ADICIONAIS (CD_MATERIAL, NR_DIAS_VALIDADE) VALUES (9921, 15)")
        Executar("INSERT INTO DBO.TBL_TABELA_PRECOS (CD_TABELA_PRECO, CD_EMPRESA, CD_FILIAL, DS_TABELA_PRECO) VALUES (9921, 1, 1, 'VAREJO 99'), (9922, 1, 1, 'ATACADO 99')")
        Executar("INSERT INTO DBO.TBL_TABELA_PRECOS_ITENS (CD_TABELA_PRECO, CD_MATERIAL, CD_FORMA_PAGAMENTO, VL_UNITARIO) VALUES (9921, 9921, 1, 31.5), (9922, 9921, 1, 29.9)")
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
            ' Picked after "BLUELYNX DOWNLOAD - MOBILE" (17), which takes no period, they take one again.
            Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = 17
            For Each tipo In {8, 9}
                Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = tipo
                Assert.True(Campo(Of TextBox)(tela, "txt_DtInicial").Enabled AndAlso Campo(Of TextBox)(tela, "txt_DtFinal").Enabled)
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

        Assert.Equal({"A;9931;MERCADO 993;1;44555666000107; ;RUA UM;10;;CENTRO;SP;SAO PAULO;01001-000;11;33334444;N; ;111222333444;mercado@exemplo.com;;3550308;",
                      "A;9932;SITIO 993;2;12345678909; ;ESTRADA DOIS;200;;RURAL;SP;SAO PAULO;01002-000;11;55556666;S; ;ISENTO;;;3550308;"},
                     File.ReadAllLines(Path.Combine(pasta, "Clientes.txt")))
        Assert.Equal({"B;9931;40,0000;18,7500;25,9000;ARROZ 993;10.063.021;", "B;9932;12,0000;6,0000;8,5000;FEIJAO 993;;"}, File.ReadAllLines(Path.Combine(pasta, "Produtos.txt")))
    End Sub

    ' The branch and the products (none: all) the next run is for.
    Private Filial As String = "1"
    Private Produtos As String = ""
    Private Revenda As String = ""
    ' What the next run's screen fills besides (the book's fields).
    Private Preencher As Action(Of frm_Exportar_Outros) = Nothing

    ' Opens the screen as the user does, picks the file type (and the options ticked), fills the
    ' folder, company 1, the branch and the period, and runs it; answers what it shows.
    Private Sub Gerar(tipo As Integer, pasta As String, dataInicial As String, dataFinal As String, ParamArray opcoes() As Integer)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Empresa = 1
        Variaveis.Codigo_Filial = 1
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Directory.CreateDirectory(pasta)
        Using New FechaMensagens
            Dim tela As New frm_Exportar_Outros
            tela.Show()
            Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = tipo
            For Each opcao In opcoes
                Campo(Of CheckedListBox)(tela, "ckd_Opcoes").SelectedIndex = opcao
                Campo(Of CheckedListBox)(tela, "ckd_Opcoes").SetItemChecked(opcao, True)
            Next
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
            Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
            Campo(Of TextBox)(tela, "txt_Filial").Text = Filial
            Campo(Of TextBox)(tela, "txt_Produto").Text = Produtos
            Campo(Of TextBox)(tela, "txt_Cod_Revenda").Text = Revenda
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = dataInicial
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = dataFinal
            If Preencher IsNot Nothing Then Preencher(tela)
            Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
            tela.Close()
            tela.Dispose()
        End Using
    End Sub

    ' Two products of a brand named DOW with their stock, kardex and last purchase's cost, and a
    ' price table of both; two sales notes of March 2028 to two clients, one an export note.
    Private Sub ProdutosENotasDeMarco()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        For Each tabela In {"TBL_NOTAS_FATURAMENTO_ITENS", "TBL_NOTAS_FATURAMENTO_EXPORTACAO", "TBL_NOTAS_FATURAMENTO"}
            Executar("DELETE FROM DBO." & tabela & " WHERE CD_LANCAMENTO IN (98001, 98002)")
        Next
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA IN (98001, 98002)")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA IN (98001, 98002)")
        For Each tabela In {"TBL_MATERIAIS_ESTOQUE", "TBL_MATERIAIS_KARDEX_ESTOQUE", "TBL_MATERIAIS_KARDEX_CUSTO", "TBL_TABELA_PRECOS_ITENS", "TBL_MATERIAIS"}
            Executar("DELETE FROM DBO." & tabela & " WHERE CD_MATERIAL IN (98001, 98002)")
        Next
        Executar("DELETE FROM DBO.TBL_TABELA_PRECOS WHERE CD_TABELA_PRECO = 98001")
        Executar("DELETE FROM DBO.TBL_MATERIAIS_MARCA WHERE CD_MARCA = 98001")
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE IN (98011, 98012)")
        Executar("DELETE FROM DBO.TBL_CFOP WHERE CD_CFOP = 98001")
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, DS_FANTASIA, NR_CPFCNPJ, NR_IE, NR_RG, DS_ENDERECO, NR_NUMERO, DS_BAIRRO, NR_CEP, CD_CIDADE, DT_CADASTRO, X_CLIENTE) VALUES " &
                 "(98011, 'AGROPECUARIA 980', 'AGRO 980', '44.555.666/0001-07', '111.222.333.444', NULL, 'RUA UM', '10', 'CENTRO', '01001-000', 3550308, '2027-05-04', true), " &
                 "(98012, 'JOSE 980', 'SITIO 980', '123.456.789-09', 'ISENTO', '12.345.678-9', 'ESTRADA DOIS', '200', 'RURAL', '01002-000', 3550308, '2027-06-07', true)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_MARCA (CD_MARCA, DS_MARCA, X_ATIVO) VALUES (98001, 'DOW AGRO', true)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, CD_SUBGRUPO, CD_MARCA, CD_NCM, VL_VENDA, X_ATIVO, X_SERVICO) VALUES " &
                 "(98001, 'HERBICIDA 980', 1, 1, 98001, '38089329', 120, true, false), (98002, 'FUNGICIDA 980', 1, 1, 98001, '38089219', 80, true, false)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL, VL_CUSTO_MEDIO) VALUES (1, 1, 98001, 30, 90), (1, 1, 98002, 12, 50)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_ESTOQUE (CD_CONTADOR, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, CD_ORIGEM, DT_LANCAMENTO, NR_SALDO) VALUES " &
                 "(98001, 1, 1, 98001, 1, '2028-02-10', 25), (98002, 1, 1, 98002, 1, '2028-02-11', 10), (98003, 1, 1, 98002, 1, '2028-04-02', 14)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_CUSTO (CD_CONTADOR, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, CD_ORIGEM, DT_LANCAMENTO, VL_CUSTO_MEDIO, VL_UNITARIO) VALUES " &
                 "(98001, 1, 1, 98001, 1, '2028-02-10', 88, 87.5), (98002, 1, 1, 98002, 1, '2028-02-11', 49, 48.25)")
        Executar("INSERT INTO DBO.TBL_TABELA_PRECOS (CD_TABELA_PRECO, CD_EMPRESA, CD_FILIAL, DS_TABELA_PRECO) VALUES (98001, 1, 1, 'ATACADO 980')")
        Executar("INSERT INTO DBO.TBL_TABELA_PRECOS_ITENS (CD_TABELA_PRECO, CD_MATERIAL, CD_FORMA_PAGAMENTO, VL_UNITARIO) VALUES (98001, 98001, 1, 115.5), (98001, 98002, 1, 76)")
        Executar("INSERT INTO DBO.TBL_CFOP (CD_CFOP, DS_CFOP_DENTRO, DS_CFOP_FORA, DS_NATUREZA_RESUMIDA) VALUES (98001, '5102', '6102', 'VENDA 980')")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_FORMA_PAGAMENTO, CD_SERIE, CD_SERIE_NF, CD_STATUS, NR_DOCUMENTO, " &
                 "DT_EMISSAO, DT_CADASTRO, DT_COMPETENCIA, VL_PRODUTOS, VL_TOTAL) VALUES " &
                 "(98001, 1, 1, 98011, 1, 1, 1, 2, 9801, '2028-03-05', '2028-03-05', '2028-03-01', 1200, 1200), " &
                 "(98002, 1, 1, 98012, 1, 1, 1, 2, 9802, '2028-03-06', '2028-03-06', '2028-03-01', 640, 640)")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, DS_CFOP, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL) VALUES " &
                 "(98001, 1, 98001, '7101', 'UN', 10, 120, 1200), (98002, 1, 98002, '6102', 'UN', 8, 80, 640)")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_EXPORTACAO (CD_LANCAMENTO, CD_MOEDA, CD_PAIS_DESTINO, NR_REGISTRO_EXPORTACAO, NR_DECLARACAO, DT_CONHECIMENTO_EMBARQUE, VL_MERCADORIAS) VALUES " &
                 "(98001, 1, 1589, '2800012345', '2800098765', '2028-03-08', 1200)")
        Executar("UPDATE DBO.TBL_FINANCEIRO_MOEDAS SET CD_MOEDA_BANCO_CENTRAL = '790' WHERE CD_MOEDA = 1")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, DT_EMISSAO) VALUES (98001, 1, 1, 98012, '2028-03-07')")
    End Sub

    ' "ENTIDADES - NFE" (10): the entities of the period's sales and other notes, once each, in
    ' yyMMdd_Q.txt: code, name, trade name, J with the IE or F with the RG, the document, the
    ' registration date, the address with its number, district, CEP, city and state; an entity
    ' with no trade name and no house number as well.
    <Fact>
    Public Sub EntidadesNFe_GravaCadaEntidadeDasNotasDoPeriodo()
        ProdutosENotasDeMarco()
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = 98013")
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, DS_ENDERECO, NR_NUMERO, DS_BAIRRO, NR_CEP, CD_CIDADE, DT_CADASTRO, X_CLIENTE) VALUES " &
                 "(98013, 'MARIA 980', '987.654.321-00', 'RUA TRES', NULL, 'CENTRO', '01003-000', 3550308, '2027-07-08', true)")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, DT_EMISSAO) VALUES (98002, 1, 1, 98013, '2028-03-08')")
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_entidades")
        Gerar(10, pasta, "01/03/2028", "31/03/2028")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = 98002")
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = 98013")

        Dim linhas = File.ReadAllLines(Path.Combine(pasta, Now.ToString("yyMMdd") & "_Q.txt")).Where(Function(l) l.Contains(" 980")).OrderBy(Function(l) l, StringComparer.Ordinal).ToArray()
        Assert.Equal({"   98011" & "AGROPECUARIA 980".PadLeft(42) & "AGRO 980".PadLeft(39) & "J" & "44555666000107".PadLeft(19) & "111222333444".PadLeft(26) & "04/05/2027" & "1" &
                      "RUA UM0010".PadLeft(40) & "CENTRO".PadLeft(30) & "01001000" & "SAO PAULO".PadLeft(25) & "SP",
                      "   98012" & "JOSE 980".PadLeft(42) & "SITIO 980".PadLeft(39) & "F" & "12345678909".PadLeft(19) & "123456789".PadLeft(26) & "07/06/2027" & "1" &
                      "ESTRADA DOIS0200".PadLeft(40) & "RURAL".PadLeft(30) & "01002000" & "SAO PAULO".PadLeft(25) & "SP",
                      "   98013" & "MARIA 980".PadLeft(42) & Space(39) & "F" & "98765432100".PadLeft(19) & Space(26) & "08/07/2027" & "1" &
                      "RUA TRES".PadLeft(40) & "CENTRO".PadLeft(30) & "01003000" & "SAO PAULO".PadLeft(25) & "SP"}, linhas)
    End Sub

    ' "TABELA DE PREÇOS" (14): a TB line per item of each price table: table, product, unit,
    ' payment form and price.
    <Fact>
    Public Sub TabelaDePrecos_GravaCadaItemDaTabela()
        ProdutosENotasDeMarco()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_tabela")
        Gerar(14, pasta, "01/03/2028", "31/03/2028")

        Assert.Equal({"TB;98001;ATACADO 980;98001;HERBICIDA 980;UN;DINHEIRO;115,50;", "TB;98001;ATACADO 980;98002;FUNGICIDA 980;UN;DINHEIRO;76,00;"},
                     File.ReadAllLines(Path.Combine(pasta, "TabelaPreco.txt")).Where(Function(l) l.StartsWith("TB;98001;")).ToArray())
    End Sub

    ' "INVENTÁRIO" (15): each product's kardex balance on the initial date (a later entry left
    ' out) at its last purchase's unit value, the total, name, group, NCM, unit and group's name;
    ' the stock of a branch of their own (98), as a product of another test with no group stops
    ' the file.
    <Fact>
    Public Sub Inventario_GravaAPosicaoDeCadaProdutoNaData()
        ProdutosENotasDeMarco()
        Executar("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (1, 98, 98001, 30), (1, 98, 98002, 12)")
        Executar("UPDATE DBO.TBL_MATERIAIS_KARDEX_ESTOQUE SET CD_FILIAL = 98 WHERE CD_MATERIAL IN (98001, 98002)")
        Executar("UPDATE DBO.TBL_MATERIAIS_KARDEX_CUSTO SET CD_FILIAL = 98 WHERE CD_MATERIAL IN (98001, 98002)")
        Filial = "98"
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_inventario")
        Gerar(15, pasta, "01/03/2028", "31/03/2028")

        Dim Linha = Function(codigo As String, quantidade As String, unitario As String, total As String, nome As String, ncm As String)
                        Return "01032028" & "0328" & "0328" & codigo.PadRight(20) & "1" & Space(36) & quantidade.PadLeft(21) & unitario.PadLeft(17) & total.PadLeft(17) &
                               Space(77) & nome.PadRight(80) & "0001" & ncm.PadRight(10) & Space(30) & "UN " & "GERAL".PadRight(30)
                    End Function
        Assert.Equal({Linha("98001", "25.000000", "87.5000", "2187.50", "HERBICIDA 980", "38089329"), Linha("98002", "10.000000", "48.2500", "482.50", "FUNGICIDA 980", "38089219")},
                     File.ReadAllLines(Path.Combine(pasta, "Inventario.txt")).Where(Function(l) l.Contains(" 980 ")).ToArray())
    End Sub

    ' "DOW" (24): the stock file of the brand's products at the final date (their kardex
    ' balance) and the movement file of the period's sales notes of them, with the client, the
    ' CFOP's nature, quantity and values.
    <Fact>
    Public Sub Dow_GravaEstoqueEMovimentacaoDosProdutosDaMarca()
        ProdutosENotasDeMarco()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_dow")
        Gerar(24, pasta, "01/03/2028", "31/03/2028", 0, 1)

        Dim ns As XNamespace = "urn:das-edi-schema"
        Dim estoque = XDocument.Load(Path.Combine(pasta, "EstoqueDow.xml")).Descendants(ns + "Produto_Estoque").
            Select(Function(p) p.Element(ns + "Codigo_Produto_Estoque").Value & ";" & p.Element(ns + "Quantidade_Comercial_Estoque").Value).Where(Function(p) p.StartsWith("9800")).OrderBy(Function(p) p).ToArray()
        Assert.Equal({"98001;25.000", "98002;10.000"}, estoque)
        Dim notas = XDocument.Load(Path.Combine(pasta, "MovimentacaoDow.xml")).Descendants(ns + "Nota").
            Select(Function(n) String.Join(";", n.Descendants(ns + "Numero_NF").First().Value, n.Descendants(ns + "Data_Emissao_NF").First().Value, n.Descendants(ns + "RazaoSocial_Recebedor").First().Value,
                                           n.Descendants(ns + "Codigo_Produto").First().Value, n.Descendants(ns + "Descricao_tipo_NF").First().Value, n.Descendants(ns + "Quantidade_Faturada").First().Value,
                                           n.Descendants(ns + "Valor_Total").First().Value)).OrderBy(Function(n) n).ToArray()
        Assert.Equal({"9801;2028-03-05;AGROPECUARIA 980;98001;;10.000;1200.00", "9802;2028-03-06;JOSE 980;98002;VENDA 980;8.000;640.00"}, notas)
    End Sub

    ' "OBTENÇÃO DE CRÉDITOS TRIBUTÁRIOS - NOTAS DE EXPORTAÇÃO" (29): DCPA1 lists the period's notes
    ' with an export registration (the branch's CNPJ, competence, number, series, date, value,
    ' registration); DCPA2 their shipping: client, destination country, declaration, date, value
    ' and the currency's Central Bank code.
    <Fact>
    Public Sub CreditosTributarios_GravaAsNotasDeExportacaoDoPeriodo()
        ProdutosENotasDeMarco()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_dcpa")
        ' Picked after "CONTAS A RECEBER - FER" (28), the type shows its options again.
        Dim opcoesVisiveis As Boolean
        Preencher = Sub(tela)
                        Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = 28
                        Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = 29
                        opcoesVisiveis = Campo(Of CheckedListBox)(tela, "ckd_Opcoes").Visible
                        Campo(Of CheckedListBox)(tela, "ckd_Opcoes").SetItemChecked(0, True)
                        Campo(Of CheckedListBox)(tela, "ckd_Opcoes").SetItemChecked(1, True)
                        Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/03/2028"
                        Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/03/2028"
                    End Sub
        Gerar(29, pasta, "01/03/2028", "31/03/2028", 0, 1)
        Assert.True(opcoesVisiveis)

        Assert.Equal({"11222333000181;202803; 9801;001;05/03/2028;1200,0000;     2800012345"}, File.ReadAllLines(Path.Combine(pasta, "DCPA1_3_2028.txt")))
        Assert.Equal({"11222333000181;  2800012345;202803;" & "AGROPECUARIA 980".PadRight(115) & ";    158;     2800098765;08/03/2028;     1200,0000;    790"},
                     File.ReadAllLines(Path.Combine(pasta, "DCPA2_3_2028.txt")))
    End Sub

    ' "CONTAS A RECEBER - FER" (28): the period's settlements of titles of bank returns (species
    ' RO and RGR; a title of another species left out): a header, a line per instalment with its
    ' date, value, reference, the client's sequence number, the FER document type and species,
    ' and the trailer with the line count.
    <Fact>
    Public Sub ContasAReceberFer_GravaAsBaixasDosRetornosBancarios()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        For Each tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS", "TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "TBL_FINANCEIRO_TITULOS_ARECEBER"}
            Executar("DELETE FROM DBO." & tabela & " WHERE CD_LANCAMENTO IN (98001, 98002, 98003)")
        Next
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE IN (98021, 98022)")
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_SEQUENCIAL, X_CLIENTE) VALUES (98021, 'CLIENTE FER 1', 4006, true), (98022, 'CLIENTE FER 2', 4020, true)")
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, DT_LANCAMENTO, DS_OBS, NR_DOCUMENTO, DS_REFERENTE, CD_TIPO_DOCUMENTO_FER, DS_ESPECIE) VALUES " &
                 "(98001, 1, 1, 98021, '2028-03-02', 'BOLETO 1', 501, '501/1', 7, 'RO'), (98002, 1, 1, 98022, '2028-03-03', 'BOLETO 2', 502, '502/1', 12, 'RGR'), " &
                 "(98003, 1, 1, 98022, '2028-03-03', 'CHEQUE', 503, '503/1', 1, 'CH')")
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (CD_LANCAMENTO, CD_ITEM, DT_VENCIMENTO, VL_PARCELA) VALUES " &
                 "(98001, 1, '2028-03-20', 350.5), (98002, 1, '2028-03-21', 1200), (98003, 1, '2028-03-21', 90)")
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS (CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, DT_PAGAMENTO, VL_PAGAMENTO) VALUES " &
                 "(98001, 1, 1, '2028-03-20', 350.5), (98002, 1, 1, '2028-03-22', 1200), (98003, 1, 1, '2028-03-22', 90)")
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_fer")
        Gerar(28, pasta, "01/03/2028", "31/03/2028")

        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "ExportaçãoArquivoFER-01032028.txt"))
        ' The titles leave with the test (the till's receivables list every open title).
        For Each tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS", "TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "TBL_FINANCEIRO_TITULOS_ARECEBER"}
            Executar("DELETE FROM DBO." & tabela & " WHERE CD_LANCAMENTO IN (98001, 98002, 98003)")
        Next
        Assert.Equal(4, linhas.Length)
        Assert.StartsWith("1     1ZFIO003         ", linhas(0))
        ' The detail lines follow no order of their own: each is compared past its line number.
        Assert.Equal({"02032028          350.50BRL            350.50BOLETO 1     501/1                              000004006       000000050102032028          0203202807RO ",
                      "03032028         1200.00BRL           1200.00BOLETO 2     502/1                              000004020       000000050203032028          0303202812RGR"},
                     linhas.Skip(1).Take(2).Select(Function(l) l.Substring(7)).OrderBy(Function(l) l, StringComparer.Ordinal).ToArray())
        Assert.Equal({"2     2", "2     3", "3     4"}, linhas.Skip(1).Select(Function(l) l.Substring(0, 7)).OrderBy(Function(l) l, StringComparer.Ordinal).ToArray())
    End Sub

    ' "PEGASUS - MOVIMENTO ESTOQUE" (0): Estoque.txt, each product asked for with the branch's
    ' stock, and Estoque_MV.txt, the period's movements of their documents: operation, branch,
    ' CFOP, quantity, product, date, document, the entity's city, state and name, unit value and
    ' document.
    <Fact>
    Public Sub Pegasus_GravaEstoqueEMovimentacaoDosProdutos()
        ProdutosENotasDeMarco()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_pegasus")
        Produtos = "98001;98002"
        Gerar(0, pasta, "01/03/2028", "31/03/2028", 0, 1)

        Assert.Equal({"00098001;0000030;HERBICIDA 980;1;'-';0000030;", "00098002;0000012;FUNGICIDA 980;1;'-';0000012;"}, File.ReadAllLines(Path.Combine(pasta, "Estoque.txt")))
        Assert.Equal({"S;001;7101;00010;00098001;""20280305"";'-';00009801;SAO PAULO;SP;AGROPECUARIA 980;120.00;44.555.666/0001-07;N;",
                      "S;001;6102;00008;00098002;""20280306"";'-';00009802;SAO PAULO;SP;JOSE 980;80.00;123.456.789-09;N;"},
                     File.ReadAllLines(Path.Combine(pasta, "Estoque_MV.txt")))
    End Sub

    ' "CLA-CEREAIS" (2): each item of the period's issued sales notes with a classification
    ' certificate (an item without one left out): the branch's CNPJ, the certificate, number, date,
    ' client, city, state, the item's net weight (quantity at the product's weight) and quantity.
    <Fact>
    Public Sub ClaCereais_GravaOsItensComCertificado()
        ProdutosENotasDeMarco()
        Executar("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS SET NR_CERTIFICADO = CD_LANCAMENTO - 97450 WHERE CD_LANCAMENTO IN (98001, 98002)")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL) VALUES (98002, 2, 98001, 1, 120, 120)")
        Executar("UPDATE DBO.TBL_MATERIAIS SET NR_PESO_LIQUIDO = CASE CD_MATERIAL WHEN 98001 THEN 60 ELSE 25 END WHERE CD_MATERIAL IN (98001, 98002)")
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_cla")
        Gerar(2, pasta, "01/03/2028", "31/03/2028")

        Assert.Equal({"11222333000181#Z551      #   #00009801#20280305#" & "AGROPECUARIA 980".PadRight(39) & "#" & "SAO PAULO".PadRight(20) & "#SP#0000600#0000010#B",
                      "11222333000181#Z552      #   #00009802#20280306#" & "JOSE 980".PadRight(39) & "#" & "SAO PAULO".PadRight(20) & "#SP#0000200#0000008#B"},
                     File.ReadAllLines(Directory.GetFiles(pasta, "Cla_Cereais*.txt").Single()).Where(Function(l) l.Contains(" 980 ")).OrderBy(Function(l) l, StringComparer.Ordinal).ToArray())
    End Sub

    ' March's two notes on one day (the 5th), the products with their Michelin codes, and a
    ' return note (finality 4) of 2 of the first product by the first client.
    Private Sub NotasDoDiaComDevolucao()
        ProdutosENotasDeMarco()
        Executar("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DT_EMISSAO = '2028-03-05' WHERE CD_LANCAMENTO = 98002")
        Executar("UPDATE DBO.TBL_MATERIAIS SET CD_IDENTIFICACAO = CASE CD_MATERIAL WHEN 98001 THEN '123401' ELSE '123402' END, NR_ESTOQUE_MINIMO = 5 WHERE CD_MATERIAL IN (98001, 98002)")
        Executar("UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_ENTIDADE = 98011, DT_EMISSAO = '2028-03-05', CD_STATUS = 2, NR_FINALIDADE_NFE = 4, NR_DOCUMENTO = 9803 WHERE CD_NOTA = 98001")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_NOTA, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL) VALUES (98001, 1, 98001, 2, 120, 240)")
        Produtos = "98001;98002"
        Revenda = "4321"
    End Sub

    ' "MICHELIN" (16): the day's sales less returns per client and product code: a blank line, the
    ' dealer and date, then each client (person type, document, name, address, district, city,
    ' CEP, state, phone) with its products' codes and quantities, the clients parted by "$"; a
    ' client with no CPF with an empty document.
    <Fact>
    Public Sub Michelin_GravaAsVendasDoDiaMenosDevolucoesPorCliente()
        NotasDoDiaComDevolucao()
        Executar("UPDATE DBO.TBL_ENTIDADES SET NR_CPFCNPJ = NULL WHERE CD_ENTIDADE = 98012")
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_michelin")
        Gerar(16, pasta, "05/03/2028", "05/03/2028")

        Dim Cliente = Function(tipo As String, documento As String, nome As String, endereco As String, bairro As String, cep As String)
                          Return tipo & documento.PadLeft(14) & nome.PadLeft(100) & endereco.PadLeft(200) & bairro.PadLeft(50) & "SAO PAULO".PadLeft(50) & cep.PadLeft(12) & "SP".PadLeft(30) & Space(13)
                      End Function
        Assert.Equal({Space(470), "    432105032028",
                      Cliente("J", "44555666000107", "AGROPECUARIA 980", "RUA UM, 10", "CENTRO", "01001-000"), "123401  8$", "",
                      Cliente("F", "", "JOSE 980", "ESTRADA DOIS, 200", "RURAL", "01002-000"), "123402  8$"},
                     File.ReadAllLines(Path.Combine(pasta, "432105032028.txt")))
    End Sub

    ' "MICHELIN V2" (25): "Venda" writes a line per item of the period's notes (a return's
    ' quantity negative) with the dealer, date, product code, quantity, price and the client's
    ' data; "Estoque" a line per product with its kardex balance at the final date and minimum.
    <Fact>
    Public Sub MichelinV2_GravaVendasEEstoqueDosProdutos()
        NotasDoDiaComDevolucao()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_michelinv2")
        Gerar(25, pasta, "01/03/2028", "31/03/2028", 0, 1)

        Dim vendas = File.ReadAllLines(Path.Combine(pasta, "432101032028- Venda.csv"))
        Assert.StartsWith("ID_ERP_RESELL;DAY_SELL;", vendas(0))
        Assert.Equal({"4321;5;3;2028;123401;-2;120.00;J;44555666000107;AGROPECUARIA 980;SAO PAULO;SAO PAULO;01001000;RUA UM;;CENTRO;55;;;55;;;;;;9803;1",
                      "4321;5;3;2028;123401;10;120.00;J;44555666000107;AGROPECUARIA 980;SAO PAULO;SAO PAULO;01001000;RUA UM;;CENTRO;55;;;55;;;;;;9801;1",
                      "4321;5;3;2028;123402;8;80.00;F;12345678909;JOSE 980;SAO PAULO;SAO PAULO;01002000;ESTRADA DOIS;;RURAL;55;;;55;;;;;;9802;1"},
                     vendas.Skip(1).OrderBy(Function(l) l, StringComparer.Ordinal).ToArray())
        Assert.Equal({"ID_ERP_RESELL;DAY_INVENTORY;MONTH_INVENTORY;YEAR_INVENTORY;ID_CAI_PRODUCT;QUANTITY_STOCK;QUANTITY_MINIMUM_STOCK", "4321;31;03;2028;123401;25;5", "4321;31;03;2028;123402;10;5"},
                     File.ReadAllLines(Path.Combine(pasta, "432101032028- Estoque.csv")))
    End Sub

    ' "GENEXIS" (12), for branch 98 (its own CNPJ and technical manager): VENDASGNX holds a D line per
    ' item of the period's sales notes (N) and issued exit notes (B, an entry note of document type 5
    ' left out) of products with a supplier: branch, client, date, number, bar code (zeros without
    ' one), quantity, price, seller, CEP; ESTOQUEGNX each product's kardex balance at the final date,
    ' more products than sales items; CLIENTESGNX each client's address;
    ' FORCAVENDASGNX each client with the manager and the seller; PRODUTOSGNX each product with its
    ' supplier.
    <Fact>
    Public Sub Genexis_GravaVendasEstoqueClientesForcaEProdutosDoFornecedor()
        ProdutosENotasDeMarco()
        Executar("DELETE FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = 98")
        Executar("DELETE FROM DBO.TBL_MATERIAIS_FORNECEDOR WHERE CD_MATERIAL IN (98001, 98002)")
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE IN (98013, 98014, 98015, 98016)")
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, X_FORNECEDOR, X_VENDEDOR) VALUES (98013, 'DOW INDUSTRIA 980', '22.333.444/0001-55', true, false), " &
                 "(98014, 'VENDEDOR 980', '111.222.333-96', false, true), (98015, 'AGRONOMO 980', '222.333.444-05', false, false), (98016, 'FILIAL 980', '77.888.999/0001-10', false, false)")
        Executar("INSERT INTO DBO.TBL_EMPRESAS_FILIAIS (CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_RESPONSAVEL_TECNICO, DS_FILIAL) VALUES (1, 98, 98016, 98015, 'FILIAL 980')")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_FORNECEDOR (CD_FORNECEDOR, CD_MATERIAL) VALUES (98013, 98001), (98013, 98002)")
        Executar("UPDATE DBO.TBL_MATERIAIS SET CD_CODBARRA = '7890000980011' WHERE CD_MATERIAL = 98001")
        Executar("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET CD_FILIAL = 98 WHERE CD_LANCAMENTO = 98001")
        Executar("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS SET CD_VENDEDOR = 98014 WHERE CD_LANCAMENTO IN (98001, 98002)")
        Executar("UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_FILIAL = 98, CD_STATUS = 2, NR_DOCUMENTO = 9803 WHERE CD_NOTA = 98001")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_TIPODOCUMENTO, CD_STATUS, NR_DOCUMENTO, DT_EMISSAO) VALUES (98002, 1, 98, 98011, 5, 2, 9804, '2028-03-07')")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_NOTA, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, CD_VENDEDOR) VALUES " &
                 "(98001, 1, 98001, 3, 120, 360, 98014), (98001, 2, 98002, 8, 80, 640, 98014), (98002, 1, 98001, 10, 90, 900, 98014)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (1, 98, 98001, 30), (1, 98, 98002, 12)")
        Executar("UPDATE DBO.TBL_MATERIAIS_KARDEX_ESTOQUE SET CD_FILIAL = 98 WHERE CD_MATERIAL IN (98001, 98002)")
        Filial = "98"
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_genexis")
        Gerar(12, pasta, "01/03/2028", "31/03/2028")
        Executar("DELETE FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = 98")

        ' The lines follow no order of their own; each sale starts with the branch's CNPJ.
        Dim Linhas = Function(prefixo As String) File.ReadAllLines(Directory.GetFiles(pasta, prefixo & "GNX*.txt").Single())
        Dim Detalhes = Function(prefixo As String) Linhas(prefixo).Skip(1).Select(Function(l) l.Substring(15)).OrderBy(Function(l) l, StringComparer.Ordinal).ToArray()
        Dim Venda = Function(documento As String, data As String, numero As String, barras As String, quantidade As String, preco As String, tipo As String, cep As String)
                        Return documento.PadRight(18) & data & numero.PadLeft(20, "0"c) & barras & quantidade.PadLeft(8, "0"c) & preco & "98014".PadLeft(20, "0"c) & Space(10) & tipo & cep & Space(21)
                    End Function
        Assert.Equal({Venda("12345678909", "20280307", "9803", "00000000000000", "8", "00080.00", "B", "01002-000"),
                      Venda("12345678909", "20280307", "9803", "7890000980011 ", "3", "00120.00", "B", "01002-000"),
                      Venda("44555666000107", "20280305", "9801", "7890000980011 ", "10", "00120.00", "N", "01001-000")}, Detalhes("VENDAS"))
        Assert.StartsWith("HVENDA1022333444000155", Linhas("VENDAS")(0))
        Assert.All(Linhas("VENDAS").Skip(1), Sub(l) Assert.StartsWith("D77888999000110", l))
        Assert.Equal({"0000000000000000000010", "7890000980011 00000025"}, Detalhes("ESTOQUE"))
        Assert.Equal("HESTOQ09", Linhas("ESTOQUE")(0).Substring(0, 8))
        Assert.EndsWith("20280331", Linhas("ESTOQUE")(0))
        Dim Cliente = Function(documento As String, nome As String, endereco As String, bairro As String, cep As String)
                          Return documento.PadRight(18) & nome.PadRight(40) & endereco.PadRight(40) & bairro.PadRight(30) & cep & "SAO PAULO".PadRight(30) & "SP".PadRight(30) & Space(60) & documento.PadRight(18) & "0000000000" & Space(10) & "   4637199"
                      End Function
        Assert.Equal({Cliente("12345678909", "JOSE 980", "ESTRADA DOIS", "RURAL", "01002-000"), Cliente("44555666000107", "AGROPECUARIA 980", "RUA UM", "CENTRO", "01001-000")}, Detalhes("CLIENTES"))
        Dim Forca = Function(documento As String) documento.PadRight(18) & ("98015".PadLeft(13, "0"c) & "AGRONOMO 980".PadRight(50)) & ("98015".PadLeft(13, "0"c) & "AGRONOMO 980".PadRight(50)) & "98014".PadLeft(20, "0"c) & "VENDEDOR 980".PadRight(50)
        Assert.Equal({Forca("12345678909"), Forca("44555666000107")}, Detalhes("FORCAVENDAS"))
        Dim Produto = Function(barras As String, tipo As String, nome As String) "V" & "22333444000155".PadRight(18) & "DOW INDUSTRIA 980".PadRight(30) & If(barras = "", "00000000000000", barras.PadRight(14)) & "0" & barras.PadRight(14) & tipo & nome.PadRight(100) & "DOW INDUSTRIA 980".PadRight(40) & Space(30) & "A" & Space(27)
        Assert.Equal({"HCADPROD   20280331", Produto("", "2", "FUNGICIDA 980"), Produto("7890000980011", "1", "HERBICIDA 980")},
                     Linhas("PRODUTOS").Where(Function(l) Not l.StartsWith("I")).OrderBy(Function(l) l, StringComparer.Ordinal).ToArray())
    End Sub

    ' "LIVRO RAZÃO AUXILIAR - ECD" (19), for branch 98: the book of the clients' receivables (an
    ' I550 pair each: the client, then the balance before the month plus its instalments less its
    ' settlements and returns), the company's 0000/0020/I030 registration, the book's number, nature and
    ' account (its classification, looked up as the account is typed), and the record counts.
    <Fact>
    Public Sub LivroRazao_GravaOSaldoDeCadaCliente()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        For Each tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS", "TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "TBL_FINANCEIRO_TITULOS_ARECEBER"}
            Executar("DELETE FROM DBO." & tabela & " WHERE CD_LANCAMENTO IN (98101, 98102, 98103)")
        Next
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE IN (98021, 98022)")
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, X_CLIENTE) VALUES (98021, 'CLIENTE RAZAO 1', '44.555.666/0001-07', true), (98022, 'CLIENTE RAZAO 2', '123.456.789-09', true)")
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, DT_LANCAMENTO, NR_DOCUMENTO, NR_PARCELAS) VALUES " &
                 "(98101, 1, 98, 98021, '2028-03-02', 601, 1), (98102, 1, 98, 98022, '2028-03-03', 602, 1), (98103, 1, 98, 98022, '2028-02-10', 603, 1)")
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (CD_LANCAMENTO, CD_ITEM, DT_VENCIMENTO, VL_PARCELA) VALUES " &
                 "(98101, 1, '2028-03-20', 350.5), (98102, 1, '2028-03-21', 1200), (98103, 1, '2028-03-10', 300)")
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS (CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, DT_PAGAMENTO, VL_PAGAMENTO) VALUES (98101, 1, 1, '2028-03-20', 350.5), (98102, 1, 1, '2028-03-22', 500)")
        ' A return note of the second client, shown as the financial settings ask.
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = 98101")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = 98101")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, DT_EMISSAO, NR_DOCUMENTO, NR_FINALIDADE_NFE, CD_STATUS) VALUES (98101, 1, 98, 98022, '2028-03-25', 9811, 4, 2)")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_NOTA, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL) VALUES (98101, 1, 1, 1, 100, 100)")
        Executar("UPDATE DBO.TBL_FINANCEIRO_CONFIGURACOES SET X_EXIBIR_DEVOLUCOES_RAZAO_DUPLICATAS_CR = true WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
        Executar("UPDATE DBO.TBL_ENTIDADES SET NR_INSCMUNICIPAL = ? WHERE CD_ENTIDADE = ?", "1234567", 1)
        Executar("DELETE FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = 98101")
        Executar("INSERT INTO DBO.TBL_CONTABIL_PLANO_CONTAS (CD_CONTA, CD_EMPRESA, DS_CLASSIFICACAO, DS_CONTA, X_TIPO, X_ATIVO) VALUES (98101, 1, '1.1.2.01', 'DUPLICATAS A RECEBER', false, true)")
        Filial = "98"
        Preencher = Sub(tela)
                        Campo(Of TextBox)(tela, "txt_Nr_Ordem_Livro").Text = "7"
                        Campo(Of TextBox)(tela, "txt_Natureza_Livro").Text = "RAZAO AUXILIAR"
                        Campo(Of TextBox)(tela, "txt_Conta_Escrit_Resumida").Focus()
                        Campo(Of TextBox)(tela, "txt_Conta_Escrit_Resumida").Text = "98101"
                        Campo(Of TextBox)(tela, "txt_Natureza_Livro").Focus()
                    End Sub
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_razao")
        Gerar(19, pasta, "01/03/2028", "31/03/2028")

        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "01032028.txt"))
        Executar("UPDATE DBO.TBL_FINANCEIRO_CONFIGURACOES SET X_EXIBIR_DEVOLUCOES_RAZAO_DUPLICATAS_CR = false WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = 98101")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = 98101")
        For Each tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS", "TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "TBL_FINANCEIRO_TITULOS_ARECEBER"}
            Executar("DELETE FROM DBO." & tabela & " WHERE CD_LANCAMENTO IN (98101, 98102, 98103)")
        Next
        Assert.Equal("0000|LECD|01032028|31032028|EMPRESA PADRAO LTDA|11222333000181|SP|ISENTO|3550308|1234567|0|", linhas(0))
        Assert.Contains("0020|11222333000181|SP|ISENTO|3550308|1234567||", linhas)
        Assert.Contains("I015|1.1.2.01|", linhas)
        Assert.Contains("I030|TERMO DE ABERTURA|7|RAZAO AUXILIAR|2|EMPRESA PADRAO LTDA||11222333000181||SAO PAULO|", linhas)
        Assert.Equal({"I550|98021|CLIENTE RAZAO 1|44555666000107|", "I550|SALDO|0,00|", "I550|98022|CLIENTE RAZAO 2|12345678909|", "I550|SALDO|900,00|",
                      "I555|TOTAL GERAL DE DUPLICATAS A RECEBER|900,00|"}, linhas.Where(Function(l) l.StartsWith("I55")).ToArray())
        Assert.Contains("J900|TERMO DE ENCERRAMENTO|7|RAZAO AUXILIAR|EMPRESA PADRAO LTDA|2|01032028|31032028|", linhas)
        Assert.Equal("9999|9999|" & linhas.Length & "|", linhas.Last())
    End Sub

    ' "BLUELYNX - DOWNLOAD MOBILE" (17), each option ticked: the app's tables rebuilt for each
    ' seller's login: the classifications as channels, the subgroups as categories, the seller's
    ' clients (another seller's left out), the payment forms with their price table, the products
    ' and the price tables' items.
    <Fact>
    Public Sub Bluelynx_GravaAsTabelasDoAplicativoPorVendedor()
        ProdutosENotasDeMarco()
        Executar("DELETE FROM DBO.TBL_USUARIOS WHERE DS_LOGIN = 'VEND980'")
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE IN (98031, 98032)")
        Executar("DELETE FROM DBO.TBL_ENTIDADES_CLASSIFICACAO WHERE CD_CLASSIFICACAO = 98001")
        Executar("INSERT INTO DBO.TBL_ENTIDADES_CLASSIFICACAO (CD_CLASSIFICACAO, DS_CLASSIFICACAO, NR_TIPO_CLASSFICACAO) VALUES (98001, 'REVENDA 980', 2)")
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, X_VENDEDOR) VALUES (98031, 'VENDEDOR 980', '111.222.333-96', true)")
        Executar("UPDATE DBO.TBL_ENTIDADES SET CD_VENDEDOR = 98031, CD_CLASSIFICACAO = 98001, CD_TABELA_PRECO = 98001, CD_FORMA_PAGAMENTO = 1, NR_TELEFONE = '3333-4444' WHERE CD_ENTIDADE IN (98011, 98012)")
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, X_CLIENTE, CD_VENDEDOR) VALUES (98032, 'OUTRO VENDEDOR 980', '222.333.444-05', true, 1)")
        Executar("INSERT INTO DBO.TBL_USUARIOS (DS_LOGIN, CD_VENDEDOR) VALUES ('VEND980', 98031)")
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_outros_bluelynx")
        Gerar(17, pasta, "01/03/2028", "31/03/2028", 0, 1, 2, 3, 4, 5)
        Executar("DELETE FROM DBO.TBL_USUARIOS WHERE DS_LOGIN = 'VEND980'")

        Dim Linhas = Function(sql As String)
                         Dim rs As New ADODB.Recordset
                         rs.Open(sql & " AND LOGIN = 'VEND980'", Variaveis.CnBanco)
                         Dim lista As New List(Of String)
                         Do While Not rs.EOF
                             lista.Add(String.Join(";", Enumerable.Range(0, rs.Fields.Count).Select(Function(c) Convert.ToString(rs.Fields(c).Value))))
                             rs.MoveNext()
                         Loop
                         rs.Close()
                         Return lista.OrderBy(Function(l) l, StringComparer.Ordinal).ToArray()
                     End Function
        Assert.Equal({"6;1;98001;REVENDA 980;2"}, Linhas("SELECT CD_EMPRESA, CD_UNIDADE, CD_CANAL, DESCR_CANAL, CD_TP_CANAL FROM DBO.SGV_CANAL WHERE CD_CANAL = 98001"))
        Assert.Equal({"1;GERAL"}, Linhas("SELECT CD_CATEGORIA, DESCR_CATEGORIA FROM DBO.SGV_CATEGORIA_PROD WHERE CD_CATEGORIA = '1'"))
        Assert.Equal({"98011;44.555.666/0001-07;J;AGROPECUARIA 980;RUA UM;CENTRO;SAO PAULO;01001-000;SP;111.222.333.444;98001;98001;1;3333-4444;98031",
                      "98012;123.456.789-09;F;JOSE 980;ESTRADA DOIS;RURAL;SAO PAULO;01002-000;SP;ISENTO;98001;98001;1;3333-4444;98031"},
                     Linhas("SELECT CD_CLIE, IDENT_CLIE, TP_CLIE, NOME_CLIE, ENDER_CLIE, BAIRRO_CLIE, CIDADE_CLIE, CEP_CLIE, ESTADO_CLIE, INSCR_CLIE, CD_CANAL_CLIE, CD_TABPRECO_CLIE, COND_PAGA_CLIE, FONE_CLIE, COD_REPRES FROM DBO.SGV_CLIENTE WHERE CD_CLIE LIKE '980%'"))
        ' The price table's code is cut to 4 characters in both tables.
        Assert.Equal({"1;DINHEIRO;9800"}, Linhas("SELECT CD_COND_PAG, DESCR_COND_PAG, CD_TABPRECO FROM DBO.SGV_COND_PAG WHERE CD_TABPRECO = '9800'"))
        Assert.Equal({"98001;HERBICIDA 980;UN;1;38089329", "98002;FUNGICIDA 980;UN;1;38089219"}, Linhas("SELECT CD_PRODUTO, DESCR_PRODUTO, CD_UNID_MEDIDA, CD_CATEGORIA, CD_NCM FROM DBO.SGV_PRODUTO_CARTEIRA WHERE CD_PRODUTO LIKE '9800%'"))
        Assert.Equal({"9800;98001;115,5000", "9800;98002;76,0000"}, Linhas("SELECT CD_TABPRECO, CD_PRODUTO, VLR_PRODUTO FROM DBO.SGV_TAB_PRECO WHERE CD_TABPRECO = '9800'"))
    End Sub

    ' SCANC (6), from rows in its sources (plain tables: the ad rem rates, quantities and categories
    ' live in no table): the company (10), the customer (20) and the sale of fuel (40) of the period.
    <Fact>
    Public Sub Scanc_GravaEmpresaClienteEVendaDasFontes()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        For Each fonte In {"TIPO10", "TIPO20_NOTAS_FATURAMENTO", "TIPO40_NOTAS_FATURAMENTO"}
            Executar("DELETE FROM DBO.SEL_EXPORTAR_SCANC_" & fonte & " WHERE CD_EMPRESA = 1 AND CD_FILIAL = 29")
        Next
        Executar("INSERT INTO DBO.SEL_EXPORTAR_SCANC_TIPO10 (CD_EMPRESA, CD_FILIAL, DS_ENTIDADE, DS_UF, NR_CPFCNPJ, NR_IE) VALUES (1, 29, 'POSTO 29', 'SP', '11.222.333/0001-81', '123.456.789.110')")
        Executar("INSERT INTO DBO.SEL_EXPORTAR_SCANC_TIPO20_NOTAS_FATURAMENTO (CD_EMPRESA, CD_FILIAL, DT_EMISSAO, CD_STATUS, DS_ENTIDADE, DS_UF, NR_CPFCNPJ, NR_IE, NR_CEP, DS_ENDERECO, NR_NUMERO, DS_BAIRRO, DS_CIDADE, DS_CATEGORIA_ESTABELECIMENTO) " &
                 "VALUES (1, 29, '2029-05-10', 2, 'TRANSPORTADORA 29', 'PR', '44.555.666/0001-07', '9012345678', '80000-000', 'RUA TRES', '30', 'CENTRO', 'CURITIBA', 'TRR')")
        Executar("INSERT INTO DBO.SEL_EXPORTAR_SCANC_TIPO40_NOTAS_FATURAMENTO (CD_EMPRESA, CD_FILIAL, DT_EMISSAO, DS_UF, NR_CPFCNPJ, NR_IE, NR_CEP, CD_SINTEGRA, NR_SERIE, NR_DOCUMENTO, DS_CFOP, CD_FRETE, " &
                 "CD_MATERIAL_INFORMANTE_ANP, NR_QUANTIDADE, VL_TOTAL, NR_QUANTIDADE_GASOLINA_A, NR_BASE_ICMSST_SCANC, VL_BASE_ICMS_PAUTA_ENTIDADE, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, DS_UF_CONSUMO_MATERIAL) " &
                 "VALUES (1, 29, '2029-05-10', 'PR', '44.555.666/0001-07', '9012345678', '80000-000', 55, '1', 2929, '6.102', 0, '320102001', 1000, 5500, 730, '1', 5000, 0, 0, 0, 'PR')")
        Filial = "29"
        Try
            Gerar(6, Path.Combine(Path.GetTempPath(), "jalneMex_outros_scanc"), "01/05/2029", "31/05/2029")
        Finally
            Filial = "1"
            For Each fonte In {"TIPO10", "TIPO20_NOTAS_FATURAMENTO", "TIPO40_NOTAS_FATURAMENTO"}
                Executar("DELETE FROM DBO.SEL_EXPORTAR_SCANC_" & fonte & " WHERE CD_EMPRESA = 1 AND CD_FILIAL = 29")
            Next
        End Try

        Dim arquivo = Directory.GetFiles(Path.Combine(Path.GetTempPath(), "jalneMex_outros_scanc"), "SCANC_*.txt").Single()
        Assert.Equal({"10,11222333000181,""123456789110"",""SP"",""POSTO 29"",""SP"",""123456789110""",
                      "20,44555666000107,""9012345678"","""",""TRANSPORTADORA 29"",""RUA TRES30"",""CENTRO"",""CURITIBA"",""PR"",""80000000"","""",""TRR""",
                      "40,052029,44555666000107,""9012345678"",""PR"",20290510,55,""001"",002929,6102,0,00000000000000,"""","""","""","""",""320102001"",1000.000,5500.00,730.000,1,0000,0.00,0.00,PR",
                      "90,11222333000181,10,1,20,1,40,1,45,0,60,0,62,0,70,0,80,0,90,1,99,4"}, File.ReadAllLines(arquivo))
    End Sub

    ' SCANC (6) with the folder box left blank: the export reports the error in its own window
    ' instead of letting the exception out of the click.
    <Fact>
    Public Sub Scanc_PastaEmBranco_RelataOErro()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Preencher = Sub(tela) Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = ""
        Gerar(6, Path.Combine(Path.GetTempPath(), "jalneMex_outros_scanc"), "01/05/2029", "31/05/2029")
    End Sub

    ' BASF (11), from rows in its sources (plain tables: crops and areas to treat live in no table):
    ' a sales note of the period with its item and the customer's crop.
    <Fact>
    Public Sub Basf_GravaNotaItemEClienteDasFontes()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        For Each fonte In {"", "_ITENS", "_CULTURAS"}
            Executar("DELETE FROM DBO.SEL_EXPORTAR_BASF_NOTAS_FATURAMENTO" & fonte & " WHERE CD_EMPRESA = 1 AND DT_EMISSAO = '2029-06-12'")
        Next
        Executar("INSERT INTO DBO.SEL_EXPORTAR_BASF_NOTAS_FATURAMENTO (CD_EMPRESA, CD_FILIAL, CD_LANCAMENTO, CD_ENTIDADE, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DS_ENTIDADE, DS_ENDERECO_ENTIDADE, NR_NUMERO_ENTIDADE, " &
                 "DS_COMPLEMENTO_ENTIDADE, DS_BAIRRO_ENTIDADE, NR_CEP_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_VENDEDOR, NR_CPFCNPJ_VENDEDOR, DS_NATUREZA, DT_EMISSAO, DT_VENCIMENTO, NR_DOCUMENTO, NR_SERIE_DANFE) " &
                 "VALUES (1, 1, 2929, 9293, 1, 'A PRAZO', 'FAZENDA 29', 'ESTRADA 29', '29', 'KM 2', 'RURAL', '13000-000', '123.456.789-09', 'VENDEDOR 29', '987.654.321-00', 'VENDA', '2029-06-12', '2029-07-12', 2929, '1')")
        Executar("INSERT INTO DBO.SEL_EXPORTAR_BASF_NOTAS_FATURAMENTO_ITENS (CD_EMPRESA, CD_FILIAL, CD_LANCAMENTO, CD_ENTIDADE, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, DS_CULTURA, NR_CODIGO_CULTURA, NR_QUANTIDADE, VL_UNITARIO, VL_DESCONTO, DT_EMISSAO) " &
                 "VALUES (1, 1, 2929, 9293, 2929, 'FUNGICIDA 29', 'LT', 'SOJA', '29', 4, 150, 10, '2029-06-12')")
        Executar("INSERT INTO DBO.SEL_EXPORTAR_BASF_NOTAS_FATURAMENTO_CULTURAS (CD_EMPRESA, CD_FILIAL, CD_CULTURA, DS_CULTURA, DS_AREA_TRATAR, NR_CPFCNPJ_ENTIDADE, DT_EMISSAO) " &
                 "VALUES (1, 1, '29', 'SOJA', '120', '123.456.789-09', '2029-06-12')")
        Try
            Gerar(11, Path.Combine(Path.GetTempPath(), "jalneMex_outros_basf"), "01/06/2029", "30/06/2029")
        Finally
            For Each fonte In {"", "_ITENS", "_CULTURAS"}
                Executar("DELETE FROM DBO.SEL_EXPORTAR_BASF_NOTAS_FATURAMENTO" & fonte & " WHERE CD_EMPRESA = 1 AND DT_EMISSAO = '2029-06-12'")
            Next
        End Try

        Dim linhas = File.ReadAllLines(Directory.GetFiles(Path.Combine(Path.GetTempPath(), "jalneMex_outros_basf"), "*.txt").Single())
        Assert.Equal({"11000123456789099293    FAZENDA 29                              13000000",
                      "3012345678909   FAZENDA 29                              OUTROS",
                      "33000000000000029SOJA                                    0000000120MEDIA"},
                     linhas.Where(Function(l) l.StartsWith("11") OrElse l.StartsWith("30") OrElse l.StartsWith("33")).Select(Function(l) l.TrimEnd()))
        Assert.StartsWith("122929                                    FUNGICIDA 29                            000000000000004000LT             0000000000001500000000000000001000", linhas.Single(Function(l) l.StartsWith("12")))
    End Sub

    ' BASF (11) of a sale by a seller of one name whose item has no crop: the note's 10 line with
    ' the name and a blank second field, and the item's 12 line with the crop description field
    ' filled to its 40 columns.
    <Fact>
    Public Sub Basf_VendedorDeUmNomeEItemSemCultura_GravaOsCamposNaLargura()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        For Each fonte In {"", "_ITENS"}
            Executar("DELETE FROM DBO.SEL_EXPORTAR_BASF_NOTAS_FATURAMENTO" & fonte & " WHERE CD_EMPRESA = 1 AND DT_EMISSAO = '2029-06-13'")
        Next
        Executar("INSERT INTO DBO.SEL_EXPORTAR_BASF_NOTAS_FATURAMENTO (CD_EMPRESA, CD_FILIAL, CD_LANCAMENTO, CD_ENTIDADE, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DS_ENTIDADE, NR_CEP_ENTIDADE, NR_CPFCNPJ_ENTIDADE, " &
                 "DS_VENDEDOR, NR_CPFCNPJ_VENDEDOR, DS_NATUREZA, DT_EMISSAO, DT_VENCIMENTO, NR_DOCUMENTO, NR_SERIE_DANFE) " &
                 "VALUES (1, 1, 2930, 9293, 1, 'A PRAZO', 'FAZENDA 29', '13000-000', '123.456.789-09', 'VENDEDOR', '987.654.321-00', 'VENDA', '2029-06-13', '2029-07-13', 2930, '1')")
        Executar("INSERT INTO DBO.SEL_EXPORTAR_BASF_NOTAS_FATURAMENTO_ITENS (CD_EMPRESA, CD_FILIAL, CD_LANCAMENTO, CD_ENTIDADE, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_CODIGO_CULTURA, NR_QUANTIDADE, VL_UNITARIO, VL_DESCONTO, DT_EMISSAO) " &
                 "VALUES (1, 1, 2930, 9293, 2930, 'HERBICIDA 29', 'LT', '29', 2, 80, 0, '2029-06-13')")
        Try
            Gerar(11, Path.Combine(Path.GetTempPath(), "jalneMex_outros_basf"), "01/06/2029", "30/06/2029")
        Finally
            For Each fonte In {"", "_ITENS"}
                Executar("DELETE FROM DBO.SEL_EXPORTAR_BASF_NOTAS_FATURAMENTO" & fonte & " WHERE CD_EMPRESA = 1 AND DT_EMISSAO = '2029-06-13'")
            Next
        End Try

        Dim linhas = File.ReadAllLines(Directory.GetFiles(Path.Combine(Path.GetTempPath(), "jalneMex_outros_basf"), "*.txt").Single())
        Assert.EndsWith("20290613" & "98765432100".PadLeft(14, "0"c) & "VENDEDOR".PadRight(30) & Space(20), linhas.Single(Function(l) l.StartsWith("10")))
        Assert.EndsWith("29".PadRight(15) & "000000000000000".PadRight(40) & Space(65) & "000000000000000000", linhas.Single(Function(l) l.StartsWith("12")))
    End Sub

    ' The Federal Police maps (7), from rows in their sources (plain tables: the licence, the
    ' controlled products' concentration and density live in no table): the branch with its
    ' technical manager, a purchase and a sale of a controlled product in the period.
    <Fact>
    Public Sub MapasPoliciaFederal_GravaEmpresaProdutoEMovimentacaoDasFontes()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Dim fontes = {"EMPRESA", "MOVIMENTACAO_NOTAFISCAL_ENTRADA", "PRODUTOS_VENDAS"}
        For Each fonte In fontes
            Executar("DELETE FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_" & fonte & " WHERE CD_EMPRESA = 1 AND CD_FILIAL = 29")
        Next
        Executar("INSERT INTO DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_EMPRESA (CD_EMPRESA, CD_FILIAL, DS_FILIAL, NR_CPFCNPJ, NR_CNAE, NR_LICENCA_MAPAS_PF, CD_RESPONSAVEL_MAPAS_PF, DS_RESPONSAVEL, NR_CPFCNPJ_RESPONSAVEL, " &
                 "NR_RG_RESPONSAVEL, DS_ORGAO_EXPEDIDOR_RG_RESPONSAVEL, DS_UF_RG_RESPONSAVEL, NR_DDD_RESPONSAVEL, NR_TELEFONE_RESPONSAVEL, NR_FAX_RESPONSAVEL, DS_EMAIL_RESPONSAVEL, DS_GRUPO_PRINCIPAL_MAPAS_PF, DS_GRUPO_IX_MAPAS_PF, " &
                 "X_GRUPO_I_MAPAS_PF, X_GRUPO_II_MAPAS_PF, X_GRUPO_III_MAPAS_PF, X_GRUPO_IV_MAPAS_PF, X_GRUPO_V_MAPAS_PF, X_GRUPO_VI_MAPAS_PF, X_GRUPO_VII_MAPAS_PF, X_GRUPO_VIII_MAPAS_PF, X_GRUPO_IX_MAPAS_PF) " &
                 "VALUES (1, 29, 'QUIMICA 29', '11.222.333/0001-81', '4683400', '29/2029', 4, 'RESPONSAVEL 29', '123.456.789-09', '12.345.678-9', 'SSP', 'SP', '11', '33334444', '33335555', 'rt@exemplo.com', 'I', '', " &
                 "true, false, false, false, false, false, false, false, false)")
        Executar("INSERT INTO DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_MOVIMENTACAO_NOTAFISCAL_ENTRADA (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, CD_NCM, NR_CONCENTRACAO, NR_DENSIDADE, NR_ESTOQUE_DISPONIVEL, " &
                 "NR_QUANTIDADE, DS_CFOP, NR_DOCUMENTO, NR_CPFCNPJ_FORNECEDOR, NR_CPFCNPJ_TRANSPORTADOR, DT_EMISSAO) VALUES (1, 29, 2929, 'ACETONA 29', 'L', '29141100', 99.5, 0.79, 80, 100, '1.102', 2901, '44.555.666/0001-07', '22.333.444/0001-05', '2029-07-03')")
        Executar("INSERT INTO DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_PRODUTOS_VENDAS (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, CD_NCM, NR_CONCENTRACAO, NR_DENSIDADE, NR_ESTOQUE_DISPONIVEL, " &
                 "NR_QUANTIDADE_FATURAMENTO, DS_CFOP, NR_DOCUMENTO, NR_CPFCNPJ_CLIENTE, NR_CPFCNPJ_TRANSPORTADOR, DT_EMISSAO) VALUES (1, 29, 2929, 'ACETONA 29', 'L', '29141100', 99.5, 0.79, 80, 20, '5.102', 2902, '12.345.678/0001-95', '22.333.444/0001-05', '2029-07-20')")
        Filial = "29"
        Try
            Gerar(7, Path.Combine(Path.GetTempPath(), "jalneMex_outros_mapas"), "01/07/2029", "31/07/2029")
        Finally
            Filial = "1"
            For Each fonte In fontes
                Executar("DELETE FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_" & fonte & " WHERE CD_EMPRESA = 1 AND CD_FILIAL = 29")
            Next
            Executar("DELETE FROM DBO.TMP_MAPAS_PF_PRODUTOS WHERE CD_EMPRESA = 1 AND CD_FILIAL = 29")
        End Try

        Dim linhas = File.ReadAllLines(Path.Combine(Path.GetTempPath(), "jalneMex_outros_mapas", "MapasPF_Movimento7_2029.txt")).Select(Function(l) l.TrimEnd()).ToArray()
        Assert.StartsWith("EM11222333000181QUIMICA 29", linhas(0))
        Assert.Equal("ME112223330001812029JUL", linhas(1))
        Assert.Equal("PR112223330001812029JUL99,50000,790" & New String("0"c, 97) & "1" & New String("0"c, 20) & "2" & New String("0"c, 181) & "L     2914.11.002929 ACETONA 29", linhas(2))
        Assert.Equal({"MV112223330001812029JUL031.10299,50000000000000000000100L     2901      44555666000107223334440001052914.11.002929 ACETONA 29",
                      "MV112223330001812029JUL205.10299,50000000000000000000020L     2902      12345678000195223334440001052914.11.002929 ACETONA 29"}, linhas.Skip(3))
    End Sub

End Class

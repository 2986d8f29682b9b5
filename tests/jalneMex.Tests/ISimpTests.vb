Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' The I-SIMP (ANP) export of company 1, branch 1, run on PostgreSQL through the ADODB stand-in, as
' a user runs it: frm_Exportar_Outros, file type I-SIMP, Executar.
Public Class ISimpTests

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    Private Const Movimento As String = "INSERT INTO DBO.{0} (CD_EMPRESA, CD_FILIAL, NR_REGISTRO_ANP_FILIAL, NR_INSTALACAO_FILIAL, NR_INSTALACAO_ENTIDADE, NR_OPERACAO_ANP, NR_OPERACAO_ANP_NAO_REGULADO, CD_MATERIAL_ANP, NR_QUANTIDADE, VL_CONVERSAO_UNIDADE_ISIMP, NR_MASSA_ANP, NR_CPFCNPJ_ENTIDADE, NR_CNAE, NR_DOCUMENTO, DS_SERIE, DT_EMISSAO, CD_FRETE, VL_UNITARIO, VL_TOTAL) " &
                                              "VALUES (1, 1, '1234567890', '7654321', ?, ?, ?, 530101001, ?, 1000, 0, '11.222.333/0001-81', '4731-8', ?, '1', ?, 9, ?, 0)"

    ' March 2024 of a fuel (ANP 530101001, 1000 ANP units a unit, 1.5 in stock before the
    ' period): a purchase of 2 from a supplier with an ANP installation, a production order making
    ' 0.5 and one consuming 0.3 (no installation: the unregulated operation and the CNPJ). Each
    ' movement is a line, the orders' lines among the entries' and exits' own; each operation
    ' group gets its subtotal (...998) and each direction its total; the stock lines close the
    ' file, and the header counts its lines.
    <Fact>
    Public Sub Exportacao_CompraEOrdensDeProducao_GravaMovimentosTotaisEEstoques()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Empresa = 1
        Variaveis.Codigo_Filial = 1
        Variaveis.Codigo_Usuario = 7

        Dim tabelasMaterial = {"TBL_MATERIAIS", "TBL_MATERIAIS_DADOS_ADICIONAIS", "TBL_MATERIAIS_ESTOQUE", "TBL_MATERIAIS_KARDEX_ESTOQUE"}
        For Each tabela In tabelasMaterial
            Executar("DELETE FROM DBO." & tabela & " WHERE CD_MATERIAL = ?", 9101)
        Next
        Executar("DELETE FROM DBO.TBL_MATERIAIS_DADOS_ADICIONAIS WHERE CD_MATERIAL_ANP = ?", 530101001)
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL) VALUES (?, ?)", 9101, "GASOLINA C COMUM")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_DADOS_ADICIONAIS (CD_MATERIAL, CD_MATERIAL_ANP, VL_CONVERSAO_UNIDADE_ISIMP, NR_MASSA_ANP_ISIMP) VALUES (?, ?, ?, ?)", 9101, 530101001, 1000, 0)
        Executar("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (?, ?, ?, ?)", 1, 1, 9101, "2.2")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_ESTOQUE (CD_CONTADOR, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DT_LANCAMENTO, NR_SALDO) VALUES (?, ?, ?, ?, ?, ?)", 1, 1, 1, 9101, "2024-02-20", "1.5")
        For Each tabela In {"CONTROLE", "MOVIMENTACAO_ENTRADAS", "MOVIMENTACAO_OUTRAS_ENTRADAS", "MOVIMENTACAO_NOTAS_FATURAMENTO", "MOVIMENTACAO_OUTRAS_SAIDAS", "MOVIMENTACAO_ORDEM_PRODUCAO_ENTRADAS", "MOVIMENTACAO_ORDEM_PRODUCAO_SAIDAS"}
            Executar("DELETE FROM DBO.SEL_EXPORTA_ISIMP_REGISTRO_" & tabela & " WHERE CD_EMPRESA = ?", 1)
        Next
        Executar("INSERT INTO DBO.SEL_EXPORTA_ISIMP_REGISTRO_CONTROLE (CD_EMPRESA, CD_FILIAL, NR_REGISTRO_ANP) VALUES (?, ?, ?)", 1, 1, "1234567890")
        Executar(String.Format(Movimento, "SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_ENTRADAS"), "1234", "1011002", "9011002", "2", 123, "2024-03-05", "5")
        Executar(String.Format(Movimento, "SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_ORDEM_PRODUCAO_ENTRADAS"), Nothing, "9021002", "1021002", "0.5", 45, "2024-03-10", "4")
        Executar(String.Format(Movimento, "SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_ORDEM_PRODUCAO_SAIDAS"), Nothing, "9022015", "1022015", "0.3", 46, "2024-03-12", "4")

        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_isimp")
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Using mensagens As New FechaMensagens
            Dim tela As New frm_Exportar_Outros
            tela.Show()
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
            Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
            Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/03/2024"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/03/2024"
            Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = 5
            Dim abertas = mensagens.Fechadas
            Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
            tela.Close()
            tela.Dispose()
            ' The export's one question: whether to type the material's opening stock (no: the
            ' kardex's balance on the day before the period).
            Assert.Equal(abertas + 1, mensagens.Fechadas)
        End Using
        ' The other exports of company 1 don't see the fuel.
        For Each tabela In tabelasMaterial
            Executar("DELETE FROM DBO." & tabela & " WHERE CD_MATERIAL = ?", 9101)
        Next

        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "ISimp.txt"))
        Assert.Equal(11, linhas.Length)
        Assert.Equal("0000000000" & "1234567890" & "032024" & "0000011", linhas(0))
        ' Movement lines: counter, registration, month, operation, installation, entity
        ' installation, product, quantity and ANP quantity (x 1000), class, supplier CNPJ, RAIS,
        ' CNAE, 1554, SIMP and producer registrations, document and series, date, origin, refinery
        ' and batch, freight 9 (19), unit cost (listed product, entries only: 5 / 1000 and 4 / 1000
        ' with five decimals), density, mass and MTR.
        Dim meio = "1" & "0000000" & "11222333000181" & "0000000" & "47318" & "1554" & "0000000000" & "0000000000"
        Dim fim = "000000000" & "0000000" & "00"
        ' The purchase's supplier has an ANP installation: its regulated operation, no CNPJ.
        Assert.Equal("0000000001" & "1234567890032024" & "1011002" & "7654321" & "0001234" & "530101001" & "000000000002000" & "000000000002000" & meio.Replace("11222333000181", "00000000000000") & "0000123" & "01" & "05032024" & "0000000" & "19" & "0000000500" & fim, linhas(1))
        Assert.Equal("0000000002" & "1234567890032024" & "1021002" & "7654321" & "0000000" & "530101001" & "000000000000500" & "000000000000500" & meio & "0000045" & "01" & "10032024" & "0000000" & "19" & "0000000400" & fim, linhas(2))
        ' Subtotal (per operation group), total and stock lines: the sums, zeros, the period's end.
        Dim resto = "0" & "0000000" & "00000000000000" & "0000000" & "00000" & "0000" & "0000000000" & "0000000000" & "0000000" & "00" & "31032024" & "0000000" & "00" & "0000000000" & fim
        Dim produto = "7654321" & "0000000" & "530101001"
        Assert.Equal({"1234567890032024" & "1011998" & produto & "000000000002000" & "000000000002000" & resto,
                      "1234567890032024" & "1021998" & produto & "000000000000500" & "000000000000500" & resto},
                     {linhas(3).Substring(10), linhas(4).Substring(10)}.OrderBy(Function(l) l))
        Assert.Equal("0000000005" & "1234567890032024" & "4011998" & produto & "000000000002500" & "000000000002500" & resto, linhas(5))
        Assert.Equal("0000000006" & "1234567890032024" & "1022015" & produto & "000000000000300" & "000000000000300" & meio & "0000046" & "01" & "12032024" & "0000000" & "19" & "0000000000" & fim, linhas(6))
        Assert.Equal("0000000007" & "1234567890032024" & "1022998" & produto & "000000000000300" & "000000000000300" & resto, linhas(7))
        Assert.Equal("0000000008" & "1234567890032024" & "4012998" & produto & "000000000000300" & "000000000000300" & resto, linhas(8))
        ' Opening stock: 1.5 x 1000; closing: the purchase less the orders' entry and exit, plus
        ' the opening stock.
        Assert.Equal("0000000009" & "1234567890032024" & "3010003" & produto & "000000000001500" & "000000000001500" & resto, linhas(9))
        Assert.Equal("0000000010" & "1234567890032024" & "3020003" & produto & "000000000002700" & "000000000002700" & resto, linhas(10))
    End Sub

End Class

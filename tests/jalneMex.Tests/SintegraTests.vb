Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' The Sintegra export of company 1, branch 1 (db/seed.sql), run on PostgreSQL through the ADODB
' stand-in, as frm_Exportar_Sintegra's Executar button runs it.
Public Class SintegraTests

    ' The screens parse and write dates as the Brazilian users type them (dd/MM/yyyy).
    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    Private Shared Function AbrirTela(pasta As String) As frm_Exportar_Sintegra
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Empresa = 1
        Variaveis.Codigo_Filial = 1

        Executar("DELETE FROM DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA (CD_EMPRESA, CD_FILIAL, X_REGISTRO_74) VALUES (?, ?, 0)", 1, 1)
        Executar("UPDATE DBO.TBL_ENTIDADES SET NR_TELEFONE = ? WHERE CD_ENTIDADE = ?", "11-3333-4444", 1)

        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Dim tela As New frm_Exportar_Sintegra
        Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
        Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
        Campo(Of Label)(tela, "lbl_Empresa").Text = "EMPRESA"
        Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
        Campo(Of ComboBox)(tela, "cmb_Tipo_Movimento").SelectedIndex = 0
        Campo(Of ComboBox)(tela, "cmb_Finalidade_Apresentacao").SelectedIndex = 0
        Return tela
    End Function

    ' A month without movements gives the header records 10 and 11 and the closing 90, each of the
    ' layout's 126 characters, 90 counting three records in all.
    <Fact>
    Public Sub Exportacao_PeriodoSemMovimento_GravaRegistros10_11_90()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra")
        Using New FechaMensagens
            Dim tela = AbrirTela(pasta)
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/01/2024"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/01/2024"
            tela.Gera_Arquivo_Sintegra()
        End Using

        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt"))
        Assert.Equal(3, linhas.Length)
        Assert.All(linhas, Sub(linha) Assert.Equal(126, linha.Length))
        Assert.StartsWith("1011222333000181ISENTO", linhas(0))
        Assert.Contains("2024010120240131", linhas(0))
        Assert.StartsWith("11PRACA DA SE", linhas(1))
        Assert.StartsWith("9011222333000181ISENTO        99" & "00000003", linhas(2))
        Assert.EndsWith("1", linhas(2))
    End Sub

    ' Two sales notes of October 2025 (CFOP 5.102, 18 %, series 1) each give a record 50 with the
    ' client's UF, series, CFOP and rate taken from the note, its item and the client's city, a 51
    ' with its IPI and a 53 with its ST base and tax; with record 54 on, each note's item gives a 54
    ' with its product, quantity and values, and each product sold gives a 75 with its NCM, unit,
    ' rates and price.
    <Fact>
    Public Sub Exportacao_NotasDeVenda_GravaRegistros50_51_53_54_75()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra_50")
        Using New FechaMensagens
            Dim tela = AbrirTela(pasta)
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_50 = 1, X_REGISTRO_51 = 1, X_REGISTRO_53 = 1, X_REGISTRO_54 = 1 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
            Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL IN (?, ?)", 9001, 9002)
            Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, CD_NCM, AL_IPI, AL_ICMS_DENTRO_UF, NR_PERCENTUAL_RED_ICMS, VL_VENDA) VALUES " &
                     "(?, 'CAFE 90', 1, '09012100', 0, 18, 0, 12.5), (?, 'ACUCAR 90', 1, '17019900', 5, 18, 10, 4)", 9001, 9002)
            Executar("UPDATE DBO.TBL_EMPRESAS SET CD_MODELO = ? WHERE CD_EMPRESA = ?", 55, 1)
            Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO IN (?, ?)", 9001, 9002)
            Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO IN (?, ?)", 9001, 9002)
            For Each nota In {9001, 9002}
                Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, DT_LANCAMENTO, DT_EMISSAO, NR_DOCUMENTO, NR_SERIE_NF, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, " &
                         "VL_IPI, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, CD_STATUS) VALUES (?, 1, 1, 4, '2025-10-10', '2025-10-10', ?, '1', 100, 100, 18, ?, ?, ?, 2)", nota, nota - 8900, nota - 9000, (nota - 9000) * 40, (nota - 9000) * 7.2)
                Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_QUANTIDADE, DS_SITTRIBUTARIA, DS_CFOP, AL_ICMS, VL_TOTAL, VL_DESCONTO, " &
                         "VL_BASE_ICMS, VL_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_IPI) VALUES (?, 1, 1, 1, ?, ?, '000', '5.102', 18, 100, 0, 100, 18, 0, 0, 0)", nota, nota, nota - 8998)
            Next
            Campo(Of ComboBox)(tela, "cmb_Tipo_Movimento").SelectedIndex = 2
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/10/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/10/2025"
            tela.Gera_Arquivo_Sintegra()
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_50 = 0, X_REGISTRO_51 = 0, X_REGISTRO_53 = 0, X_REGISTRO_54 = 0 WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", 1, 1)
            ' The October sales would reach the other exports of that month.
            Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO IN (?, ?)", 9001, 9002)
            Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO IN (?, ?)", 9001, 9002)
        End Using

        Dim registros = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt")).Where(Function(l) l.StartsWith("50")).ToList()
        Assert.Equal(2, registros.Count)
        Assert.StartsWith("5022333444000105ISENTO        20251010SP551  000101" & "5102P", registros(0))
        Assert.EndsWith("5102P" & "0000000010000" & "0000000010000" & "0000000001800" & "0000000000000" & "0000000000000" & "1800N", registros(0))
        Assert.Contains("000102" & "5102P", registros(1))
        Dim impostos = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt")).Where(Function(l) l.StartsWith("51") OrElse l.StartsWith("53")).ToList()
        Assert.All(impostos, Sub(linha) Assert.Equal(126, linha.Length))
        Assert.Equal({"5122333444000105ISENTO        20251010SP1  000101" & "5102" & "0000000010000" & "0000000000100" & "0000000000000" & "0000000000000" & Space(20) & "N",
                      "5122333444000105ISENTO        20251010SP1  000102" & "5102" & "0000000010000" & "0000000000200" & "0000000000000" & "0000000000000" & Space(20) & "N",
                      "5322333444000105ISENTO        20251010SP551  000101" & "5102P" & "0000000004000" & "0000000000720" & "0000000000000" & "N" & Space(30),
                      "5322333444000105ISENTO        20251010SP551  000102" & "5102P" & "0000000008000" & "0000000001440" & "0000000000000" & "N" & Space(30)}, impostos)
        Dim itens = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt")).Where(Function(l) l.StartsWith("54") OrElse l.StartsWith("75")).ToList()
        Assert.All(itens, Sub(linha) Assert.Equal(126, linha.Length))
        Assert.Equal({"5422333444000105551  000101510200000100000000009001000000030000000000100000000000000000000000100000000000000000000000000001800",
                      "5422333444000105551  000102510200000100000000009002000000040000000000100000000000000000000000100000000000000000000000000001800",
                      "7520251001202510310000000000900109012100" & "CAFE 90".PadRight(53) & "UN    000001800000000000000001250",
                      "7520251001202510310000000000900217019900" & "ACUCAR 90".PadRight(53) & "UN    005001800010000000000000400"}, itens)
    End Sub

    ' An empty period is refused: the dates are flagged, the warning is shown and no file is
    ' written.
    <Fact>
    Public Sub Exportacao_SemPeriodo_NaoGravaArquivo()
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra_vazio")
        Using mensagens As New FechaMensagens
            Dim tela = AbrirTela(pasta)
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = ""
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = ""
            tela.Gera_Arquivo_Sintegra()

            Assert.Equal("A Data Inicial é Obrigatória.", Variaveis.ErrorProvider.GetError(Campo(Of TextBox)(tela, "txt_DtInicial")))
            Assert.Equal("A Data Final é Obrigatória.", Variaveis.ErrorProvider.GetError(Campo(Of TextBox)(tela, "txt_DtFinal")))
            Assert.Equal(1, mensagens.Fechadas)
        End Using
        Assert.Empty(Directory.GetFiles(pasta))
    End Sub

End Class

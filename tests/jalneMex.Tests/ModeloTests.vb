Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' frm_Exportar_Modelo's Modelo 21/22 files (Convênio 115) for branch 1 of the seed company, run as
' its Executar button runs them.
Public Class ModeloTests

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    Private Shared Sub Limpar()
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO IN (?, ?)", 9751, 9753)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO IN (?, ?)", 9751, 9753)
        Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL IN (?, ?)", 9751, 9752)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_CLASSIFICACAO_ITEM WHERE CD_CLASSIFICACAO = ?", 97)
        Executar("DELETE FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE CD_SERIE = ?", 97)
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9751)
    End Sub

    ' The seed's session for company 1, branch 1, with the subscriber, series 97 (model 21) and its
    ' two items.
    Private Shared Sub Preparar()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Usuario = 1 : Variaveis.Codigo_Empresa = 1 : Variaveis.Codigo_Filial = 1
        Limpar()
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, NR_IE, CD_CIDADE, NR_TIPO_CLIENTE_SERVICO_COMUNICACAO) VALUES (?, 'ASSINANTE 97', '33.444.555/0001-66', '123456789', 3550308, 3)", 9751)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS (CD_EMPRESA, CD_FILIAL, CD_SERIE, CD_SINTEGRA, DS_SERIE, NR_SERIE_DANFE, NR_ULTIMO_VOLUME) VALUES (1, 1, ?, 21, 'MODELO 21', 'U', 1)", 97)
        Executar("INSERT INTO DBO.TBL_MATERIAIS_CLASSIFICACAO_ITEM (CD_CLASSIFICACAO, DS_CLASSIFICACAO_ITEM) VALUES (?, '0101')", 97)
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_CLASSIFICACAO_ITEM, NR_TIPO_ASSINATURA, NR_TIPO_UTILIZACAO) VALUES (?, 'ASSINATURA 97', 97, 1, 2), (?, 'FRANQUIA 97', 97, 1, 2)", 9751, 9752)
    End Sub

    ' The screen as a user fills it for series 97 and October 2025, in a folder of its own that is
    ' empty at each run; a number range goes in its two fields when given.
    Private Shared Sub Exportar(pasta As String, Optional numeroInicial As String = "", Optional numeroFinal As String = "")
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Using New FechaMensagens
            Dim tela As New frm_Exportar_Modelo
            Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
            Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
            Campo(Of TextBox)(tela, "txt_SerieNF").Text = "97"
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/10/2025"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/10/2025"
            Campo(Of TextBox)(tela, "txt_NrDocumento_Inicial").Text = numeroInicial
            Campo(Of TextBox)(tela, "txt_NrDocumento_Final").Text = numeroFinal
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
            Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
        End Using
    End Sub

    ' A communication-service note of series 21 with two items gives a master line with the note's
    ' total, ICMS base and ICMS in cents, and an item line each with its total, base, tax and rate.
    <Fact>
    Public Sub Modelo21_GravaMestreEItensComValoresEmCentavos()
        Preparar()
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_SERIE_NF, CD_STATUS, DT_EMISSAO, NR_DOCUMENTO, VL_TOTAL, VL_BASE_ICMS, VL_ICMS) VALUES (?, 1, 1, 9751, 97, 2, '2025-10-15', 751, 150.25, 100, 18)", 9751)
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_CFOP, NR_QUANTIDADE, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, AL_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS) VALUES (?, 1, 9751, 'ASSINATURA 97', '5.303', 1, 100, 100, 18, 18, 0, 0), (?, 2, 9752, 'FRANQUIA 97', '5.303', 1, 50.25, 0, 0, 0, 50.25, 0)", 9751, 9751)

        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_modelo")
        Exportar(pasta)
        Limpar()

        Dim arquivos = Directory.GetFiles(pasta)
        Dim mestre = File.ReadAllLines(arquivos.Single(Function(a) a.EndsWith("M.001")))
        Dim itens = File.ReadAllLines(arquivos.Single(Function(a) a.EndsWith("I.001")))
        Assert.Equal(1, mestre.Length)
        ' CNPJ 14, IE 14, name 35, UF 2, 1 + 1 + 2, code 12, date 8, model 2, series 3, number 9, MD5 32, then the values.
        Dim valores = mestre(0).Substring(14 + 14 + 35 + 2 + 4 + 12 + 8 + 2 + 3 + 9 + 32, 5 * 12)
        Assert.Equal("000000015025" & "000000010000" & "000000001800" & "000000005025" & "000000000000", valores)
        Assert.Equal(2, itens.Length)
        ' CNPJ 14, UF 2, 1 + 1 + 2, date 8, model 2, series 3, number 9, CFOP 4, item 3, code 10, name 40, class 4, unit 6, quantities 12 + 12, then the values.
        Dim inicio = 14 + 2 + 4 + 8 + 2 + 3 + 9 + 4 + 3 + 10 + 40 + 4 + 6 + 24
        Assert.Equal({"00000010000" & "00000000000" & "00000000000" & "00000010000" & "00000001800" & "00000000000" & "00000000000" & "1800",
                      "00000005025" & "00000000000" & "00000000000" & "00000000000" & "00000000000" & "00000005025" & "00000000000" & "0000"},
                     itens.Select(Function(l) l.Substring(inicio, 7 * 11 + 4)))
    End Sub

    ' With a number range typed, the range narrows the period's notes: a note of the same series
    ' and range issued before the period stays out of the file.
    <Fact>
    Public Sub Modelo21_FaixaDeNumeros_SoNotasDoPeriodo()
        Preparar()
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_SERIE_NF, CD_STATUS, DT_EMISSAO, NR_DOCUMENTO, VL_TOTAL, VL_BASE_ICMS, VL_ICMS) VALUES (?, 1, 1, 9751, 97, 2, '2025-10-15', 751, 100, 100, 18), (?, 1, 1, 9751, 97, 2, '2025-09-15', 752, 100, 100, 18)", 9751, 9753)
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_CFOP, NR_QUANTIDADE, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, AL_ICMS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS) VALUES (?, 1, 9751, 'ASSINATURA 97', '5.303', 1, 100, 100, 18, 18, 0, 0), (?, 1, 9751, 'ASSINATURA 97', '5.303', 1, 100, 100, 18, 18, 0, 0)", 9751, 9753)

        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_modelo_faixa")
        Exportar(pasta, "700", "800")
        Limpar()

        Dim mestre = File.ReadAllLines(Directory.GetFiles(pasta).Single(Function(a) a.EndsWith("M.001")))
        ' The note number (9 digits) follows CNPJ 14, IE 14, name 35, UF 2, 1 + 1 + 2, code 12, date 8, model 2 and series 3.
        Assert.Equal({"000000751"}, mestre.Select(Function(l) l.Substring(14 + 14 + 35 + 2 + 4 + 12 + 8 + 2 + 3, 9)))
    End Sub

End Class

' Drives the SPED Fiscal export screen end to end with block K switched on, then checks the text
' file it writes. ConexaoTests.Sessao builds a session for the screen tag and period, and Conectar
' opens the screen as the host's active MDI child. Only after that are the materials, orders and
' setting written, so the run reads them. The limpar lambda runs before seeding and again after
' the forms close, and it puts X_BLOCO_K back to 0 so later exports find block K off. All
' assertions come after cleanup, on the lines read from the temporary folder.
Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' The SPED Fiscal export of company 1, branch 1 with block K on (the branch's SPED setting
' X_BLOCO_K), run through the host as SpedFiscalTests runs it: block K written from the branch's
' production orders of the period, with the 0190, 0200 and 0210 lines of their items.
Public Class SpedBlocoKTests

    Public Sub New()
        ' The pt-BR culture is why every decimal in the expected lines uses a comma, as in
        ' 0,500000.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ' Two orders of March 2022, each making one product of two items (flour in KG), and a stock the
    ' tax-system integration staged for the user earlier (42 of the seed's product): K230 per order
    ' with its K235 lines, K200 of the branch's stock at the period end that the run stages itself
    ' (the seed's products), the 0210 consumption per unit made under each product, and
    ' block 9's counts.
    <Fact>
    Public Sub Exportacao_OrdensDeProducao_GravaK230K235E0210()
        ' Child tables are emptied before TBL_ORDEM_PRODUCAO, so the orders' dependent rows go
        ' first.
        Dim limpar = Sub()
                         For Each tabela In {"TBL_ORDEM_PRODUCAO_CONSUMO", "TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO", "TBL_ORDEM_PRODUCAO"}
                             Executar("DELETE FROM DBO." & tabela & " WHERE CD_ENTRADA IN (97201, 97202)")
                         Next
                         Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL BETWEEN 97201 AND 97204")
                         Executar("DELETE FROM DBO.TBL_MATERIAIS_UNIDADE WHERE CD_UNIDADE = 972")
                         Executar("DELETE FROM DBO.TMP_INVENTARIO_K200 WHERE CD_USUARIO = 1")
                         Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SPED SET X_BLOCO_K = ? WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1", 0)
                     End Sub
        Dim sessao = ConexaoTests.Sessao("frm_Exportar_SPED_Fiscal", "01/03/2022 a 31/03/2022")
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sped_k")
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Dim mensagens As New FechaMensagens
        Using mensagens
            sessao.Conectar()
            Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
            limpar()
            Executar("INSERT INTO DBO.TBL_MATERIAIS_UNIDADE (CD_UNIDADE, DS_UNIDADE, DS_ABREVIATURA) VALUES (972, 'QUILOGRAMA', 'KG')")
            Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, CD_TIPO_ITEM, CD_NCM) VALUES (97201, 'BOLO 972', 1, '04', '19059090'), " &
                     "(97202, 'PAO 972', 1, '04', '19059010'), (97203, 'FARINHA 972', 972, '01', '11010010'), (97204, 'ACUCAR 972', 1, '01', '17019900')")
            Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_STATUS, DT_ENTRADA, DT_ENTREGA) VALUES (97201, 1, 1, 2, '2022-03-02', '2022-03-04'), (97202, 1, 1, 2, '2022-03-10', '2022-03-11')")
            Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO (CD_ENTRADA, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE_PRODUZIDA) VALUES (97201, 1, 97201, 10), (97202, 1, 97202, 20)")
            ' The 0210 lines are consumption per unit made. The cake order uses 5 KG of flour for
            ' 10 made, so 5 / 10 = 0,500000, and 2.5 of sugar gives 0,250000. The bread order
            ' gives 8 / 20 = 0,400000 and 1 / 20 = 0,050000.
            Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO_CONSUMO (CD_ENTRADA, CD_ITEM, CD_ITEM_PRODUZIDO, CD_MATERIAL, NR_QUANTIDADE_APONTADA) VALUES " &
                     "(97201, 1, 1, 97203, 5), (97201, 2, 1, 97204, 2.5), (97202, 1, 1, 97203, 8), (97202, 2, 1, 97204, 1)")
            ' The expected K200 of product 1 is 100,000, not 42, so this staged row does not reach
            ' the file.
            Executar("INSERT INTO DBO.TMP_INVENTARIO_K200 (CD_USUARIO, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_POSICAO) VALUES (1, 1, 1, 1, 42)")
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SPED SET X_BLOCO_K = ? WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1", 1)
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
            Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
            tela.Close()
            sessao.frm_Pai_Principal.Close()
        End Using
        ' Cleaning up before any assertion keeps a failing assertion from leaving the seeded rows
        ' behind.
        limpar()

        Assert.Empty(mensagens.Textos)
        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "SPED_Fiscal_EMPRESA PADRAO LTDA_Filial_1.txt"), Text.Encoding.GetEncoding("ISO-8859-1"))
        Dim bloco = Function(registro As String) linhas.Where(Function(l) l.StartsWith("|" & registro)).ToArray()
        Assert.Equal({"|0190|KG|QUILOGRAMA|", "|0190|UN|UNIDADE|"}, bloco("0190").OrderBy(Function(l) l))
        Dim bolo = Array.IndexOf(linhas, "|0200|97201|BOLO 972|||UN|04|19059090|0|||0,0000||")
        ' IndexOf gives -1 when the line is missing, and the whole file becomes the failure
        ' message.
        Assert.True(bolo > 0, String.Join(vbLf, linhas))
        ' Each product's two 0210 lines follow its 0200 line directly. They are sorted ordinally
        ' because the test does not fix their order.
        Assert.Equal({"|0210|97203|0,500000|0,000|", "|0210|97204|0,250000|0,000|"}, linhas.Skip(bolo + 1).Take(2).OrderBy(Function(l) l, StringComparer.Ordinal))
        Dim pao = Array.IndexOf(linhas, "|0200|97202|PAO 972|||UN|04|19059010|0|||0,0000||")
        Assert.Equal({"|0210|97203|0,400000|0,000|", "|0210|97204|0,050000|0,000|"}, linhas.Skip(pao + 1).Take(2).OrderBy(Function(l) l, StringComparer.Ordinal))
        Assert.Contains("|0200|97203|FARINHA 972|||KG|01|11010010|0|||0,0000||", linhas)
        Assert.Contains("|0200|1|PRODUTO PADRAO|7891234567895||UN|00|21069090|0|21||0,0000||", linhas)
        ' There are eight 0200 lines: the four seed products of K200 (1, 2, 20, 28) plus the four
        ' materials inserted here. There are four 0210 lines, two per product made.
        Assert.Equal(8, bloco("0200").Length)
        Assert.Equal(4, bloco("0210").Length)

        Dim k = linhas.SkipWhile(Function(l) Not l.StartsWith("|K001|")).TakeWhile(Function(l) l.StartsWith("|K")).ToArray()
        ' K990 counts the block's own lines: K001, K100, four K200, two K230, four K235 and K990
        ' itself make 13. K230 carries the order's DT_ENTRADA and DT_ENTREGA, and K235 takes
        ' DT_ENTREGA.
        Assert.Equal({"|K001|0|", "|K100|01032022|31032022|", "|K200|31032022|1|100,000|0||", "|K200|31032022|2|100,000|0||", "|K200|31032022|20|100,000|0||", "|K200|31032022|28|100,000|0||",
                      "|K230|02032022|04032022|97201|97201|10,000|", "|K235|04032022|97203|5,000000||", "|K235|04032022|97204|2,500000||",
                      "|K230|10032022|11032022|97202|97202|20,000|", "|K235|11032022|97203|8,000000||", "|K235|11032022|97204|1,000000||",
                      "|K990|13|"}, k)
        ' After splitting on the pipe, field 3 of K200 and field 2 of 0200 hold the product code,
        ' so every product in stock must have its 0200.
        Assert.All(k.Where(Function(l) l.StartsWith("|K200|")), Sub(l) Assert.Contains(bloco("0200"), Function(p) p.Split("|"c)(2) = l.Split("|"c)(3)))

        SpedFiscalTests.Bloco9_Conta(linhas)
    End Sub

End Class

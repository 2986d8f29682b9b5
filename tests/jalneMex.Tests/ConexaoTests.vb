' Builds a jalneMex.Conexao session the way a host application fills it and opens import and
' integration screens through it, one screen per test, then checks what Executar wrote to the
' database. Sessao fills the connection, company, branch and user codes, the period and the
' host-side controls, shows an MDI parent and records the tag; Conectar then opens the screen that
' tag selects as the parent's active child. Each test seeds rows or writes an input file under the
' temp folder, fills the screen's controls (two tests set private fields by reflection), clicks
' btn_Executar inside a FechaMensagens scope, and closes the screen and parent before querying
' through Variaveis.CnBanco. Colunas builds the fixed-column lines the MD and COTEPE imports read.
' Most tests delete what they seeded in a Finally block, children before parents.
Imports System.Windows.Forms
Imports jalneMex

' The host's part, as examples/jalneMexHost does it: the session handed to Conexao, and Conectar
' opening the screen that the tag names in the host's MDI window.
Public Class ConexaoTests

    Public Sub New()
        ' xUnit creates a new instance per test, so each test runs under pt-BR, which the files'
        ' decimal commas and dd/MM dates need.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ''' <summary>The seed's server and login, company 1, branch 1 and user ADMIN, the period, and the host's MDI
    ''' window, status bar and menu images (blank), as the host fills them.</summary>
    Friend Shared Function Sessao(tag As String, periodo As String) As jalneMex.Conexao
        ' Spelled jalneMex.Conexao because the bare name Conexao is the connection value passed to
        ' Open here.
        Dim host As New jalneMex.Conexao
        ' The session's main connection is opened before any screen exists; tests later point
        ' Variaveis.CnBanco at it so their queries see what the screen wrote.
        host.CnBanco_Principal.Open(Conexao)
        host.Ds_Server_Name_Principal = "localhost"
        host.Ds_Database_Name_Principal = "pdv"
        host.User_DB_Principal = "pdv"
        host.Senha_DB_Principal = "pdv"
        ' The log connection is the same object as the main one, so both use one open connection.
        host.CnBanco_Log_Principal = host.CnBanco_Principal
        host.Codigo_Empresa_Principal = 1
        host.Codigo_Filial_Principal = 1
        host.Codigo_Usuario_Principal = 1
        ' Plain text of two dd/MM/yyyy dates joined by " a ", the form every caller passes.
        host.Ds_Periodo = periodo
        ' The status label, error provider, progress bar, loading item and image list are fresh
        ' controls never shown, there only so screens can write to them.
        host.st_Status_Principal = New ToolStripStatusLabel
        host.ErrorProvider_Principal = New ErrorProvider
        host.ProgressBar_Principal = New ProgressBar
        host.Loading_Principal = New MRG.Controls.UI.LoadingCircleToolStripMenuItem
        host.img_Menus_Principal = New ImageList
        ' Adds 165 blank 16×16 images, indices 0 to 164, so any menu image index up to 164
        ' resolves.
        For i = 0 To 164
            host.img_Menus_Principal.Images.Add(New Drawing.Bitmap(16, 16))
        Next
        ' The parent must be an MDI container and shown so Conectar's screen can become its
        ' ActiveMdiChild.
        host.frm_Pai_Principal = New Form With {.IsMdiContainer = True}
        host.frm_Pai_Principal.Show()
        ' The tag is the only thing choosing which screen Conectar opens.
        host.Tag_Exportacao = tag
        Return host
    End Function

    ''' <summary>A fixed-column line: the record's type, then each (column, text) pair in place, the
    ''' rest zeros.</summary>
    Private Shared Function Colunas(registro As String, campos As Object()) As String
        ' The line starts as the record type padded with '0' to 340 characters, so columns the
        ' caller leaves out read as zeros.
        Dim texto As New Text.StringBuilder(registro.PadRight(340, "0"c))
        ' Pairs are read two at a time, column first; an odd-length array would read past its end
        ' on the last pair.
        For i = 0 To campos.Length - 1 Step 2
            ' Column is 1-based; removing as many characters as the text has and inserting it at
            ' the same index overwrites in place and keeps the length 340, e.g. {47, "000077"}
            ' fills characters 47 to 52; a later pair overwrites an earlier one where they
            ' overlap.
            texto.Remove(CInt(campos(i)) - 1, CStr(campos(i + 1)).Length).Insert(CInt(campos(i)) - 1, CStr(campos(i + 1)))
        Next
        Return texto.ToString()
    End Function

    ' The CT-e accounting tag opens the tax-system integration with its CT-e export ("Saídas -
    ' Conhecimento de Transporte") ticked and the option groups locked.
    <Fact>
    Public Sub IntegracaoContabilCte_AbreComConhecimentoDeTransporteMarcado()
        Dim sessao = ConexaoTests.Sessao("frm_Integracao_Contabil_CTE", "01/11/2026 a 30/11/2026")
        Using New FechaMensagens
            sessao.Conectar()
        End Using
        Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
        ' The CT-e tag opens a screen of another name than the tag itself.
        Assert.Equal("frm_Integracao_Mivorio_Tributario", tela.Name)
        ' The checked items are compared by their display text.
        Dim marcadas = Campo(Of CheckedListBox)(tela, "ckd_Opcoes").CheckedItems.Cast(Of Object).Select(Function(item) item.ToString()).ToList()
        Assert.Contains("Saídas - Conhecimento de Transporte", marcadas)
        Assert.DoesNotContain("Produção e Estoque - Ordem de Produção - Terceiros", marcadas)
        ' The option group is disabled, so the user cannot change the ticked exports.
        Assert.False(Campo(Of GroupBox)(tela, "grp_Opcoes_Exportacao").Enabled)
        tela.Close()
        sessao.frm_Pai_Principal.Close()
    End Sub

    ' The IE check of Sintegra's register (Rondônia's file: CNPJ and IE, 14 digits each): choosing
    ' the state and running the file updates the state's entity whose CNPJ the file names with the
    ' masked IE, active, and says so in its comment; one the file lacks, whose comment is short, gets
    ' the not-found warning.
    <Fact>
    Public Sub ImportarIeSintegra_AtualizaIeDaEntidadeDoEstado()
        Dim sessao = ConexaoTests.Sessao("frm_Importar_IE_SINTEGRA", "01/11/2026 a 30/11/2026")
        Variaveis.CnBanco = sessao.CnBanco_Principal
        ' Deletes leftovers from an earlier failed run before seeding, since the inserts use fixed
        ' keys.
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE IN (?, ?)", 9190, 9191)
        Executar("DELETE FROM DBO.TBL_ENDERECO_CIDADES WHERE CD_CIDADE = ?", 1100205)
        ' A city of state RO, so both entities below belong to the state the screen will choose.
        Executar("INSERT INTO DBO.TBL_ENDERECO_CIDADES (CD_CIDADE, CD_ESTADO, DS_CIDADE, DS_UF) VALUES (?, 23, 'PORTO VELHO', 'RO')", 1100205)
        ' Inactive, with an empty IE, and a CNPJ whose digits match the first line of the file.
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, NR_IE, CD_CIDADE, X_ATIVO) VALUES (?, 'CLIENTE RO', '19.190.190/0001-90', '', 1100205, 0)", 9190)
        ' Its CNPJ is in no file line and its comment is the short 'OK'.
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, NR_IE, CD_CIDADE, X_ATIVO, DS_COMENTARIO) VALUES (?, 'FORA DO ARQUIVO', '91.919.191/0001-91', '1', 1100205, 1, 'OK')", 9191)
        Dim arquivo = IO.Path.Combine(IO.Path.GetTempPath(), "jalneMex_ie_ro.txt")
        ' Each line is 28 digits, the CNPJ's 14 then the IE's 14; only the first line's CNPJ
        ' belongs to a seeded entity.
        IO.File.WriteAllLines(arquivo, {"19190190000190" & "00000000625213", "11111111000111" & "00000000625213", "22222222000122" & "00000000625213"})

        Using mensagens As New FechaMensagens
            sessao.Conectar()
            Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
            Assert.Equal("frm_Importar_IE_SINTEGRA", tela.Name)
            ' Nothing may be reported while the screen loads.
            Assert.Empty(mensagens.Textos)
            Campo(Of ComboBox)(tela, "cmb_UF").SelectedItem = "RO"
            ' The private fileName field is set by reflection, so renaming that field breaks this
            ' test only at run time.
            tela.GetType().GetField("fileName", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(tela, arquivo)
            Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
            ' Only one file line matched a registered entity, hence one updated record.
            Assert.Contains(mensagens.Textos, Function(texto) texto.Contains("1 Registros Atualizados"))
            tela.Close()
            sessao.frm_Pai_Principal.Close()
        End Using
        Dim entidade = Variaveis.CnBanco.Execute("SELECT NR_IE, X_ATIVO, DS_COMENTARIO FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = 9190")
        ' The file's 14 IE digits come back masked with a hyphen before the last digit.
        Assert.Equal("0000000062521-3", entidade.Fields("NR_IE").Value)
        Assert.True(CBool(entidade.Fields("X_ATIVO").Value))
        Assert.Contains("Rotina Validadora", CStr(entidade.Fields("DS_COMENTARIO").Value))
        Assert.Contains("Não Encontrado", CStr(Variaveis.CnBanco.Execute("SELECT DS_COMENTARIO FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = 9191").Fields(0).Value))
        ' These deletes are not in a Finally block, so they run only when every assertion above
        ' passed.
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE IN (?, ?)", 9190, 9191)
        Executar("DELETE FROM DBO.TBL_ENDERECO_CIDADES WHERE CD_CIDADE = ?", 1100205)
    End Sub

    ' The IBPT table: each NCM line (tipo 0) sets the approximate tax rate of the products of that
    ' NCM to its national federal, state and municipal rates summed; a service line (tipo 1) of the
    ' same code changes nothing.
    <Fact>
    Public Sub ImportarIbpt_SomaAsAliquotasNosProdutosDoNcm()
        Dim sessao = ConexaoTests.Sessao("frm_Importar_IBPT", "01/11/2026 a 30/11/2026")
        Dim arquivo = IO.Path.Combine(IO.Path.GetTempPath(), "jalneMex_ibpt.csv")
        ' Semicolon-separated with decimal commas, written in ISO-8859-1; the header line comes
        ' first.
        IO.File.WriteAllLines(arquivo, {"codigo;ex;tipo;descricao;nacionalfederal;importadosfederal;estadual;municipal;vigenciainicio",
                                        "21069090;;0;PREPARACOES ALIMENTICIAS;13,45;15,00;18,00;0,00;01/01/2026",
                                        "21069090;;1;SERVICO;1,00;1,00;1,00;1,00;01/01/2026"}, Text.Encoding.GetEncoding("ISO-8859-1"))
        Using New FechaMensagens
            sessao.Conectar()
            Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
            Assert.Equal("frm_Importar_IBPT", tela.Name)
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = arquivo
            Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
            tela.Close()
            sessao.frm_Pai_Principal.Close()
        End Using
        Dim aliquotas = Variaveis.CnBanco.Execute("SELECT MIN(AL_TRIBUTOS_NF) AS MENOR, MAX(AL_TRIBUTOS_NF) AS MAIOR FROM DBO.TBL_MATERIAIS WHERE CD_NCM = '21069090'")
        ' 13,45 national federal + 18,00 state + 0,00 municipal = 31,45; the 15,00 import rate and
        ' the service line are not counted, and min equal to max shows every product of the NCM
        ' got it.
        Assert.Equal(31.45D, CDec(aliquotas.Fields("MENOR").Value))
        Assert.Equal(31.45D, CDec(aliquotas.Fields("MAIOR").Value))
        ' Resets the rate so a rerun cannot pass on a value left by this one.
        Executar("UPDATE DBO.TBL_MATERIAIS SET AL_TRIBUTOS_NF = 0 WHERE CD_NCM = ?", "21069090")
    End Sub

    ' The city hall's return of the RPS (São Paulo's own module, the branch's): each line's NFS-e
    ' number (field 6) and verification code (field 3) go onto the billing note of that number and
    ' series, whose NFS-e status becomes 4; the header line is passed over.
    <Fact>
    Public Sub ImportarRetornoRps_GravaNumeroEVerificacaoNaNota()
        Dim sessao = ConexaoTests.Sessao("frmImportarRetornoRpsNFSe", "01/11/2026 a 30/11/2026")
        Variaveis.CnBanco = sessao.CnBanco_Principal
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9193)
        ' Launch 9193 with series 9193 and number 193, matching the RPS and series of the data
        ' line below.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_SERIE, NR_DOCUMENTO, DT_EMISSAO, VL_TOTAL) VALUES (?, 1, 1, ?, 193, '2026-11-12', 80)", 9193, 9193)
        ' With this branch setting the screen preselects the city hall's own module, checked a few
        ' lines below.
        Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET DS_SOFTWARE_NFSE = ? WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1", "PRÓPRIO DO MUNICÍPIO")
        Try
            Using New FechaMensagens
                sessao.Conectar()
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                Assert.Equal("frmImportarRetornoRpsNFSe", tela.Name)
                Assert.Equal("PRÓPRIO DO MUNICÍPIO", Campo(Of ComboBox)(tela, "cmbModuloNFSe").SelectedItem)
                Campo(Of TextBox)(tela, "txtSerie").Text = "9193"
                Campo(Of TextBox)(tela, "txtCaminhoArquivo").Text = "retorno.csv"
                ' The lines the screen processes are put in its private ArrayArquivo field by
                ' reflection, the header line first.
                tela.GetType().GetField("ArrayArquivo", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(tela,
                    New String() {"Tipo;Data;Hora;Codigo de Verificacao;RPS;Serie;Numero da NFS-e", "1;12/11/2026;10:00;AB12-CD34;193;9193;193"})
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                ' The first tree node reports the launch it updated.
                Assert.Equal("Lancamento 9193 atualizado.", Campo(Of TreeView)(tela, "TreeView").Nodes(0).Text)
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
            Dim nota = Variaveis.CnBanco.Execute("SELECT DS_VERIFICACAO_NFSE, NR_NUMERO_NFSE, CD_STATUS_NFSE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = 9193")
            Assert.Equal("AB12-CD34", nota.Fields("DS_VERIFICACAO_NFSE").Value)
            Assert.Equal(193, CInt(nota.Fields("NR_NUMERO_NFSE").Value))
            ' Status 4 is the value the screen writes, as the comment above the test says.
            Assert.Equal(4, CInt(nota.Fields("CD_STATUS_NFSE").Value))
        Finally
            ' The branch setting goes back to NULL so other tests see the branch without an NFS-e
            ' module.
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET DS_SOFTWARE_NFSE = NULL WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
            Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9193)
        End Try
    End Sub

    ' The Controláveis' entry notes (fixed columns): the header line (H) writes supplier 9191's note,
    ' and its item line (I) the item of the material whose import code it names; the note's totals
    ' are then summed from its items.
    <Fact>
    Public Sub ImportarArquivoEntradaMd_GravaNotaEItemESomaOsTotais()
        Dim sessao = ConexaoTests.Sessao("frm_Importar_Arquivo_Entrada_MD", "01/11/2026 a 30/11/2026")
        Variaveis.CnBanco = sessao.CnBanco_Principal
        ' Supplier 9191 carries the CNPJ that both lines hold at column 23.
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, CD_CIDADE, X_ATIVO, X_FORNECEDOR) VALUES (?, 'FORNECEDOR MD', '19.191.919/0001-91', 3550308, 1, 1)", 9191)
        ' The item line names this material through its import code at column 42.
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_IMPORTACAO) VALUES (?, 'CONTROLAVEL', '00009191')", 9191)
        IO.Directory.CreateDirectory(IO.Path.Combine("C:", "nMivorioEmp")) ' the ERP's folder, where the import logs the notes it refuses
        Dim arquivo = IO.Path.Combine(IO.Path.GetTempPath(), "jalneMex_md.txt")
        ' The header's total is 13 digits at column 82 plus 2 at column 95: "0000000000100" and
        ' "50" give 100.50, the payable asserted below.
        IO.File.WriteAllLines(arquivo, {
            Colunas("H", {2, "     ", 7, "9191      ", 17, "1    ", 22, " ", 23, "19191919000191", 37, "1.102", 52, "12/11/2026", 62, "10/11/2026", 72, "10/12/2026", 82, "0000000000100", 95, "50", 162, "Normal              "}),
            Colunas("I", {2, "     ", 7, "9191      ", 17, "1    ", 22, " ", 23, "19191919000191", 37, "1    ", 42, "00009191", 65, "00200", 70, "000000000010000", 90, "0000000000100", 105, "0000000000018", 195, "0000000000100", 240, "1.102", 285, "1", 300, "ITEM CONTROLAVEL".PadRight(40)})})
        Try
            Using mensagens As New FechaMensagens
                sessao.Conectar()
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                Assert.Equal("frm_Importar_Arquivo_Entrada_MD", tela.Name)
                ' Code 1 is put in each box, the seed's subgroup, nature, item type and unit.
                For Each caixa In {"txt_SubGrupo", "txt_Natureza", "txt_Tipo_Item", "txt_Unidade"}
                    Campo(Of TextBox)(tela, caixa).Text = "1"
                Next
                Campo(Of TextBox)(tela, "txt_Caminho_Notas_Fiscais").Text = arquivo
                ' Ticks the second option of the list before running.
                Campo(Of CheckedListBox)(tela, "ckd_Opcoes").SetItemChecked(1, True)
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                ' Only the last reported message is compared, so earlier ones may appear.
                Assert.Equal("Importação concluída com sucesso!", mensagens.Textos.Last())
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
            Dim nota = Variaveis.CnBanco.Execute("SELECT N.VL_MATERIAIS, N.VL_ICMS, N.VL_TOTAL, I.CD_MATERIAL, I.NR_QUANTIDADE, I.VL_UNITARIO FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA N " &
                                                 "INNER JOIN DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS I ON I.CD_ENTRADA = N.CD_ENTRADA WHERE N.CD_FORNECEDOR = 9191")
            Assert.Equal(100D, CDec(nota.Fields("VL_MATERIAIS").Value))
            Assert.Equal(18D, CDec(nota.Fields("VL_ICMS").Value))
            ' The note's totals are summed from its single item, giving 100, while the payable
            ' takes the header's 100.50.
            Assert.Equal(100D, CDec(nota.Fields("VL_TOTAL").Value))
            Assert.Equal(9191, CInt(nota.Fields("CD_MATERIAL").Value))
            Assert.Equal(2D, CDec(nota.Fields("NR_QUANTIDADE").Value))
            Assert.Equal(50D, CDec(nota.Fields("VL_UNITARIO").Value))
            ' The header's total, 13 integer digits and 2 decimals, is the payable's value.
            Assert.Equal(100.5D, CDec(Variaveis.CnBanco.Execute("SELECT VL_TITULO FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE CD_FORNECEDOR = 9191").Fields("VL_TITULO").Value))
        Finally
            ' Deleted child tables first: items, note installments, notes, then payable
            ' installments, payables, and finally material and supplier.
            Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_MATERIAL = ?", 9191)
            Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS WHERE CD_ENTRADA IN (SELECT CD_ENTRADA FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_FORNECEDOR = ?)", 9191)
            Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_FORNECEDOR = ?", 9191)
            Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE CD_FORNECEDOR = ?)", 9191)
            Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE CD_FORNECEDOR = ?", 9191)
            Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = ?", 9191)
            Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9191)
        End Try
    End Sub

    ' The SPED's partners and notes: the partner (0150) is written from its CNPJ, the entry note it
    ' supplied (C100, entrada, third party's) is written, and, once the file is read, the partner's
    ' last purchase is that note's date and total. The note's complementary information (C110) before
    ' its items does not end the note, and its item (C170), without a complementary description as
    ' most are, is written under it.
    <Fact>
    Public Sub ImportarSped_GravaParceiroENotaECalculaUltimaCompra()
        Dim sessao = ConexaoTests.Sessao("frm_Importar_SPED", "01/11/2026 a 30/11/2026")
        Variaveis.CnBanco = sessao.CnBanco_Principal
        ' Series 9192 with code 1, the series field the C100 line carries.
        Executar("INSERT INTO DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS (CD_EMPRESA, CD_FILIAL, CD_SERIE, CD_SINTEGRA, DS_SERIE, DS_ESPECIE_NF, X_ATIVO) VALUES (1, 1, ?, 1, 'NF SERIE 1', 'NF', true)", 9192)
        Dim arquivo = IO.Path.Combine(IO.Path.GetTempPath(), "jalneMex_sped.txt")
        ' Pipe-delimited lines that each begin and end with '|': 0150 gives partner code 9192,
        ' C100 an entry note 9192 of 150,00, C110 sits between the note and its item, C170 one
        ' item of quantity 2 and total 100,00.
        IO.File.WriteAllLines(arquivo, {"|0000|015|0|01112026|30112026|EMPRESA PADRAO LTDA|11222333000181||SP|110042490114|3550308|||A|1|",
                                        "|0150|9192|FORNECEDOR SPED|1058|19192919000192||110042490115|3550308||RUA A|10||CENTRO|",
                                        "|C100|0|1|9192|55|00|1|9192|35261119192919000192550010000091921000091920|10112026|12112026|150,00|0|0,00|0,00|150,00|9|0,00|0,00|0,00|150,00|27,00|0,00|0,00|0,00|0,00|0,00|0,00|0,00|",
                                        "|C110|1|PEDIDO 9192|",
                                        "|C170|1|9193||2|UN|100,00|0,00|0|000|1102||100,00|18,00|18,00|0,00|0,00|0,00|0|||0,00|0,00|0,00|50|0,00|0,00|||0,00|50|0,00|0,00|||0,00||0|",
                                        "|C990|5|", "|9999|6|"}, Text.Encoding.GetEncoding("ISO-8859-1"))
        ' Kept as a string because it is reused both in the item query and in the cleanup.
        Dim notas = "SELECT CD_ENTRADA FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_FORNECEDOR IN (SELECT CD_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_IMPORTACAO = 9192)"
        Try
            Using mensagens As New FechaMensagens
                sessao.Conectar()
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                Assert.Equal("frm_Importar_SPED", tela.Name)
                ' Code 1 is put in each box, the seed's subgroup, natures, genre, document type,
                ' payment form and wallet.
                For Each caixa In {"txt_SubGrupo", "txt_Natureza", "txt_Natureza_Saida", "txt_Genero", "txt_Tpo_Documento", "txt_FormaPagamento", "txt_Carteira"}
                    Campo(Of TextBox)(tela, caixa).Text = "1"
                Next
                Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = arquivo
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                Assert.Equal("IMPORTAÇÃO REALIZADA COM SUCESSO!", mensagens.Textos.Last())
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
            ' The partner is found by its import code 9192, which the 0150 line supplied.
            Dim parceiro = Variaveis.CnBanco.Execute("SELECT E.DS_ENTIDADE, E.DT_ULTIMA_COMPRA, E.VL_ULTIMA_COMPRA, N.NR_DOCUMENTO FROM DBO.TBL_ENTIDADES E " &
                                                     "INNER JOIN DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA N ON N.CD_FORNECEDOR = E.CD_ENTIDADE WHERE E.CD_IMPORTACAO = 9192")
            Assert.Equal("FORNECEDOR SPED", parceiro.Fields("DS_ENTIDADE").Value)
            Assert.Equal(9192, CInt(parceiro.Fields("NR_DOCUMENTO").Value))
            ' The partner's last purchase takes the C100's first date.
            Assert.Equal(New Date(2026, 11, 10), CDate(parceiro.Fields("DT_ULTIMA_COMPRA").Value))
            ' The note's total of 150,00 becomes the last purchase value.
            Assert.Equal(150D, CDec(parceiro.Fields("VL_ULTIMA_COMPRA").Value))
            Dim item = Variaveis.CnBanco.Execute("SELECT CD_ITEM, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA IN (" & notas & ")")
            ' A row must exist, showing the C110 line did not close the note before its C170 item.
            Assert.False(item.EOF)
            Assert.Equal(1, CInt(item.Fields("CD_ITEM").Value))
            ' The unit price of 50 over quantity 2 gives the item total of 100 checked next.
            Assert.Equal(50D, CDec(item.Fields("VL_UNITARIO").Value))
            Assert.Equal(100D, CDec(item.Fields("VL_TOTAL").Value))
        Finally
            Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA IN (" & notas & ")")
            Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_FORNECEDOR IN (SELECT CD_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_IMPORTACAO = ?)", 9192)
            ' The partner is removed by import code, after the notes that reference it.
            Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_IMPORTACAO = ?", 9192)
            Executar("DELETE FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE CD_SERIE = ?", 9192)
        End Try
    End Sub

    ' A SAT CF-e of the folder is written as a till receipt of the printer, its item found by its
    ' barcode, and, with the import set to move stock, the item's stock is booked in the kardex under
    ' the receipt (origin 44).
    <Fact>
    Public Sub ImportarNFCeSAT_GravaCupomEMovimentaEstoque()
        ' The 44-digit access key; it appears in the XML's Id after "CFe", and the receipt is
        ' looked up and deleted by that same prefixed text.
        Const Chave As String = "35261111222333000181590009001930001939191911"
        Dim sessao = ConexaoTests.Sessao("frm_Importar_NFCeSAT", "01/11/2026 a 30/11/2026")
        Variaveis.CnBanco = sessao.CnBanco_Principal
        Dim pasta = IO.Path.Combine(IO.Path.GetTempPath(), "jalneMex_cfe_importar")
        ' A fresh folder so cfe.xml is the only file the screen imports from it.
        If IO.Directory.Exists(pasta) Then IO.Directory.Delete(pasta, True)
        IO.Directory.CreateDirectory(pasta)
        ' One CF-e with one item: code 2, barcode 7891234567901, quantity 2 at 5,00, total 10,00,
        ' paid 10,00 with no change.
        IO.File.WriteAllText(IO.Path.Combine(pasta, "cfe.xml"),
            "<envCFe><LoteCFe><CFe><infCFe Id=""CFe" & Chave & """ versao=""0.07"">" &
            "<ide><cUF>35</cUF><mod>59</mod><nserieSAT>900001234</nserieSAT><nCFe>919391</nCFe><dEmi>20261112</dEmi><hEmi>101500</hEmi><tpAmb>2</tpAmb></ide>" &
            "<emit><CNPJ>11222333000181</CNPJ><xNome>EMPRESA PADRAO LTDA</xNome><enderEmit><xMun>SAO PAULO</xMun></enderEmit><IE>ISENTO</IE></emit><dest><CPF>91939193919</CPF></dest>" &
            "<det nItem=""1""><prod><cProd>2</cProd><cEAN>7891234567901</cEAN><xProd>REFRIGERANTE LATA</xProd><CFOP>5102</CFOP><uCom>UN</uCom><qCom>2.0000</qCom><vUnCom>5.00</vUnCom><vProd>10.00</vProd><vItem>10.00</vItem></prod>" &
            "<imposto><ICMS><ICMS00><Orig>0</Orig><CST>00</CST><pICMS>18.00</pICMS></ICMS00></ICMS><PIS><PISNT><CST>07</CST></PISNT></PIS><COFINS><COFINSNT><CST>07</CST></COFINSNT></COFINS></imposto></det>" &
            "<total><ICMSTot><vICMS>1.80</vICMS><vProd>10.00</vProd><vDesc>0.00</vDesc><vOutro>0.00</vOutro></ICMSTot><vCFe>10.00</vCFe><vCFeLei12741>0.00</vCFeLei12741></total>" &
            "<pgto><MP><cMP>01</cMP><vMP>10.00</vMP></MP><vTroco>0.00</vTroco></pgto></infCFe></CFe></LoteCFe></envCFe>")
        ' Customer 9193's masked CPF has the digits of the XML's dest CPF.
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, DS_ENDERECO, CD_CIDADE, X_ATIVO, X_CLIENTE) VALUES (?, 'CLIENTE CFE', '919.391.939-19', 'RUA B', 3550308, 1, 1)", 9193)
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO (CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_TIPO_PAGAMENTO, X_ATIVO) VALUES (?, 'A VISTA SAT', 0, 1)", 9193)
        ' Printer 2, the one txt_Impressora names, is flagged as SAT.
        Executar("UPDATE DBO.TBL_PDV_IMPRESSORAS SET X_SAT_CFE = true WHERE CD_IMPRESSORA = ?", 2)
        ' The setting that makes the import book stock.
        Executar("UPDATE DBO.TBL_CONFIGURACOES_PADRAO_SISTEMA SET X_MOVIMENTAR_ESTOQUE_IMPORTAR_NFCE = true")
        Try
            Using mensagens As New FechaMensagens
                sessao.Conectar()
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                Assert.Equal("frm_Importar_NFCeSAT", tela.Name)
                ' These combo choices are by index, so they depend on the order of each combo's
                ' items.
                Campo(Of ComboBox)(tela, "cmb_CadastraProduto").SelectedIndex = 0
                Campo(Of ComboBox)(tela, "cmb_GeraFinanceiro").SelectedIndex = 0
                Campo(Of ComboBox)(tela, "cmbTipoPagamento").SelectedIndex = 0
                Campo(Of ComboBox)(tela, "cmb_TipoArquivoImportar").SelectedIndex = 1
                For Each caixa In {"txt_Natureza", "txt_Natureza_ST"}
                    Campo(Of TextBox)(tela, caixa).Text = "1"
                Next
                Campo(Of TextBox)(tela, "txt_Impressora").Text = "2"
                ' The path is the folder, not the file.
                Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                Assert.Equal("Importação dos arquivos concluído!", mensagens.Textos.Last())
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
            Dim cupom = Variaveis.CnBanco.Execute("SELECT P.CD_PDV, P.VL_TOTAL_CUPOM, I.CD_MATERIAL, K.CD_ORIGEM FROM DBO.TBL_PDV P INNER JOIN DBO.TBL_PDV_ITENS I ON I.CD_PDV = P.CD_PDV " &
                                                  "INNER JOIN DBO.TBL_MATERIAIS_KARDEX_ESTOQUE K ON K.CD_LANCAMENTO = P.CD_PDV AND K.CD_MATERIAL = I.CD_MATERIAL WHERE P.NR_CHAVE_NFE = 'CFe" & Chave & "'")
            Assert.Equal(10D, CDec(cupom.Fields("VL_TOTAL_CUPOM").Value))
            Assert.Equal(2, CInt(cupom.Fields("CD_MATERIAL").Value))
            Assert.Equal(44, CInt(cupom.Fields("CD_ORIGEM").Value))
        Finally
            ' Both flags are set back to false so other tests see the seed's configuration.
            Executar("UPDATE DBO.TBL_PDV_IMPRESSORAS SET X_SAT_CFE = false WHERE CD_IMPRESSORA = ?", 2)
            Executar("UPDATE DBO.TBL_CONFIGURACOES_PADRAO_SISTEMA SET X_MOVIMENTAR_ESTOQUE_IMPORTAR_NFCE = false")
            Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE WHERE CD_ORIGEM = 44 AND CD_LANCAMENTO IN (SELECT CD_PDV FROM DBO.TBL_PDV WHERE NR_CHAVE_NFE = ?)", "CFe" & Chave)
            Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN (SELECT CD_PDV FROM DBO.TBL_PDV WHERE NR_CHAVE_NFE = ?)", "CFe" & Chave)
            Executar("DELETE FROM DBO.TBL_PDV WHERE NR_CHAVE_NFE = ?", "CFe" & Chave)
            Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9193)
            Executar("DELETE FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = ?", 9193)
        End Try
    End Sub

    ' LANÇAMENTOS DIÁRIOS: a customer line (A) of a document no entity has registers the customer
    ' and gives it an account of company 1's customer range and classification; its entry line (C)
    ' is stored on the cash account with its value and date. A customer whose CPF is written with its
    ' dots and dash (14 characters) is registered under the CPF mask, not the CNPJ one.
    <Fact>
    Public Sub ImportarLancamentosDiarios_ClienteNovo_GravaContaContabilELancamento()
        Dim sessao = ConexaoTests.Sessao("frm_Importar_Dados", "01/11/2026 a 30/11/2026")
        Variaveis.CnBanco = sessao.CnBanco_Principal
        ' Used both before and after the test; it deletes by CNPJ or by name because the CPF
        ' customer is only known by its name.
        Dim limpar = Sub()
                         Executar("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE NR_DOCUMENTO = ?", 973201)
                         Executar("DELETE FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE NR_CPFCNPJ = ? OR DS_CONTA = ?", "97.320.320/0001-00", "CLIENTE LD 9733")
                         Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE NR_CPFCNPJ = ? OR DS_ENTIDADE = ?", "97.320.320/0001-00", "CLIENTE LD 9733")
                     End Sub
        limpar()
        Dim arquivo = IO.Path.Combine(IO.Path.GetTempPath(), "jalneMex_lancamentos_diarios.txt")
        ' The first customer's document is 14 bare digits; the entry line cites those same digits,
        ' a value of 150,75, account 1 and document 973201; the third line's CPF is already
        ' masked.
        IO.File.WriteAllLines(arquivo, {"A|CLIENTE LD 9732|LD 9732|97320320000100|01001000|3550308|RUA LD|12||CENTRO|ISENTO||11|33334444|ld@x.com",
                                        "C|97320320000100|1|1|20261110|20261110|150,75||1||973201|ENTRADA LD",
                                        "A|CLIENTE LD 9733|LD 9733|973.320.321-09|01001000|3550308|RUA LD|12||CENTRO|ISENTO||11|33334444|ld@x.com"})
        Try
            Using mensagens As New FechaMensagens
                sessao.Conectar()
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                ' File type index 5 is this import; the choice depends on the combo's item order.
                Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = 5
                Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = arquivo
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                Assert.Equal("IMPORTAÇÃO REALIZADA COM SUCESSO!", mensagens.Textos.Last())
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
            ' The account is found by the masked CNPJ, so the bare digits were stored with the
            ' CNPJ mask.
            Dim conta = Variaveis.CnBanco.Execute("SELECT CD_CONTA, DS_CLASSIFICACAO, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE NR_CPFCNPJ = '97.320.320/0001-00' AND CD_EMPRESA = 1 AND X_ATRIBUTO = 1")
            ' The new account's code falls within 1001 to 1999.
            Assert.InRange(CLng(conta.Fields("CD_CONTA").Value), 1001L, 1999L)
            Assert.Equal("1.1.03", CStr(conta.Fields("DS_CLASSIFICACAO").Value))
            Assert.Equal("CLIENTE LD 9732", CStr(conta.Fields("DS_CONTA").Value))
            Dim lancamento = Variaveis.CnBanco.Execute("SELECT L.CD_CONTA_CORRENTE, L.VL_ENTRADA, L.DT_LANCAMENTO, E.DS_ENTIDADE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS L " &
                                                       "INNER JOIN DBO.TBL_ENTIDADES E ON E.CD_ENTIDADE = L.CD_ENTIDADE WHERE L.NR_DOCUMENTO = 973201")
            Assert.Equal(1, CInt(lancamento.Fields("CD_CONTA_CORRENTE").Value))
            Assert.Equal(150.75D, CDec(lancamento.Fields("VL_ENTRADA").Value))
            Assert.Equal(#11/10/2026#, CDate(lancamento.Fields("DT_LANCAMENTO").Value))
            Assert.Equal("CLIENTE LD 9732", CStr(lancamento.Fields("DS_ENTIDADE").Value))
            ' The CPF is stored as written, not forced into the CNPJ mask.
            Assert.Equal("973.320.321-09", CStr(Variaveis.CnBanco.Execute("SELECT NR_CPFCNPJ FROM DBO.TBL_ENTIDADES WHERE DS_ENTIDADE = 'CLIENTE LD 9733'").Fields(0).Value))
        Finally
            limpar()
        End Try
    End Sub

    ' CONTAS A PAGAR: the title line (C) of a registered supplier is stored with its issue date,
    ' its installment line (D) with its own due date.
    <Fact>
    Public Sub ImportarContasPagar_GravaTituloComEmissaoEParcelaComVencimento()
        Dim sessao = ConexaoTests.Sessao("frm_Importar_Dados", "01/11/2026 a 30/11/2026")
        Variaveis.CnBanco = sessao.CnBanco_Principal
        Dim arquivo = IO.Path.Combine(IO.Path.GetTempPath(), "jalneMex_contas_pagar.txt")
        ' ';'-delimited: the C line holds the supplier's bare CNPJ digits, the issue and due
        ' dates, document 946001 and 250,50; the D line is installment 1 of that document with its
        ' due date.
        IO.File.WriteAllLines(arquivo, {"C;94600946000100;1;1;20261103;20261203;946001;1;250,50;;;COMPRA CP;", "D;946001;1;20261203;250,50", "E;1"})
        ' The supplier's masked CNPJ has the C line's digits, so the title finds it.
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, X_ATIVO, X_FORNECEDOR) VALUES (?, 'FORNECEDOR CP 946', '94.600.946/0001-00', 1, 1)", 9460)
        Try
            Using mensagens As New FechaMensagens
                sessao.Conectar()
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                ' File type index 3 is this import; the choice depends on the combo's item order.
                Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = 3
                Campo(Of TextBox)(tela, "txt_Carteira").Text = "1"
                Campo(Of TextBox)(tela, "txt_FormaPagamento").Text = "1"
                Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = arquivo
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                Assert.Equal("IMPORTAÇÃO REALIZADA COM SUCESSO!", mensagens.Textos.Last())
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
            Dim titulo = Variaveis.CnBanco.Execute("SELECT T.DT_EMISSAO, T.DT_LANCAMENTO, T.VL_TITULO, P.DT_VENCIMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR T " &
                                                   "INNER JOIN DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS P ON P.CD_LANCAMENTO = T.CD_LANCAMENTO WHERE T.CD_FORNECEDOR = 9460")
            ' Issue and launch dates both take the C line's first date.
            Assert.Equal(#11/3/2026#, CDate(titulo.Fields("DT_EMISSAO").Value))
            Assert.Equal(#11/3/2026#, CDate(titulo.Fields("DT_LANCAMENTO").Value))
            Assert.Equal(250.5D, CDec(titulo.Fields("VL_TITULO").Value))
            ' The installment's due date comes from the D line.
            Assert.Equal(#12/3/2026#, CDate(titulo.Fields("DT_VENCIMENTO").Value))
        Finally
            Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE CD_FORNECEDOR = ?)", 9460)
            Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE CD_FORNECEDOR = ?", 9460)
            Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9460)
        End Try
    End Sub

    ' The COTEPE file of type 0 (PDV/Cupons) of the seed's printer (EMULADOR): its reduction Z (E12,
    ' with its rate E13) is stored, each receipt (E14, with its payment E21) becomes a coupon of that
    ' reduction for the customer of its CNPJ, each with its item (E15).
    <Fact>
    Public Sub ImportarArquivoCotepePdvCupons_GravaReducaoZCuponsEItens()
        Dim sessao = ConexaoTests.Sessao("frm_Importar_Arquivo_MFD_PDV_Cotepe", "01/11/2026 a 30/11/2026")
        Variaveis.CnBanco = sessao.CnBanco_Principal
        ' Clears coupons' children, then coupons, other documents of the EMULADOR COOs, the
        ' reduction's rates and the reduction, then the customer; it runs before seeding too.
        Dim limpar = Sub()
                         For Each tabela In {"TBL_PDV_ITENS", "TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS"}
                             Executar("DELETE FROM DBO." & tabela & " WHERE CD_PDV IN (SELECT CD_PDV FROM DBO.TBL_PDV WHERE CD_CLIENTE = ?)", 9320)
                         Next
                         Executar("DELETE FROM DBO.TBL_PDV WHERE CD_CLIENTE = ?", 9320)
                         Executar("DELETE FROM DBO.TBL_PDV_DEMAIS_DOCUMENTOS WHERE NR_SERIE = 'EMULADOR' AND NR_COO IN ('932001', '932002')")
                         Executar("DELETE FROM DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE NR_CONTADOR_REDUCAO_Z = ?)", 932)
                         Executar("DELETE FROM DBO.TBL_PDV_REDUCAO_Z WHERE NR_CONTADOR_REDUCAO_Z = ?", 932)
                         Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9320)
                     End Sub
        limpar()
        ' Customer 9320's masked CNPJ has the digits each receipt carries at column 178.
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, CD_CIDADE, X_ATIVO, X_CLIENTE) VALUES (?, 'CLIENTE COTEPE', '93.200.932/0001-00', 3550308, 1, 1)", 9320)
        IO.Directory.CreateDirectory(IO.Path.Combine("C:", "nMivorioEmp"))
        Dim pasta = IO.Path.Combine(IO.Path.GetTempPath(), "jalneMex_cotepe_pdv")
        If IO.Directory.Exists(pasta) Then IO.Directory.Delete(pasta, True)
        IO.Directory.CreateDirectory(pasta)
        ' Prepends the printer serial "EMULADOR", padded to 20, at column 4 to each record's
        ' pairs, so a record's own pairs come after it.
        Dim registro = Function(tipo As String, campos As Object()) Colunas(tipo, {4, "EMULADOR".PadRight(20)}.Concat(campos).ToArray())
        ' Column 47 gets "000" plus the COO's last three digits ("932001" gives "000001"), column
        ' 53 the COO, column 109 a 14-digit total whose last two are decimals ("...1000" is
        ' 10,00).
        Dim cupom = Function(coo As String, total As String) registro("E14", {47, "000" & coo.Substring(3), 53, coo, 59, "20261113", 109, total, 123, "N", 138, "CLIENTE COTEPE".PadRight(40), 178, "93200932000100"})
        ' Column 186 takes the total's last eight characters, column 210 the whole total; the
        ' quantity "0001000" reads as 1, as asserted.
        Dim item = Function(coo As String, total As String) registro("E15", {47, coo, 59, "001", 62, "1             ", 76, "PRODUTO".PadRight(100), 176, "0001000", 183, "UN ", 186, total.Substring(6),
                                                                            210, total, 224, "01T1800", 231, "N", 266, "3", 267, "2"})
        IO.File.WriteAllLines(IO.Path.Combine(pasta, "cotepe.txt"), {
            registro("E01", {}),
            registro("E11", {63, "000001"}),
            registro("E12", {47, "000932", 53, "932003", 59, "000001", 65, "20261113", 73, "20261113", 81, "220000", 87, "00000000003000"}),
            registro("E13", {53, "01T1800", 60, "0000000003000"}),
            cupom("932001", "00000000001000"), cupom("932002", "00000000002000"),
            item("932001", "00000000001000"), item("932002", "00000000002000"),
            registro("E18", {53, "DINHEIRO".PadRight(15)}),
            registro("E21", {47, "932001", 65, "DINHEIRO".PadRight(15), 80, "0000000001000", 93, "N"}),
            registro("E21", {47, "932002", 65, "DINHEIRO".PadRight(15), 80, "0000000002000", 93, "N"})})
        Try
            Using mensagens As New FechaMensagens
                sessao.Conectar()
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                ' The seed's subgroup, item type and nature that calculates no taxes.
                For Each caixa In {"txt_SubGrupo=1", "txt_Tipo_Item=00", "txt_Natureza=2", "txt_Natureza_ST=2"}
                    ' Each entry is "box=value", split on '='.
                    Campo(Of TextBox)(tela, caixa.Split("="c)(0)).Text = caixa.Split("="c)(1)
                Next
                Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                Dim nos = Campo(Of TreeView)(tela, "TreeView").Nodes.Cast(Of TreeNode)().Select(Function(no) no.Text).ToList()
                ' The failure message joins the tree's nodes and the reported messages so the
                ' cause is visible.
                Assert.True(nos.Any(Function(no) no.StartsWith("Arquivo Importado: ")), String.Join(" | ", nos.Concat(mensagens.Textos)))
                ' Imported again, the reduction Z already stored still matches the items' gross total.
                Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = IO.Path.Combine(pasta, "ArquivosImportados", "cotepe.txt")
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                nos = Campo(Of TreeView)(tela, "TreeView").Nodes.Cast(Of TreeNode)().Select(Function(no) no.Text).ToList()
                Assert.True(nos.Any(Function(no) no.StartsWith("Arquivo Importado: ")), String.Join(" | ", nos.Concat(mensagens.Textos)))
                ' No node may report that the stored reduction's total differs.
                Assert.DoesNotContain(nos, Function(no) no.Contains("está diferente"))
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
            Dim cupons = Variaveis.CnBanco.Execute("SELECT P.NR_CUPOM_FISCAL, P.VL_TOTAL_CUPOM, P.CD_STATUS, I.CD_MATERIAL, I.NR_QUANTIDADE, I.VL_TOTAL, Z.VL_TOTAL_BRUTO FROM DBO.TBL_PDV P " &
                                                   "INNER JOIN DBO.TBL_PDV_ITENS I ON I.CD_PDV = P.CD_PDV INNER JOIN DBO.TBL_PDV_REDUCAO_Z Z ON Z.CD_LANCAMENTO = P.CD_REDUCAO_Z " &
                                                   "WHERE P.CD_CLIENTE = 9320 ORDER BY P.NR_CUPOM_FISCAL")
            For Each esperado In {New With {.Coo = 932001, .Total = 10D}, New With {.Coo = 932002, .Total = 20D}}
                Assert.False(cupons.EOF)
                Assert.Equal(esperado.Coo, CInt(cupons.Fields("NR_CUPOM_FISCAL").Value))
                Assert.Equal(esperado.Total, CDec(cupons.Fields("VL_TOTAL_CUPOM").Value))
                Assert.Equal(2, CInt(cupons.Fields("CD_STATUS").Value))
                Assert.Equal(1, CInt(cupons.Fields("CD_MATERIAL").Value))
                Assert.Equal(1D, CDec(cupons.Fields("NR_QUANTIDADE").Value))
                Assert.Equal(esperado.Total, CDec(cupons.Fields("VL_TOTAL").Value))
                ' Both coupons point at the same reduction, whose gross total is 30.
                Assert.Equal(30D, CDec(cupons.Fields("VL_TOTAL_BRUTO").Value))
                cupons.MoveNext()
            Next
            ' Exactly two coupons, so the second import stored no duplicates.
            Assert.True(cupons.EOF)
        Finally
            limpar()
        End Try
    End Sub

    ' The COTEPE file imported by orders: its receipt (E14, with its payment E21) becomes an order of
    ' the receipt's number with its item (E15); with the orders' settings asking for it, the order
    ' becomes a requisition, which, by the requisitions' setting 3, holds the components of the item's
    ' technical sheet instead of the item, its total summed and its stock booked (origin 42).
    <Fact>
    Public Sub ImportarArquivoCotepePorPedidos_GravaPedidoERequisicao()
        Dim sessao = ConexaoTests.Sessao("frm_Importar_Arquivo_MFD_PDV_Cotepe", "01/11/2026 a 30/11/2026")
        Variaveis.CnBanco = sessao.CnBanco_Principal
        ' Orders of company 1, branch 1 generate a requisition when imported from COTEPE.
        Executar("INSERT INTO DBO.TBL_CONFIGURACOES_PEDIDOS (CD_EMPRESA, CD_FILIAL, X_GERAR_REQUISICAO_IMPORTAR_COTEPE) VALUES (1, 1, true)")
        Executar("INSERT INTO DBO.TBL_REQUISICAO_TIPO_OPERACAO (CD_OPERACAO, DS_OPERACAO) VALUES (1, 'REQUISICAO')")
        Executar("INSERT INTO DBO.SEL_CONFIGURACOES_REQUISICAO (CD_EMPRESA, CD_FILIAL, NR_GERAR_PRODUTOS_FICHA_TECNICA) VALUES (1, 1, 3)")
        ' Material 2's technical sheet holds 3 of material 1 per unit.
        Executar("INSERT INTO DBO.TBL_MATERIAIS_FICHA_TECNICA (CD_MATERIAL, CD_MATERIAL_FICHA_TECNICA, NR_QUANTIDADE, X_GERAR_ITEM_NFE) VALUES (2, 1, 3, true)")
        IO.Directory.CreateDirectory(IO.Path.Combine("C:", "nMivorioEmp"))
        Dim pasta = IO.Path.Combine(IO.Path.GetTempPath(), "jalneMex_cotepe")
        If IO.Directory.Exists(pasta) Then IO.Directory.Delete(pasta, True)
        IO.Directory.CreateDirectory(pasta)
        ' One receipt, COO 919400 at column 53, whose item is material 2 with quantity "0002000",
        ' read as 2.
        IO.File.WriteAllLines(IO.Path.Combine(pasta, "cotepe.txt"), {
            Colunas("E01", {4, "ECF0000000000000001 "}),
            Colunas("E12", {65, "20261112"}),
            Colunas("E14", {47, "000077", 53, "919400", 59, "20261112", 109, "00000000001000", 123, "N"}),
            Colunas("E15", {47, "919400", 59, "001", 62, "2             ", 76, "REFRIGERANTE LATA".PadRight(100), 176, "0002000", 183, "UN ", 186, "00000500",
                            210, "00000000001000", 224, "01T1800", 231, "N", 266, "32"}),
            Colunas("E21", {47, "919400", 65, "DINHEIRO".PadRight(15), 80, "0000000001000", 93, "N"})})
        Try
            Using mensagens As New FechaMensagens
                sessao.Conectar()
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                Assert.Equal("frm_Importar_Arquivo_MFD_PDV_Cotepe", tela.Name)
                ' Index 1 selects import by orders; the choice depends on the combo's item order.
                Campo(Of ComboBox)(tela, "cmb_Tipo_Geracao_Arquivo").SelectedIndex = 1
                For Each caixa In {"txt_SubGrupo", "txt_Tipo_Item", "txt_Natureza", "txt_Natureza_ST"}
                    Campo(Of TextBox)(tela, caixa).Text = "1"
                Next
                Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                Assert.Contains(Campo(Of TreeView)(tela, "TreeView").Nodes.Cast(Of TreeNode)(), Function(no) no.Text.StartsWith("Arquivo Importado: "))
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
            Dim requisicao = Variaveis.CnBanco.Execute("SELECT R.VL_TOTAL, R.NR_ITENS, I.CD_MATERIAL, I.NR_QUANTIDADE, K.CD_ORIGEM FROM DBO.TBL_PEDIDOS P " &
                                                       "INNER JOIN DBO.TBL_REQUISICAO R ON R.CD_PEDIDO = P.CD_PEDIDO INNER JOIN DBO.TBL_REQUISICAO_ITENS I ON I.CD_REQUISICAO = R.CD_REQUISICAO " &
                                                       "INNER JOIN DBO.TBL_MATERIAIS_KARDEX_ESTOQUE K ON K.CD_LANCAMENTO = R.CD_REQUISICAO AND K.CD_ORIGEM = 42 WHERE P.CD_INTEGRACAO = 919400")
            Assert.Equal(60D, CDec(requisicao.Fields("VL_TOTAL").Value))
            Assert.Equal(1, CInt(requisicao.Fields("NR_ITENS").Value))
            Assert.Equal(1, CInt(requisicao.Fields("CD_MATERIAL").Value))
            ' 2 units of material 2 times 3 of material 1 per unit give 6 of material 1, the only
            ' item.
            Assert.Equal(6D, CDec(requisicao.Fields("NR_QUANTIDADE").Value))
        Finally
            ' Kardex entries, requisition items, requisitions, order items and orders go first,
            ' then the settings, operation type and sheet row this test inserted.
            Executar("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE WHERE CD_ORIGEM = 42 AND CD_LANCAMENTO IN (SELECT R.CD_REQUISICAO FROM DBO.TBL_REQUISICAO R INNER JOIN DBO.TBL_PEDIDOS P ON P.CD_PEDIDO = R.CD_PEDIDO WHERE P.CD_INTEGRACAO = ?)", 919400)
            Executar("DELETE FROM DBO.TBL_REQUISICAO_ITENS WHERE CD_REQUISICAO IN (SELECT R.CD_REQUISICAO FROM DBO.TBL_REQUISICAO R INNER JOIN DBO.TBL_PEDIDOS P ON P.CD_PEDIDO = R.CD_PEDIDO WHERE P.CD_INTEGRACAO = ?)", 919400)
            Executar("DELETE FROM DBO.TBL_REQUISICAO WHERE CD_PEDIDO IN (SELECT CD_PEDIDO FROM DBO.TBL_PEDIDOS WHERE CD_INTEGRACAO = ?)", 919400)
            Executar("DELETE FROM DBO.TBL_PEDIDOS_ITENS WHERE CD_PEDIDO IN (SELECT CD_PEDIDO FROM DBO.TBL_PEDIDOS WHERE CD_INTEGRACAO = ?)", 919400)
            Executar("DELETE FROM DBO.TBL_PEDIDOS WHERE CD_INTEGRACAO = ?", 919400)
            Executar("DELETE FROM DBO.TBL_REQUISICAO_TIPO_OPERACAO WHERE CD_OPERACAO = ?", 1)
            Executar("DELETE FROM DBO.TBL_CONFIGURACOES_PEDIDOS WHERE CD_EMPRESA = ?", 1)
            Executar("DELETE FROM DBO.SEL_CONFIGURACOES_REQUISICAO WHERE CD_EMPRESA = ?", 1)
            Executar("DELETE FROM DBO.TBL_MATERIAIS_FICHA_TECNICA WHERE CD_MATERIAL = ?", 2)
        End Try
    End Sub

End Class

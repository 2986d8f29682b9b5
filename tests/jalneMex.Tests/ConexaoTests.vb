Imports System.Windows.Forms
Imports jalneMex

' The host's part, as examples/jalneMexHost does it: the session handed to Conexao, and Conectar
' opening the screen that the tag names in the host's MDI window.
Public Class ConexaoTests

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ''' <summary>The seed's company 1, branch 1 and user ADMIN, the period, and the host's MDI
    ''' window, status bar and menu images (blank), as the host fills them.</summary>
    Friend Shared Function Sessao(tag As String, periodo As String) As jalneMex.Conexao
        Dim host As New jalneMex.Conexao
        host.CnBanco_Principal.Open(Conexao)
        host.CnBanco_Log_Principal = host.CnBanco_Principal
        host.Codigo_Empresa_Principal = 1
        host.Codigo_Filial_Principal = 1
        host.Codigo_Usuario_Principal = 1
        host.Ds_Periodo = periodo
        host.st_Status_Principal = New ToolStripStatusLabel
        host.ErrorProvider_Principal = New ErrorProvider
        host.ProgressBar_Principal = New ProgressBar
        host.Loading_Principal = New MRG.Controls.UI.LoadingCircleToolStripMenuItem
        host.img_Menus_Principal = New ImageList
        For i = 0 To 164
            host.img_Menus_Principal.Images.Add(New Drawing.Bitmap(16, 16))
        Next
        host.frm_Pai_Principal = New Form With {.IsMdiContainer = True}
        host.frm_Pai_Principal.Show()
        host.Tag_Exportacao = tag
        Return host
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
        Assert.Equal("frm_Integracao_Mivorio_Tributario", tela.Name)
        Dim marcadas = Campo(Of CheckedListBox)(tela, "ckd_Opcoes").CheckedItems.Cast(Of Object).Select(Function(item) item.ToString()).ToList()
        Assert.Contains("Saídas - Conhecimento de Transporte", marcadas)
        Assert.DoesNotContain("Produção e Estoque - Ordem de Produção - Terceiros", marcadas)
        Assert.False(Campo(Of GroupBox)(tela, "grp_Opcoes_Exportacao").Enabled)
        tela.Close()
        sessao.frm_Pai_Principal.Close()
    End Sub

    ' The IE check of Sintegra's register (Rondônia's file: CNPJ and IE, 14 digits each): choosing
    ' the state and running the file updates the state's entity whose CNPJ the file names with the
    ' masked IE, active, and says so in its comment.
    <Fact>
    Public Sub ImportarIeSintegra_AtualizaIeDaEntidadeDoEstado()
        Dim sessao = ConexaoTests.Sessao("frm_Importar_IE_SINTEGRA", "01/11/2026 a 30/11/2026")
        Variaveis.CnBanco = sessao.CnBanco_Principal
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9190)
        Executar("DELETE FROM DBO.TBL_ENDERECO_CIDADES WHERE CD_CIDADE = ?", 1100205)
        Executar("INSERT INTO DBO.TBL_ENDERECO_CIDADES (CD_CIDADE, CD_ESTADO, DS_CIDADE, DS_UF) VALUES (?, 23, 'PORTO VELHO', 'RO')", 1100205)
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, NR_IE, CD_CIDADE, X_ATIVO) VALUES (?, 'CLIENTE RO', '19.190.190/0001-90', '', 1100205, 0)", 9190)
        Dim arquivo = IO.Path.Combine(IO.Path.GetTempPath(), "jalneMex_ie_ro.txt")
        IO.File.WriteAllLines(arquivo, {"19190190000190" & "00000000625213", "11111111000111" & "00000000625213", "22222222000122" & "00000000625213"})

        Using mensagens As New FechaMensagens
            sessao.Conectar()
            Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
            Assert.Equal("frm_Importar_IE_SINTEGRA", tela.Name)
            Assert.Empty(mensagens.Textos)
            Campo(Of ComboBox)(tela, "cmb_UF").SelectedItem = "RO"
            tela.GetType().GetField("fileName", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(tela, arquivo)
            Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
            Assert.Contains(mensagens.Textos, Function(texto) texto.Contains("1 Registros Atualizados"))
            tela.Close()
            sessao.frm_Pai_Principal.Close()
        End Using
        Dim entidade = Variaveis.CnBanco.Execute("SELECT NR_IE, X_ATIVO, DS_COMENTARIO FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = 9190")
        Assert.Equal("0000000062521-3", entidade.Fields("NR_IE").Value)
        Assert.True(CBool(entidade.Fields("X_ATIVO").Value))
        Assert.Contains("Rotina Validadora", CStr(entidade.Fields("DS_COMENTARIO").Value))
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9190)
        Executar("DELETE FROM DBO.TBL_ENDERECO_CIDADES WHERE CD_CIDADE = ?", 1100205)
    End Sub

    ' The IBPT table: each NCM line (tipo 0) sets the approximate tax rate of the products of that
    ' NCM to its national federal, state and municipal rates summed; a service line (tipo 1) of the
    ' same code changes nothing.
    <Fact>
    Public Sub ImportarIbpt_SomaAsAliquotasNosProdutosDoNcm()
        Dim sessao = ConexaoTests.Sessao("frm_Importar_IBPT", "01/11/2026 a 30/11/2026")
        Dim arquivo = IO.Path.Combine(IO.Path.GetTempPath(), "jalneMex_ibpt.csv")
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
        Assert.Equal(31.45D, CDec(aliquotas.Fields("MENOR").Value))
        Assert.Equal(31.45D, CDec(aliquotas.Fields("MAIOR").Value))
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
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_SERIE, NR_DOCUMENTO, DT_EMISSAO, VL_TOTAL) VALUES (?, 1, 1, ?, 193, '2026-11-12', 80)", 9193, 9193)
        Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET DS_SOFTWARE_NFSE = ? WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1", "PRÓPRIO DO MUNICÍPIO")
        Try
            Using New FechaMensagens
                sessao.Conectar()
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                Assert.Equal("frmImportarRetornoRpsNFSe", tela.Name)
                Assert.Equal("PRÓPRIO DO MUNICÍPIO", Campo(Of ComboBox)(tela, "cmbModuloNFSe").SelectedItem)
                Campo(Of TextBox)(tela, "txtSerie").Text = "9193"
                Campo(Of TextBox)(tela, "txtCaminhoArquivo").Text = "retorno.csv"
                tela.GetType().GetField("ArrayArquivo", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(tela,
                    New String() {"Tipo;Data;Hora;Codigo de Verificacao;RPS;Serie;Numero da NFS-e", "1;12/11/2026;10:00;AB12-CD34;193;9193;193"})
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                Assert.Equal("Lancamento 9193 atualizado.", Campo(Of TreeView)(tela, "TreeView").Nodes(0).Text)
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
            Dim nota = Variaveis.CnBanco.Execute("SELECT DS_VERIFICACAO_NFSE, NR_NUMERO_NFSE, CD_STATUS_NFSE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = 9193")
            Assert.Equal("AB12-CD34", nota.Fields("DS_VERIFICACAO_NFSE").Value)
            Assert.Equal(193, CInt(nota.Fields("NR_NUMERO_NFSE").Value))
            Assert.Equal(4, CInt(nota.Fields("CD_STATUS_NFSE").Value))
        Finally
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET DS_SOFTWARE_NFSE = NULL WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
            Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9193)
        End Try
    End Sub

End Class

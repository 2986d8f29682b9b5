' Exercises the SPED Fiscal export screen and the till's Bloco X files against the seeded
' database, checking the files line by line or element by element. The export tests open the
' screen through a host session, adjust rows or settings once the window is open, click Executar
' and read the file as ISO-8859-1. ExportarInventario holds the shared inventory run, and
' Bloco9_Conta holds the block 9 checks that SpedBlocoKTests also calls. BlocoXTests calls
' Estoque_RZ directly with a till session. Changed settings are restored in Finally blocks and
' Variaveis.X_PDV is set back to False, because the database and the jalneMex globals are shared
' by every test.
Imports System.IO
Imports System.Windows.Forms
Imports jalneMex
Imports Mivorio.Empresarial.DBO

' The SPED Fiscal export of company 1, branch 1 (db/seed.sql), run on PostgreSQL through the ADODB
' stand-in, as a user runs it: the host (examples/jalneMexHost) hands its session to Conexao and
' calls Conectar with the screen's tag; the screen opens in the host's MDI window, takes the
' company, branch and period from the session, and the user picks the folder and clicks Executar.
Public Class SpedFiscalTests

    Public Sub New()
        ' Sets the culture so the expected decimals use a comma.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ' One PDV sale of the seed's product in January 2024: the product and its unit are the file's
    ' 0200 and 0190. The branch's SPED settings: profile A, activity 1 (other), no block K.
    <Fact>
    Public Sub Exportacao_VendaNoPeriodo_GravaBlocos0_H_K_1_9ComTotais()
        Dim sessao = ConexaoTests.Sessao("frm_Exportar_SPED_Fiscal", "01/01/2024 a 31/01/2024")

        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sped")
        ' Deleting the folder first keeps a file from an earlier run from passing the assertions.
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Using New FechaMensagens
            sessao.Conectar()
            Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
            Assert.Equal("frm_Exportar_SPED_Fiscal", tela.Name)
            Assert.True(tela.Enabled)

            ' The municipal registration reappears in 0000, and the phone appears in 0005 as
            ' 1133334444, its hyphens dropped.
            Executar("UPDATE DBO.TBL_ENTIDADES SET NR_INSCMUNICIPAL = ?, NR_TELEFONE = ? WHERE CD_ENTIDADE = ?", "1234567", "11-3333-4444", 1)
            ' Profile A and activity 1 become the last two fields of the 0000 line.
            Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SPED SET DS_PERFIL = ?, NR_INDICADOR_ATIVIDADE = ? WHERE CD_EMPRESA = ? AND CD_FILIAL = ?", "A", 1, 1, 1)
            ' Items are deleted before their sale, and both before the insert, so a rerun does not
            ' collide with code 900.
            Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = ?", 900)
            Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = ?", 900)
            Executar("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_EMPRESA, CD_FILIAL, DT_CUPOM_FISCAL, CD_STATUS) VALUES (?, ?, ?, ?, ?)", 900, 1, 1, "2024-01-15", 2)
            Executar("INSERT INTO DBO.TBL_PDV_ITENS (CD_PDV, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_TOTAL) VALUES (?, ?, ?, ?, ?, ?, ?)", 900, 1, 1, "PRODUTO PADRAO", "UN", 2, 20)

            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
            Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
            tela.Close()
            sessao.frm_Pai_Principal.Close()
        End Using
        ' The sale is removed once the forms are closed, before any assertion can stop the test.
        Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = ?", 900)
        Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = ?", 900)

        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "SPED_Fiscal_EMPRESA PADRAO LTDA_Filial_1.txt"), Text.Encoding.GetEncoding("ISO-8859-1"))
        ' The period is written as ddMMyyyy and the CNPJ appears with digits only.
        Assert.Equal("|0000|018|0|01012024|31012024|EMPRESA PADRAO LTDA|11222333000181||SP||3550308|1234567||A|1|", linhas(0))
        Assert.Equal("|0001|0|", linhas(1))
        Assert.Equal("|0005|EMPRESA PADRAO|01001000|PRACA DA SE|1||SE|1133334444|||", linhas(2))
        Assert.Equal("|0100|ESCRITORIO CONTABIL PADRAO|||22333444000105|01002000|RUA DIREITA|10||SE|1133335555|||3550308|", linhas(3))
        Assert.Equal("|0190|UN|UN|", linhas(4))
        Assert.Equal("|0200|1|PRODUTO PADRAO|7891234567895||UN|00|21069090|0|21||0,0000||", linhas(5))
        ' 0990 counts the lines of block 0, here the seven from 0000 to 0990.
        Assert.Equal("|0990|7|", linhas(6))
        ' H and K each hold only their opening and closing lines, so each 990 count is 2. Their
        ' opening indicator is 1, while the block K test, which has data, shows 0.
        Assert.Equal({"|H001|1|", "|H990|2|", "|K001|1|", "|K990|2|", "|1001|0|"}, linhas.Skip(7).Take(5))
        ' Only the start of 1010 is checked here; its flags are checked in
        ' Exportacao_PeloPDV_Grava1010NaSuaLinha.
        Assert.StartsWith("|1010|", linhas(12))
        ' 1990 counts 1001, 1010 and itself.
        Assert.Equal({"|1990|3|", "|9001|0|"}, linhas.Skip(13).Take(2))

        Bloco9_Conta(linhas)
        Dim registros = linhas.Select(Function(linha) linha.Split("|"c)(1)).ToList()
        ' 9990 sits just before 9999. Its value is the number of lines whose record starts with 9,
        ' which includes 9001, every 9900, 9990 and 9999.
        Assert.Equal("|9990|" & registros.Where(Function(r) r.StartsWith("9")).Count() & "|", linhas(linhas.Length - 2))
    End Sub

    ' "Gerar Registro Inventário" Sim, as the user's first run (no inventory of theirs staged): the
    ' run stages the stock at the inventory date, so the unit of the inventory's 0200 lines has its
    ' 0190 and H010 gives the seed's stock of its four products.
    <Fact>
    Public Sub Exportacao_InventarioNaPrimeiraExecucao_Grava0190DasUnidadesEH010DoEstoque()
        ' Deleting user 1's staged inventory makes this the first run, so the export stages the
        ' stock itself.
        Dim linhas = ExportarInventario("jalneMex_sped_h", False, Sub() Executar("DELETE FROM DBO.TMP_INVENTARIO WHERE CD_USUARIO = ?", 1))
        Dim bloco = Function(registro As String) linhas.Where(Function(l) l.StartsWith("|" & registro & "|")).ToArray()
        Assert.Equal({"|0190|UN|UN|"}, bloco("0190"))
        ' Codes are sorted as integers so that 20 and 28 come after 2.
        Assert.Equal({"1", "2", "20", "28"}, bloco("0200").Select(Function(l) l.Split("|"c)(2)).OrderBy(Function(c) CInt(c)))
        Assert.All(bloco("0200"), Sub(l) Assert.Equal("UN", l.Split("|"c)(6)))
        ' Each H010 total is quantity times unit cost: 100 × 6 = 600,00, 100 × 3 = 300,00 and 100
        ' × 2,7 = 270,00.
        Assert.Equal({"|H010|1|UN|100,000|6,000000|600,00|0|||0||", "|H010|2|UN|100,000|3,000000|300,00|0|||0||", "|H010|20|UN|100,000|6,000000|600,00|0|||0||",
                      "|H010|28|UN|100,000|2,700000|270,00|0|||0||"}, bloco("H010").OrderBy(Function(l) CInt(l.Split("|"c)(2))))
    End Sub

    ' "Gerar Inventário Estoque Terceiros" Sim as well: the branch records no third-party stock, so
    ' the file is written with the branch's own stock in H010.
    <Fact>
    Public Sub Exportacao_InventarioComEstoqueTerceiros_GravaH010DoEstoque()
        ' Passing Nothing skips the preparation step. The expected H010 lines equal those of the
        ' run without third-party stock.
        Dim linhas = ExportarInventario("jalneMex_sped_terceiros", True, Nothing)
        Assert.Equal({"|H010|1|UN|100,000|6,000000|600,00|0|||0||", "|H010|2|UN|100,000|3,000000|300,00|0|||0||", "|H010|20|UN|100,000|6,000000|600,00|0|||0||",
                      "|H010|28|UN|100,000|2,700000|270,00|0|||0||"}, linhas.Where(Function(l) l.StartsWith("|H010|")).OrderBy(Function(l) CInt(l.Split("|"c)(2))))
    End Sub

    ' The system setting "custo médio da matriz no inventário" on, with the branch's entity's CNPJ
    ' stored without punctuation, so no branch is taken for the head office: H010 takes the branch's own cost.
    <Fact>
    Public Sub Exportacao_InventarioComCustoDaMatrizSemMatriz_GravaH010ComOCustoDaFilial()
        Dim linhas As String()
        ' The Finally puts back the NULL setting and the punctuated CNPJ even if the export
        ' throws, so later tests see the seed values.
        Try
            linhas = ExportarInventario("jalneMex_sped_matriz", False, Sub()
                                                                         Executar("UPDATE DBO.TBL_CONFIGURACOES_PADRAO_SISTEMA SET X_UTILIZA_CUSTO_MEDIO_MATRIZ_INVENTARIO = ?", True)
                                                                         Executar("UPDATE DBO.TBL_ENTIDADES SET NR_CPFCNPJ = ? WHERE CD_ENTIDADE = ?", "11222333000181", 1)
                                                                     End Sub)
        Finally
            Executar("UPDATE DBO.TBL_CONFIGURACOES_PADRAO_SISTEMA SET X_UTILIZA_CUSTO_MEDIO_MATRIZ_INVENTARIO = NULL")
            Executar("UPDATE DBO.TBL_ENTIDADES SET NR_CPFCNPJ = ? WHERE CD_ENTIDADE = ?", "11.222.333/0001-81", 1)
        End Try
        ' The lines match those of the plain inventory run, that is, the branch's own cost.
        Assert.Equal({"|H010|1|UN|100,000|6,000000|600,00|0|||0||", "|H010|2|UN|100,000|3,000000|300,00|0|||0||", "|H010|20|UN|100,000|6,000000|600,00|0|||0||",
                      "|H010|28|UN|100,000|2,700000|270,00|0|||0||"}, linhas.Where(Function(l) l.StartsWith("|H010|")).OrderBy(Function(l) CInt(l.Split("|"c)(2))))
    End Sub

    ' The window for June 2023 with "Gerar Registro Inventário" Sim at 30/06/2023 (and "Gerar Inventário
    ' Estoque Terceiros" Sim when asked), run into its own folder after preparar (once the window is
    ' open): no message is shown, and the file's lines come back.
    Private Shared Function ExportarInventario(nomePasta As String, terceiros As Boolean, preparar As Action) As String()
        Dim sessao = ConexaoTests.Sessao("frm_Exportar_SPED_Fiscal", "01/06/2023 a 30/06/2023")
        Dim pasta = Path.Combine(Path.GetTempPath(), nomePasta)
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Dim mensagens As New FechaMensagens
        Using mensagens
            sessao.Conectar()
            Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
            ' preparar runs after Conectar and before the combos are set and the button is
            ' clicked.
            If preparar IsNot Nothing Then preparar()
            ' Index 1 is Sim in both combos.
            Campo(Of ComboBox)(tela, "cmb_Gerar_Registro_Inventario").SelectedIndex = 1
            If terceiros Then Campo(Of ComboBox)(tela, "cmb_Gerar_Inventario_Estoque_Terceiros").SelectedIndex = 1
            ' The inventory date is the last day of the session's period.
            Campo(Of TextBox)(tela, "txt_DtInventario").Text = "30/06/2023"
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
            Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
            tela.Close()
            sessao.frm_Pai_Principal.Close()
        End Using

        ' This is checked after Using ends, so it covers messages from the run and from closing
        ' the forms.
        Assert.Empty(mensagens.Textos)
        ' The file name carries the company's name and the branch number.
        Return File.ReadAllLines(Path.Combine(pasta, "SPED_Fiscal_EMPRESA PADRAO LTDA_Filial_1.txt"), Text.Encoding.GetEncoding("ISO-8859-1"))
    End Function

    ' With the company cleared the export stops on its message for the fields not yet valid.
    <Fact>
    Public Sub Exportacao_SemEmpresa_MostraAMensagemDosCampos()
        Dim sessao = ConexaoTests.Sessao("frm_Exportar_SPED_Fiscal", "01/01/2024 a 31/01/2024")
        Dim mensagens As New FechaMensagens
        Using mensagens
            sessao.Conectar()
            Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
            Campo(Of TextBox)(tela, "txt_Empresa").Text = ""
            Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
            tela.Close()
            sessao.frm_Pai_Principal.Close()
        End Using
        ' Only the first captured message is checked.
        Assert.Equal("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", mensagens.Textos(0))
    End Sub

    ' Block 9 counts each record type of the file, its own included, and the file's lines.
    Friend Shared Sub Bloco9_Conta(linhas As String())
        ' Field 1 is the record type because every line starts with a pipe, leaving field 0 empty.
        Dim registros = linhas.Select(Function(linha) linha.Split("|"c)(1)).ToList()
        ' ToDictionary throws on a repeated key, so each record type may have only one 9900 line.
        Dim contagens = linhas.Where(Function(linha) linha.StartsWith("|9900|")).ToDictionary(Function(linha) linha.Split("|"c)(2), Function(linha) CInt(linha.Split("|"c)(3)))
        ' The set of 9900 keys must equal the set of record types present, so 9900, 9990 and 9999
        ' must be counted too.
        Assert.Equal(registros.Distinct().OrderBy(Function(r) r), contagens.Keys.OrderBy(Function(r) r))
        ' Each 9900 value is compared with the actual number of lines of that type.
        Assert.All(contagens, Sub(c) Assert.Equal(registros.Where(Function(r) r = c.Key).Count(), c.Value))
        Assert.Equal("|9999|" & linhas.Length & "|", linhas.Last())
    End Sub

    ' Run by the till (X_PDV), with the host's period, folder and file: block 1 gives 1010 with
    ' its fixed flags on its own line, then 1990.
    <Fact>
    Public Sub Exportacao_PeloPDV_Grava1010NaSuaLinha()
        Dim sessao = ConexaoTests.Sessao("frm_Exportar_SPED_Fiscal", "01/01/2024 a 31/01/2024")
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sped_pdv")
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        ' These session fields supply the folder, file name and period, so the screen needs no
        ' input before Executar.
        sessao.X_PDV_Principal = True
        sessao.Ds_Caminho_Arquivo_Principal = pasta
        sessao.Ds_Nome_Arquivo_Principal = "LAUDO.txt"
        sessao.Dt_Inicial_Principal = "01/01/2024"
        sessao.Dt_Final_Principal = "31/01/2024"
        Try
            Using New FechaMensagens
                sessao.Conectar()
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
        Finally
            ' The session leaves the till flag in Variaveis. Clearing it in Finally keeps later
            ' screens from running as the till.
            Variaveis.X_PDV = False
        End Try

        ' The file takes the name and folder given by the session instead of the usual
        ' company-and-branch name.
        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "LAUDO.txt"), Text.Encoding.GetEncoding("ISO-8859-1"))
        ' Block 1 starts at 1001; 1010 carries six N flags, and 1990 counts three lines.
        Assert.Equal({"|1001|0|", "|1010|N|N|N|N|N|N|", "|1990|3|"}, linhas.SkipWhile(Function(l) Not l.StartsWith("|1001|")).Take(3))
        Bloco9_Conta(linhas)
    End Sub

    ' A company that names its products by their identification code (NR_CODIGO_PRODUTO_NFE 1):
    ' the inventory's H010 lines carry the codes of its 0200 lines, with the seed's stock.
    <Fact>
    Public Sub Exportacao_InventarioPorCodigoDeIdentificacao_GravaH010ComOsCodigosDo0200()
        ' The company's current setting is read first so the Finally can restore it.
        Dim codigoProdutoNFe = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)("SELECT NR_CODIGO_PRODUTO_NFE FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = 1")
        Dim linhas As String()
        Try
            linhas = ExportarInventario("jalneMex_sped_identificacao", False,
                                        Sub()
                                            Executar("UPDATE DBO.TBL_EMPRESAS SET NR_CODIGO_PRODUTO_NFE = 1 WHERE CD_EMPRESA = 1")
                                            ' Only materials with no identification code get ID
                                            ' plus their code. The Finally reverts only values of
                                            ' that form, so existing codes are left as they were.
                                            Executar("UPDATE DBO.TBL_MATERIAIS SET CD_IDENTIFICACAO = CONCAT('ID', CD_MATERIAL) WHERE CD_IDENTIFICACAO IS NULL")
                                        End Sub)
        Finally
            Executar("UPDATE DBO.TBL_MATERIAIS SET CD_IDENTIFICACAO = NULL WHERE CD_IDENTIFICACAO = CONCAT('ID', CD_MATERIAL)")
            Executar("UPDATE DBO.TBL_EMPRESAS SET NR_CODIGO_PRODUTO_NFE = ? WHERE CD_EMPRESA = 1", codigoProdutoNFe)
        End Try
        ' Ordinal sorting puts ID2 before ID20 and ID28.
        Dim codigos = Function(registro As String) linhas.Where(Function(l) l.StartsWith("|" & registro & "|")).Select(Function(l) l.Split("|"c)(2)).OrderBy(Function(c) c, StringComparer.Ordinal)
        Assert.Equal({"ID1", "ID2", "ID20", "ID28"}, codigos("0200"))
        Assert.Equal({"|H010|ID1|UN|100,000|6,000000|600,00|0|||0||", "|H010|ID2|UN|100,000|3,000000|300,00|0|||0||", "|H010|ID20|UN|100,000|6,000000|600,00|0|||0||",
                      "|H010|ID28|UN|100,000|2,700000|270,00|0|||0||"}, linhas.Where(Function(l) l.StartsWith("|H010|")).OrderBy(Function(l) l.Split("|"c)(2), StringComparer.Ordinal))
    End Sub

End Class

' Bloco X: the reduction Z file the till (prjPDV) generates through jalneMex's Estoque_RZ, from the
' reduction's counters and totalizers and the coupons' items of that reduction.
Public Class BlocoXTests

    <Fact>
    Public Sub ReducaoZ_GravaContadoresTotalizadoresEItensDosCupons()
        ' This class has no constructor, so each test sets the pt-BR culture itself.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        ' An empty tag gives a session without opening a screen; printer 1 matches the
        ' CD_IMPRESSORA of the rows inserted below.
        Dim sessao = ConexaoTests.Sessao("", "01/10/2025 a 31/10/2025")
        sessao.X_PDV_Principal = True
        sessao.Codigo_Impressora_Principal = "1"
        Variaveis.CnBanco = sessao.CnBanco_Principal
        ' Children are deleted before parents, so a rerun with code 9751 finds no leftover rows.
        Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = ?", 9751)
        Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = ?", 9751)
        Executar("DELETE FROM DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS WHERE CD_LANCAMENTO = ?", 9751)
        Executar("DELETE FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_LANCAMENTO = ?", 9751)
        ' The counters and totals come back zero-padded: CRZ 12 as 0012, COO 345 as 000345, CRO 1
        ' as 001. The totals are in cents: gross 35 as 00000000003500 and GT 1035 as
        ' 000000000000103500.
        Executar("INSERT INTO DBO.TBL_PDV_REDUCAO_Z (CD_LANCAMENTO, CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, DT_MOVIMENTO, DT_REDUCAO_Z, HR_REDUCAO_Z, NR_CONTADOR_REDUCAO_Z, NR_CONTADOR_ORDEM_OPERACAO, NR_CONTADOR_REINICIO, VL_TOTAL_BRUTO, VL_TOTAL_GERAL, VL_ICMS_SUBSTITUICAO_TRIBUTARIA) " &
                 "VALUES (?, 1, 1, 1, '2025-10-31', '2025-10-31', '2025-10-31 22:15:00', 12, 345, 1, 35, 1035, 5)", 9751)
        ' The 18 rate at ECF index 01 with base 30 becomes totalizer 01T1800, valued 30,00.
        Executar("INSERT INTO DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS (CD_LANCAMENTO, CD_ITEM, NR_ALIQUOTA, NR_INDICE_ECF, VL_BASE_ICMS) VALUES (?, 1, 18, '01', 30)", 9751)
        Executar("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_IMPRESSORA, CD_REDUCAO_Z, CD_EMPRESA, CD_FILIAL) VALUES (?, 1, 9751, 1, 1)", 9751)
        ' The F item of 5 yields totalizer F1 with 5,00; the T item of 30 matches the 18 base.
        Executar("INSERT INTO DBO.TBL_PDV_ITENS (CD_PDV, CD_ITEM, CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, NR_SITTRIBUTARIA_ECF, AL_ICMS, DS_UNIDADE) " &
                 "VALUES (?, 1, 9751, 'CAFE 97', 2, 15, 30, 'T', 18, 'UN'), (?, 2, 9752, 'GELO 97', 1, 5, 5, 'F', 0, 'KG')", 9751, 9751)
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_blocox")
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Directory.CreateDirectory(pasta)

        Dim mensagens As New FechaMensagens
        Using mensagens
            Dim gerador As New Estoque_RZ(sessao, New DadosCredenciamentoPAF With {.NumeroCredenciamento = "975"}, "")
            ' The path has no extension; the file is read below as Reducao Z 31102025.xml.
            gerador.GerarArquivoReducaoZ(9751, Nothing, pasta & "\Reducao Z 31102025")
        End Using
        ' The till's session stays in jalneMex's globals: the screens that follow run as the ERP's.
        Variaveis.X_PDV = False
        ' This is read before the rows are deleted. A positive length shows the XML was also
        ' stored on the reduction's row.
        Dim gravado = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)("SELECT LENGTH(IM_XML) FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_LANCAMENTO = ?", 9751)
        Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = ?", 9751)
        Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = ?", 9751)
        Executar("DELETE FROM DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS WHERE CD_LANCAMENTO = ?", 9751)
        Executar("DELETE FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_LANCAMENTO = ?", 9751)

        Dim arquivo = System.Xml.Linq.XDocument.Load(Path.Combine(pasta, "Reducao Z 31102025.xml"))
        Dim valor = Function(nome As String) arquivo.Descendants(nome).Select(Function(e) e.Value).ToArray()
        Assert.Equal({"EMULADOR"}, valor("NumeroFabricacao"))
        Assert.Equal({"0012", "000345", "001", "00000000003500", "000000000000103500"}, {"CRZ", "COO", "CRO", "VendaBrutaDiaria", "GT"}.Select(Function(n) valor(n)(0)))
        Assert.Equal({"F1", "01T1800"}, valor("Nome"))
        Assert.Equal({"5,00", "30,00"}, valor("Valor"))
        ' Items come in the same order as the totalizers, F1 before 01T1800.
        Assert.Equal({"GELO 97", "CAFE 97"}, valor("Descricao"))
        Assert.Equal({"1,000000", "2,000000"}, valor("Quantidade"))
        Assert.Equal({"5,00", "30,00"}, valor("ValorTotalLiquido"))
        ' No message window was closed during generation.
        Assert.Equal(0, mensagens.Fechadas)
        Assert.True(gravado > 0)
    End Sub

    ' The stock file of the month: each product of the till with what its coupons sold in the
    ' period, its price, unit, tax situation and stock.
    <Fact>
    Public Sub Estoque_GravaCadaProdutoComAQuantidadeVendidaNoPeriodo()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Dim sessao = ConexaoTests.Sessao("", "01/10/2025 a 31/10/2025")
        sessao.X_PDV_Principal = True
        sessao.Codigo_Impressora_Principal = "1"
        Variaveis.CnBanco = sessao.CnBanco_Principal
        Dim limpar = Sub()
                         Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = ?", 9753)
                         Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = ?", 9753)
                         Executar("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL IN (?, ?)", 9753, 9754)
                         Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL IN (?, ?)", 9753, 9754)
                         Executar("DELETE FROM DBO.TBL_PDV_PAF_REQUISITO_LIX WHERE DT_INICIAL = '2025-10-01'")
                     End Sub
        limpar()
        ' ACUCAR has a barcode, an NCM and the taxed situation at 18. SAL has neither barcode nor
        ' NCM and is exempt.
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_TIPO_ITEM, CD_UNIDADE, CD_CODBARRA, CD_NCM, VL_VENDA, NR_SITTRIBUTARIA_ECF, AL_ICMS_DENTRO_UF) VALUES (?, 'ACUCAR 97', '00', 1, '7890000097530', '17019900', 4.5, 'T', 18), (?, 'SAL 97', '00', 1, NULL, NULL, 2, 'I', 0)", 9753, 9754)
        ' Stock of 12 and -2 is written as QuantidadeTotalAquisicao 12,000 and 2,000, with
        ' SituacaoEstoque Positivo and Negativo.
        Executar("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (1, 1, ?, 12), (1, 1, ?, -2)", 9753, 9754)
        Executar("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, DT_CUPOM_FISCAL) VALUES (?, 1, 1, 1, '2025-10-20')", 9753)
        ' Only ACUCAR is sold, 3 units within the period, giving Quantidade 3,000 for it and 0,000
        ' for SAL.
        Executar("INSERT INTO DBO.TBL_PDV_ITENS (CD_PDV, CD_ITEM, CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_ICMS) VALUES (?, 1, 9753, 'ACUCAR 97', 3, 4.5, 13.5, 2.43)", 9753)
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_blocox_estoque")
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Directory.CreateDirectory(pasta)

        Dim mensagens As New FechaMensagens
        Using mensagens
            Dim gerador As New Estoque_RZ(sessao, New DadosCredenciamentoPAF With {.NumeroCredenciamento = "975"}, "")
            ' The period is passed as yyyy-MM-dd strings, and DataReferencia takes the final one.
            gerador.GerarArquivoEstoque(1, pasta & "\Estoque Mensal 102025", "2025-10-01", "2025-10-31", Nothing)
        End Using
        Variaveis.X_PDV = False
        ' The stored XML is found by the period's start date, the same key limpar deletes on.
        Dim gravado = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)("SELECT LENGTH(IM_XML) FROM DBO.TBL_PDV_PAF_REQUISITO_LIX WHERE DT_INICIAL = '2025-10-01'")
        limpar()

        Dim arquivo = System.Xml.Linq.XDocument.Load(Path.Combine(pasta, "Estoque Mensal 102025.xml"))
        Dim produto = Function(codigo As String) arquivo.Descendants("Produto").Single(Function(p) p.Element("CodigoProprio").Value = codigo)
        Dim campos = {"Descricao", "CodigoGTIN", "Quantidade", "QuantidadeTotalAquisicao", "Unidade", "ValorUnitario", "SituacaoTributaria", "Aliquota", "SituacaoEstoque"}
        Assert.Equal("2025-10-31", arquivo.Descendants("DataReferencia").Single().Value)
        Assert.Equal({"ACUCAR 97", "7890000097530", "3,000", "12,000", "UN", "4,500", "Tributado pelo ICMS", "18,00", "Positivo"}, campos.Select(Function(c) produto("9753").Element(c).Value))
        ' A missing barcode is written as SEM GTIN, and the exempt product has an empty Aliquota.
        Assert.Equal({"SAL 97", "SEM GTIN", "0,000", "2,000", "UN", "2,000", "Isento", "", "Negativo"}, campos.Select(Function(c) produto("9754").Element(c).Value))
        Assert.Equal(0, mensagens.Fechadas)
        Assert.True(gravado > 0)
    End Sub

End Class

' Tests run against the db/ database. The constructor opens the program's global connection and
' fills the session globals in Variaveis: company 1, branch 1, and the server login. It then
' removes leftovers, inserts a pesticide with its stock, a purchase and a sale, all keyed 9101,
' and empties the output folder. Dispose deletes those rows again. Each test opens the screen with
' AbrirTela, choosing an export by its combo index. It then runs the matching private routine by
' name through Executar, while FechaDialogos closes modal dialogs and keeps their text, and
' compares the written files line by line.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports jalneMex
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities.Exportacoes.Sicofa

' The exports of jalneMex's frm_Exportar_Outros that Mivorio writes (SICCA, SIGA, SIPROQUIM 2, SICOFA,
' ACCERA, ACODE), run on one purchase and one sales invoice of a pesticide that is also a
' controlled product, in March 2019, of company 1 branch 1 (db/seed.sql), through the screen's
' own routines as its Executar button runs them.
Public Class ExportacoesTests
    Implements IDisposable

    Private Const Conexao As String = "Provider=SQLOLEDB.1;Password=pdv;User ID=pdv;Initial Catalog=pdv;Data Source=localhost"
    Private ReadOnly _pasta As String = Path.Combine(Path.GetTempPath(), "mivorio_exportacoes")
    Private ReadOnly _repositorio As RepositorioBaseEmpresarial = RepositorioBaseEmpresarial.ObterInstancia

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Empresa = 1
        Variaveis.Codigo_Filial = 1
        Variaveis.Ds_Server_Name = "localhost"
        Variaveis.Ds_Database_Name = "pdv"
        Variaveis.User_DB = "pdv"
        Variaveis.Senha_DB = "pdv"

        ' xUnit builds a new instance for each test. This call first removes rows a run that never
        ' reached Dispose left behind, so the inserts below start from the seed alone.
        Dispose()
        ' The rows are entity 9101, the technical manager, whose CPF is stored punctuated;
        ' material 9101, a pesticide and controlled product with 8 in stock; purchase 9101 of 10
        ' units on 01/03/2019, document 77; and sale 9101 of 2 × 15.50 = 31 on 05/03/2019,
        ' document 123, with prescription 555. Branch 1 gets a SEAPA number and 9101 as its
        ' manager.
        For Each comando In {"INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, CD_CIDADE, X_ATIVO) VALUES (9101, 'AGRONOMO TESTE', '123.456.789-09', 3550308, 1)",
                         "INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, X_ATIVO, X_AGROTOXICO, X_CONTROLADO) VALUES (9101, 'HERBICIDA TESTE', 1, 1, 1, 1)",
                         "INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (1, 1, 9101, 8)",
                         "INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, DT_ENTRADA, NR_DOCUMENTO) VALUES (9101, 1, 1, 4, '2019-03-01', 77)",
                         "INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (CD_ENTRADA, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE) VALUES (9101, 1, 9101, 10)",
                         "INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_STATUS, DT_EMISSAO, NR_DOCUMENTO) VALUES (9101, 1, 1, 4, 2, '2019-03-05', 123)",
                         "INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_EMPRESA, CD_FILIAL, CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, NR_RECEITUARIO, CD_RESPONSAVEL_TECNICO) VALUES (1, 1, 9101, 1, 9101, 2, 15.5, 31, 555, 9101)",
                         "UPDATE DBO.TBL_EMPRESAS_FILIAIS SET NR_SEAPA = 'SC-0042', CD_RESPONSAVEL_TECNICO = 9101 WHERE CD_FILIAL = 1"}
            _repositorio.ExecutarComando(comando)
        Next
        ' Deleting the folder makes each test see only its own files.
        ' Siga_FilialSemResponsavelTecnico relies on this to show nothing was written.
        If Directory.Exists(_pasta) Then Directory.Delete(_pasta, True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the inserts' cleanup in reverse: item rows before their headers, and the branch's
        ' two columns set back to NULL.
        For Each comando In {"DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = 9101",
                             "DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = 9101",
                             "DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = 9101",
                             "DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = 9101",
                             "DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL = 9101",
                             "DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = 9101",
                             "DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = 9101",
                             "UPDATE DBO.TBL_EMPRESAS_FILIAIS SET NR_SEAPA = NULL, CD_RESPONSAVEL_TECNICO = NULL WHERE CD_FILIAL = 1"}
            _repositorio.ExecutarComando(comando)
        Next
    End Sub

    ''' <summary>
    ''' The expected sale line: document, emission date, customer 4's CNPJ, material, description,
    ''' quantity 2, unit price 15.50 and total 31. Numbers use a decimal point even under pt-BR.
    ''' </summary>
    Private Const Venda As String = "123;05/03/2019;22333444000105;9101;HERBICIDA TESTE;2.00;15.50;31.00"

    ''' <summary>The screen with the period, company, branch and folder filled in, its export chosen.</summary>
    Private Function AbrirTela(tipoArquivo As Integer) As frm_Exportar_Outros
        Dim tela As New frm_Exportar_Outros
        ' The combo index picks the export. These tests use 21 SICCA, 22 SIGA, 23 ACODE, 26
        ' SIPROQUIM, 27 SICOFA and 28 "CONTAS A RECEBER - FER".
        Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = tipoArquivo
        Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/03/2019"
        Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/03/2019"
        Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
        Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
        Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = _pasta
        Return tela
    End Function

    Private Shared Function Campo(Of T As Control)(tela As Form, nome As String) As T
        ' Searches nested containers too and takes the first match. A missing name fails on the
        ' (0) index, and a control of another type fails the cast.
        Return DirectCast(tela.Controls.Find(nome, True)(0), T)
    End Function

    ''' <summary>Runs the screen's own export routine, closing (and keeping the text of) the dialogs it opens.</summary>
    Private Shared Function Executar(tela As frm_Exportar_Outros, rotina As String) As List(Of String)
        Using dialogos As New FechaDialogos
            ' The routines are private, parameterless instance methods, hence NonPublic, Instance
            ' and Nothing. An exception inside comes back wrapped in TargetInvocationException.
            tela.GetType().GetMethod(rotina, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tela, Nothing)
            ' The list is read before the Using disposes the timer; disposing stops the closing
            ' but leaves the collected texts.
            Return dialogos.Textos
        End Using
    End Function

    <Fact>
    Public Sub Sicca_UmaLinhaPorItemVendidoDaFilial()
        ' Only the sale shows up, not the purchase. The line is the branch's CNPJ followed by the
        ' sale, and the file name carries that CNPJ and the period as yyyyMMdd.
        Executar(AbrirTela(21), "GerarArquivoSicca")

        Assert.Equal({"11222333000181;" & Venda}, File.ReadAllLines(Path.Combine(_pasta, "SICCA_11222333000181_20190301_20190331.txt")))
    End Sub

    ' Movement book (option 0) and the prescriptions per technical manager (option 2).
    <Fact>
    Public Sub Siga_LivroDeMovimentosEReceituariosDoResponsavelTecnico()
        Dim tela = AbrirTela(22)
        Dim opcoes = Campo(Of CheckedListBox)(tela, "ckd_Opcoes")
        ' Options 0 and 2 give two files: the movement book and the manager's prescriptions.
        opcoes.SetItemChecked(0, True)
        opcoes.SetItemChecked(2, True)
        Executar(tela, "GerarArquivoSiga")

        ' The header carries the branch CNPJ, SEAPA number, manager name, CPF without punctuation
        ' (123.456.789-09 becomes 12345678909) and the period. Then E is the purchase of 10 and S
        ' the sale of 2.
        Assert.Equal({"11222333000181;SC-0042;AGRONOMO TESTE;12345678909;01/03/2019;31/03/2019",
                      "01/03/2019;E;77;22333444000105;ESCRITORIO CONTABIL PADRAO;9101;HERBICIDA TESTE;10.00",
                      "05/03/2019;S;123;22333444000105;ESCRITORIO CONTABIL PADRAO;9101;HERBICIDA TESTE;2.00"},
                     File.ReadAllLines(Path.Combine(_pasta, "SIGA_Movimentos_11222333000181_20190301_20190331.txt")))
        Assert.Equal({"555;05/03/2019;123;22333444000105;ESCRITORIO CONTABIL PADRAO;9101;HERBICIDA TESTE;2.00;AGRONOMO TESTE;12345678909"},
                     File.ReadAllLines(Path.Combine(_pasta, "SIGA_Receituarios_RT_12345678909_20190301_20190331.txt")))
    End Sub

    ' Prescriptions (option 1) of branch 1 exported from a session on branch 2: the file carries
    ' branch 1's CNPJ.
    <Fact>
    Public Sub Siga_ReceituariosDaFilialInformada_LevamOCnpjDessaFilial()
        ' One template serves both steps: it sets branch 1's unformatted CNPJ here, and the
        ' Finally puts back NULL.
        Dim cnpj = "UPDATE DBO.TBL_ENTIDADES SET NR_CPFCNPJ_SEM_FORMATO = {0} WHERE CD_ENTIDADE = (SELECT CD_ENTIDADE FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = 1)"
        _repositorio.ExecutarComando(String.Format(cnpj, "'11222333000181'"))
        ' The session says branch 2 while txt_Filial still says 1. The next test's constructor
        ' sets branch 1 again.
        Variaveis.Codigo_Filial = 2
        Dim tela = AbrirTela(22)
        Campo(Of CheckedListBox)(tela, "ckd_Opcoes").SetItemChecked(1, True)
        Try
            Executar(tela, "GerarArquivoSiga")
        Finally
            _repositorio.ExecutarComando(String.Format(cnpj, "NULL"))
        End Try

        Assert.Equal({"555;05/03/2019;123;22333444000105;ESCRITORIO CONTABIL PADRAO;9101;HERBICIDA TESTE;2.00;AGRONOMO TESTE;12345678909"},
                     File.ReadAllLines(Path.Combine(_pasta, "SIGA_Receituarios_11222333000181_20190301_20190331.txt")))
    End Sub

    ' A branch without a technical manager: the screen reports it and writes no file.
    <Fact>
    Public Sub Siga_FilialSemResponsavelTecnico_InformaENaoGravaArquivo()
        ' The manager is cleared only for this test; Dispose clears it again, and the next
        ' constructor puts it back.
        _repositorio.ExecutarComando("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET CD_RESPONSAVEL_TECNICO = NULL WHERE CD_FILIAL = 1")
        Dim tela = AbrirTela(22)
        Campo(Of CheckedListBox)(tela, "ckd_Opcoes").SetItemChecked(0, True)
        Dim dialogos = Executar(tela, "GerarArquivoSiga")

        Assert.Contains(dialogos, Function(texto) texto.Contains("Responsável técnico não configurado para a filial 1."))
        ' Passes when the folder was never created or holds no files.
        Assert.False(Directory.Exists(_pasta) AndAlso Directory.GetFiles(_pasta).Length > 0)
    End Sub

    <Fact>
    Public Sub Siproquim_EmpresaComAtividadesEMovimentosDosControlados()
        Dim tela = AbrirTela(26)
        ' Picked after "CONTAS A RECEBER - FER" (28), the type shows its month again.
        Using New FechaDialogos
            ' The form must be shown: a control on a form that is not visible reports Visible as
            ' False, so the check below would fail regardless of the handler.
            tela.Show()
            ' Switching to 28 and back to 26 runs the combo's selection handler twice.
            ' FechaDialogos closes any dialog either change raises.
            Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = 28
            Campo(Of ComboBox)(tela, "cmb_TipoArquivo").SelectedIndex = 26
        End Using
        Assert.True(Campo(Of ComboBox)(tela, "cmbMeses").Visible)
        ' The folder and dates are filled in again after the switches, so the export does not
        ' depend on what the selection handlers left in them.
        Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = _pasta
        For Each atividade In {"ckb_Comercializacao_Internacional", "ckb_Consumo", "ckb_Fabricacao", "ckb_Producao", "ckb_Transformacao", "ckb_Transporte"}
            Campo(Of CheckBox)(tela, atividade).Checked = False
        Next
        Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/03/2019"
        Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/03/2019"
        Executar(tela, "GerarArquivoSiproquim")

        ' The EM line carries the branch CNPJ, the month taken from the period (03/2019) and the
        ' activity flags. The MV lines are the same purchase and sale as in SIGA.
        Assert.Equal({"EM;11222333000181;03/2019;0;1;0;0;0;0;0;1",
                      "MV;E;01/03/2019;77;22333444000105;ESCRITORIO CONTABIL PADRAO;9101;HERBICIDA TESTE;10.00",
                      "MV;S;05/03/2019;123;22333444000105;ESCRITORIO CONTABIL PADRAO;9101;HERBICIDA TESTE;2.00"},
                     File.ReadAllLines(Path.Combine(_pasta, "siproquim2.txt")))
    End Sub

    <Fact>
    Public Sub Sicofa_PlanilhaComUmaLinhaPorItemVendido()
        Executar(AbrirTela(27), "GerarArquivoSicofa")

        ' The name begins with "Sicofa ", and Single also asserts exactly one such file was
        ' written. MiniExcel maps the sheet's columns onto LayoutSicofa.
        Dim linhas = MiniExcelLibs.MiniExcel.Query(Of LayoutSicofa)(Directory.GetFiles(_pasta, "Sicofa *.xlsx").Single()).ToList()
        Assert.Equal(1, linhas.Count)
        Assert.Equal(New Date(2019, 3, 5), linhas(0).DataEmissao)
        Assert.Equal(123, linhas(0).NumeroNota)
        Assert.Equal("HERBICIDA TESTE", linhas(0).DescricaoProduto)
        Assert.Equal(31D, linhas(0).ValorTotal)
    End Sub

    ' The Bayer files (the screen's ACCERA export), in the folder the generator is given.
    <Fact>
    Public Sub Accera_EstoqueDaEmpresaEVendasDoPeriodo()
        ' The generator is driven directly rather than through the screen. It receives the
        ' punctuated CNPJ, but both file names use its digits.
        Dim gerador As New nMivorio.IntegradorAccera.GeradorAccera With {.CaminhoArquivos = _pasta}
        gerador.GerarArquivos("11.222.333/0001-81", "1", New Date(2019, 3, 1), New Date(2019, 3, 31))

        Assert.Equal({"11222333000181;" & Venda}, File.ReadAllLines(Path.Combine(_pasta, "Vendas_11222333000181_20190301_20190331.txt")))
        ' The stock line comes from TBL_MATERIAIS_ESTOQUE's 8 units. The file is dated by the
        ' period's last day, not by any movement.
        Assert.Contains("11222333000181;9101;HERBICIDA TESTE;8.00", File.ReadAllLines(Path.Combine(_pasta, "Estoque_11222333000181_20190331.txt")))
    End Sub

    ' The branch's billed notes (sales and other notes) in ACODE_<branch>_<last emission>.txt.
    <Fact>
    Public Sub Acode_ArquivoDaFilialComAsNotasFaturadas()
        Executar(AbrirTela(23), "GerarArquivoAcode")

        ' MATRIZ is branch 1's name, and 20190305 is the date of the latest note emitted in the
        ' period.
        Assert.Equal({"123;05/03/2019;22333444000105;ESCRITORIO CONTABIL PADRAO;9101;HERBICIDA TESTE;2.00;15.50;31.00"},
                     File.ReadAllLines(Path.Combine(_pasta, "ACODE_MATRIZ_20190305.txt")))
    End Sub

End Class

''' <summary>Closes the modal dialogs a screen opens while a test drives it, keeping their text.</summary>
Friend NotInheritable Class FechaDialogos
    Implements IDisposable

    ''' <summary>
    ''' A Windows Forms timer ticks through the message loop, and a modal dialog runs its own loop.
    ''' So ticks still arrive while a routine is blocked in ShowDialog.
    ''' </summary>
    Private ReadOnly _timer As New Timer With {.Interval = 50}
    Public ReadOnly Property Textos As New List(Of String)

    Public Sub New()
        AddHandler _timer.Tick, Sub()
                                    ' The copy is needed because Close removes the form from
                                    ' OpenForms while the loop runs.
                                    For Each janela As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        If janela.Modal Then
                                            ' Keeps the title followed by the text of every nested
                                            ' control in depth-first order. This is how a message
                                            ' box's wording reaches the asserts.
                                            Textos.Add(janela.Text & " " & String.Join(" ", Descendentes(janela).Select(Function(c) c.Text)))
                                            janela.Close()
                                        End If
                                    Next
                                End Sub
        _timer.Start()
    End Sub

    Private Shared Function Descendentes(controle As Control) As IEnumerable(Of Control)
        ' Each control is listed before its children, recursively, down to the leaves.
        Return controle.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Descendentes(c)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub

End Class

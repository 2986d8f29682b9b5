' Drives the application's screens end to end through the host session. Each test seeds rows,
' opens one screen with Abrir and then Conectar, fills its boxes, and runs a job through a button
' click, a reflected handler or a public method. It then reads back the database or the written
' file and removes its rows. Respostas and Pesquisa run WinForms timers that answer the modal
' windows a job opens while the job's call is still blocked. Abrir points Variaveis.CnBanco at the
' session's connection, Valores reads through it, and Dispose closes it, so Abrir must run before
' any read.
Imports System.IO
Imports System.Windows.Forms
Imports jalneMex
Imports Mivorio.Empresarial.IntegracaoTributario

' jalneMex's screens opened through the host (Conexao.Conectar with the screen's tag), each job run as its
' button runs it, every question answered Yes.
Public Class ModulosHostTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds one instance per test, so this runs before each test. The pt-BR culture makes
    ''' the dd/MM/yyyy texts typed into date boxes parse day first. Valores and the tax-system
    ''' assert format with the invariant culture, so their expected texts do not depend on it.
    ''' </summary>
    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ''' <summary>
    ''' Runs after each test. The Firebird manager is only set by the Saídas - Outras test, hence
    ''' the null check. State 1 is ADO's open state, so an already closed connection is left alone.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Variaveis.ConexaoBancoDadosFireBird?.FecharConexao()
        If Variaveis.CnBanco IsNot Nothing AndAlso Variaveis.CnBanco.State = 1 Then Variaveis.CnBanco.Close()
    End Sub

    ''' <summary>Answers Yes to each question and message box the screen opens, keeping their texts.</summary>
    Private NotInheritable Class Respostas
        Implements IDisposable
        ''' <summary>
        ''' A WinForms timer ticks on the UI thread's message loop, so its ticks only run while a
        ''' loop pumps messages, such as the one a modal dialog runs during the job's blocked call.
        ''' It checks every 50 ms.
        ''' </summary>
        Private ReadOnly _timer As New Timer With {.Interval = 50}
        ''' <summary>
        ''' Texts in the order the windows were met; a test reads the last one as the final message
        ''' the job showed.
        ''' </summary>
        Public ReadOnly Textos As New List(Of String)
        Public Sub New()
            ' Answering closes forms and changes Application.OpenForms, so each tick works on a
            ' copied list.
            AddHandler _timer.Tick, Sub()
                                        For Each janela As Form In Application.OpenForms.Cast(Of Form).ToList()
                                            ' A modal form with a private msgbox_text field is
                                            ' taken as a message box. Setting DialogResult on a
                                            ' modal form ends its ShowDialog with Yes, so every
                                            ' question the job asks takes its Yes branch.
                                            If janela.Modal AndAlso janela.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) IsNot Nothing Then
                                                Textos.Add(CStr(janela.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(janela)))
                                                janela.DialogResult = DialogResult.Yes
                                            ElseIf janela.Modal AndAlso janela.Controls.Find("txt_Erro", True).Length > 0 Then
                                                Textos.Add(janela.Controls.Find("txt_Erro", True)(0).Text)
                                                janela.Close()
                                            End If
                                        Next
                                    End Sub
            ' Started at construction, so it covers everything until Dispose. Tests therefore
            ' create it before the click that can open a modal.
            _timer.Start()
        End Sub
        ''' <summary>
        ''' Disposing stops the ticks, so no window opened after the test is answered. Tests use
        ''' Using or Finally to make sure this happens.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Builds the host session for the screen whose form name is tag, with the given period text.
    ''' The session is returned unconnected; the caller's Conectar opens the screen as the active
    ''' MDI child of frm_Pai_Principal.
    ''' </summary>
    Private Shared Function Abrir(tag As String, periodo As String) As Conexao
        ' A screen an earlier test of this process left open (Mono's Close validates its boxes) goes first.
        For Each aberta In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Name = tag).ToList()
            aberta.Dispose()
        Next
        ' The session comes from ConexaoTests.Sessao. Its state is set to UF SP and principal tax
        ' company 1 before Conectar, so the screen opens with these values.
        Dim sessao = ConexaoTests.Sessao(tag, periodo)
        sessao.Ds_UF = "SP"
        sessao.Codigo_Empresa_Mivorio_Tributario_Principal = 1
        ' Valores, Dispose and the screens share Variaveis.CnBanco, so it must point at this
        ' session's connection before anything is read.
        Variaveis.CnBanco = sessao.CnBanco_Principal
        Return sessao
    End Function

    ' A field typed and left, as a user does: its validation runs.
    Private Shared Sub Digitar(tela As Form, nome As String, texto As String)
        ' Setting Text does not raise Validating, so the handler named after the box plus
        ' _Validating is invoked directly, with a null sender and a fresh CancelEventArgs whose
        ' Cancel is never read. The ?. skips boxes that have no such handler.
        Campo(Of TextBox)(tela, nome).Text = texto
        tela.GetType().GetMethod(nome & "_Validating", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.Invoke(tela, {Nothing, New System.ComponentModel.CancelEventArgs})
    End Sub

    Private Shared Sub Clicar(tela As Form, botao As String)
        ' Calls the private Click handler directly, the same way a button press would reach it.
        ' There is no ?. here, so a handler name with no matching method fails the test with a
        ' null reference.
        tela.GetType().GetMethod(botao & "_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tela, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Runs the query on Variaveis.CnBanco and returns one string per row, with the fields joined
    ''' by "|" in invariant format. For example, a row of three zero counts becomes "0|0|0", and a
    ''' null field becomes an empty text.
    ''' </summary>
    Private Shared Function Valores(sql As String) As List(Of String)
        Dim lidos As New List(Of String)
        Dim linhas As New ADODB.Recordset
        linhas.Open(sql, Variaveis.CnBanco)
        Do Until linhas.EOF
            lidos.Add(String.Join("|", Enumerable.Range(0, linhas.Fields.Count).Select(Function(i) Convert.ToString(linhas.Fields(i).Value, Globalization.CultureInfo.InvariantCulture))))
            linhas.MoveNext()
        Loop
        Return lidos
    End Function

    ' A search window opened by the screen's button: once shown, it searches with the field it opens
    ' on, keeps the codes it lists and hands back the row of the code asked for.
    Private Shared Function Pesquisa(tela As Form, botao As String, coluna As String, escolhido As String) As List(Of String)
        Dim listados As New List(Of String)
        ' Polls every 100 ms for a visible form whose name starts with frm_Pesq. It has to tick
        ' while Clicar is blocked inside the handler that shows the search window modally.
        Dim relogio As New Timer With {.Interval = 100}
        AddHandler relogio.Tick, Sub()
                                     Dim janela = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name.StartsWith("frm_Pesq") AndAlso f.Visible)
                                     ' Does nothing until the window is visible. The count check
                                     ' keeps a tick already queued before Stop from searching a
                                     ' second time.
                                     If janela Is Nothing OrElse listados.Count > 0 Then Return
                                     relogio.Stop()
                                     ' The private Pesquisar fills dgv_Pesquisa from the field the
                                     ' window opened on. The codes in the column are then kept in
                                     ' grid order, with "fim" appended as an end marker, so an
                                     ' empty search still gives a non-empty list and its order can
                                     ' be checked whole.
                                     janela.GetType().GetMethod("Pesquisar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(janela, Nothing)
                                     Dim grade = Campo(Of DataGridView)(janela, "dgv_Pesquisa")
                                     listados.AddRange(grade.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(coluna).Value)))
                                     listados.Add("fim")
                                     ' If no row holds the chosen code, the current cell is left
                                     ' as it was, and Selecionar hands back whatever row is
                                     ' current.
                                     Dim linha = grade.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) CStr(r.Cells(coluna).Value) = escolhido)
                                     If linha IsNot Nothing Then grade.CurrentCell = linha.Cells(coluna)
                                     ' Selecionar passes the current row back to the screen.
                                     ' Closing the window ends its modal loop, which lets the
                                     ' Clicar below return.
                                     janela.GetType().GetMethod("Selecionar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(janela, Nothing)
                                     janela.Close()
                                 End Sub
        relogio.Start()
        ' Clicar blocks until the search window closes, and the timer does its work during that
        ' wait. The timer is only released after Clicar returns.
        Clicar(tela, botao)
        relogio.Dispose()
        Return listados
    End Function

    ' A billing note and an other note of number 811 in different series, both listed for April 2019:
    ' the billing note ticked alone is the only note the file writes (one 20 record, its item's 30).
    <Fact>
    Public Sub NotaPaulista_UmaDeDuasNotasDoMesmoNumero_GravaSoAMarcada()
        ' The period passed here covers the same month as the dates typed into the screen below.
        Dim sessao = Abrir("frm_Exportar_Nota_Paulista", "01/04/2019 a 30/04/2019")
        ' Both notes share key 9811. Items are deleted before their headers. The block runs before
        ' seeding to clear rows from an earlier run, and again in Finally.
        Dim apagar = Sub()
                         Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 9811)
                         Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9811)
                         Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = ?", 9811)
                         Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = ?", 9811)
                     End Sub
        apagar()
        ' The billing note has lancamento 9811, series 1, status 2 and number 811. Its single item
        ' is material 20, quantity 10 at 2.5, so 25 in products and in total.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_SERIE_NF, CD_STATUS, NR_DOCUMENTO, DT_EMISSAO, DT_SAIDA, HR_SAIDA, CD_FRETE, VL_BASE_ICMS, VL_ICMS, " &
                 "VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_PRODUTOS, VL_FRETE, VL_SEGURO, VL_DESCONTO, VL_IPI, VL_OUTRAS, VL_SERVICOS, VL_TOTAL) VALUES (9811, 1, 1, 4, 1, 2, 811, '2019-04-10 10:00', '2019-04-10', '2019-04-10 11:00', 0, 25, 4.5, 0, 0, 25, 0, 0, 0, 0, 0, 0, 25)")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_CFOP, DS_NATUREZA, DS_SITTRIBUTARIA, AL_ICMS, AL_IPI, VL_IPI) " &
                 "VALUES (9811, 1, 20, 'PARAFUSO SEXTAVADO', 'UN', 10, 2.5, 25, '5.102', 'VENDA DE MERCADORIA', '00', 18, 0, 0)")
        ' The other note has the same number 811 but series 2. Its item is 9 × 10 = 90, so only a
        ' selection by the ticked row, not by number alone, keeps it out of the file.
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CLIENTE, CD_TIPODOCUMENTO, CD_SERIE_NF, CD_STATUS, NR_DOCUMENTO, DT_EMISSAO, DT_SAIDA, CD_FRETE, VL_BASE_ICMS, VL_ICMS, " &
                 "VL_PRODUTOS, VL_TOTAL, NR_PESO_LIQUIDO, NR_PESO_BRUTO, CD_CARTEIRA, CD_FORMA_PAGAMENTO) VALUES (9811, 1, 1, 4, 4, 1, 2, 2, 811, '2019-04-11 10:00', '2019-04-11 11:00', 9, 90, 16.2, 90, 90, 0, 0, 1, 1)")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_NOTA, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_CFOP, DS_NATUREZA, DS_SITTRIBUTARIA, AL_ICMS) " &
                 "VALUES (9811, 1, 1, 'PRODUTO PADRAO', 'UN', 9, 10, 90, '5.102', 'VENDA DE MERCADORIA', '00', 18)")
        ' The folder is recreated empty, so the single file found in it after the job is the one
        ' this job wrote. Directory.GetFiles(...).Single() fails on zero or several files.
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_nota_paulista_811")
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Directory.CreateDirectory(pasta)
        Dim listadas As List(Of String)
        Try
            Using New Respostas
                sessao.Conectar()
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                Dim grade = Campo(Of DataGridView)(tela, "dgv_Nota")
                Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/04/2019"
                Campo(Of TextBox)(tela, "txt_DtFinal").Text = "30/04/2019"
                Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
                ' PerformClick on the ToolStrip item runs the search handler, which lists the
                ' period's notes into dgv_Nota.
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Pesquisar").PerformClick()
                ' Each row is read as origin plus number, e.g. "NFV 811" for the billing note and
                ' "NFO 811" for the other note.
                listadas = grade.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("DS_ORIGEM").Value & " " & r.Cells("NR_DOCUMENTO").Value)).ToList()
                ' Single also checks that exactly one NFV row was listed. Only its X_TRANSMITIR
                ' box is ticked.
                grade.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("DS_ORIGEM").Value) = "NFV").Cells("X_TRANSMITIR").Value = True
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
        Finally
            apagar()
        End Try

        ' Lines in the file are "|"-separated. Field 5 of each 20 record is the note number.
        Assert.Equal({"NFO 811", "NFV 811"}, listadas)
        Dim linhas = File.ReadAllLines(Directory.GetFiles(pasta).Single())
        Assert.Equal({"811"}, linhas.Where(Function(l) l.StartsWith("20|")).Select(Function(l) l.Split("|"c)(5)))
        ' The first three fields of each 30 record are the record type, the material code (20 from
        ' the billing item) and its description. Material 1 of the other note must not appear.
        Assert.Equal({"30|20|PARAFUSO SEXTAVADO"}, linhas.Where(Function(l) l.StartsWith("30|")).Select(Function(l) String.Join("|", l.Split("|"c).Take(3))))
    End Sub

    ' August 2025 of branch 1, all movements: a Z reduction with a closed and a cancelled coupon of the
    ' fiscal-printer till 2, a cancelled NFC-e of till 1, an other note pending and one invoiced, a
    ' purchase pending. 60I and 75 name the closed coupon's and the invoiced note's products only; the
    ' invoiced note's 50 and 54 carry its series' number (1), and no 54 stands without its 50.
    <Fact>
    Public Sub Sintegra_CancelamentosEPendentes_ForaDos60E75()
        Dim sessao = Abrir("frm_Exportar_Sintegra", "01/08/2025 a 31/08/2025")
        ' The folder is only removed here; no file from an earlier run can satisfy the read below.
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_sintegra_cancelados")
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        ' Besides the seeded rows, cleanup switches registers 50, 54, 60 and 60I back off for
        ' branch 1.
        Dim apagar = Sub()
                         Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV BETWEEN ? AND ?", 9481, 9483)
                         Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV BETWEEN ? AND ?", 9481, 9483)
                         Executar("DELETE FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_LANCAMENTO = ?", 9481)
                         Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA IN (?, ?)", 9484, 9485)
                         Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA IN (?, ?)", 9484, 9485)
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = ?", 9486)
                         Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = ?", 9486)
                         Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL BETWEEN ? AND ?", 9481, 9486)
                         Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA SET X_REGISTRO_50 = 0, X_REGISTRO_54 = 0, X_REGISTRO_60 = 0, X_REGISTRO_60I = 0 WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
                     End Sub
        apagar()
        ' The branch's configuration is replaced by one row that turns on registers 50, 54, 60 and
        ' 60I and leaves 74 off.
        Executar("DELETE FROM DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
        Executar("INSERT INTO DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA (CD_EMPRESA, CD_FILIAL, X_REGISTRO_74, X_REGISTRO_50, X_REGISTRO_54, X_REGISTRO_60, X_REGISTRO_60I) VALUES (1, 1, 0, 1, 1, 1, 1)")
        Executar("UPDATE DBO.TBL_ENTIDADES SET NR_TELEFONE = ? WHERE CD_ENTIDADE = ?", "11-3333-4444", 1)
        ' Creates materials 9481 to 9486, one per movement, so the product codes in the 75 and 60I
        ' records show which movements the file counted.
        For Each produto In Enumerable.Range(9481, 6)
            Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, CD_NCM, AL_IPI, AL_ICMS_DENTRO_UF, NR_PERCENTUAL_RED_ICMS, VL_VENDA) VALUES (?, ?, 1, '09012100', 0, 18, 0, 10)", produto, "PRODUTO " & produto)
        Next
        ' The Z reduction 9481 of printer 2 covers coupons 48 to 49.
        Executar("INSERT INTO DBO.TBL_PDV_REDUCAO_Z (CD_LANCAMENTO, CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, DT_MOVIMENTO, NR_SERIE, NR_DOCUMENTO_INICIAL, NR_DOCUMENTO_FINAL, NR_CONTADOR_REDUCAO_Z, NR_CONTADOR_REINICIO, " &
                 "VL_TOTAL_BRUTO, VL_TOTAL_GERAL) VALUES (9481, 2, 1, 1, '2025-08-05', 'BE030123456789012345', 48, 49, 30, 1, 10, 1010)")
        ' 9481 (coupon 48, status 2) and 9482 (coupon 49, status 4) belong to the reduction. 9483
        ' is printer 1's coupon 50 with status 4 and no reduction.
        Executar("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_IMPRESSORA, CD_REDUCAO_Z, CD_EMPRESA, CD_FILIAL, DT_LANCAMENTO, NR_CUPOM_FISCAL, CD_STATUS) VALUES " &
                 "(9481, 2, 9481, 1, 1, '2025-08-05', 48, 2), (9482, 2, 9481, 1, 1, '2025-08-05', 49, 4), (9483, 1, NULL, 1, 1, '2025-08-05', 50, 4)")
        Executar("INSERT INTO DBO.TBL_PDV_ITENS (CD_PDV, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, NR_SITTRIBUTARIA_ECF, AL_ICMS, X_CANCELADO, X_SERVICO) VALUES " &
                 "(9481, 1, 9481, 1, 10, 10, 'T', 18, false, false), (9482, 1, 9482, 1, 10, 10, 'T', 18, false, false), (9483, 1, 9483, 1, 10, 10, 'T', 18, false, false)")
        ' Two other notes of series 1: 9484 (number 844, status 1) and 9485 (number 845, status
        ' 2). Each has one item of its own material at 10, with ICMS of 1.8, which is 18% of 10.
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CLIENTE, CD_TIPODOCUMENTO, CD_SERIE_NF, CD_STATUS, NR_OPERACAO, NR_DOCUMENTO, DT_EMISSAO, DT_LANCAMENTO, " &
                 "VL_TOTAL, VL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, VL_IPI, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST) VALUES " &
                 "(9484, 1, 1, 4, 4, 1, 1, 1, 2, 844, '2025-08-06', '2025-08-06', 10, 10, 10, 1.8, 0, 0, 0), (9485, 1, 1, 4, 4, 1, 1, 2, 2, 845, '2025-08-07', '2025-08-07', 10, 10, 10, 1.8, 0, 0, 0)")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_NOTA, CD_ITEM, CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_CFOP, DS_SITTRIBUTARIA, AL_ICMS, VL_BASE_ICMS, VL_ICMS, " &
                 "VL_DESCONTO, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_IPI) VALUES (9484, 1, 9484, 'PRODUTO 9484', 1, 10, 10, '5.102', '000', 18, 10, 1.8, 0, 0, 0, 0), (9485, 1, 9485, 'PRODUTO 9485', 1, 10, 10, '5.102', '000', 18, 10, 1.8, 0, 0, 0, 0)")
        ' The purchase 9486, number 846, has status 1 and one item of material 9486.
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, DT_ENTRADA, CD_SINTEGRA, DS_SERIE, NR_DOCUMENTO, VL_TOTAL, VL_BASE_ICMS, VL_MATERIAIS, CD_FRETE, CD_STATUS) " &
                 "VALUES (9486, 1, 1, 4, '2025-08-08', 55, '1', 846, 10, 10, 10, 1, 1)")
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (CD_ENTRADA, CD_ITEM, CD_MATERIAL, DS_CFOP, CD_SITTRIBUTARIA, NR_QUANTIDADE, AL_ICMS, VL_TOTAL, VL_DESCONTO, VL_BASE_ICMS, VL_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST, VL_IPI) " &
                 "VALUES (9486, 1, 9486, '1.102', '000', 1, 18, 10, 0, 10, 1.8, 0, 0, 0)")
        Try
            Using New Respostas
                sessao.Conectar()
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
                Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
                Campo(Of Label)(tela, "lbl_Empresa").Text = "EMPRESA"
                Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
                Campo(Of ComboBox)(tela, "cmb_Tipo_Movimento").SelectedIndex = 0
                Campo(Of ComboBox)(tela, "cmb_Finalidade_Apresentacao").SelectedIndex = 0
                Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/08/2025"
                Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/08/2025"
                ' The public generation method is called directly instead of a toolbar click.
                DirectCast(tela, frm_Exportar_Sintegra).Gera_Arquivo_Sintegra()
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
        Finally
            apagar()
        End Try

        ' The file name is built from the lbl_Empresa text and the branch, which is why the label
        ' was set to a known value.
        Dim linhas = File.ReadAllLines(Path.Combine(pasta, "Sintegra_EMPRESA_Filial_1.txt"))
        ' In a 75 record, the product code sits at position 19 with width 14. Only 9481 (coupon
        ' 48) and 9485 (note 845) may appear; ordering removes any dependence on record order.
        Assert.Equal({9481, 9485}, linhas.Where(Function(l) l.StartsWith("75")).Select(Function(l) CInt(Mid(l, 19, 14))).OrderBy(Function(c) c))
        ' In a 60I record, the product code starts at position 43 and is 14 wide, padded with
        ' blanks that Trim removes.
        Assert.Equal({"9481"}, linhas.Where(Function(l) l.StartsWith("60I")).Select(Function(l) Mid(l, 43, 14).Trim()))
        ' The 9 characters at position 43 of the 50 record are the series "1" padded to three,
        ' then the number as six digits: "1" + 2 blanks + "000845". Only note 845 has a 50 record.
        Assert.Equal({"1  000845"}, linhas.Where(Function(l) l.StartsWith("50")).Select(Function(l) Mid(l, 43, 9)))
        ' The 54 record holds the same series and number at position 19, so its only 54 belongs to
        ' the note that has a 50.
        Assert.Equal({"1  000845"}, linhas.Where(Function(l) l.StartsWith("54")).Select(Function(l) Mid(l, 19, 9)))
    End Sub

    ' An NFC-e of till 1 whose item carries its approximate taxes (vTotTrib 1,23 on a unit price of
    ' 5,00), imported from the screen: the item keeps the file's taxes; then its day deleted with
    ' its financial rows (Excluir, Executar) leaves none of the receipt's rows and no error.
    <Fact>
    Public Sub NFCe_ImportadaEExcluida_ItemComTributosDoArquivo()
        ' Only the start of the access key is kept. The file's key appends more digits, and cupom
        ' matches it with LIKE on this prefix.
        Const Chave As String = "3526101122233300018165002000"
        Dim sessao = Abrir("frm_Importar_NFCeSAT", "01/10/2026 a 31/10/2026")
        IO.Directory.CreateDirectory(Path.Combine("C:", "nMivorioEmp"))
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_nfce_tributos")
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Directory.CreateDirectory(pasta)
        ' One item at a unit price of 5.00, with vTotTrib 1.23 under imposto. The import is
        ' expected to store this value on the item rather than compute its own.
        File.WriteAllText(Path.Combine(pasta, "nfce.xml"),
            "<nfeProc xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><NFe><infNFe Id=""NFe" & Chave & "7480111"" versao=""4.00"">" &
            "<ide><cUF>35</cUF><cNF>1</cNF><natOp>VENDA</natOp><mod>65</mod><serie>1</serie><nNF>74801</nNF><dhEmi>2026-10-14T10:00:00-03:00</dhEmi><tpAmb>2</tpAmb></ide>" &
            "<emit><CNPJ>11222333000181</CNPJ><xNome>EMPRESA PADRAO LTDA</xNome><IE>ISENTO</IE></emit>" &
            "<det nItem=""1""><prod><cProd>2</cProd><cEAN>7891234567901</cEAN><xProd>REFRIGERANTE LATA</xProd><NCM>22021000</NCM><CFOP>5102</CFOP><uCom>UN</uCom><qCom>1.0000</qCom><vUnCom>5.00</vUnCom><vProd>5.00</vProd>" &
            "<uTrib>UN</uTrib><qTrib>1.0000</qTrib><vUnTrib>5.00</vUnTrib><indTot>1</indTot></prod>" &
            "<imposto><vTotTrib>1.23</vTotTrib><ICMS><ICMS00><orig>0</orig><CST>00</CST><vBC>5.00</vBC><pICMS>18.00</pICMS><vICMS>0.90</vICMS></ICMS00></ICMS><PIS><PISNT><CST>07</CST></PISNT></PIS><COFINS><COFINSNT><CST>07</CST></COFINSNT></COFINS></imposto></det>" &
            "<total><ICMSTot><vBC>5.00</vBC><vICMS>0.90</vICMS><vBCST>0.00</vBCST><vST>0.00</vST><vProd>5.00</vProd><vDesc>0.00</vDesc><vNF>5.00</vNF><vTotTrib>1.23</vTotTrib></ICMSTot></total>" &
            "<transp><modFrete>9</modFrete></transp><pag><detPag><tPag>01</tPag><vPag>5.00</vPag></detPag></pag></infNFe></NFe>" &
            "<protNFe versao=""4.00""><infProt><tpAmb>2</tpAmb><chNFe>" & Chave & "7480111</chNFe><dhRecbto>2026-10-14T10:05:00-03:00</dhRecbto>" &
            "<nProt>135260000748011</nProt><digVal>RElHRVNU</digVal><cStat>100</cStat><xMotivo>Autorizado o uso da NF-e</xMotivo></infProt></protNFe></nfeProc>")
        ' Matches the receipt rows by key prefix, so the counts and the cleanup find them whatever
        ' CD_PDV the import gave them.
        Dim cupom = "(SELECT CD_PDV FROM DBO.TBL_PDV WHERE NR_CHAVE_NFE LIKE '" & Chave & "%')"
        Dim tributos, restantes As List(Of String)
        ' Created outside a Using, so its Textos can still be read after the Finally disposes it.
        Dim respostas As New Respostas
        Try
            sessao.Conectar()
            Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
            Campo(Of ComboBox)(tela, "cmb_CadastraProduto").SelectedIndex = 0
            Campo(Of ComboBox)(tela, "cmb_GeraFinanceiro").SelectedIndex = 0
            Campo(Of ComboBox)(tela, "cmbTipoPagamento").SelectedIndex = 0
            Campo(Of ComboBox)(tela, "cmb_TipoArquivoImportar").SelectedIndex = 0
            For Each caixa In {"txt_Natureza", "txt_Natureza_ST", "txt_Impressora"}
                Campo(Of TextBox)(tela, caixa).Text = "1"
            Next
            Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
            ' Runs the import of every file in the folder with the options set above.
            Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
            ' VL_TRIBUTOS_NF comes back in invariant format with the column's scale, which is
            ' expected as "1.2300".
            tributos = Valores("SELECT VL_TRIBUTOS_NF FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN " & cupom)
            ' Digitar runs each box's validation, so the exclusion sees checked company, branch
            ' and printer codes. The receipt's day is used as both ends of the period.
            Digitar(tela, "txt_Empresa", "1")
            Digitar(tela, "txt_Filial", "1")
            Digitar(tela, "txt_DtInicial", "14/10/2026")
            Digitar(tela, "txt_DtFinal", "14/10/2026")
            Digitar(tela, "txt_Impressora_Movimento", "1")
            Clicar(tela, "btn_ExecutarExclusao")
            ' One query returns the three counts (receipt headers, items and financial rows) as a
            ' single "a|b|c" row.
            restantes = Valores("SELECT (SELECT COUNT(*) FROM DBO.TBL_PDV WHERE CD_PDV IN " & cupom & "), (SELECT COUNT(*) FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN " & cupom & "), " &
                                "(SELECT COUNT(*) FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_PDV IN " & cupom & ")")
            tela.Close()
            sessao.frm_Pai_Principal.Close()
        Finally
            respostas.Dispose()
            ' Financial rows and items are deleted before the header. The header is matched by key
            ' prefix in case the exclusion left it behind.
            Executar("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_PDV IN " & cupom)
            Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN " & cupom)
            Executar("DELETE FROM DBO.TBL_PDV WHERE NR_CHAVE_NFE LIKE ?", Chave & "%")
        End Try

        Assert.Equal({"1.2300"}, tributos)
        Assert.Equal({"0|0|0"}, restantes)
        ' The last text Respostas kept is the final message of the exclusion.
        Assert.Equal("Dados excluídos com sucesso!", respostas.Textos.Last())
    End Sub

    ' An outgoing other note as prjPDV's note window saves its header (no species, no CD_LANCAMENTO),
    ' authorised with one item of 150,00 (nature 20), through "Saídas - Outras": its header goes to the
    ' tax system with its series' species (NFE) and the note's value.
    <Fact>
    Public Sub SaidasOutras_NotaDaJanela_GravaCabecalhoComValor()
        Dim sessao = Abrir("frm_Integracao_Mivorio_Tributario", "01/12/2026 a 31/12/2026")
        ' A Firebird/PostgreSQL manager pointed at the local PostgreSQL tax database the
        ' integration writes to.
        Dim banco As New GerenciadorFirebirdPostgreSql With {.DescricaoServidor = "localhost", .NumeroPorta = 5432, .NomeBanco = "tributario", .Usuario = "pdv", .Senha = "pdv"}
        ' Lines left by an earlier run for origin key QEMP_SAI_OUT_9821 are removed, CFOP rows
        ' before their header, so the read below sees only this run's header.
        banco.ExecutarComando(banco.CriarComando("DELETE FROM LCTOFISSAICFOP WHERE CHAVELCTOFISSAI IN (SELECT CHAVELCTOFISSAI FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_OUT_9821')"))
        banco.ExecutarComando(banco.CriarComando("DELETE FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_OUT_9821'"))
        Executar("DELETE FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ?", 1)
        ' Of the export options, only X_WEBSERVICE_SAIDA_PESSOA is on for company 1.
        Executar("INSERT INTO DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB (CD_EMPRESA, X_WEBSERVICE_ATUALIZA_PRODUTO_SAIDA, X_WEBSERVICE_SAIDA_PRODUTO_REFERENCIA, X_WEBSERVICE_ATUALIZA_CLIENTE, " &
                 "X_WEBSERVICE_SAIDA_PESSOA, X_WEBSERVICE_SAIDA_PRODUTO, X_WEBSERVICE_SAIDA_COBRANCA, X_WEBSERVICE_SAIDA_ITENS, X_WEBSERVICE_SAIDA_PIS_COFINS, X_WEBSERVICE_SAIDA_ST, " &
                 "X_WEBSERVICE_SAIDA_CENTRO_CUSTO) VALUES (1, false, false, false, true, false, false, false, false, false, false)")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = ?", 9821)
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = ?", 9821)
        ' The header of note 9821 has series 1, status 2, return status 100, number 821 and a
        ' total of 150. It has no species and no CD_LANCAMENTO, as the test's case describes.
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_TIPODOCUMENTO, CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_FRETE, CD_SERIE_NF, CD_STATUS, CD_STATUS_NFE_RETORNO, NR_TIPO_NFE, NR_FINALIDADE_NFE, " &
                 "NR_DOCUMENTO, DT_EMISSAO, DT_LANCAMENTO, VL_DESCONTO, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_TOTAL) VALUES (9821, 1, 1, 20, 1, 1, 1, 9, 1, 2, 100, 1, 1, 821, '2026-12-14', '2026-12-14', 0, 0, 0, 0, 150)")
        ' A single item of nature (CD_CME) 20 for 150, with ICMS of 27, which is 18% of 150.
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_NOTA, CD_ITEM, CD_MATERIAL, CD_CME, DS_CFOP, AL_ICMS, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_BASE_IPI) VALUES (9821, 1, 1, 20, '5.102', 18, 150, 150, 27, 0)")
        Try
            Using respostas As New Respostas
                sessao.Conectar()
                ' Set after Conectar, so the generation uses this manager. The class's Dispose
                ' closes it.
                Variaveis.ConexaoBancoDadosFireBird = banco
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                Campo(Of TextBox)(tela, "txt_DtInicial").Text = "14/12/2026"
                Campo(Of TextBox)(tela, "txt_DtFinal").Text = "14/12/2026"
                ' The private generation method is reflected and called with 0L. A Long boxes as
                ' the Long the call passes, where a plain 0 would box as Integer.
                tela.GetType().GetMethod("Gerar_Arquivo_Saidas_Outras", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(tela, {0L})
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
            Dim cabecalho As New Data.DataSet
            banco.ObterAdapter("SELECT NUMERONF, ESPECIENF, VALORCONTABIL FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_OUT_9821'").Fill(cabecalho)
            ' The header's number, species and accounting value are joined invariantly, and 150 is
            ' expected with two decimals as "150.00".
            Assert.Equal({"821|NFE|150.00"}, cabecalho.Tables(0).Rows.Cast(Of Data.DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))))
        Finally
            ' Only this database's note is removed here; the tax-system rows are cleared by the
            ' deletes at the start of the next run.
            Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = ?", 9821)
            Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = ?", 9821)
        End Try
    End Sub

    ' The item-type search of the NFC-e/SAT import and the genre search of the SPED import list the
    ' seed's codes (a text code above 0: '00' is not) and hand the chosen one back to the screen.
    <Fact>
    Public Sub TipoItemEGenero_ListamEDevolvemOCodigo()
        Dim tipos, generos As List(Of String)
        Dim tipo, genero As String
        ' One Respostas covers both screens, which are opened one after the other.
        Using New Respostas
            Dim sessao = Abrir("frm_Importar_NFCeSAT", "01/12/2026 a 31/12/2026")
            sessao.Conectar()
            Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
            ' Searches item types and picks code "04". The box then holds the code and its label
            ' holds the description.
            tipos = Pesquisa(tela, "btn_Tipo_Item", "CD_CODIGO", "04")
            tipo = Campo(Of TextBox)(tela, "txt_Tipo_Item").Text & " " & Campo(Of Label)(tela, "lbl_Tipo_Item").Text
            tela.Close()
            sessao.frm_Pai_Principal.Close()
            ' The first screen is closed before the SPED import is opened through a new session.
            sessao = Abrir("frm_Importar_SPED", "01/12/2026 a 31/12/2026")
            sessao.Conectar()
            tela = sessao.frm_Pai_Principal.ActiveMdiChild
            generos = Pesquisa(tela, "btn_Genero", "CD_CODIGO", "21")
            genero = Campo(Of TextBox)(tela, "txt_Genero").Text & " " & Campo(Of Label)(tela, "lbl_Genero").Text
            tela.Close()
            sessao.frm_Pai_Principal.Close()
        End Using
        ' The list must contain "04" but not "00", whose text code is not above 0.
        Assert.Contains("04", tipos)
        Assert.DoesNotContain("00", tipos)
        Assert.Equal("04 PRODUTO ACABADO", tipo)
        ' An exact sequence: the seed's genres in grid order, then the "fim" marker Pesquisa
        ' appends.
        Assert.Equal({"18", "73", "21", "fim"}, generos)
        Assert.Equal("21 PREPARACOES ALIMENTICIAS DIVERSAS", genero)
    End Sub

    ' The NFC-e/SAT import's company and branch searches fill its company and branch boxes.
    <Fact>
    Public Sub NFCeSAT_EmpresaEFilial_PreenchemAsCaixas()
        Dim sessao = Abrir("frm_Importar_NFCeSAT", "01/12/2026 a 31/12/2026")
        Using New Respostas
            sessao.Conectar()
            Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
            ' Both boxes are emptied, so the values checked below can only come from the searches.
            Campo(Of TextBox)(tela, "txt_Empresa").Text = ""
            Campo(Of TextBox)(tela, "txt_Filial").Text = ""
            ' The returned lists are not needed here; only what each search hands back to the
            ' screen is checked.
            Pesquisa(tela, "btn_Empresa", "CD_EMPRESA", "1")
            Pesquisa(tela, "btn_Filial", "CD_FILIAL", "1")
            Assert.Equal("1", Campo(Of TextBox)(tela, "txt_Empresa").Text)
            Assert.Equal("1", Campo(Of TextBox)(tela, "txt_Filial").Text)
            ' The branch lookup fills lbl_Filial as well as the box.
            Assert.NotEqual("", Campo(Of Label)(tela, "lbl_Filial").Text)
            tela.Close()
            sessao.frm_Pai_Principal.Close()
        End Using
    End Sub

    ' A SERASA (PEFIN) return line for a company (document type 1, its CNPJ padded to 15 digits) and
    ' the contract of its occurrence: the occurrence takes the return's reason.
    <Fact>
    Public Sub Serasa_RetornoDeCnpj_AtualizaAOcorrencia()
        Dim sessao = Abrir("frm_Exportar_SERASA", "01/12/2026 a 31/12/2026")
        ' Any earlier occurrence with contract 9841 is removed before seeding one for entity 4
        ' worth 120.
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_PEFIN_OCORRENCIAS WHERE NR_CONTRATO = ?", "9841")
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_PEFIN_OCORRENCIAS (CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, NR_OPERACAO, NR_CONTRATO, DT_OCORRENCIA, VL_OCORRENCIA) VALUES (1, 1, 4, 1, '9841', '2026-12-01', 120)")
        ' The return line is built by fixed positions: "1I", a six-character field, a date field
        ' padded to 24, document type "1", the CNPJ padded to 15 digits, then "00".
        Dim linha As New Text.StringBuilder("1I" & "223334".PadRight(6) & "20261201".PadRight(24) & "1" & "022333444000105" & "00")
        ' Blanks reach position 423. Then come the value as 15 digits (000000000012000, the 120 of
        ' the occurrence) and the contract "9841" padded to 16.
        linha.Append(Space(423 - linha.Length)).Append("000000000012000").Append("9841".PadRight(16))
        ' Blanks reach position 533, followed by the reason, padded to 60, that the occurrence
        ' should receive.
        linha.Append(Space(533 - linha.Length)).Append("REGISTRO ACEITO 9841".PadRight(60))
        Dim arquivo = Path.Combine(Path.GetTempPath(), "jalneMex_pefin_retorno.txt")
        ' The data line is wrapped between a "0" header and a "9" trailer of 600 characters each.
        File.WriteAllLines(arquivo, {"0" & Space(599), linha.ToString(), "9" & Space(599)})
        Using New Respostas
            sessao.Conectar()
            Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
            Campo(Of TextBox)(tela, "txt_CaminhoRetorno").Text = arquivo
            Clicar(tela, "btn_ImportarRetorno")
            tela.Close()
            sessao.frm_Pai_Principal.Close()
        End Using
        ' The occurrence is read after the screen closed. It is deleted before the assert, so a
        ' failure leaves no row behind.
        Dim ocorrencia = Valores("SELECT DS_ERROS_RETORNO FROM DBO.TBL_FINANCEIRO_PEFIN_OCORRENCIAS WHERE NR_CONTRATO = '9841'")
        Executar("DELETE FROM DBO.TBL_FINANCEIRO_PEFIN_OCORRENCIAS WHERE NR_CONTRATO = ?", "9841")
        Assert.Equal({"REGISTRO ACEITO 9841"}, ocorrencia)
    End Sub

End Class

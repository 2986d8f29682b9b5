Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' The till's menus, begun behind the licence check as VendaTests does: on the NFC-e
''' till (model 9), or on a model-1 ECF till on the printer of stubs/ecf-printer (config_pdv.xml's
''' model for the run; the till finds its printer row, 2, by the stand-in's serial). The dialogs the
''' program opens are answered as the operator answers them.
''' </summary>
Public Class CaixaMenusTests
    Implements IClassFixture(Of ImpressoraNoStandIn), IClassFixture(Of CertificadoNoUsuario)

    Private Shared ReadOnly Comandos As String = Path.Combine(Path.GetTempPath(), "prjPDV.Tests", "comandos.log")

    ' Runs the Shared Sub named Acao on the shown main window of a till of the given model; what it
    ' notes, the messages the program showed and, on model 1, what the printer received ("ECF: ").
    Friend Shared Function NoCaixa(Modelo As Integer, Acao As String) As List(Of String)
        Dim Pasta = Path.GetDirectoryName(New Uri(GetType(CaixaMenusTests).Assembly.CodeBase).LocalPath)
        Dim Config = Path.Combine(Pasta, "config_pdv.xml"), ConfigECF = Path.Combine(Pasta, "ConfigECF.txt")
        Dim Original = File.ReadAllText(Path.Combine(Pasta, "../../../../../db/config_pdv.xml")), OriginalECF = File.ReadAllText(Path.Combine(Pasta, "../../../../../db/ConfigECF.txt"))
        File.WriteAllText(ConfigECF, OriginalECF)
        File.WriteAllText(Config, Original.Replace("<modelo>9</modelo>", "<modelo>" & Modelo & "</modelo>"))
        File.WriteAllText(Comandos, "")
        Environment.SetEnvironmentVariable("CAIXA_TESTE", Modelo & "|" & Acao)
        Try
            Dim Textos = Programa.Executar(AddressOf Caixa)
            Textos.AddRange(File.ReadAllLines(Comandos).Select(Function(c) "ECF: " & c.TrimEnd()))
            Return Textos
        Finally
            File.WriteAllText(Config, Original)
            File.WriteAllText(ConfigECF, OriginalECF)
        End Try
    End Function

    ' The answers given to the dialogs, by window name, in the order they show.
    Private Shared ReadOnly Respostas As New Dictionary(Of String, Queue(Of Action(Of Form)))

    Private Shared Sub Responder(Nome As String, Resposta As Action(Of Form))
        If Not Respostas.ContainsKey(Nome) Then Respostas(Nome) = New Queue(Of Action(Of Form))
        Respostas(Nome).Enqueue(Resposta)
    End Sub

    Private Shared Function Campo(Of T As Control)(f As Form, Nome As String) As T
        Return CType(f.Controls.Find(Nome, True).Single(), T)
    End Function

    Private Shared Sub Botao(f As Form, Nome As String)
        CType(Campo(Of ToolStrip)(f, "nav_Bar").Items(Nome), ToolStripButton).PerformClick()
    End Sub

    ' One line per row of a grid: its visible cells.
    Private Shared Sub Grade(Lista As DataGridView, Rotulo As String)
        For Each Linha As DataGridViewRow In Lista.Rows
            Programa.Anotar(Rotulo & String.Join(" ", Linha.Cells.Cast(Of DataGridViewCell).Where(Function(c) c.Visible).Select(Function(c) String.Format("{0:0.00}", c.Value))))
        Next
    End Sub

    Private Shared Sub Clicar(Principal As Form, Menu As String)
        CType(VendaTests.Membro(Principal, Menu), ToolStripMenuItem).PerformClick()
    End Sub

    Private Shared Sub Caixa(Logon As Form)
        Dim Teste = Environment.GetEnvironmentVariable("CAIXA_TESTE").Split("|"c)
        ' No receipt an earlier class left open on the till's printer (the ECF till's, row 2, is found
        ' by the stand-in's serial): the new printer holds none.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN (SELECT CD_PDV FROM DBO.TBL_PDV WHERE CD_STATUS = 1)")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV WHERE CD_STATUS = 1")
        ' Nor the NFC-e/SAT till's open-receipt flag an earlier run left in this domain (a new start has none).
        GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Cupom_Aberto_NFCE_SAT").SetValue(Nothing, False)
        ' Nor the certificate an earlier run chose, which its store no longer holds (a new start has chosen none).
        GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("Ds_Nome_Certificado").SetValue(Nothing, String.Empty)
        ' The day's first opening on an ECF till asks for the cash float: it is cancelled.
        Dim Vistas As New List(Of Form)
        Dim Relogio As New Timer With {.Interval = 200}
        AddHandler Relogio.Tick, Sub()
                                     Vistas.RemoveAll(Function(x) Not x.Visible)
                                     For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso Not Vistas.Contains(x) AndAlso (x.Name = "frm_Sangria_Suprimento" OrElse (Respostas.ContainsKey(x.Name) AndAlso Respostas(x.Name).Count > 0))).ToArray()
                                         If New Diagnostics.StackTrace().GetFrames().Any(Function(q) q.GetMethod().Name = f.Name & "_Load") Then Continue For
                                         Vistas.Add(f)
                                         If f.Name = "frm_Sangria_Suprimento" AndAlso Not (Respostas.ContainsKey(f.Name) AndAlso Respostas(f.Name).Count > 0) Then
                                             ' The withdrawal the reduction Z asks for first: none (0,00).
                                             If CStr(f.Tag) = "FECHAMENTO" Then Campo(Of TextBox)(f, "txt_Valor").Text = "0,00"
                                             Campo(Of Button)(f, If(CStr(f.Tag) = "FECHAMENTO", "btn_Confirmar", "btn_Cancelar")).PerformClick()
                                             Continue For
                                         End If
                                         Dim Resposta = Respostas(f.Name).Dequeue(), Dialogo = f
                                         f.BeginInvoke(New MethodInvoker(Sub()
                                                                             Try
                                                                                 Resposta(Dialogo)
                                                                             Catch ex As Exception
                                                                                 ' A dialog the answer could not finish is closed, so that the run goes on.
                                                                                 Programa.Anotar("Exceção: " & ex.ToString())
                                                                                 Dialogo.Close()
                                                                             End Try
                                                                         End Sub))
                                     Next
                                 End Sub
        Relogio.Start()
        ' An SC branch: the branch's (and company's) entity in Florianópolis, the company's CNAE
        ' one that Santa Catarina's Bloco X obliges to transmit (4731-8/00, fuel retail), under a
        ' code of its own (the seed's activity 1 stays).
        If Teste(1).StartsWith("SC") Then
            VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ENDERECO_CIDADES (CD_CIDADE, DS_CIDADE, DS_UF) VALUES (4205407, 'FLORIANOPOLIS', 'SC')")
            VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ATIVIDADE_FEDERAL (CD_ATIVIDADE_FEDERAL, DS_ATIVIDADE_FEDERAL, NR_CNAE) VALUES (4731, 'COMERCIO VAREJISTA DE COMBUSTIVEIS', '4731-8/00')")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_ENTIDADES SET CD_CIDADE = 4205407, CD_ATIVIDADE_FEDERAL = 4731 WHERE CD_ENTIDADE = 1")
        End If
        Try
            Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
            Principal.Show()
            GetType(CaixaMenusTests).GetMethod(Teste(1), BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {Principal})
        Finally
            Relogio.Dispose()
            Respostas.Clear()
            Programa.Sim.Clear()
            If Teste(1).StartsWith("SC") Then
                VendaTests.Banco().Execute("UPDATE DBO.TBL_ENTIDADES SET CD_CIDADE = 3550308, CD_ATIVIDADE_FEDERAL = NULL WHERE CD_ENTIDADE = 1")
                VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ATIVIDADE_FEDERAL WHERE CD_ATIVIDADE_FEDERAL = 4731")
                VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ENDERECO_CIDADES WHERE CD_CIDADE = 4205407")
            End If
        End Try
    End Sub

    ' The receipts of this run are deleted after it.
    Private Shared Sub Apagar(Cupons As String)
        For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
            VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV IN (" & Cupons & ")")
        Next
    End Sub

    ' A supply of 50,00 and a withdrawal of 20,00 (Outras Funções, F8 and F9, typed in their
    ' window) and a cash sale of 10,00 paid with 50,00 (change 40,00); then the cash closing
    ' (Outras Funções, Fechamento de Caixa) searched for today: the day's cash expected, 1 note of
    ' 10,00 typed in its count column, the closing generated and its receipt printed, and again
    ' with no count; then the operator report (authorised by ADMIN), printed as the printer's
    ' setting asks.
    Private Shared Sub FechamentoERelatorio(Principal As prj_PDV.frm_Principal)
        For Each Movimento In {Tuple.Create("mnu_Outras_Funcoes_Suprimento", "50,00"), Tuple.Create("mnu_Outras_Funcoes_Sangria", "20,00")}
            Dim Valor = Movimento.Item2
            Responder("frm_Sangria_Suprimento", Sub(f)
                                                   Campo(Of TextBox)(f, "txt_Valor").Text = Valor
                                                   Campo(Of Button)(f, "btn_Confirmar").PerformClick()
                                               End Sub)
            Clicar(Principal, Movimento.Item1)
        Next
        VendaCompletaTests.Ler(Principal, "7891234567895")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Try
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            VendaCompletaTests.Pagar(Principal, "1 - ", "50,00")
            Programa.Sim.AddRange({"CONFIRMA O FECHAMENTO DE CAIXA?", "CONFIRMA A IMPRESSÃO DO RELATÓRIO" & vbNewLine & vbNewLine & "DO COMPROVANTE DE FECHAMENTO DE CAIXA?",
                                   "CONFIRMA EMITIR RELATÓRIO DO OPERADOR DE CAIXA?"})
            Responder("frm_Fechamento_Caixa", Sub(f)
                                                  Campo(Of TextBox)(f, "txt_DtMovimento").Text = Today.ToString("dd/MM/yyyy")
                                                  Campo(Of TextBox)(f, "txt_DtFechamento").Text = Today.ToString("dd/MM/yyyy")
                                                  Botao(f, "btn_Pesquisar")
                                                  Dim Moedas = Campo(Of DataGridView)(f, "dgv_Caixa_Moeda")
                                                  Dim Nota = Moedas.Rows.Cast(Of DataGridViewRow).Single(Function(r) CDec(r.Cells("DS_FORMA_PAGAMENTO").Value) = 10D)
                                                  ' The count column is as wide as its header's text, and a count is typed in it.
                                                  Programa.Anotar("Quantidade visível: " & (Moedas.Columns("NR_QUANTIDADE").Width >= TextRenderer.MeasureText(Moedas.Columns("NR_QUANTIDADE").HeaderText, Moedas.Font).Width))
                                                  Moedas.CurrentCell = Nota.Cells("NR_QUANTIDADE")
                                                  Moedas.BeginEdit(True)
                                                  Moedas.EditingControl.Text = "1"
                                                  Moedas.EndEdit()
                                                  Grade(Campo(Of DataGridView)(f, "dgv_Caixa_Forma_Pagamento"), "Forma: ")
                                                  Programa.Anotar(String.Format("Totais: {0} {1} {2}", Campo(Of Label)(f, "lbl_Vl_Total").Text, Campo(Of Label)(f, "lbl_Vl_Total_Digitado").Text, Campo(Of Label)(f, "lbl_Vl_Diferenca").Text))
                                                  Botao(f, "btn_Gerar")
                                                  VendaTests.AnotarLinhas("Fechamento: ", "SELECT DS_FORMA_PAGAMENTO, X_MOEDA, NR_QUANTIDADE, VL_TOTAL, VL_TOTAL_DIGITADO, DT_FECHAMENTO = CURRENT_DATE AS X_HOJE FROM DBO.TBL_PDV_FECHAMENTO_CAIXA WHERE NR_QUANTIDADE > 0 OR X_MOEDA = 0 ORDER BY CD_ID")
                                                  ' The day's closing made again, with no count, dated the next day; the day's
                                                  ' movement searched again finds it and only shows it.
                                                  VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_FECHAMENTO_CAIXA")
                                                  Botao(f, "btn_Pesquisar")
                                                  Campo(Of TextBox)(f, "txt_DtFechamento").Text = Today.AddDays(1).ToString("dd/MM/yyyy")
                                                  Botao(f, "btn_Gerar")
                                                  Botao(f, "btn_Pesquisar")
                                                  Programa.Anotar("Gerar após o fechamento: " & CType(Campo(Of ToolStrip)(f, "nav_Bar").Items("btn_Gerar"), ToolStripButton).Enabled)
                                                  Botao(f, "btn_Sair")
                                              End Sub)
            Clicar(Principal, "mnu_Outras_Funcoes_FechamentoCaixa")
            Programa.Anotar("Fechada: " & Application.OpenForms.Cast(Of Form).Any(Function(x) x.Name = "frm_Fechamento_Caixa" AndAlso x.Visible) & ", caixa habilitado: " & Principal.Enabled)
            ' The printer emits the report, and ADMIN may authorise it.
            VendaTests.Banco().Execute("UPDATE DBO.TBL_PDV_IMPRESSORAS SET X_EMITIR_RELATORIO_RETIRADA_DE_CAIXA = 1 WHERE CD_IMPRESSORA = 2")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_AUTORIZA_CREDITO = 1 WHERE CD_CODUSUARIO = 1")
            Responder("frm_Autoriza_Credito", Sub(f)
                                                 Campo(Of TextBox)(f, "txt_Usuario").Text = "ADMIN"
                                                 Campo(Of TextBox)(f, "txt_Senha").Text = "admin"
                                                 Campo(Of Button)(f, "cmd_Confirmar").PerformClick()
                                                 If f.Visible Then
                                                     Programa.Anotar("Ficou aberta: " & f.Name)
                                                     f.Close()
                                                 End If
                                             End Sub)
            Clicar(Principal, "mnu_Outras_Funcoes_Relatorio_Operador")
            ' A sale of 10,00 on credit (its instalments made in their window); the closing searched
            ' again takes the amount typed in the CREDIARIO row with Enter, leaves with Sair and opens again.
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_FECHAMENTO_CAIXA")
            VendaCompletaTests.Ler(Principal, "7891234567895")
            Cupom &= ", " & VendaTests.Membro(Principal, "st_PDV").Text
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            ClientesTests.NaJanela("frm_Financeiro_Forma_Pagamento_Parcelas", Sub(f) ClientesTests.Menu(f, "btn_GerarParcelas"))
            VendaCompletaTests.Pagar(Principal, "3 - ", "10,00")
            Responder("frm_Fechamento_Caixa", Sub(f)
                                                  Campo(Of TextBox)(f, "txt_DtMovimento").Text = Today.ToString("dd/MM/yyyy")
                                                  Botao(f, "btn_Pesquisar")
                                                  Dim Formas = Campo(Of DataGridView)(f, "dgv_Caixa_Forma_Pagamento")
                                                  Formas.CurrentCell = Formas.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("DS_FORMA_PAGAMENTO_DETALHAMENTO").Value) = "CREDIARIO").Cells("VL_TOTAL_DIGITADO_DETALHAMENTO")
                                                  Formas.BeginEdit(True)
                                                  Formas.EditingControl.Text = "10,00"
                                                  ' Enter, as the grid takes it from its editing box.
                                                  GetType(DataGridView).GetMethod("ProcessDialogKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Formas, {Keys.Enter})
                                                  Application.DoEvents()
                                                  Grade(Formas, "Informada: ")
                                                  Programa.Anotar(String.Format("Totais informados: {0} {1} {2}", Campo(Of Label)(f, "lbl_Vl_Total").Text, Campo(Of Label)(f, "lbl_Vl_Total_Digitado").Text, Campo(Of Label)(f, "lbl_Vl_Diferenca").Text))
                                                  Botao(f, "btn_Sair")
                                              End Sub)
            Clicar(Principal, "mnu_Outras_Funcoes_FechamentoCaixa")
            ' Opened again: a value typed in the CREDIARIO row and left in edit, then Limpar; searched
            ' again, a count of the 10,00 note left in edit, then Limpar, and again, then Sair; the till
            ' opens the closing once more, where a value left in edit, then Sair.
            Responder("frm_Fechamento_Caixa", Sub(f)
                                                  Programa.Anotar("Aberta de novo: " & f.Visible)
                                                  For Each Passo In {"dgv_Caixa_Forma_Pagamento btn_Limpar", "dgv_Caixa_Moeda btn_Limpar", "dgv_Caixa_Moeda btn_Sair"}
                                                      Dim Partes = Passo.Split(" "c)
                                                      EmEdicao(f, Partes(0))
                                                      Botao(f, Partes(1))
                                                      If Partes(1) = "btn_Limpar" Then Programa.Anotar(String.Format("Limpa em edição: {0} {1} {2}", Partes(0), f.Enabled, Campo(Of DataGridView)(f, Partes(0)).RowCount))
                                                  Next
                                              End Sub)
            Clicar(Principal, "mnu_Outras_Funcoes_FechamentoCaixa")
            Application.DoEvents()
            Responder("frm_Fechamento_Caixa", Sub(f)
                                                  Programa.Anotar("Aberta após Sair em edição: " & f.Visible)
                                                  EmEdicao(f, "dgv_Caixa_Forma_Pagamento")
                                                  Botao(f, "btn_Sair")
                                              End Sub)
            Clicar(Principal, "mnu_Outras_Funcoes_FechamentoCaixa")
            Programa.Anotar("Fechada de novo: " & Application.OpenForms.Cast(Of Form).Any(Function(x) x.Name = "frm_Fechamento_Caixa" AndAlso x.Visible) & ", caixa habilitado: " & Principal.Enabled)
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV IN (" & Cupom & "))")
            For Each Tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER", "TBL_PDV_PARCELAS"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV IN (" & Cupom & ")")
            Next
            VendaTests.Banco().Execute("UPDATE DBO.TBL_PDV_IMPRESSORAS SET X_EMITIR_RELATORIO_RETIRADA_DE_CAIXA = 0 WHERE CD_IMPRESSORA = 2")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_AUTORIZA_CREDITO = 0 WHERE CD_CODUSUARIO = 1")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_FECHAMENTO_CAIXA")
            ' The supply's and withdrawal's documents and cash entries (a later cancellation of the same COO would find them).
            For Each Tabela In {"TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS", "TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE NR_SERIE_ECF = 'BE030123456789012345'")
            Next
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_DEMAIS_DOCUMENTOS WHERE NR_SERIE = 'BE030123456789012345'")
            VendaTests.Banco().Execute("DELETE FROM DBO.TMP_PDV_DEMAIS_DOCUMENTOS")
            Apagar(Cupom)
        End Try
    End Sub

    ' The closing searched for today, and 2 typed and left in edit in the CREDIARIO row's value or
    ' in the 10,00 note's count.
    Private Shared Sub EmEdicao(f As Form, Grade As String)
        Campo(Of TextBox)(f, "txt_DtMovimento").Text = Today.ToString("dd/MM/yyyy")
        Botao(f, "btn_Pesquisar")
        Dim Lista = Campo(Of DataGridView)(f, Grade)
        Lista.CurrentCell = If(Grade = "dgv_Caixa_Moeda", Lista.Rows.Cast(Of DataGridViewRow).Single(Function(r) CDec(r.Cells("DS_FORMA_PAGAMENTO").Value) = 10D).Cells("NR_QUANTIDADE"),
                               Lista.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("DS_FORMA_PAGAMENTO_DETALHAMENTO").Value) = "CREDIARIO").Cells("VL_TOTAL_DIGITADO_DETALHAMENTO"))
        Lista.BeginEdit(True)
        Lista.EditingControl.Text = "2"
    End Sub

    <Fact>
    Public Sub Modelo1_FechamentoDeCaixaERelatorioDoOperador()
        Dim Textos = NoCaixa(1, "FechamentoERelatorio")
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.StartsWith("Ficou aberta: "))
        ' The day's cash expected (50,00 less 40,00 of change) and the count typed, with no difference.
        Assert.Equal({"Forma: DINHEIRO 10,00 10,00"}, Textos.Where(Function(t) t.StartsWith("Forma: ")))
        Assert.Contains("Totais: 10,00 10,00 0,00", Textos)
        Assert.Contains("Quantidade visível: True", Textos)
        Assert.Equal({"Fechamento: DS_FORMA_PAGAMENTO 10.00, X_MOEDA True, NR_QUANTIDADE 1,00, VL_TOTAL 0,00, VL_TOTAL_DIGITADO 10,00, X_HOJE True",
                      "Fechamento: DS_FORMA_PAGAMENTO DINHEIRO, X_MOEDA False, NR_QUANTIDADE 0,00, VL_TOTAL 10,00, VL_TOTAL_DIGITADO 10,00, X_HOJE True"}, Textos.Where(Function(t) t.StartsWith("Fechamento: ")))
        ' The till takes the user's keys again once the closing, which disposes itself, is gone.
        Assert.Contains("Fechada: False, caixa habilitado: True", Textos)
        ' Both printed as management reports: the closing's note and payment lines, the operator's
        ' day of sales, change and cash.
        Assert.Contains("ECF: \n|     10.00              1,00             10,00|", Textos)
        Assert.Contains("ECF: 14 |DINHEIRO                  10,00          10,00|", Textos)
        Assert.Contains("ECF: 14 |VENDA BRUTA......: 10,00                      |", Textos)
        Assert.Contains("ECF: \n|(-)TROCO......: 40,00                         |", Textos)
        Assert.Equal(2, Textos.Where(Function(t) t = "ECF: 14 |DINHEIRO             : 10,00                  |").Count())
        ' The closing with no count prints its notes at 0 and the cash typed as 0,00.
        Assert.Contains("ECF: 14 |DINHEIRO                  10,00           0,00|", Textos)
        ' Closed on another day, the movement's closing is found by the movement's date.
        Assert.Contains("Gerar após o fechamento: False", Textos)
        ' The day's supply and withdrawal, and the float.
        Assert.Contains("ECF: \n|(+)SUPRIMENTOS: 50,00                         |", Textos)
        Assert.Contains("ECF: 14 |(-)SANGRIAS...: 20,00                         |", Textos)
        Assert.Contains("ECF: \n|FUNDO DE CAIXA:50,00                          |", Textos)
        ' The credit sale's amount typed and taken with Enter; the window closes and opens again.
        Assert.Equal({"Informada: CREDIARIO 10,00 10,00", "Informada: DINHEIRO 10,00 0,00"}, Textos.Where(Function(t) t.StartsWith("Informada: ")))
        Assert.Contains("Totais informados: 20,00 10,00 -10,00", Textos)
        Assert.Contains("Aberta de novo: True", Textos)
        ' A value or a count left in edit: Limpar leaves the window usable and empty, Sair the till (no error, above).
        Assert.Equal({"Limpa em edição: dgv_Caixa_Forma_Pagamento True 0", "Limpa em edição: dgv_Caixa_Moeda True 0"}, Textos.Where(Function(t) t.StartsWith("Limpa em edição: ")))
        Assert.Contains("Aberta após Sair em edição: True", Textos)
        Assert.Contains("Fechada de novo: False, caixa habilitado: True", Textos)
    End Sub

    ' The source of the report the viewer was last given, read with its selection formula (its
    ' fields named bare, CDATE as a date): one line per row.
    Private Shared Sub LerRelatorio(Colunas As String)
        Dim Textos = CType(GetType(Programa).GetField("Textos", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), List(Of String))
        Dim Formula = Textos.Last(Function(t) t.StartsWith("Impresso: ")).Split(";"c)(1)
        Dim Vista = System.Text.RegularExpressions.Regex.Match(Formula, "\{(\w+)\.").Groups(1).Value
        Dim Filtro = System.Text.RegularExpressions.Regex.Replace(System.Text.RegularExpressions.Regex.Replace(Formula, "\{\w+\.(\w+)\}", "$1"), "CDATE\(('[^']*')\)", "CAST($1 AS date)")
        VendaTests.AnotarLinhas(Vista & ": ", "SELECT " & Colunas & " FROM DBO." & Vista & " WHERE " & Filtro & " ORDER BY DS_ORIGEM DESC, DS_TIPO_DOCUMENTO")
    End Sub

    ' On the NFC-e till, whose printer prints the supply and withdrawal slips and the operator report:
    ' first in the start a supply of 50,00 (Outras Funções), a cash sale of 10,00 paid with 50,00, a
    ' withdrawal of 20,00, then the operator report (authorised by ADMIN); each slip's source read as
    ' its viewer got it.
    Private Shared Sub SlipsNFCe(Principal As prj_PDV.frm_Principal)
        VendaTests.Banco().Execute("UPDATE DBO.TBL_PDV_IMPRESSORAS SET X_EMITIR_RELATORIO_SANGRIA_FUNDO_DE_CAIXA = 1, X_EMITIR_RELATORIO_SUPRIMENTO_FUNDO_DE_CAIXA = 1, X_EMITIR_RELATORIO_RETIRADA_DE_CAIXA = 1 WHERE CD_IMPRESSORA = 1")
        VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_AUTORIZA_CREDITO = 1 WHERE CD_CODUSUARIO = 1")
        Dim Cupom = ""
        Try
            For Each Movimento In {Tuple.Create("mnu_Outras_Funcoes_Suprimento", "50,00"), Tuple.Create("mnu_Outras_Funcoes_Sangria", "20,00")}
                Dim Valor = Movimento.Item2
                If Valor = "20,00" Then
                    VendaCompletaTests.Ler(Principal, "7891234567895")
                    Cupom = VendaTests.Membro(Principal, "st_PDV").Text
                    VendaCompletaTests.Pressionar(Principal, Keys.F5)
                    VendaCompletaTests.Pagar(Principal, "1 - ", "50,00")
                End If
                Responder("frm_Sangria_Suprimento", Sub(f)
                                                       Campo(Of TextBox)(f, "txt_Valor").Text = Valor
                                                       Campo(Of Button)(f, "btn_Confirmar").PerformClick()
                                                   End Sub)
                Clicar(Principal, Movimento.Item1)
                LerRelatorio("ID_TBL_DEMAIS_DOCUMENTOS > 0 AS X_ID, DS_ORIGEM, DS_TIPO_DOCUMENTO, DT_LANCAMENTO = CURRENT_DATE AS X_HOJE, VL_TOTAL, VL_TOTAL_VENDAS, VL_TOTAL_SUPRIMENTO")
            Next
            Programa.Sim.Add("CONFIRMA EMITIR RELATÓRIO DO OPERADOR DE CAIXA?")
            Responder("frm_Autoriza_Credito", Sub(f)
                                                 Campo(Of TextBox)(f, "txt_Usuario").Text = "ADMIN"
                                                 Campo(Of TextBox)(f, "txt_Senha").Text = "admin"
                                                 Campo(Of Button)(f, "cmd_Confirmar").PerformClick()
                                             End Sub)
            Clicar(Principal, "mnu_Outras_Funcoes_Relatorio_Operador")
            LerRelatorio("DS_ORIGEM, DS_TIPO_DOCUMENTO, DS_FORMA_PAGAMENTO, VL_TOTAL, VL_TOTAL_CUPOM, VL_TROCO")
        Finally
            VendaTests.Banco().Execute("UPDATE DBO.TBL_PDV_IMPRESSORAS SET X_EMITIR_RELATORIO_SANGRIA_FUNDO_DE_CAIXA = 0, X_EMITIR_RELATORIO_SUPRIMENTO_FUNDO_DE_CAIXA = 0, X_EMITIR_RELATORIO_RETIRADA_DE_CAIXA = 0 WHERE CD_IMPRESSORA = 1")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_AUTORIZA_CREDITO = 0 WHERE CD_CODUSUARIO = 1")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_DEMAIS_DOCUMENTOS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TMP_PDV_DEMAIS_DOCUMENTOS)")
            VendaTests.Banco().Execute("DELETE FROM DBO.TMP_PDV_DEMAIS_DOCUMENTOS")
            If IsNumeric(Cupom) Then Apagar(Cupom)
        End Try
    End Sub

    <Fact>
    Public Sub NFCe_SangriaSuprimentoERelatorioDoOperadorNoVisualizador()
        Dim Textos = NoCaixa(9, "SlipsNFCe")
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        ' Each layout in the viewer, selected by its document or by the day, operator and printer.
        Assert.Equal(2, Textos.Where(Function(t) t.StartsWith("Impresso: rpt\Grafico\rel_Sangria_Suprimento_NFCESAT.lay; {SRE_SANGRIA_SUPRIMENTO_NFCESAT.ID_TBL_DEMAIS_DOCUMENTOS} = ")).Count())
        Assert.Contains("Impresso: rpt\Grafico\rel_Operador_NFCESAT.lay; {SRE_TMP_PDV_DEMAIS_DOCUMENTOS_NFCESAT.DT_LANCAMENTO} = CDATE('" & Today.ToString("yyyy/MM/dd") & "') AND {SRE_TMP_PDV_DEMAIS_DOCUMENTOS_NFCESAT.CD_USUARIO} = 1 AND {SRE_TMP_PDV_DEMAIS_DOCUMENTOS_NFCESAT.CD_IMPRESSORA} = 1 AND {SRE_TMP_PDV_DEMAIS_DOCUMENTOS_NFCESAT.DS_ORIGEM} <> 'RG'; pdv@localhost/pdv", Textos)
        ' The supply, then the withdrawal with the day's sales (50,00 less 40,00 of change) and float; the operator's day: the sale, the withdrawal and the supply.
        Assert.Equal({"SRE_SANGRIA_SUPRIMENTO_NFCESAT: X_ID True, DS_ORIGEM CN, DS_TIPO_DOCUMENTO SUPRIMENTO, X_HOJE True, VL_TOTAL 50,00, VL_TOTAL_VENDAS 0,00, VL_TOTAL_SUPRIMENTO 50,00",
                      "SRE_SANGRIA_SUPRIMENTO_NFCESAT: X_ID True, DS_ORIGEM CN, DS_TIPO_DOCUMENTO SANGRIA, X_HOJE True, VL_TOTAL 20,00, VL_TOTAL_VENDAS 10,00, VL_TOTAL_SUPRIMENTO 50,00",
                      "SRE_TMP_PDV_DEMAIS_DOCUMENTOS_NFCESAT: DS_ORIGEM RV, DS_TIPO_DOCUMENTO VENDA, DS_FORMA_PAGAMENTO DINHEIRO, VL_TOTAL 10,00, VL_TOTAL_CUPOM 10,00, VL_TROCO 40,00",
                      "SRE_TMP_PDV_DEMAIS_DOCUMENTOS_NFCESAT: DS_ORIGEM CN, DS_TIPO_DOCUMENTO SANGRIA, DS_FORMA_PAGAMENTO , VL_TOTAL 20,00, VL_TOTAL_CUPOM 0,00, VL_TROCO 0,00",
                      "SRE_TMP_PDV_DEMAIS_DOCUMENTOS_NFCESAT: DS_ORIGEM CN, DS_TIPO_DOCUMENTO SUPRIMENTO, DS_FORMA_PAGAMENTO , VL_TOTAL 50,00, VL_TOTAL_CUPOM 0,00, VL_TROCO 0,00"}, Textos.Where(Function(t) t.StartsWith("SRE_")))
    End Sub

    ' Programar ECF: rounding and then truncation, each confirmed, with the printer row's setting
    ' read after each; then Obter Dados Última RZ and the file it writes beside the program.
    Private Shared Sub ProgramacaoEUltimaRZ(Principal As prj_PDV.frm_Principal)
        Dim Confirma = vbNewLine & "DA IMPRESSORA FISCAL. " & vbNewLine & "PARA PROGRAMAR, SOMENTE APÓS A REDUÇÃO Z." & vbNewLine & vbNewLine & "CONFIRMA A PROGRAMAÇÃO?"
        Programa.Sim.AddRange({"ESTA FUNÇÃO REALIZA O ARREDONDAMENTO" & Confirma, "ESTA FUNÇÃO REALIZA O TRUNCAMENTO" & Confirma})
        Dim Arquivo = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Arquivos", "DADOS_ULTIMA_REDUCAO_Z.txt")
        If Directory.Exists(Path.GetDirectoryName(Arquivo)) Then Directory.Delete(Path.GetDirectoryName(Arquivo), True)
        ' The printer as an MP-20 FI II (PririroFiscal.xml's Modelo), a model whose rounding and
        ' truncation the library programs (the stand-in's serial makes it an MP-4000, which has none).
        Dim Impressora = Pririro.Fiscal.ECF.ImpressoraFiscal.Construir(), Modelo = Impressora.Modelo
        Impressora.Modelo = Pririro.ModeloImpressora.MP_20_FI_II
        Try
            Clicar(Principal, "mnu_Programar_ECF_ProgramaArredondamento")
            VendaTests.AnotarLinhas("Arredondamento: ", "SELECT NR_ARREDONDAR_TRUNCAR FROM DBO.TBL_PDV_IMPRESSORAS WHERE CD_IMPRESSORA = 2")
            Clicar(Principal, "mnu_Programar_ECF_ProgramaTruncamento")
            VendaTests.AnotarLinhas("Truncamento: ", "SELECT NR_ARREDONDAR_TRUNCAR FROM DBO.TBL_PDV_IMPRESSORAS WHERE CD_IMPRESSORA = 2")
        Finally
            Impressora.Modelo = Modelo
        End Try
        Clicar(Principal, "mnu_Programar_ECF_ObterDadosUltimaRZ")
        If File.Exists(Arquivo) Then Programa.Anotar("RZ: " & String.Join("|", File.ReadAllLines(Arquivo)))
    End Sub

    <Fact>
    Public Sub Modelo1_ArredondamentoTruncamentoEDadosDaUltimaRZ()
        Dim Textos = NoCaixa(1, "ProgramacaoEUltimaRZ")
        ' Each programmed in the printer row and on the printer (command 27), in that order.
        Assert.Equal({"Arredondamento: NR_ARREDONDAR_TRUNCAR 1,00", "Truncamento: NR_ARREDONDAR_TRUNCAR 0,00"}, Textos.Where(Function(t) t.StartsWith("Arredondamento: ") OrElse t.StartsWith("Truncamento: ")))
        Assert.Equal(2, Textos.Where(Function(t) t.StartsWith("PROGRAMAÇÃO EFETUADA COM SUCESSO!")).Count())
        Assert.Equal(2, Textos.Where(Function(t) t.StartsWith("ECF: 27 ")).Count())
        ' The last reduction's data as the printer gives them (it has made none yet).
        Assert.Contains(Textos, Function(t) t.StartsWith("RZ: TOTALIZADOR GERAL|0|TOTALIZADOR CANCELAMENTO|0|") AndAlso t.Contains("|VALOR VENDA LIQUIDA|0|DATA DO MOVIMENTO|"))
    End Sub

    ' On the NFC-e till a receipt with 2,00 of discount given to its item (Ctrl+D); the closing
    ' (F5) left with Esc; Administração TEF with the receipt open (its function window answered
    ' OK); then at the closing a surcharge of 1,00 given (Ctrl+F7), cancelled (Shift+F12) and
    ' given again.
    Private Shared Sub DescontoTefEAcrescimo(Principal As prj_PDV.frm_Principal)
        VendaCompletaTests.Ler(Principal, "7891234567895")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Try
            Responder("frm_Descontos_Acrescimo_Item", Sub(f)
                                                         Campo(Of TextBox)(f, "txt_NrItem").Text = "1"
                                                         Campo(Of RadioButton)(f, "X_DescValor").Checked = True
                                                         Campo(Of TextBox)(f, "txt_Desconto").Text = "2,00"
                                                         Campo(Of Button)(f, "Cmd_Confirmar").PerformClick()
                                                     End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.Control Or Keys.D)
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            VendaCompletaTests.Pressionar(Principal, Keys.Escape)
            VendaTests.AnotarLinhas("Item: ", "SELECT VL_TOTAL, VL_DESCONTO_ITEM FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & Cupom)
            Programa.Anotar("Total: " & CType(VendaTests.Membro(Principal, "lbl_VlSubTotal_Venda"), Label).Text)
            Responder("", Sub(f)
                              Programa.Anotar("Função TEF: " & f.Text)
                              f.Controls.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
                          End Sub)
            Clicar(Principal, "mnu_Outras_Funcoes_AdministracaoTEF")
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            For Each Valor In {"1,00", "1,50"}
                Responder("frm_Acrescimos", Sub(f)
                                                Campo(Of RadioButton)(f, "X_DescValor").Checked = True
                                                Campo(Of TextBox)(f, "txt_Acrescimo").Text = Valor
                                                Campo(Of Button)(f, "btn_Confirmar").PerformClick()
                                            End Sub)
                VendaCompletaTests.Pressionar(Principal, Keys.Control Or Keys.F7)
                VendaTests.AnotarLinhas("Acréscimo: ", "SELECT VL_ACRESCIMO FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
                Programa.Anotar("Item de menu: " & CType(VendaTests.Membro(Principal, "mnu_Outras_Funcoes_Acrescimos"), ToolStripMenuItem).Enabled)
                If Valor = "1,00" Then
                    Programa.Sim.Add("DESEJA CANCELAR O ACRÉSCIMO?")
                    VendaCompletaTests.Pressionar(Principal, Keys.Shift Or Keys.F12)
                    VendaTests.AnotarLinhas("Cancelado: ", "SELECT VL_ACRESCIMO FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
                    Programa.Anotar("Item de menu: " & CType(VendaTests.Membro(Principal, "mnu_Outras_Funcoes_Acrescimos"), ToolStripMenuItem).Enabled)
                End If
            Next
        Finally
            Apagar(Cupom)
        End Try
    End Sub

    <Fact>
    Public Sub NFCe_EscMantemDescontoDoItemTefRecusaCupomAbertoEAcrescimoCanceladoVolta()
        Dim Textos = NoCaixa(9, "DescontoTefEAcrescimo")
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        ' Back at the items the item keeps its discount (its product has no quantity bands).
        Assert.Contains("Item: VL_TOTAL 10,00, VL_DESCONTO_ITEM 2,00", Textos)
        Assert.Contains("Total: 8,00", Textos)
        ' The TEF function chosen is refused as F7 refuses it.
        Assert.Equal({"Função TEF: TefAdministrativoSelecionarFuncaoViewModel", "CUPOM FISCAL ABERTO! FUNÇÃO ADMINISTRATIVA TEF NÃO PODE PROSSEGUIR."},
                     Textos.SkipWhile(Function(t) Not t.StartsWith("Função TEF: ")).Take(2))
        ' The surcharge's item is enabled again once it is cancelled, and a new one is given.
        Assert.Equal({"Acréscimo: VL_ACRESCIMO 1,00", "Item de menu: False", "DESEJA CANCELAR O ACRÉSCIMO?", "Cancelado: VL_ACRESCIMO 0,00", "Item de menu: True",
                      "Acréscimo: VL_ACRESCIMO 1,50", "Item de menu: False"}, Textos.SkipWhile(Function(t) Not t.StartsWith("Acréscimo: ")).Take(7))
    End Sub

    ' On the NFC-e till a receipt of 18,50 (5,00 and three of 4,50) with 5 % of surcharge (Ctrl+F7 at
    ' the closing), paid with 20,00: the receipt's row and its NFC-e.
    Private Shared Sub AcrescimoPercentual(Principal As prj_PDV.frm_Principal)
        VendaCompletaTests.Ler(Principal, "7891234567901")
        VendaCompletaTests.Ler(Principal, "7891234567925", "3")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Try
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            Responder("frm_Acrescimos", Sub(f)
                                            Campo(Of RadioButton)(f, "X_DescPercentual").Checked = True
                                            Campo(Of TextBox)(f, "txt_Acrescimo").Text = "5,00"
                                            Campo(Of Button)(f, "btn_Confirmar").PerformClick()
                                        End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.Control Or Keys.F7)
            ' The print settings the DANFE may ask for after an earlier print of the class: closed.
            Responder("frm_Configuracoes_Impressao", Sub(f) Campo(Of Button)(f, "btn_Fechar").PerformClick())
            VendaCompletaTests.Pagar(Principal, "1 - ", "20,00")
            VendaTests.AnotarLinhas("Cupom: ", "SELECT CAST(VL_ACRESCIMO AS VARCHAR) AS VL_ACRESCIMO, CAST(VL_TOTAL_CUPOM AS VARCHAR) AS VL_TOTAL_CUPOM, CAST(VL_TROCO AS VARCHAR) AS VL_TROCO, " &
                                    "substring(IM_XML from '<vNF>([^<]*)<') AS VNF, substring(IM_XML from '<vTroco>([^<]*)<') AS VTROCO FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
        Finally
            Apagar(Cupom)
        End Try
    End Sub

    ' The surcharge is stored in the cents the NFC-e charges (0,925 is 0,93), and so are the total and the change.
    <Fact>
    Public Sub NFCe_AcrescimoPercentualGravaOsCentavosDaNFCe()
        Dim Textos = NoCaixa(9, "AcrescimoPercentual")
        Assert.Equal({"Cupom: VL_ACRESCIMO 0.9300, VL_TOTAL_CUPOM 19.4300, VL_TROCO 0.5700, vNF 19.43, vTroco 0.57"}, Textos.Where(Function(t) t.StartsWith("Cupom: ")))
    End Sub

    ' A receipt of one item, three of a product, with a percentage discount (Ctrl+D) or surcharge
    ' (Ctrl+A) on it, and where one is given a second item with a surcharge in R$ (Ctrl+A), paid with
    ' 20,00 in cash: the items' and the receipt's rows, and the NFC-e's sums (model 9) or what the
    ' printer charged on its tape (model 1).
    Private Shared Sub AjustePercentualDoItem(Principal As prj_PDV.frm_Principal, Codigo As String, Tecla As Keys, Percentual As String, Optional Acrescimo As String = "")
        VendaCompletaTests.Ler(Principal, Codigo, "3")
        If Acrescimo <> "" Then VendaCompletaTests.Ler(Principal, "7891234567901")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Try
            Responder("frm_Descontos_Acrescimo_Item", Sub(f)
                                                         Campo(Of TextBox)(f, "txt_NrItem").Text = "1"
                                                         Campo(Of RadioButton)(f, "X_DescPercentual").Checked = True
                                                         Campo(Of TextBox)(f, "txt_Desconto").Text = Percentual
                                                         Campo(Of Button)(f, "Cmd_Confirmar").PerformClick()
                                                     End Sub)
            VendaCompletaTests.Pressionar(Principal, Tecla)
            If Acrescimo <> "" Then
                Responder("frm_Descontos_Acrescimo_Item", Sub(f)
                                                             Campo(Of TextBox)(f, "txt_NrItem").Text = "2"
                                                             Campo(Of RadioButton)(f, "X_DescValor").Checked = True
                                                             Campo(Of TextBox)(f, "txt_Desconto").Text = Acrescimo
                                                             Campo(Of Button)(f, "Cmd_Confirmar").PerformClick()
                                                         End Sub)
                VendaCompletaTests.Pressionar(Principal, Keys.Control Or Keys.A)
            End If
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            VendaCompletaTests.Pagar(Principal, "1 - ", "20,00")
            VendaTests.AnotarLinhas("Cupom: ", "SELECT CAST(VL_DESCONTO_ITEM AS VARCHAR) AS VL_DESCONTO_ITEM, CAST(VL_ACRESCIMO_ITEM AS VARCHAR) AS VL_ACRESCIMO_ITEM, CAST(VL_TOTAL_CUPOM AS VARCHAR) AS VL_TOTAL_CUPOM, CAST(VL_TROCO AS VARCHAR) AS VL_TROCO, " &
                                    "substring(IM_XML from '<ICMSTot>.*<vProd>([^<]*)<') AS VPROD, substring(IM_XML from '<ICMSTot>.*<vDesc>([^<]*)<') AS VDESC, substring(IM_XML from '<det nItem=""' || I.CD_ITEM || '"">(?:(?!</det>).)*<vOutro>([^<]*)<') AS VOUTRO_ITEM, " &
                                    "substring(IM_XML from '<ICMSTot>.*<vOutro>([^<]*)<') AS VOUTRO, substring(IM_XML from '<vNF>([^<]*)<') AS VNF, substring(IM_XML from '<vTroco>([^<]*)<') AS VTROCO " &
                                    "FROM DBO.TBL_PDV P JOIN DBO.TBL_PDV_ITENS I ON I.CD_PDV = P.CD_PDV WHERE P.CD_PDV = " & Cupom & " ORDER BY I.CD_ITEM")
        Finally
            Apagar(Cupom)
        End Try
        Dim Memoria = Path.Combine(Path.GetDirectoryName(Comandos), "memoria.json")
        If File.Exists(Memoria) Then
            For Each Linha In Text.RegularExpressions.Regex.Matches(File.ReadAllText(Memoria), """\s*((?:ACRESCIMO ITEM|TOTAL) [^""]*)""")
                Programa.Anotar("Fita: " & CType(Linha, Text.RegularExpressions.Match).Groups(1).Value)
            Next
        End If
    End Sub

    Private Shared Sub DescontoPercentualDoItem(Principal As prj_PDV.frm_Principal)
        AjustePercentualDoItem(Principal, "7891234567925", Keys.Control Or Keys.D, "3,00", "1,00")
    End Sub

    Private Shared Sub AcrescimoPercentualDoItem(Principal As prj_PDV.frm_Principal)
        AjustePercentualDoItem(Principal, "7891234567901", Keys.Control Or Keys.A, "0,30")
    End Sub

    ' 3 % of 3 x 4,50 (0,405) is stored as the NFC-e's 0,41, and the other item's surcharge of 1,00 is
    ' its vOutro and the total's: vNF is vProd less vDesc plus vOutro, vTroco 20,00 less vNF.
    <Fact>
    Public Sub NFCe_DescontoPercentualDoItemGravaOsCentavosDaNFCe()
        Dim Textos = NoCaixa(9, "DescontoPercentualDoItem")
        Assert.Equal({"Cupom: VL_DESCONTO_ITEM 0.4100, VL_ACRESCIMO_ITEM 0.0000, VL_TOTAL_CUPOM 19.0900, VL_TROCO 0.9100, vProd 18.50, vDesc 0.41, VOUTRO_ITEM , vOutro 1.00, vNF 19.09, vTroco 0.91",
                      "Cupom: VL_DESCONTO_ITEM 0.0000, VL_ACRESCIMO_ITEM 1.0000, VL_TOTAL_CUPOM 19.0900, VL_TROCO 0.9100, vProd 18.50, vDesc 0.41, VOUTRO_ITEM 1.00, vOutro 1.00, vNF 19.09, vTroco 0.91"}, Textos.Where(Function(t) t.StartsWith("Cupom: ")))
    End Sub

    ' 0,30 % of 3 x 5,00 (0,045) is charged by the printer, which truncates, as 0,04: so it is stored.
    <Fact>
    Public Sub Modelo1_AcrescimoPercentualDoItemGravaOQueAImpressoraCobra()
        Dim Textos = NoCaixa(1, "AcrescimoPercentualDoItem")
        Assert.Equal({"Cupom: VL_DESCONTO_ITEM 0.0000, VL_ACRESCIMO_ITEM 0.0400, VL_TOTAL_CUPOM 15.0400, VL_TROCO 4.9600, vProd , vDesc , VOUTRO_ITEM , vOutro , vNF , vTroco "}, Textos.Where(Function(t) t.StartsWith("Cupom: ")))
        ' The printer's tape: the item's surcharge, then the receipt's total.
        Dim Fita = Textos.Where(Function(t) t.StartsWith("Fita: ")).Reverse().Take(2).Reverse().ToList()
        Assert.Equal("Fita: ACRESCIMO ITEM 0,04", Fita(0))
        Assert.StartsWith("Fita: TOTAL 15,04 ", Fita(1))
    End Sub

    ' A pre-sale saved in its window (Cadastros, Pré-Venda) is listed by the pending pre-sales (Ctrl+F6)
    ' with its items; the list is closed.
    Private Shared Sub PreVendasPendentes(Principal As prj_PDV.frm_Principal)
        DocumentosTests.PreVendaNaJanela(Sub(Codigo)
                                             Programa.Anotar("Pré-venda: " & Codigo)
                                             Responder("frm_PesqPreVenda", Sub(f)
                                                                              CType(Campo(Of ToolStrip)(f, "Nav_Bar").Items("btn_Pesquisar"), ToolStripButton).PerformClick()
                                                                              Grade(Campo(Of DataGridView)(f, "dgv_Pesquisa"), "Pendente: ")
                                                                              Grade(Campo(Of DataGridView)(f, "dgv_Pesquisa_Itens"), "Item: ")
                                                                              f.Close()
                                                                          End Sub)
                                             VendaCompletaTests.Pressionar(Principal, Keys.Control Or Keys.F6)
                                         End Sub)
    End Sub

    <Fact>
    Public Sub NFCe_PreVendasPendentesListaAPreVendaSalva()
        Dim Textos = NoCaixa(9, "PreVendasPendentes")
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        ' The saved pre-sale, open (status 1), of its customer and seller, with its total.
        Dim Codigo = Textos.Single(Function(t) t.StartsWith("Pré-venda: ")).Substring(11)
        Assert.Equal({"Pendente: " & Codigo & ",00 1,00 CLIENTE DOCUMENTOS VENDEDOR PADRAO"}, Textos.Where(Function(t) t.StartsWith("Pendente: ")).Select(Function(t) t.Substring(0, t.IndexOf(" PADRAO") + 7)))
        Assert.EndsWith(" 22,50", Textos.Single(Function(t) t.StartsWith("Pendente: ")))
    End Sub

    ' A second signing certificate in the user's store beside the fixture's; Fiscal, Selecionar
    ' Certificado Digital offers both and the second is chosen.
    Private Shared Sub CertificadoEscolhido(Principal As prj_PDV.frm_Principal)
        Dim Segundo As New CertificadoNoUsuario("NFCE SEGUNDO PDV")
        Try
            Responder("X509Certificate2UI", Sub(f)
                                               Dim Lista = Campo(Of ListBox)(f, "lst_Certificados")
                                               Programa.Anotar("Oferecidos: " & String.Join(", ", Lista.Items.Cast(Of String).Select(Function(i) i.Substring(0, i.IndexOf(" | "))).OrderBy(Function(i) i)))
                                               Lista.SelectedIndex = Lista.Items.Cast(Of String).ToList().FindIndex(Function(i) i.Contains("CN=NFCE SEGUNDO PDV"))
                                               Campo(Of Button)(f, "btn_OK").PerformClick()
                                           End Sub)
            Clicar(Principal, "mnu_Fiscal_NFCe_Certificado")
            Dim Variaveis = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis")
            Programa.Anotar("Certificado: " & CStr(Variaveis.GetField("Ds_Nome_Certificado").GetValue(Nothing)) & " / " &
                            CType(Variaveis.GetField("Certificado_Digital").GetValue(Nothing), Security.Cryptography.X509Certificates.X509Certificate2).Subject)
        Finally
            Segundo.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub NFCe_SelecionarCertificadoDigitalOfereceOsDoUsuario()
        Dim Textos = NoCaixa(9, "CertificadoEscolhido")
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("Oferecidos: O=PDV, CN=NFCE SEGUNDO PDV, O=PDV, CN=NFCE TESTE PDV", Textos)
        ' The chosen one names the NFC-e's certificate and is the one kept.
        Assert.Contains("Certificado: O=PDV, CN=NFCE SEGUNDO PDV / O=PDV, CN=NFCE SEGUNDO PDV", Textos)
    End Sub

    ' On the SAT till: Fiscal, SAT, Bloquear SAT; a cash sale of 10,00 paid with 20,00, whose CF-e
    ' frm_SATCFe_Transmitir sends to the device; then Desbloquear SAT.
    Private Shared Sub SATBloqueado(Principal As prj_PDV.frm_Principal)
        Programa.Anotar("Bloquear")
        Clicar(Principal, "mnu_Bloquear_SAT")
        Programa.Anotar("Venda")
        VendaCompletaTests.Ler(Principal, "7891234567895")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Try
            ' Refused, the window stays open on the receipt for another try; the user closes it.
            Responder("frm_SATCFe_Transmitir", Sub(f)
                                                   Campo(Of Button)(f, "btn_Transmitir").PerformClick()
                                                   Programa.Anotar("Transmitir aberta: " & f.Visible)
                                                   f.Close()
                                               End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            VendaCompletaTests.Pagar(Principal, "1 - ", "20,00")
            VendaTests.AnotarLinhas("Cupom: ", "SELECT CD_STATUS, NR_CUPOM_FISCAL, CD_STATUS_NFE_RETORNO, IM_XML IS NULL AS X_SEM_XML FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
        Finally
            Programa.Anotar("Desbloquear")
            Clicar(Principal, "mnu_Desbloquear_SAT")
            Apagar(Cupom)
        End Try
    End Sub

    <Fact>
    Public Sub SAT_BloqueadoRecusaAVendaEDizPorque()
        Dim Textos = NoCaixa(11, "SATBloqueado")
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t = "CF-e transmitida com sucesso para SAT.")
        Assert.Contains(Textos, Function(t) t.StartsWith("Equipamento retornou código: 16000" & vbNewLine & "Mensagem: Equipamento SAT bloqueado com sucesso"))
        ' The device's refusal shown; the window stays for another try; the closed receipt has no CF-e.
        Assert.Contains(Textos.SkipWhile(Function(t) t <> "Venda"), Function(t) t.StartsWith("Retorno: 06006" & vbNewLine & "Mensagem: 0000-SAT bloqueado pelo contribuinte"))
        Assert.Contains("Transmitir aberta: True", Textos)
        Assert.Contains("Cupom: CD_STATUS 2,00, NR_CUPOM_FISCAL 0,00, CD_STATUS_NFE_RETORNO , X_SEM_XML True", Textos)
        Assert.Contains(Textos.SkipWhile(Function(t) t <> "Desbloquear"), Function(t) t.StartsWith("Equipamento retornou código: 17000"))
    End Sub

    ' On a printer left with yesterday's movement: Verifica Redução Z Pendente, Redução Z, and the
    ' check again; the reduction's row.
    Private Shared Sub ZPendente(Principal As prj_PDV.frm_Principal)
        Try
            Clicar(Principal, "mnu_Programar_ECF_VerificaReducaoZPendente")
            Programa.Anotar("Redução Z")
            Clicar(Principal, "mnu_Fiscal_ReducaoZ")
            Clicar(Principal, "mnu_Programar_ECF_VerificaReducaoZPendente")
            VendaTests.AnotarLinhas("Z: ", "SELECT NR_CONTADOR_REDUCAO_Z, DT_MOVIMENTO = CURRENT_DATE - 1 AS X_ONTEM FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = 2")
        Finally
            For Each Tabela In {"TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS", "TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = 2)")
            Next
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = 2")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_DEMAIS_DOCUMENTOS WHERE NR_SERIE = 'BE030123456789012345'")
        End Try
    End Sub

    ' On an SC branch (the branch in Florianópolis, the company's CNAE one that Santa Catarina's
    ' Bloco X obliges to transmit): the till's start, its reduction Z (Fiscal, Redução Z), then
    ' Fiscal, Envio ao FISCO – Redução Z; the reduction's XML file it builds.
    Private Shared Sub SCEnvioReducaoZ(Principal As prj_PDV.frm_Principal)
        Programa.Anotar("UF: " & CType(VendaTests.Membro(Principal, "st_UF"), ToolStripStatusLabel).Text)
        Try
            Clicar(Principal, "mnu_Fiscal_ReducaoZ")
            Dim Z = CInt(VendaTests.Banco().Execute("SELECT MAX(CD_LANCAMENTO) FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = 2").Fields(0).Value)
            Programa.Anotar("Envio")
            Clicar(Principal, "mnu_Fiscal_Envio_FISCO_REDUCAOZ")
            ' Under MONO_IOMAP the paths C:\... lie under the working folder's C: folder.
            Dim Arquivo = Path.Combine("C:", "nMivorioEmp", "PafEcf", "ReducaoZ", "Geradas", "1_2_" & Z, "Reducao Z " & Today.ToString("ddMMyyyy") & ".xml")
            If File.Exists(Arquivo) Then Programa.Anotar("XML: " & File.ReadAllText(Arquivo))
            ' Zipped, its sending tried (the web service can't be reached here, so the zip stays);
            ' the error as the sending of that reduction alone returns it (frmLogReducaoZ's Transmitir).
            Programa.Anotar("Zip: " & File.Exists(Path.ChangeExtension(Arquivo, ".zip")))
            Programa.Anotar("Retorno: " & Principal.EnviarReducaoZFisco(False, Z))
        Finally
            For Each Tabela In {"TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS", "TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = 2)")
            Next
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = 2")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_DEMAIS_DOCUMENTOS WHERE NR_SERIE = 'BE030123456789012345'")
        End Try
    End Sub

    ' Outras Funções: Configurar Indicador Presença opens its window (closed at once).
    Private Shared Sub IndicadorPresenca(Principal As prj_PDV.frm_Principal)
        Responder("frmIdentificadorPresenca", Sub(f)
                                                  Programa.Anotar("Indicador: " & f.Text)
                                                  f.Close()
                                              End Sub)
        Clicar(Principal, "mnu_Outras_Funcoes_ConfigurarIndicadorPresenca")
    End Sub

    <Fact>
    Public Sub NFCe_ConfigurarIndicadorPresencaAbreSuaJanela()
        Assert.Contains("Indicador: INDICADOR PRESENÇA", NoCaixa(9, "IndicadorPresenca"))
    End Sub
End Class

''' <summary>
''' The model-1 till of an SC branch, in a process and on a printer of its own (its reduction Z
''' closes the printer's day).
''' </summary>
Public Class CaixaFilialSCTests
    Implements IClassFixture(Of ImpressoraNoStandIn), IClassFixture(Of CertificadoNoUsuario)

    <Fact>
    Public Sub Modelo1_FilialSCIniciaEGeraOArquivoDaReducaoZ()
        Dim Textos = CaixaMenusTests.NoCaixa(1, "SCEnvioReducaoZ")
        ' The start (its PAF-ECF accreditation and month's stock file) shows no error.
        Assert.DoesNotContain(Textos.TakeWhile(Function(t) Not t.StartsWith("UF: ")), Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("UF: SC", Textos)
        ' The sending lists the printer's untransmitted reduction and builds its file: today's, CRZ 1.
        Assert.DoesNotContain(Textos.SkipWhile(Function(t) t <> "Envio"), Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Dim Xml = Textos.Single(Function(t) t.StartsWith("XML: "))
        Assert.Contains("<NumeroFabricacao>BE030123456789012345</NumeroFabricacao><DadosReducaoZ><DataReferencia>" & Today.ToString("yyyy-MM-dd") & "</DataReferencia>", Xml)
        Assert.Contains("<CRZ>0001</CRZ>", Xml)
        ' Its zip is found and sent: the web service's call fails for want of a network (Mono's web error).
        Assert.DoesNotContain("XML zipado não encontrado.", Textos)
        Assert.Contains("Zip: True", Textos)
        Assert.StartsWith("Retorno: Error: ", Textos.Single(Function(t) t.StartsWith("Retorno: ")))
    End Sub
End Class

''' <summary>
''' The model-1 till on a printer of its own left overnight: its memory holds yesterday's receipt
''' and no Z closed that day.
''' </summary>
Public Class CaixaZPendenteTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    <Fact>
    Public Sub Modelo1_ZPendenteDeOntemEAZQueOFecha()
        Dim Pasta = Path.Combine(Path.GetTempPath(), "prjPDV.Tests"), Ontem = Today.AddDays(-1).ToString("ddMMyy")
        Process.Start("bash", "-c ""kill $(cat '" & Pasta & "/printer.pid')""").WaitForExit()
        File.WriteAllText(Path.Combine(Pasta, "memoria.json"), "{""coo"": 1, ""ccf"": 1, ""movimento"": """ & Ontem & """, ""ultimo_documento"": """ & Ontem & "183000""}")
        Process.Start("bash", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/ecf-printer/start.sh") & """ """ & Pasta & """").WaitForExit()
        Dim Textos = CaixaMenusTests.NoCaixa(1, "ZPendente")
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Exceção: "))
        Assert.Equal({"REDUÇÃO Z PENDENTE! É NECESSÁRIO EMITIR A REDUÇÃO Z PARA EMITIR CUPOM FISCAL!", "Redução Z"}, Textos.SkipWhile(Function(t) Not t.StartsWith("REDUÇÃO Z ")).Take(2))
        ' The Z closes yesterday's movement; none is pending after it.
        Assert.Contains("Z: NR_CONTADOR_REDUCAO_Z 1,00, X_ONTEM True", Textos)
        Assert.Contains("REDUÇÃO Z JÁ EMITIDA!", Textos.SkipWhile(Function(t) t <> "Redução Z"))
    End Sub
End Class

Imports System.IO
Imports Xunit

''' <summary>
''' The ECF till: frm_Principal shown as frm_Logon shows it once the licence is granted, on a till
''' whose config_pdv.xml names an ECF model and whose printer is registered by its serial
''' (TBL_PDV_IMPRESSORAS row 1 turned into that printer for the run, and restored after).
''' </summary>
Public Class EcfTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Shared Function Variavel(Nome As String) As Object
        Dim Tipo = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis")
        Return If(CObj(Tipo.GetField(Nome)), Tipo.GetProperty(Nome)).GetValue(Nothing)
    End Function

    ' Runs the Shared Sub named Acao (in the program's domain, so its name and the serial go by the
    ' process's environment) on the shown main window of a till of the given model.
    ' With Manter, ConfigECF.txt is kept as the till leaves it (a next start of the same till).
    Friend Shared Function NoCaixa(Modelo As Integer, Serie As String, Acao As String, Optional Manter As Boolean = False) As List(Of String)
        Dim Pasta = Path.GetDirectoryName(New Uri(GetType(EcfTests).Assembly.CodeBase).LocalPath)
        Dim Config = Path.Combine(Pasta, "config_pdv.xml")
        ' The shipped file, not the one beside the tests: a run that crashed (Mono's font release) left it changed.
        Dim Original = File.ReadAllText(Path.Combine(Pasta, "../../../../../db/config_pdv.xml"))
        ' The till rewrites ConfigECF.txt with the printer it met; each run starts from the shipped one.
        Dim ConfigECF = Path.Combine(Pasta, "ConfigECF.txt")
        Dim OriginalECF = File.ReadAllText(Path.Combine(Pasta, "../../../../../db/ConfigECF.txt"))
        If Not Manter Then File.WriteAllText(ConfigECF, OriginalECF)
        File.WriteAllText(Config, "<config><pdv><modelo>" & Modelo & "</modelo></pdv></config>")
        Environment.SetEnvironmentVariable("ECF_TESTE", Modelo & "|" & Serie & "|" & Acao)
        Try
            Return Programa.Executar(AddressOf Caixa)
        Finally
            File.WriteAllText(Config, Original)
            If Not Manter Then File.WriteAllText(ConfigECF, OriginalECF)
        End Try
    End Function

    ' The answers given to the other dialogs, in the order they show.
    Private Shared ReadOnly Respostas As New Dictionary(Of String, Queue(Of Action(Of Form)))

    Friend Shared Sub Responder(Nome As String, Resposta As Action(Of Form))
        If Not Respostas.ContainsKey(Nome) Then Respostas(Nome) = New Queue(Of Action(Of Form))
        Respostas(Nome).Enqueue(Resposta)
    End Sub

    Private Shared Sub Caixa(Logon As Form)
        Dim Teste = Environment.GetEnvironmentVariable("ECF_TESTE").Split("|"c)
        ' No reduction or document of this printer left from an earlier run.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_REDUCAO_Z WHERE NR_SERIE = '" & Teste(1) & "'")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_DEMAIS_DOCUMENTOS WHERE NR_SERIE = '" & Teste(1) & "'")
        ' Nor a receipt that an earlier class left open on the till's printer: the printer holds none.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN (SELECT CD_PDV FROM DBO.TBL_PDV WHERE CD_STATUS = 1 AND CD_IMPRESSORA = 1)")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV WHERE CD_STATUS = 1 AND CD_IMPRESSORA = 1")
        VendaTests.Banco().Execute("UPDATE DBO.TBL_PDV_IMPRESSORAS SET CD_MODELO = " & Teste(0) & ", NR_SERIE = '" & Teste(1) & "', X_NFCE = 0 WHERE CD_IMPRESSORA = 1")
        ' The day's first opening asks for the cash float (frm_Sangria_Suprimento): it is cancelled; the
    ' closing asks for the withdrawal before the Z reduction: none (0,00) is confirmed.
        Dim Vistas As New List(Of Form)
        Dim Relogio As New Timer With {.Interval = 200}
        AddHandler Relogio.Tick, Sub()
                                     ' Each showing is answered once (the window is hidden, not closed, between them).
                                     Vistas.RemoveAll(Function(x) Not x.Visible)
                                     For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso Not Vistas.Contains(x) AndAlso (x.Name = "frm_Sangria_Suprimento" OrElse (Respostas.ContainsKey(x.Name) AndAlso Respostas(x.Name).Count > 0))).ToArray()
                                         ' Not while the window's load, which lets messages through, is still running.
                                         If New Diagnostics.StackTrace().GetFrames().Any(Function(q) q.GetMethod().Name = f.Name & "_Load") Then Continue For
                                         Vistas.Add(f)
                                         Programa.Anotar("Janela: " & f.Text & " " & CStr(f.Tag))
                                         If f.Name <> "frm_Sangria_Suprimento" Then
                                             ' Posted, so that the answer runs on the dialog's loop and not inside the timer.
                                             Dim Resposta = Respostas(f.Name).Dequeue(), Dialogo = f
                                             f.BeginInvoke(New MethodInvoker(Sub()
                                                                                 Try
                                                                                     Resposta(Dialogo)
                                                                                 Catch ex As Exception
                                                                                     Programa.Anotar("Exceção: " & ex.ToString())
                                                                                 End Try
                                                                             End Sub))
                                             Continue For
                                         End If
                                         If CStr(f.Tag) = "FECHAMENTO" Then f.Controls.Find("txt_Valor", True).Single().Text = "0,00"
                                         CType(f.Controls.Find(If(CStr(f.Tag) = "FECHAMENTO", "btn_Confirmar", "btn_Cancelar"), True).Single(), Button).PerformClick()
                                     Next
                                 End Sub
        Relogio.Start()
        Try
            Dim Principal = Programa.Principal()
            Principal.Show()
            Programa.Anotar("Série: " & CStr(Variavel("Nr_Fabricacao")).Trim())
            Programa.Anotar("Produto: " & CType(VendaTests.Membro(Principal, "lbl_Produto"), Label).Text)
            ' An action of another class is named "Class.Sub".
            Dim Classe = If(Teste(2).Contains("."), GetType(EcfTests).Assembly.GetType("prjPDV.Tests." & Teste(2).Split("."c)(0)), GetType(EcfTests))
            If Teste(2) <> "" Then Classe.GetMethod(Teste(2).Split("."c).Last(), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {Principal})
        Finally
            Relogio.Dispose()
            Respostas.Clear()
            VendaTests.Banco().Execute("UPDATE DBO.TBL_PDV_IMPRESSORAS SET CD_MODELO = 9, NR_SERIE = 'EMULADOR', X_NFCE = 1 WHERE CD_IMPRESSORA = 1")
        End Try
    End Sub

    ' Leitura X and Redução Z from the Fiscal menu, as the operator gives them; the reductions the till
    ' recorded are read back and deleted.
    Friend Shared Sub LeituraXEReducaoZ(Principal As Form, Optional Depois As Action = Nothing)
        ' The printer's previous reduction, of yesterday, as the till recorded it then (the vendor
        ' DLL's stand-in holds one, CRZ 1; the new printer of stubs/ecf-printer none: CRZ 0).
        Dim Anterior = If(Environment.GetEnvironmentVariable("ECF_TESTE").StartsWith("1|"), 0, 1)
        ' The till's printer is the row of TBL_PDV_IMPRESSORAS with the printer's serial.
        Dim Impressora = CInt(Variavel("Cd_Impressora"))
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV_REDUCAO_Z (CD_EMPRESA, CD_FILIAL, CD_IMPRESSORA, NR_SERIE, NR_CONTADOR_REDUCAO_Z, NR_CONTADOR_ORDEM_OPERACAO, DT_MOVIMENTO, DT_REDUCAO_Z, X_TRANSMITIDA, CD_USUARIO, DT_CADASTRO) " &
                        "VALUES (1, 1, " & Impressora & ", '" & CStr(Variavel("Nr_Fabricacao")).Trim() & "', " & Anterior & ", 1, CURRENT_DATE - 1, CURRENT_DATE - 1, 1, 1, CURRENT_DATE - 1)")
        Try
            CType(VendaTests.Membro(Principal, "mnu_Fiscal_LeituraX"), ToolStripMenuItem).PerformClick()
            Programa.Anotar("Leitura X: " & CType(VendaTests.Membro(Principal, "lbl_Produto"), Label).Text)
            CType(VendaTests.Membro(Principal, "mnu_Fiscal_ReducaoZ"), ToolStripMenuItem).PerformClick()
            Programa.Anotar("Redução Z: " & CType(VendaTests.Membro(Principal, "lbl_Produto"), Label).Text)
            Dim Linhas As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
            Linhas.Open("SELECT NR_SERIE, NR_CONTADOR_REDUCAO_Z, NR_CONTADOR_ORDEM_OPERACAO, DT_MOVIMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = " & Impressora & " AND DT_MOVIMENTO = CURRENT_DATE", VendaTests.Banco())
            Do Until Linhas.EOF
                Programa.Anotar(String.Format("Gravada: série {0}, CRZ {1}, COO {2}, movimento {3:dd/MM/yyyy}", Trim(Linhas.Fields(0).Value), Linhas.Fields(1).Value, Linhas.Fields(2).Value, Linhas.Fields(3).Value))
                Linhas.MoveNext()
            Loop
            Linhas.Close()
            VendaTests.AnotarLinhas("Totais: ", "SELECT NR_CONTADOR_CUPOM_FISCAL, VL_TOTAL_BRUTO, VL_TOTAL_GERAL, VL_ICMS_SUBSTITUICAO_TRIBUTARIA, VL_VENDA_LIQUIDA FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = " & Impressora & " AND DT_MOVIMENTO = CURRENT_DATE")
            VendaTests.AnotarLinhas("Documento: ", "SELECT DS_ORIGEM, NR_COO, NR_GNF FROM DBO.TBL_PDV_DEMAIS_DOCUMENTOS WHERE NR_SERIE = '" & CStr(Variavel("Nr_Fabricacao")).Trim() & "' AND DS_ORIGEM IN ('LX', 'RZ') ORDER BY NR_COO")
            If Depois IsNot Nothing Then Depois()
        Finally
            For Each Tabela In {"TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS", "TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = " & Impressora & ")")
            Next
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = " & Impressora)
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_DEMAIS_DOCUMENTOS WHERE NR_SERIE = '" & CStr(Variavel("Nr_Fabricacao")).Trim() & "'")
            ' A printer refuses sales on the day of its reduction: the class's next test gets a new one.
            If Environment.GetEnvironmentVariable("ECF_TESTE").StartsWith("1|") Then
                Process.Start("bash", "-c ""kill $(cat '" & Path.Combine(Path.GetTempPath(), "prjPDV.Tests") & "/printer.pid')""").WaitForExit()
                Dim Nova As New ImpressoraNoStandIn()
            End If
        End Try
    End Sub

    ' Two items sold on one receipt of the vendor DLL, item 1's discount of 1,00 kept (Ctrl+D), item
    ' 2's surcharge of 1,00 given and cancelled (Ctrl+A, Shift+A) and one of 0,50 kept, a third item
    ' sold and cancelled, paid in cash;
    ' the receipts of its serial, as the till wrote them, the steps the DLL's stand-in was told
    ' (bemafi32.log) and its tape's closing line, and item 2's stock (product 28's row as the seed
    ' holds it, 100 at 2,70, which other tests of the class delete); then Leitura X and Redução Z.
    Private Shared Sub VendaLeituraXEReducaoZ(Principal As prj_PDV.frm_Principal)
        File.Delete("bemafi32.log")
        Dim Cupons = "SELECT CD_PDV FROM DBO.TBL_PDV WHERE TRIM(NR_SERIE) = 'PRIRIRO0000000000001'"
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL = 28")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL, VL_CUSTO_MEDIO) VALUES (1, 1, 28, 100, 2.7)")
        Try
            VendaCompletaTests.Ler(Principal, "7891234567895")
            VendaCompletaTests.Ler(Principal, "7891234567925", "2")
            For Each Ajuste In {Tuple.Create(Keys.Control Or Keys.D, "1", "1,00"), Tuple.Create(Keys.Control Or Keys.A, "2", "1,00"), Tuple.Create(Keys.Shift Or Keys.A, "2", ""), Tuple.Create(Keys.Control Or Keys.A, "2", "0,50")}
                Dim Valor = Ajuste.Item3, Item = Ajuste.Item2
                Responder(If(Valor = "", "frm_Cancela_Descontos_Acrescimo_Item", "frm_Descontos_Acrescimo_Item"), Sub(f)
                                                                                                                        f.Controls.Find("txt_NrItem", True).Single().Text = Item
                                                                                                                        If Valor <> "" Then CType(f.Controls.Find("X_DescValor", True).Single(), RadioButton).Checked = True
                                                                                                                        If Valor <> "" Then f.Controls.Find("txt_Desconto", True).Single().Text = Valor
                                                                                                                        CType(f.Controls.Find("Cmd_Confirmar", True).Single(), Button).PerformClick()
                                                                                                                    End Sub)
                VendaCompletaTests.Pressionar(Principal, Ajuste.Item1)
            Next
            ' A third item sold and cancelled (F4).
            VendaCompletaTests.Ler(Principal, "7891234567895")
            Responder("frm_Cancelar_Item", Sub(f)
                                              f.Controls.Find("txt_NrItem", True).Single().Text = "3"
                                              CType(f.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                                          End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.F4)
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            VendaCompletaTests.Pagar(Principal, "1 - ", "50,00")
            Programa.Anotar("Fita: " & File.ReadAllLines("bemafi32.mfd").Last(Function(l) l.Contains("TROCO")).Trim())
            VendaTests.AnotarLinhas("Cupom: ", "SELECT CD_STATUS, NR_ITENS, VL_TOTAL_CUPOM, VL_TROCO, (SELECT COUNT(*) FROM DBO.TBL_PDV_ITENS I WHERE I.CD_PDV = P.CD_PDV) AS ITENS FROM DBO.TBL_PDV P WHERE CD_PDV IN (" & Cupons & ")")
            VendaTests.AnotarLinhas("Estoque: ", "SELECT NR_ESTOQUE_DISPONIVEL, VL_CUSTO_MEDIO, (SELECT NR_SALDO FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE K WHERE K.CD_EMPRESA = 1 AND K.CD_FILIAL = 1 AND K.CD_MATERIAL = 28 ORDER BY CD_CONTADOR DESC LIMIT 1) AS NR_SALDO " &
                                    "FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL = 28")
            For Each Linha In File.ReadAllLines("bemafi32.log")
                Programa.Anotar("DLL: " & Linha)
            Next
            LeituraXEReducaoZ(Principal, Sub() AnotarArquivoPaf("Z: "))
        Finally
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV IN (" & Cupons & ")")
            Next
        End Try
    End Sub

    ' The vendor DLL keeps its counters for the whole process: one run of the till on it.
    <Fact>
    Public Sub Modelo10_CaixaIniciaNaDllDoFabricanteVendeEDaLeituraXEReducaoZ()
        Dim Textos = NoCaixa(10, "PRIRIRO0000000000001", "VendaLeituraXEReducaoZ")
        ' One receipt, closed, with its two items: 10,00 at F less 1,00 and 2 x 4,50 at 18 % plus 0,50, paid with 50,00
        ' (the third, cancelled, kept as such).
        Assert.Equal({"Cupom: CD_STATUS 2,00, NR_ITENS 2,00, VL_TOTAL_CUPOM 18,50, VL_TROCO 31,50, ITENS 3,00"}, Textos.Where(Function(t) t.StartsWith("Cupom: ")))
        ' The 2 chocolates sold left 98 in stock and as the kardex's last balance, at the same average cost.
        Assert.Contains("Estoque: NR_ESTOQUE_DISPONIVEL 98,00, VL_CUSTO_MEDIO 2,70, NR_SALDO 98,00", Textos)
        Assert.Equal({"DLL: AbreCupom",
                      "DLL: VendeItem 1 PRODUTO PADRAO FF 1,000 x 10,00 desconto 0,00",
                      "DLL: VendeItem 28 CHOCOLATE BARRA 1800 2,000 x 4,50 desconto 0,00",
                      "DLL: AcrescimoDescontoItemMFD D 1 100",
                      "DLL: AcrescimoDescontoItemMFD A 2 100",
                      "DLL: CancelaAcrescimoDescontoItemMFD A 2 100",
                      "DLL: AcrescimoDescontoItemMFD A 2 50",
                      "DLL: VendeItem 1 PRODUTO PADRAO FF 1,000 x 10,00 desconto 0,00",
                      "DLL: CancelaItemGenerico 3 1000",
                      "DLL: IniciaFechamentoCupom A 0,00",
                      "DLL: EfetuaFormaPagamento DINHEIRO 50,00",
                      "DLL: TerminaFechamentoCupom  (total 1850, troco 3150)"}, Textos.Where(Function(t) t.StartsWith("DLL: ")))
        Assert.Contains("Fita: TOTAL 18,50 TROCO 31,50", Textos)
        Assert.Contains("Série: PRIRIRO0000000000001", Textos)
        Assert.Contains("Produto: PDV PRONTO.", Textos)
        Assert.Contains("CONFIRMA EMITIR A LEITURA X?", Textos)
        Assert.Contains("CONFIRMA EMITIR A REDUÇÃO Z?", Textos)
        ' The stand-in's second reduction (CRZ 2, at COO 4: the receipt took COO 2, the X reading
        ' COO 3), of today's movement, recorded once.
        Assert.Equal({"Gravada: série PRIRIRO0000000000001, CRZ 2, COO 4, movimento " & Today.ToString("dd/MM/yyyy")}, Textos.Where(Function(t) t.StartsWith("Gravada: ")))
        ' The day's totals as the DLL counted them: one receipt of 18,50 (29,50 with its surcharge and
        ' cancelled item, less its discount and the cancellation), 9,00 of it at F; the rate it counted (its first, 18 %) in R03 and on the
        ' item in R05; the 50,00 paid, with its CCF, in R07.
        Assert.Contains("Totais: NR_CONTADOR_CUPOM_FISCAL 1,00, VL_TOTAL_BRUTO 29,50, VL_TOTAL_GERAL 29,50, VL_ICMS_SUBSTITUICAO_TRIBUTARIA 9,00, VL_VENDA_LIQUIDA 18,50", Textos)
        Dim Z = Textos.Where(Function(t) t.StartsWith("Z: ")).Select(Function(t) t.Substring(3)).ToList()
        Assert.Equal({"01T1800 0000000000950"}, Z.Where(Function(l) l.StartsWith("R03") AndAlso l.Substring(54, 1) = "T").Select(Function(l) Trim(l.Substring(52, 7)) & " " & l.Substring(59, 13)))
        Assert.Equal({"F1", "01T1800", "F1"}, Z.Where(Function(l) l.StartsWith("R05")).Select(Function(l) Trim(l.Substring(229, 7))))
        Assert.Equal({"000000001 0000000005000"}, Z.Where(Function(l) l.StartsWith("R07")).Select(Function(l) l.Substring(55, 9) & " " & l.Substring(85, 13)))
        ' The X reading and the reduction as documents of this printer, with its own COOs and GNF.
        Assert.Equal({"Documento: DS_ORIGEM LX, NR_COO 3,00, NR_GNF 1,00", "Documento: DS_ORIGEM RZ, NR_COO 4,00, NR_GNF 1,00"}, Textos.Where(Function(t) t.StartsWith("Documento: ")))
        ' Its number reaches the day's receipts, and the till is then closed for the day.
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção:"))
        Assert.Contains(Textos, Function(t) t.StartsWith("Arquivo PAF gerado com sucesso."))
        Assert.Contains("Caixa bloqueado por Redução Z.", Textos)
    End Sub

    ' A day on the fiscal printer of stubs/ecf-printer (PririroFiscal): the whole sale of the NFC-e till (three
    ' items, an item discount with Ctrl+D, the third item cancelled with F4, the customer's CPF with
    ' Shift+I, a total discount with Ctrl+F4, paid in cash), a second receipt cancelled (F6), then
    ' Leitura X and Redução Z; the reduction is recorded and the day's PAF-ECF file written.
    Private Shared Sub VendaEReducaoZ(Principal As prj_PDV.frm_Principal)
        VendaCompletaTests.Ler(Principal, "7891234567895")
        VendaCompletaTests.Ler(Principal, "7891234567901", "2")
        VendaCompletaTests.Ler(Principal, "7891234567895")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Try
            Responder("frm_Descontos_Acrescimo_Item", Sub(f)
                                                         f.Controls.Find("txt_NrItem", True).Single().Text = "1"
                                                         CType(f.Controls.Find("X_DescValor", True).Single(), RadioButton).Checked = True
                                                         f.Controls.Find("txt_Desconto", True).Single().Text = "1,00"
                                                         CType(f.Controls.Find("Cmd_Confirmar", True).Single(), Button).PerformClick()
                                                     End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.Control Or Keys.D)
            Responder("frm_Cancelar_Item", Sub(f)
                                              f.Controls.Find("txt_NrItem", True).Single().Text = "3"
                                              CType(f.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                                          End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.F4)
            Responder("frm_Informar_CPF", Sub(f)
                                             f.Controls.Find("txt_NrCNPJ", True).Single().Text = "52998224725"
                                             f.Controls.Find("txt_Nome", True).Single().Text = "JOSE DA SILVA"
                                             CType(f.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                                         End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.Shift Or Keys.I)
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            Responder("frm_Descontos", Sub(f)
                                          CType(f.Controls.Find("X_DescValor", True).Single(), RadioButton).Checked = True
                                          f.Controls.Find("txt_Desconto", True).Single().Text = "2,00"
                                          CType(f.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                                      End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.Control Or Keys.F4)
            Programa.Anotar("A pagar: " & CType(VendaTests.Membro(Principal, "txt_VlPagar"), TextBox).Text)
            ' The card by dial-up TEF, as a granted licence sets it: the network chosen in
            ' frm_TEF_Discado; its manager's folders are installed (in the working folder, where Mono
            ' puts a C:\ path) but the manager, an outside program, does not run.
            For Each Pasta In {"C:/TEF_DIAL/REQ", "C:/TEF_DIAL/RESP"}
                Directory.CreateDirectory(Pasta)
            Next
            Dim Modulo = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_TEF")
            Modulo.SetValue(Nothing, "True")
            Responder("frm_TEF_Discado", Sub(f) CType(f.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick())
            Try
                VendaCompletaTests.Pagar(Principal, "2 - ", CType(VendaTests.Membro(Principal, "txt_VlPagar"), TextBox).Text)
            Finally
                Modulo.SetValue(Nothing, "")
            End Try
            VendaTests.AnotarLinhas("Após cartão: ", "SELECT CD_STATUS FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
            VendaCompletaTests.Pagar(Principal, "1 - ", "50,00")
            VendaTests.AnotarLinhas("Item: ", "SELECT CD_ITEM, NR_QUANTIDADE, VL_TOTAL, VL_DESCONTO_ITEM, X_CANCELADO FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & Cupom & " ORDER BY CD_ITEM")
            VendaTests.AnotarLinhas("Fechado: ", "SELECT CD_STATUS, NR_ITENS, VL_DESCONTO, VL_TOTAL_CUPOM, VL_TROCO, NR_CPFCNPJ FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
            ' A second receipt, cancelled with F6 on the authorisation of a user who may.
            VendaCompletaTests.Ler(Principal, "7891234567895")
            Cupom &= ", " & VendaTests.Membro(Principal, "st_PDV").Text
            Responder("frm_Autoriza_Credito", Sub(f)
                                                 f.Controls.Find("txt_Usuario", True).Single().Text = "ADMIN"
                                                 f.Controls.Find("txt_Senha", True).Single().Text = "admin"
                                                 CType(f.Controls.Find("cmd_Confirmar", True).Single(), Button).PerformClick()
                                             End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.F6)
            LeituraXEReducaoZ(Principal)
        Finally
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV IN (" & Cupom & ")")
            Next
            ' The stock that the cancelling recounted (the seed holds none).
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE")
        End Try
    End Sub

    <Fact>
    Public Sub Modelo1_VendaCompletaLeituraXReducaoZEArquivoPaf()
        Dim Log As String = Path.Combine(Path.GetTempPath(), "prjPDV.Tests", "comandos.log")
        File.WriteAllText(Log, "")
        Dim Textos = NoCaixa(1, "BE030123456789012345", "VendaEReducaoZ")
        Dim Comandos = File.ReadAllLines(Log).Select(Function(c) c.TrimEnd()).ToList()
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        ' The item discount (1,00 on item 1), the cancelled item 3 (kept, marked cancelled), the
        ' CPF; 19,00 less the total discount of 2,00 is 17,00.
        Assert.Contains("A pagar: 17,00", Textos)
        ' The card is refused (the TEF manager is not running) and the receipt stays open; cash closes it.
        Assert.Contains("O GERENCIADOR PADRÃO NÃO ESTÁ ATIVO.", Textos)
        Assert.Contains("Após cartão: CD_STATUS 1,00", Textos)
        Assert.Equal({"Item: CD_ITEM 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00, VL_DESCONTO_ITEM 1,00, X_CANCELADO False",
                      "Item: CD_ITEM 2,00, NR_QUANTIDADE 2,00, VL_TOTAL 10,00, VL_DESCONTO_ITEM 0,00, X_CANCELADO False",
                      "Item: CD_ITEM 3,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00, VL_DESCONTO_ITEM 0,00, X_CANCELADO True"}, Textos.Where(Function(t) t.StartsWith("Item: ")))
        Assert.Contains("Fechado: CD_STATUS 2,00, NR_ITENS 2,00, VL_DESCONTO 2,00, VL_TOTAL_CUPOM 17,00, VL_TROCO 33,00, NR_CPFCNPJ 529.982.247-25", Textos)
        ' The printer received them in the receipt's order: the item discount (93), the item
        ' cancelled (31), the total discount on the subtotal (104) before the cash payment (72) and
        ' the closing (34) with the customer's CPF.
        Dim Venda = Comandos.Where(Function(c) {"09", "5d", "1f", "68", "48", "22"}.Contains(c.Substring(0, 2))).Take(8)
        Assert.Equal({"09 1            PRODUTO PADRAO               FF0001000000010000000",
                      "09 2            REFRIGERANTE LATA            FF0002000000005000000",
                      "09 1            PRODUTO PADRAO               FF0001000000010000000",
                      "5d D00100000100", "1f 0003", "68 d00000000000200", "48 0100000000005000",
                      "22 CPF/CNPJ CONSUMIDOR: 529.982.247-25"}, Venda)
        Assert.Contains("CONFIRMA EMITIR A REDUÇÃO Z?", Textos)
        ' The printer's first reduction, at COO 4 (receipt, cancelled receipt, Leitura X, reduction), of today's movement.
        Assert.Equal({"Gravada: série BE030123456789012345, CRZ 1, COO 4, movimento " & Today.ToString("dd/MM/yyyy")}, Textos.Where(Function(t) t.StartsWith("Gravada: ")))
        ' The day's PAF-ECF file: payments, the reduction's totals, the two receipts, their items, the
        ' X reading and the reduction as documents, and the receipt's payment.
        Dim Aviso = Textos.Single(Function(t) t.StartsWith("Arquivo PAF gerado com sucesso."))
        Dim Caminho = Aviso.Substring(Aviso.IndexOf("CAMINHO: ") + 9).Trim().Replace("\", "/")
        Dim Registros = File.ReadAllLines(Caminho).Select(Function(l) l.TrimStart(ChrW(&HFEFF))).ToList()
        Assert.Equal({"A2", "R01", "R02", "R03", "R04", "R05", "R06", "R07"}, Registros.Select(Function(l) l.Substring(0, If(l.StartsWith("A2"), 2, 3))).Distinct())
        ' The reduction's totals as the printer kept them: 17,00 sold in substitution, 3,00 of
        ' discounts (item and subtotal), 20,00 cancelled (item 3 and the second receipt).
        Assert.Equal({"F1 0000000001700", "DT 0000000000300", "Can-T 0000000002000"}, Registros.Where(Function(l) l.StartsWith("R03") AndAlso CLng(l.Substring(59, 13)) > 0).Select(Function(l) Trim(l.Substring(52, 7)) & " " & l.Substring(59, 13)))
        Assert.Equal({"PRODUTO PADRAO", "REFRIGERANTE LATA", "PRODUTO PADRAO", "PRODUTO PADRAO"}, Registros.Where(Function(l) l.StartsWith("R05")).Select(Function(l) Trim(l.Substring(81, 100))))
        Assert.Equal({"LX", "RZ"}, Registros.Where(Function(l) l.StartsWith("R06")).Select(Function(l) l.Substring(71, 2)))
        ' R04: the receipt sold, then the cancelled one (COO and cancelled flag).
        Assert.Equal({"000000001 N", "000000002 S"}, Registros.Where(Function(l) l.StartsWith("R04")).Select(Function(l) l.Substring(55, 9) & " " & l.Substring(128, 1)))
    End Sub

    ' The lines of the newest PAF-ECF file, each noted after Prefixo.
    Private Shared Sub AnotarArquivoPaf(Prefixo As String)
        Dim Arquivo = New DirectoryInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PafEcf")).GetFiles("*.txt").OrderBy(Function(f) f.LastWriteTimeUtc).Last()
        For Each Linha In File.ReadAllLines(Arquivo.FullName)
            Programa.Anotar(Prefixo & Linha.TrimStart(ChrW(&HFEFF)))
        Next
    End Sub

    ' A day of two receipts on the printer of stubs/ecf-printer: 10,00 at F and 2 x 4,50 at 18 % with
    ' a surcharge of 1,00 (Ctrl+A) paid in cash, and 4,50 at 18 % cancelled (F6); Leitura X, Redução Z
    ' (its PAF-ECF file), then the day's file of Fiscal, Registros PAF-ECF.
    Private Shared Sub DiaComAliquotas(Principal As prj_PDV.frm_Principal)
        VendaCompletaTests.Ler(Principal, "7891234567895")
        VendaCompletaTests.Ler(Principal, "7891234567925", "2")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Try
            Responder("frm_Descontos_Acrescimo_Item", Sub(f)
                                                         f.Controls.Find("txt_NrItem", True).Single().Text = "2"
                                                         CType(f.Controls.Find("X_DescValor", True).Single(), RadioButton).Checked = True
                                                         f.Controls.Find("txt_Desconto", True).Single().Text = "1,00"
                                                         CType(f.Controls.Find("Cmd_Confirmar", True).Single(), Button).PerformClick()
                                                     End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.Control Or Keys.A)
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            VendaCompletaTests.Pagar(Principal, "1 - ", "20,00")
            VendaCompletaTests.Ler(Principal, "7891234567925")
            Cupom &= ", " & VendaTests.Membro(Principal, "st_PDV").Text
            Responder("frm_Autoriza_Credito", Sub(f)
                                                 f.Controls.Find("txt_Usuario", True).Single().Text = "ADMIN"
                                                 f.Controls.Find("txt_Senha", True).Single().Text = "admin"
                                                 CType(f.Controls.Find("cmd_Confirmar", True).Single(), Button).PerformClick()
                                             End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.F6)
            VendaTests.AnotarLinhas("CCF: ", "SELECT NR_CONTADOR_CUPOM_FISCAL FROM DBO.TBL_PDV WHERE CD_PDV IN (" & Cupom & ") ORDER BY CD_PDV")
            LeituraXEReducaoZ(Principal, Sub()
                                             AnotarArquivoPaf("Z: ")
                                             Responder("frm_Registros_PAF_ECF", Sub(f)
                                                                                    f.Controls.Find("txt_DtFinal", True).Single().Text = Today.ToString("dd/MM/yyyy")
                                                                                    CType(f.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                                                                                    AnotarArquivoPaf("Dia: ")
                                                                                    f.Close()
                                                                                End Sub)
                                             CType(VendaTests.Membro(Principal, "mnu_Fiscal_Registros_PAFECF"), ToolStripMenuItem).PerformClick()
                                         End Sub)
        Finally
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV IN (" & Cupom & ")")
            Next
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE")
        End Try
    End Sub

    <Fact>
    Public Sub Modelo1_ReducaoZGuardaAsAliquotasEOArquivoPafAsMostra()
        ' A new printer: the day's reduction holds this day's receipts alone.
        Process.Start("bash", "-c ""kill $(cat '" & Path.Combine(Path.GetTempPath(), "prjPDV.Tests") & "/printer.pid')""").WaitForExit()
        Dim Nova As New ImpressoraNoStandIn()
        Dim Textos = NoCaixa(1, "BE030123456789012345", "DiaComAliquotas")
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Exceção: ") OrElse (t.StartsWith("Erro: ") AndAlso Not t.StartsWith("Erro: Access denied")))
        Dim Z = Textos.Where(Function(t) t.StartsWith("Z: ")).Select(Function(t) t.Substring(3)).ToList()
        Dim Dia = Textos.Where(Function(t) t.StartsWith("Dia: ")).Select(Function(t) t.Substring(5)).ToList()
        Assert.Equal({"R01", "R02", "R03", "R04", "R05", "R06", "R07"}, Z.Where(Function(l) l.StartsWith("R")).Select(Function(l) l.Substring(0, 3)).Distinct())
        Assert.Equal({"A2", "P2", "E2", "E3"}, Dia.Where(Function(l) Not l.StartsWith("R") AndAlso Not l.StartsWith("D")).Select(Function(l) l.Substring(0, 2)).Distinct())
        ' The reduction's net sales: the 20,00 of the day's receipts.
        Assert.Contains(Textos, Function(t) t.StartsWith("Totais: ") AndAlso t.EndsWith("VL_VENDA_LIQUIDA 20,00"))
        ' R03: one line per rate the printer totals, the first its rate 01 (18 %) with the 10,00 sold at it.
        Assert.Equal({"01T1800 0000000001000", "02T0700"}, Z.Where(Function(l) l.StartsWith("R03") AndAlso l.Substring(54, 1) = "T").Select(Function(l) Trim(l.Substring(52, 7)) & If(l.Substring(52, 2) = "01", " " & l.Substring(59, 13), "")))
        ' R05: each item's totalizer as the printer numbers it.
        Assert.Equal({"F1", "01T1800", "01T1800"}, Z.Where(Function(l) l.StartsWith("R05")).Select(Function(l) Trim(l.Substring(229, 7))))
        ' R07: the paid receipt's payment with its CCF; none for the cancelled one. A2: the 20,00 paid.
        Dim Ccf = Textos.Where(Function(t) t.StartsWith("CCF: ")).Select(Function(t) CInt(t.Split(" "c).Last().Split(","c)(0))).First()
        Assert.Equal({Format(Ccf, "000000000") & " 0000000002000"}, Z.Where(Function(l) l.StartsWith("R07")).Select(Function(l) l.Substring(55, 9) & " " & l.Substring(85, 13)))
        Assert.Single(Z, Function(l) l.StartsWith("A2"))
        Assert.EndsWith("000000002000", Z.Single(Function(l) l.StartsWith("A2")))
    End Sub

    ' One receipt of 10,00 sold and paid in cash.
    Private Shared Sub UmCupom(Principal As prj_PDV.frm_Principal)
        VendaCompletaTests.Ler(Principal, "7891234567895")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Try
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            VendaCompletaTests.Pagar(Principal, "1 - ", "10,00")
            VendaTests.AnotarLinhas("Fechado: ", "SELECT CD_STATUS FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
        Finally
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Cupom)
            Next
        End Try
    End Sub

    ' A till started again after a sale, its ConfigECF.txt as the sale left it: the grand total it
    ' recorded is the printer's, and the start goes on without the GT message. The file holds an
    ' empty line (an edit by hand), which the sale's rewrite keeps with every line after it.
    <Fact>
    Public Sub Modelo1_ReiniciaDepoisDeUmaVendaComOGTDaImpressora()
        Dim ConfigECF = Path.Combine(Path.GetDirectoryName(New Uri(GetType(EcfTests).Assembly.CodeBase).LocalPath), "ConfigECF.txt")
        Dim Linhas = File.ReadAllLines(Path.Combine(Path.GetDirectoryName(ConfigECF), "../../../../../db/ConfigECF.txt")).ToList()
        Linhas.Insert(Linhas.Count - 1, "")
        File.WriteAllLines(ConfigECF, Linhas)
        Try
            Dim Venda = NoCaixa(1, "BE030123456789012345", "UmCupom", True)
            Assert.Equal(Linhas.Skip(2), File.ReadAllLines(ConfigECF).Skip(2))
            Dim Reinicio = NoCaixa(1, "BE030123456789012345", "", True)
            Assert.Contains("Fechado: CD_STATUS 2,00", Venda)
            Assert.DoesNotContain(Venda.Concat(Reinicio), Function(t) t.StartsWith("VALOR DO GRANDE TOTAL"))
            Assert.Contains("Produto: PDV PRONTO.", Reinicio)
        Finally
            File.Copy(Path.Combine(Path.GetDirectoryName(New Uri(GetType(EcfTests).Assembly.CodeBase).LocalPath), "../../../../../db/ConfigECF.txt"),
                      Path.Combine(Path.GetDirectoryName(New Uri(GetType(EcfTests).Assembly.CodeBase).LocalPath), "ConfigECF.txt"), True)
        End Try
    End Sub

    ' The PAF-ECF settings (Cadastros, behind the PAF password): the report number changed and
    ' saved, then the window opened again; then a new configuration (Editar, Cancelar, typed, Salvar,
    ' as the window's hidden Novo leaves) saved with its own code and date, and deleted.
    Private Shared Sub ConfiguracaoPafEcf(Principal As Form)
        Dim Nova As String = ""
        Dim Senha = Sub(f As Form)
                        f.Controls.Find("txt_Senha", True).Single().Text = "#ECF!@"
                        CType(f.Controls.Find("cmd_Confirmar", True).Single(), Button).PerformClick()
                    End Sub
        Responder("frm_Autoriza_Credito", Senha)
        Responder("frm_Configuracao_PAFECF", Sub(f)
                                                 ClientesTests.Tecla(f, "Cd_Editar")
                                                 ClientesTests.Digitar(f, "txt_Nro_Laudo", "LAUDO0002")
                                                 ClientesTests.Digitar(f, "txt_Cod_MD5_Executavel", "0123456789ABCDEF0123456789ABCDEF")
                                                 ClientesTests.Digitar(f, "txt_Cod_MD5_Executaveis_PAF_ECF", "FEDCBA9876543210FEDCBA9876543210")
                                                 ClientesTests.Tecla(f, "Cd_Salvar")
                                                 ClientesTests.Tecla(f, "Cd_Sair")
                                             End Sub)
        Responder("frm_Autoriza_Credito", Senha)
        Responder("frm_Configuracao_PAFECF", Sub(f)
                                                 Programa.Anotar("Laudo: " & ClientesTests.Texto(f, "txt_Nro_Laudo"))
                                                 ClientesTests.Tecla(f, "Cd_Sair")
                                             End Sub)
        Responder("frm_Autoriza_Credito", Senha)
        Responder("frm_Configuracao_PAFECF", Sub(f)
                                                 ClientesTests.Tecla(f, "Cd_Editar")
                                                 ClientesTests.Tecla(f, "Cd_Cancelar")
                                                 For Each Campo In {({"txt_Nro_Laudo", "LAUDO0003"}), ({"txt_Nro_Arquivos", "1"}), ({"txt_VersaoER", "02.06"}), ({"txt_Cod_MD5_Executavel", "0123"}), ({"txt_Cod_MD5_Executaveis_PAF_ECF", "3210"})}
                                                     ClientesTests.Digitar(f, Campo(0), Campo(1))
                                                 Next
                                                 ClientesTests.Tecla(f, "Cd_Salvar")
                                                 Nova = ClientesTests.Texto(f, "lbl_Cod")
                                                 Programa.Anotar("Nova: " & IsDate(NotasTests.Botao(f, "lbl_DtCadastro").Text))
                                                 ClientesTests.Tecla(f, "Cd_Sair")
                                             End Sub)
        For Each Vez In {1, 2, 3}
            CType(VendaTests.Membro(Principal, "mnu_Cadastros_PAF_ECF"), ToolStripMenuItem).PerformClick()
        Next
        VendaTests.AnotarLinhas("Gravado: ", "SELECT DS_LAUDO FROM DBO.TBL_CONFIGURACOES_PAF_ECF WHERE CD_ID = 1")
        VendaTests.AnotarLinhas("Nova gravada: ", "SELECT DS_LAUDO, DT_CADASTRO IS NOT NULL AS X_DATA FROM DBO.TBL_CONFIGURACOES_PAF_ECF WHERE CD_ID > 1 AND CD_ID = " & Val(Nova))
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_CONFIGURACOES_PAF_ECF WHERE CD_ID > 1")
    End Sub

    ' Fiscal, Identificação do PAF-ECF: printed as a management report; the settings then restored.
    Private Shared Sub IdentificacaoPaf(Principal As Form)
        Try
            CType(VendaTests.Membro(Principal, "mnu_Fiscal_IdentificacaoPAF"), ToolStripMenuItem).PerformClick()
        Finally
            VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_PAF_ECF SET DS_LAUDO = 'LAUDO0001', DS_MD5 = NULL, DS_MD5_RETARGUARDA = NULL")
        End Try
    End Sub

    ' The SAT's network interface (on a SAT till, behind a user's password): the first saving of the
    ' branch's settings, which go to the SAT, then the window opened again on them.
    Private Shared Sub InterfaceRede(Principal As Form)
        Dim Senha = Sub(f As Form)
                        f.Controls.Find("txt_Usuario", True).Single().Text = "ADMIN"
                        f.Controls.Find("txt_Senha", True).Single().Text = "admin"
                        CType(f.Controls.Find("cmd_Confirmar", True).Single(), Button).PerformClick()
                    End Sub
        Responder("frm_Autoriza_Credito", Senha)
        Responder("frm_Interface_Rede", Sub(f)
                                            ClientesTests.Digitar(f, "txt_Empresa", "1")
                                            ClientesTests.Digitar(f, "txt_Filial", "1")
                                            ClientesTests.Digitar(f, "txt_EnderecoIP", "192.168.0.10")
                                            ClientesTests.Tecla(f, "Cd_Salvar")
                                            ClientesTests.Tecla(f, "Cd_Sair")
                                        End Sub)
        Responder("frm_Autoriza_Credito", Senha)
        Responder("frm_Interface_Rede", Sub(f)
                                            Programa.Anotar("IP: " & ClientesTests.Texto(f, "txt_EnderecoIP"))
                                            Programa.Anotar("Aguarde aberta: " & Application.OpenForms.Cast(Of Form).Any(Function(a) a.Name = "frm_Aguarde_Processamento"))
                                            ClientesTests.Tecla(f, "Cd_Sair")
                                        End Sub)
        Try
            For Each Vez In {1, 2}
                CType(VendaTests.Membro(Principal, "mnu_ConfiguracaoInterfaceRedeSATCFe"), ToolStripMenuItem).PerformClick()
            Next
            VendaTests.AnotarLinhas("Gravado: ", "SELECT CD_EMPRESA, CD_FILIAL, DS_IP_REDE FROM DBO.TBL_SAT_CONFIGURACOES_REDE")
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_SAT_CONFIGURACOES_REDE")
        End Try
    End Sub

    <Fact>
    Public Sub InterfaceRedeSat_SalvaTransmiteEReabre()
        Dim Textos = NoCaixa(11, "EMULADOR", "InterfaceRede")
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.Contains("não salvo"))
        ' Saved, handed to the SAT, and shown again.
        Assert.Contains("Gravado: CD_EMPRESA 1,00, CD_FILIAL 1,00, DS_IP_REDE 192.168.0.10", Textos)
        Assert.Contains(Textos, Function(t) t.Contains("Rede configurada com sucesso"))
        Assert.Contains("IP: 192.168.0.10", Textos)
        ' The saved settings loaded, the waiting window is gone.
        Assert.Contains("Aguarde aberta: False", Textos)
    End Sub

    ' A search window (frm_PesqPadrao_Tres_Colunas, frm_PesqFisco_WebServices…): searched, and the
    ' first row found chosen with Enter.
    Private Shared Sub PrimeiroAchado(f As Form)
        Dim Botao = f.GetType().GetProperty("btn_Pesquisar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(f)
        If TypeOf Botao Is ToolStripItem Then CType(Botao, ToolStripItem).PerformClick() Else CType(Botao, Button).PerformClick()
        Dim Grade = CType(f.Controls.Find("dgv_Pesquisa", True).Single(), DataGridView)
        Programa.Anotar("Achados: " & Grade.RowCount)
        Grade.CurrentCell = Grade.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grade, {New KeyEventArgs(Keys.Return)})
    End Sub

    ' A POS terminal registered (Cadastros, POS), then found again with the window's search.
    Private Shared Sub CadastroPos(Principal As Form)
        Responder("frmCadastroPOS", Sub(f)
                                        ClientesTests.Digitar(f, "txtNome", "POS CAIXA 1")
                                        ClientesTests.Digitar(f, "txtSerie", "SN0001")
                                        ClientesTests.Digitar(f, "txtFilial", "1")
                                        ClientesTests.Digitar(f, "txtMerchantID", "MERCHANT01")
                                        Programa.Sim.Add("Salvar Registro?")
                                        ClientesTests.Tecla(f, "Cd_Salvar")
                                        Programa.Sim.Clear()
                                        ClientesTests.Tecla(f, "Cd_Sair")
                                    End Sub)
        Responder("frmCadastroPOS", Sub(f)
                                        ClientesTests.Tecla(f, "Cd_Pesquisar")
                                        Programa.Anotar("POS: " & ClientesTests.Texto(f, "txtNome") & ", " & ClientesTests.Texto(f, "txtSerie") & ", " & ClientesTests.Texto(f, "txtMerchantID"))
                                        ClientesTests.Tecla(f, "Cd_Sair")
                                    End Sub)
        Responder("frm_PesqPadrao_Tres_Colunas", AddressOf PrimeiroAchado)
        Try
            For Each Vez In {1, 2}
                CType(VendaTests.Membro(Principal, "mnuCadastroPos"), ToolStripMenuItem).PerformClick()
            Next
            VendaTests.AnotarLinhas("Gravado: ", "SELECT DS_NOME, DS_SERIE, CD_FILIAL, DS_MERCHANTID, CD_USUARIO FROM DBO.TBL_POS")
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_POS")
        End Try
    End Sub

    <Fact>
    Public Sub CadastroPos_SalvaEReabrePelaPesquisa()
        Dim Textos = NoCaixa(1, "BE030123456789012345", "CadastroPos")
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("Gravado: DS_NOME POS CAIXA 1, DS_SERIE SN0001, CD_FILIAL 1,00, DS_MERCHANTID MERCHANT01, CD_USUARIO 1,00", Textos)
        Assert.Contains("POS: POS CAIXA 1, SN0001, MERCHANT01", Textos)
    End Sub

    ' The branch's tax web-service address (Cadastros, WebServices), then found again with the
    ' window's search.
    Private Shared Sub FiscoWebServices(Principal As Form)
        Responder("frm_Fisco_WebServices", Sub(f)
                                               ClientesTests.Digitar(f, "ed_Filial", "1")
                                               ClientesTests.Digitar(f, "txt_Endereco", "https://localhost/ws/reducaoz")
                                               ClientesTests.Tecla(f, "Cd_Salvar")
                                               ClientesTests.Tecla(f, "Cd_Sair")
                                           End Sub)
        Responder("frm_Fisco_WebServices", Sub(f)
                                               ClientesTests.Tecla(f, "Cd_Pesquisar")
                                               Programa.Anotar("WebService: " & ClientesTests.Texto(f, "ed_Filial") & ", " & ClientesTests.Texto(f, "txt_Endereco"))
                                               ClientesTests.Tecla(f, "Cd_Sair")
                                           End Sub)
        Responder("frm_PesqFisco_WebServices", AddressOf PrimeiroAchado)
        Try
            For Each Vez In {1, 2}
                CType(VendaTests.Membro(Principal, "mnu_Cadastros_WebServices_Estoque_RZ"), ToolStripMenuItem).PerformClick()
            Next
            VendaTests.AnotarLinhas("Gravado: ", "SELECT CD_EMPRESA, CD_FILIAL, DS_URL FROM DBO.TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE")
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE WHERE CD_FILIAL IS NOT NULL")
        End Try
    End Sub

    <Fact>
    Public Sub FiscoWebServices_SalvaEReabrePelaPesquisa()
        Dim Textos = NoCaixa(1, "BE030123456789012345", "FiscoWebServices")
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("Gravado: CD_EMPRESA 1,00, CD_FILIAL 1,00, DS_URL https://localhost/ws/reducaoz", Textos)
        Assert.Contains("WebService: 1, https://localhost/ws/reducaoz", Textos)
    End Sub

    ' The columns of the till's item grid (Outras Funções, Configurar Grid): one hidden and saved, then
    ' the window opened again.
    Private Shared Sub ConfigurarGrid(Principal As Form)
        Dim Coluna As String = Nothing
        Responder("frm_Usuarios_Configuracao_Grid", Sub(f)
                                                        Dim Grade = CType(f.Controls.Find("dgv_Pesquisa", True).Single(), DataGridView)
                                                        ' Row 1 (the order of the rows follows the updates of earlier loads).
                                                        Dim Fila = Grade.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("CD_ID").Value) = 1)
                                                        Coluna = CStr(Fila.Cells("CD_ID").Value)
                                                        ' The box unticked, as the grid commits it to the row it shows.
                                                        Dim Linha = CType(Fila.DataBoundItem, DataRowView)
                                                        If LinhaAberta Then Grade.CurrentCell = Fila.Cells("X_VISIVEL") : Linha.BeginEdit()
                                                        Linha("X_VISIVEL") = False
                                                        If Not LinhaAberta Then Linha.EndEdit()
                                                        CType(f.GetType().GetProperty("btn_Salvar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(f), ToolStripItem).PerformClick()
                                                    End Sub)
        Responder("frm_Usuarios_Configuracao_Grid", Sub(f)
                                                        Dim Grade = CType(f.Controls.Find("dgv_Pesquisa", True).Single(), DataGridView)
                                                        Dim Linha = Grade.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("CD_ID").Value) = Coluna)
                                                        Programa.Anotar("Visível: " & Coluna & " " & CStr(Linha.Cells("X_VISIVEL").Value))
                                                        f.Close()
                                                    End Sub)
        Try
            For Each Vez In {1, 2}
                CType(VendaTests.Membro(Principal, "mnu_Outras_Funcoes_Configurar_Grid"), ToolStripMenuItem).PerformClick()
            Next
            VendaTests.AnotarLinhas("Gravado: ", "SELECT CD_ID, X_VISIVEL FROM DBO.TBL_CONFIGURACOES_GRID WHERE CD_ID = " & Coluna)
            ' The till's item grid shows it so.
            Dim Nome As String = VendaTests.Banco().Execute("SELECT DS_COLUNA FROM DBO.TBL_CONFIGURACOES_GRID WHERE CD_ID = " & Coluna).Fields(0).Value
            Programa.Anotar("Na grade: " & Nome & " " & CType(VendaTests.Membro(Principal, "dgv_Produtos"), DataGridView).Columns(Nome).Visible)
        Finally
            If Coluna IsNot Nothing Then VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_GRID SET X_VISIVEL = 1 WHERE CD_ID = " & Coluna)
        End Try
    End Sub

    ' The same, the box's row still in edit (the user moved to another cell of it before saving).
    Private Shared LinhaAberta As Boolean
    Private Shared Sub ConfigurarGridLinhaAberta(Principal As Form)
        LinhaAberta = True
        Try
            ConfigurarGrid(Principal)
        Finally
            LinhaAberta = False
        End Try
    End Sub

    <Fact>
    Public Sub ConfigurarGrid_SalvaComALinhaEmEdicao()
        Dim Textos = NoCaixa(1, "BE030123456789012345", "ConfigurarGridLinhaAberta")
        Assert.Contains("Gravado: CD_ID 1,00, X_VISIVEL False", Textos)
    End Sub

    <Fact>
    Public Sub ConfigurarGrid_SalvaEReabre()
        Dim Textos = NoCaixa(1, "BE030123456789012345", "ConfigurarGrid")
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.StartsWith("Nenhum Registro"))
        Assert.Contains("Gravado: CD_ID 1,00, X_VISIVEL False", Textos)
        Assert.Contains("Visível: 1 False", Textos)
        Assert.Contains(Textos, Function(t) t.StartsWith("Na grade: ") AndAlso t.EndsWith(" False"))
    End Sub

    ' A receipt of 2 units and a DAV's item logged as its window saves it (2 x 12,50 less 1,00), then the day's
    ' PAF-ECF file asked for in Fiscal, Registros PAF-ECF.
    Private Shared Sub RegistrosPaf(Principal As prj_PDV.frm_Principal)
        VendaCompletaTests.Ler(Principal, "7891234567895", "2")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ORCAMENTOS (CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, DT_EMISSAO, CD_STATUS) VALUES (1, 1, 2, CURRENT_DATE, 1)")
        Dim Dav As Integer = VendaTests.Banco().Execute("SELECT MAX(CD_ORCAMENTO) FROM DBO.TBL_ORCAMENTOS").Fields(0).Value
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ORCAMENTOS_ITENS (CD_ORCAMENTO, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_DESCONTO, VL_TOTAL, NR_SITTRIBUTARIA_ECF, AL_ICMS, X_CANCELADO) VALUES (" & Dav & ", 1, 1, 'PRODUTO PADRAO', 'UN', 2, 12.5, 1, 24, 'T', 7, false)")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ORCAMENTOS_SERVICOS (CD_ORCAMENTO, CD_ITEM, CD_SERVICO, DS_SERVICO, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_DESCONTO, VL_TOTAL, AL_ISS, X_CANCELADO) VALUES (" & Dav & ", 2, 9, 'INSTALACAO', 'UN', 1, 30, 0, 30, 5, false)")
        Responder("frm_Registros_PAF_ECF", Sub(f)
                                               f.Controls.Find("txt_DtFinal", True).Single().Text = Today.ToString("dd/MM/yyyy")
                                               CType(f.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                                               f.Close()
                                           End Sub)
        Try
            GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Funcoes").GetMethod("Atualiza_Registro_D4").Invoke(Nothing, {CStr(Dav), "1", "ORCAMENTO_ITEM", False, 0})
            GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Funcoes").GetMethod("Atualiza_Registro_D4").Invoke(Nothing, {CStr(Dav), "2", "ORCAMENTO_SERVICO", False, 0})
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            VendaCompletaTests.Pagar(Principal, "1 - ", "20,00")
            CType(VendaTests.Membro(Principal, "mnu_Fiscal_Registros_PAFECF"), ToolStripMenuItem).PerformClick()
        Finally
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Cupom)
            Next
            ' The product's stock back as the seed has it.
            VendaTests.Banco().Execute("UPDATE DBO.TBL_MATERIAIS_ESTOQUE SET NR_ESTOQUE_DISPONIVEL = 100 WHERE CD_MATERIAL = 1")
            For Each Tabela In {"TBL_ORCAMENTOS_ITENS_LOG", "TBL_ORCAMENTOS_ITENS", "TBL_ORCAMENTOS_SERVICOS", "TBL_ORCAMENTOS"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_ORCAMENTO = " & Dav)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub RegistrosPafEcf_GeraOArquivoDoDia()
        Dim Textos = NoCaixa(1, "BE030123456789012345", "RegistrosPaf")
        ' The file is then opened with the program the system gives .txt files (Process.Start): this
        ' machine has none, which is the one error shown.
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Exceção: ") OrElse (t.StartsWith("Erro: ") AndAlso Not t.StartsWith("Erro: Access denied")))
        Dim Aviso = Textos.Single(Function(t) t.StartsWith("Arquivo gerado com sucesso."))
        Dim Registros = File.ReadAllLines(Aviso.Substring(Aviso.IndexOf("CAMINHO: ") + 9).Trim().Replace("\", "/")).Select(Function(l) l.TrimStart(ChrW(&HFEFF))).ToList()
        ' Payments, the products, their stock, the stock's date, the DAV, its item, the item's log, the receipt,
        ' its item and its payment.
        Assert.Equal({"A2", "P2", "E2", "E3", "D2", "D3", "D4", "R01", "R04", "R05", "R07"}, Registros.Select(Function(l) l.Substring(0, If(l.StartsWith("R"), 3, 2))).Distinct())
        ' The logged item: product 1, 2,000 UN at 12,50, 1,00 off, 24,00, taxed (T) at 7,00 %, not
        ' cancelled, the till's 3 and 2 decimal places, inserted; then the logged service 9, a service
        ' (S) at the ISS rate of 5,00 %.
        Assert.Equal({"1 0002000UN 00001250 00000100 00000000 00000000002400 T0700N32I", "9 0001000UN 00003000 00000000 00000000 00000000003000 S0500N32I"}, Registros.Where(Function(l) l.StartsWith("D4")).Select(Function(l) Trim(l.Substring(29, 14)) & " " & l.Substring(143, 18) & " " & l.Substring(161, 8) & " " & l.Substring(169, 8) & " " & l.Substring(177, 14) & " " & l.Substring(191)).OrderBy(Function(t) t))
        Assert.Equal({"T0700N32", "S0500N32"}, Registros.Where(Function(l) l.StartsWith("D3")).Select(Function(l) Right(l, 8)))
        ' The DAV's D2 ends with its customer's name and CPF/CNPJ, not the company's.
        Assert.Equal({"CONSUMIDOR FINAL".PadRight(40) & "00000000000".PadRight(14)}, Registros.Where(Function(l) l.StartsWith("D2")).Select(Function(l) Right(l, 54)))
        ' With no reduction nor balance in the period, the stock's date (E3) is the receipt's.
        Assert.Equal({Today.ToString("yyyyMMdd")}, Registros.Where(Function(l) l.StartsWith("E3")).Select(Function(l) l.Substring(70, 8)))
        Assert.Equal({"PRODUTO PADRAO"}, Registros.Where(Function(l) l.StartsWith("R05")).Select(Function(l) Trim(l.Substring(81, 100))))
        ' The 2 units sold left the product's stock of 100.
        Assert.Contains(Registros, Function(l) l.StartsWith("E2") AndAlso l.Contains("PRODUTO PADRAO") AndAlso l.EndsWith("+000098000"))
        ' Each printer's R01 ends with the developer, the PAF-ECF (no executable digest set here), the period and the ER-PAF-ECF version.
        Assert.All(Registros.Where(Function(l) l.StartsWith("R01")), Sub(l) Assert.Equal("11222333000181" & "MIVORIO SISTEMAS LTDA".PadRight(40) & "MIVORIO EMPRESARIAL PDV".PadRight(40) & "20.11.0.0".PadRight(42) & Today.ToString("yyyyMMdd") & Today.ToString("yyyyMMdd") & "0206", l.Substring(112)))
    End Sub

    ' The day's PAF-ECF file asked for while a register's source can't be read (the products' view
    ' renamed for the run): the register fails and the window does not say it was generated.
    Private Shared Sub RegistrosPafComFalha(Principal As Form)
        Dim Impressora = CInt(Variavel("Cd_Impressora"))
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV_REDUCAO_Z (CD_EMPRESA, CD_FILIAL, CD_IMPRESSORA, NR_SERIE, NR_CONTADOR_REDUCAO_Z, NR_CONTADOR_ORDEM_OPERACAO, DT_MOVIMENTO, DT_REDUCAO_Z, X_TRANSMITIDA, CD_USUARIO, DT_CADASTRO) " &
                        "VALUES (1, 1, " & Impressora & ", 'BE030123456789012345', 1, 1, CURRENT_DATE, CURRENT_DATE, 1, 1, CURRENT_DATE)")
        VendaTests.Banco().Execute("ALTER VIEW DBO.SEL_MATERIAIS RENAME TO SEL_MATERIAIS_FORA")
        Responder("frm_Registros_PAF_ECF", Sub(f)
                                               f.Controls.Find("txt_DtFinal", True).Single().Text = Today.ToString("dd/MM/yyyy")
                                               CType(f.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                                               f.Close()
                                           End Sub)
        Try
            CType(VendaTests.Membro(Principal, "mnu_Fiscal_Registros_PAFECF"), ToolStripMenuItem).PerformClick()
        Finally
            VendaTests.Banco().Execute("ALTER VIEW DBO.SEL_MATERIAIS_FORA RENAME TO SEL_MATERIAIS")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = " & Impressora)
        End Try
    End Sub

    <Fact>
    Public Sub RegistrosPafEcf_RegistroQueFalhaNaoDizSucesso()
        Dim Textos = NoCaixa(1, "BE030123456789012345", "RegistrosPafComFalha")
        Assert.Contains(Textos, Function(t) t.StartsWith("Erro: ") AndAlso t.Contains("sel_materiais"))
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Arquivo gerado com sucesso."))
    End Sub

    <Fact>
    Public Sub ConfiguracaoPafEcf_SalvaEReabreOLaudo()
        Dim Log As String = Path.Combine(Path.GetTempPath(), "prjPDV.Tests", "comandos.log")
        Dim Textos = NoCaixa(1, "BE030123456789012345", "ConfiguracaoPafEcf")
        ' The next start of the till prints them in the PAF identification.
        File.WriteAllText(Log, "")
        Dim Identificacao = NoCaixa(1, "BE030123456789012345", "IdentificacaoPaf")
        Assert.DoesNotContain(Textos.Concat(Identificacao), Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.Contains("não salvo"))
        Assert.Contains("Gravado: DS_LAUDO LAUDO0002", Textos)
        Assert.Contains("Laudo: LAUDO0002", Textos)
        Assert.Contains("Nova: True", Textos)
        Assert.Contains("Nova gravada: DS_LAUDO LAUDO0003, X_DATA True", Textos)
        Assert.Contains("NUMERO DO LAUDO: LAUDO0002", File.ReadAllText(Log))
        Assert.Contains("MD-5: 0123456789ABCDEF0123456789ABCDEF", File.ReadAllText(Log))
    End Sub

    ' Cadastros, PAF-ECF: the report number emptied while editing, the window closed and its saving
    ' asked for; the save stops on the empty number, and the window stays open on the edits.
    Private Shared Sub ConfiguracaoPafEcfSemLaudo(Principal As Form)
        Responder("frm_Autoriza_Credito", Sub(f)
                                              f.Controls.Find("txt_Senha", True).Single().Text = "#ECF!@"
                                              CType(f.Controls.Find("cmd_Confirmar", True).Single(), Button).PerformClick()
                                          End Sub)
        Dim Pergunta As String = ""
        Responder("frm_Configuracao_PAFECF", Sub(f)
                                                 ClientesTests.Tecla(f, "Cd_Editar")
                                                 ClientesTests.Digitar(f, "txt_Nro_Laudo", "")
                                                 Pergunta = f.Text & " não salvo." & vbCr & "Salvar Registro?"
                                                 Programa.Sim.Add(Pergunta)
                                                 Dim Fechar As New FormClosingEventArgs(CloseReason.UserClosing, False)
                                                 GetType(Form).GetMethod("OnFormClosing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {Fechar})
                                                 Programa.Sim.Remove(Pergunta)
                                                 Programa.Anotar("Fechamento cancelado: " & Fechar.Cancel)
                                                 ' Then left without saving.
                                                 Programa.Nao.Add(Pergunta)
                                                 ClientesTests.Tecla(f, "Cd_Sair")
                                             End Sub)
        CType(VendaTests.Membro(Principal, "mnu_Cadastros_PAF_ECF"), ToolStripMenuItem).PerformClick()
        Programa.Nao.Remove(Pergunta)
        VendaTests.AnotarLinhas("Gravado: ", "SELECT DS_LAUDO FROM DBO.TBL_CONFIGURACOES_PAF_ECF WHERE CD_ID = 1")
    End Sub

    <Fact>
    Public Sub ConfiguracaoPafEcf_SalvarAoFecharSemLaudoNaoFechaAJanela()
        Dim Textos = NoCaixa(1, "BE030123456789012345", "ConfiguracaoPafEcfSemLaudo")
        Assert.Contains("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", Textos)
        Assert.Contains("Fechamento cancelado: True", Textos)
        Assert.Contains("Gravado: DS_LAUDO LAUDO0001", Textos)
    End Sub

    ' Fiscal, Gerenciamento Bloco X, Log Redução Z: the printer's reductions of the day, a status chosen.
    Private Shared Sub LogReducaoZ(Principal As Form)
        Dim Impressora = CInt(Variavel("Cd_Impressora"))
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV_REDUCAO_Z (CD_EMPRESA, CD_FILIAL, CD_IMPRESSORA, NR_SERIE, NR_CONTADOR_REDUCAO_Z, NR_CONTADOR_ORDEM_OPERACAO, DT_MOVIMENTO, DT_REDUCAO_Z, X_TRANSMITIDA, CD_USUARIO, DT_CADASTRO) " &
                        "VALUES (1, 1, " & Impressora & ", 'BE030123456789012345', 7, 9, CURRENT_DATE, CURRENT_DATE, 0, 1, CURRENT_DATE)")
        Responder("frmLogReducaoZ", Sub(f)
                                        ClientesTests.Digitar(f, "txtDtReducaoZInicial", Today.ToString("dd/MM/yyyy"))
                                        ClientesTests.Digitar(f, "txtDtReducaoZFinal", Today.ToString("dd/MM/yyyy"))
                                        CType(f.Controls.Find("cmbStatus", True).Single(), ComboBox).SelectedItem = "Todas"
                                        ' Each visible cell as the grid shows it, in the columns' order on screen.
                                        For Each Linha As DataGridViewRow In CType(f.Controls.Find("dgvLogReducaoZ", True).Single(), DataGridView).Rows
                                            Programa.Anotar("Redução: " & String.Join(" | ", From C As DataGridViewCell In Linha.Cells Where C.Visible Order By C.OwningColumn.DisplayIndex Select C.FormattedValue))
                                        Next
                                        f.Close()
                                    End Sub)
        Try
            CType(VendaTests.Membro(Principal, "LogReduçaoZToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = " & Impressora)
        End Try
    End Sub

    <Fact>
    Public Sub LogReducaoZ_ListaAsReducoesDaImpressora()
        Dim Textos = NoCaixa(1, "BE030123456789012345", "LogReducaoZ")
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        ' Lançamento, Data Redução, Impressora, Status, the Transmitir button and an empty Log.
        Assert.Single(Textos, Function(t) Text.RegularExpressions.Regex.IsMatch(t, "^Redução: \d+ \| " & Today.ToString("dd/MM/yyyy") & " \| \d+ \| Pendente \| Transmitir \| $"))
    End Sub

    ' Fiscal, Arq. MF: the fiscal memory's file, downloaded by the printer's DLL into the working
    ' folder (the exe's, as ./start.sh starts it).
    Private Shared Sub ArquivoMF(Principal As Form)
        Dim Antes = Environment.CurrentDirectory
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Responder("frm_Arquivo_MF", Sub(f)
                                        CType(f.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                                        f.Close()
                                    End Sub)
        Try
            CType(VendaTests.Membro(Principal, "mnu_Fiscal_ARQUIVO_LMF"), ToolStripMenuItem).PerformClick()
        Finally
            Environment.CurrentDirectory = Antes
        End Try
    End Sub

    <Fact>
    Public Sub ArquivoMF_GeraOArquivoDaMemoriaFiscal()
        Dim Textos = NoCaixa(1, "BE030123456789012345", "ArquivoMF")
        Dim Aviso = Textos.Single(Function(t) t.StartsWith("ARQUIVO GERADO COM SUCESSO!"))
        Assert.True(File.Exists(Aviso.Substring(Aviso.IndexOf("CAMINHO: ") + 9).Trim().Replace("\", "/")))
    End Sub

End Class

''' <summary>
''' A receipt that the model-10 printer refuses to close: the printer was told of an item surcharge
''' that the till never recorded, so the till's payment falls short of the printer's total. The
''' printer's message is shown and the receipt stays open and payable; so does a payment that the
''' printer refuses. A sale discount under 1,00 reaches the printer. In a process of its own, as the
''' printer's day is EcfTests' one reduction.
''' </summary>
Public Class FechamentoRecusadoTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Shared Sub Recusado(Principal As prj_PDV.frm_Principal)
        VendaCompletaTests.Ler(Principal, "7891234567895")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Dim Linha = "SELECT CD_STATUS, (SELECT COUNT(*) FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS F WHERE F.CD_PDV = P.CD_PDV) AS PAGAMENTOS FROM DBO.TBL_PDV P WHERE CD_PDV = " & Cupom
        Try
            GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Pririro_ECF").GetMethod("Pririro_FI_AcrescimoDescontoItemMFD").Invoke(Nothing, {"1", "A", "$", "1,00"})
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            VendaCompletaTests.Pagar(Principal, "1 - ", "10,00")
            VendaTests.AnotarLinhas("Recusado: ", Linha)
            VendaCompletaTests.Pagar(Principal, "1 - ", "1,00")
            VendaTests.AnotarLinhas("Fechado: ", Linha)
        Finally
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Cupom)
            Next
        End Try
    End Sub

    ' A receipt of 15,00 (three of 5,00) with 0,30 % of surcharge on its item (Ctrl+A), which the
    ' printer charges as 0,05; at the closing the credit form, never programmed on the printer, is
    ' refused after its instalments are made; then 20,00 in cash closes it.
    Private Shared Sub PagamentoRecusado(Principal As prj_PDV.frm_Principal)
        File.Delete("bemafi32.log")
        VendaCompletaTests.Ler(Principal, "7891234567901", "3")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Dim Linha = "SELECT CD_STATUS, CAST(VL_TOTAL_CUPOM AS VARCHAR) AS VL_TOTAL_CUPOM, CAST(VL_TROCO AS VARCHAR) AS VL_TROCO, (SELECT CAST(VL_ACRESCIMO_ITEM AS VARCHAR) FROM DBO.TBL_PDV_ITENS I WHERE I.CD_PDV = P.CD_PDV) AS VL_ACRESCIMO_ITEM, " &
                    "(SELECT COUNT(*) FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS F WHERE F.CD_PDV = P.CD_PDV) AS PAGAMENTOS, (SELECT COUNT(*) FROM DBO.TBL_PDV_PARCELAS F WHERE F.CD_PDV = P.CD_PDV) AS PARCELAS FROM DBO.TBL_PDV P WHERE CD_PDV = " & Cupom
        Try
            EcfTests.Responder("frm_Descontos_Acrescimo_Item", Sub(f)
                                                                  f.Controls.Find("txt_NrItem", True).Single().Text = "1"
                                                                  CType(f.Controls.Find("X_DescPercentual", True).Single(), RadioButton).Checked = True
                                                                  f.Controls.Find("txt_Desconto", True).Single().Text = "0,30"
                                                                  CType(f.Controls.Find("Cmd_Confirmar", True).Single(), Button).PerformClick()
                                                              End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.Control Or Keys.A)
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            ClientesTests.NaJanela("frm_Financeiro_Forma_Pagamento_Parcelas", Sub(f) ClientesTests.Menu(f, "btn_GerarParcelas"))
            VendaCompletaTests.Pagar(Principal, "3 - ", "15,05")
            VendaTests.AnotarLinhas("Recusado: ", Linha)
            Programa.Anotar("Formas: " & CType(VendaTests.Membro(Principal, "cmb_FormaPagamento"), ComboBox).Enabled & ", parcelas '" & VendaTests.Membro(Principal, "st_Parcelas_PDV").Text & "'")
            VendaCompletaTests.Pagar(Principal, "1 - ", "20,00")
            VendaTests.AnotarLinhas("Fechado: ", Linha)
            For Each Texto In File.ReadAllLines("bemafi32.log")
                Programa.Anotar("DLL: " & Texto)
            Next
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & Cupom & ")")
            For Each Tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER", "TBL_PDV_PARCELAS", "TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Cupom)
            Next
        End Try
    End Sub

    ' The refused payment is not counted and its instalments are gone; the receipt stays payable and
    ' closes in cash with what the printer charged.
    <Fact>
    Public Sub Modelo10_PagamentoRecusadoNaoContaEAcrescimoDoItemFicaComoCobrado()
        Dim Textos = EcfTests.NoCaixa(10, "PRIRIRO0000000000001", "FechamentoRecusadoTests.PagamentoRecusado")
        Assert.Contains("FORMA DE PAGAMENTO NÃO PROGRAMADA", Textos)
        Assert.Equal({"Recusado: CD_STATUS 1,00, VL_TOTAL_CUPOM 15.0000, VL_TROCO , VL_ACRESCIMO_ITEM 0.0500, PAGAMENTOS 0,00, PARCELAS 0,00",
                      "Fechado: CD_STATUS 2,00, VL_TOTAL_CUPOM 15.0500, VL_TROCO 4.9500, VL_ACRESCIMO_ITEM 0.0500, PAGAMENTOS 1,00, PARCELAS 0,00"}, Textos.Where(Function(t) t.StartsWith("Recusado: ") OrElse t.StartsWith("Fechado: ")))
        Assert.Contains("DLL: AcrescimoDescontoItemMFD A 1 5", Textos)
        Assert.Contains("DLL: EfetuaFormaPagamento recusado: CREDIARIO nao programada", Textos)
        ' With its instalments gone the form box takes another form at once.
        Assert.Contains("Formas: True, parcelas ''", Textos)
        ' The closing, started with the refused payment, is not started again with the next one.
        Assert.Single(Textos, Function(t) t.StartsWith("DLL: IniciaFechamentoCupom"))
        Assert.Contains("DLL: TerminaFechamentoCupom  (total 1505, troco 495)", Textos)
    End Sub

    ' A receipt of 18,50 (three of 4,50 and one of 5,00) with 3 % off its subtotal (Ctrl+F4),
    ' paid with 20,00 in cash.
    Private Shared Sub DescontoNoSubtotal(Principal As prj_PDV.frm_Principal)
        File.Delete("bemafi32.log")
        VendaCompletaTests.Ler(Principal, "7891234567925", "3")
        VendaCompletaTests.Ler(Principal, "7891234567901")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Try
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            EcfTests.Responder("frm_Descontos", Sub(f)
                                                   CType(f.Controls.Find("X_DescPercentual", True).Single(), RadioButton).Checked = True
                                                   f.Controls.Find("txt_Desconto", True).Single().Text = "3"
                                                   CType(f.Controls.Find("btn_Confirmar", True).Single(), Button).PerformClick()
                                               End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.Control Or Keys.F4)
            VendaCompletaTests.Pagar(Principal, "1 - ", "20,00")
            VendaTests.AnotarLinhas("Cupom: ", "SELECT CD_STATUS, VL_DESCONTO, VL_TOTAL_CUPOM, VL_TROCO FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
            For Each Texto In File.ReadAllLines("bemafi32.log")
                Programa.Anotar("DLL: " & Texto)
            Next
        Finally
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Cupom)
            Next
        End Try
    End Sub

    ' A sale discount under 1,00 reaches the printer, which charges the total the till stored.
    <Fact>
    Public Sub Modelo10_DescontoNoSubtotalMenorQueUmChegaAImpressora()
        Dim Textos = EcfTests.NoCaixa(10, "PRIRIRO0000000000001", "FechamentoRecusadoTests.DescontoNoSubtotal")
        Assert.Contains("Cupom: CD_STATUS 2,00, VL_DESCONTO 0,55, VL_TOTAL_CUPOM 17,95, VL_TROCO 2,05", Textos)
        Assert.Contains("DLL: IniciaFechamentoCupom D 0,55", Textos)
        Assert.Contains("DLL: TerminaFechamentoCupom  (total 1795, troco 205)", Textos)
    End Sub

    <Fact>
    Public Sub Modelo10_CupomQueAImpressoraNaoFechaFicaAPagar()
        Dim Textos = EcfTests.NoCaixa(10, "PRIRIRO0000000000001", "FechamentoRecusadoTests.Recusado")
        Assert.Contains("FORMA DE PAGAMENTO ABERTA", Textos)
        Assert.Contains("Recusado: CD_STATUS 1,00, PAGAMENTOS 0,00", Textos)
        ' A second payment reaches the printer's total: the receipt closes with both payments.
        Assert.Contains("Fechado: CD_STATUS 2,00, PAGAMENTOS 2,00", Textos)
    End Sub
End Class

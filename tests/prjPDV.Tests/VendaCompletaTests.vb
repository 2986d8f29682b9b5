Imports System.Reflection
Imports Xunit

''' <summary>
''' The whole sale on the NFC-e till, begun behind the licence check as VendaTests does, with the
''' keys and dialogs the operator uses: three items read by bar code (the second with quantity 2),
''' an item discount (Ctrl+D), the third item cancelled (F4), the customer's CPF (Shift+I), the
''' closing (F5) with a total discount (Ctrl+F4), a card payment the TEF refuses (the dedicated TEF
''' set as a granted licence sets it) and then cash. The dialogs are answered as they open.
''' </summary>
Public Class VendaCompletaTests
    Implements IClassFixture(Of ImpressoraNoStandIn), IClassFixture(Of CertificadoNoUsuario)

    Private Shared ReadOnly Respostas As New Dictionary(Of String, Action(Of Form))
    Private Shared Relogio As Timer
    Private Shared ReadOnly Respondidas As New Dictionary(Of Form, Integer)
    Private Shared ReadOnly Vistas As New Dictionary(Of Form, Integer)

    Private Shared Function Incrementar(f As Form) As Integer
        Vistas(f) += 1
        Return Vistas(f)
    End Function

    ' A dialog the program opens modally is answered on the message loop it runs.
    Private Shared Sub Responder(Nome As String, Resposta As Action(Of Form))
        Respostas(Nome) = Resposta
        If Relogio IsNot Nothing Then Return
        Relogio = New Timer With {.Interval = 50}
        AddHandler Relogio.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                         Dim r As Action(Of Form) = Nothing
                                         If f.Visible AndAlso Respostas.TryGetValue(f.Name, r) AndAlso Vistas.ContainsKey(f) AndAlso Incrementar(f) > 10 AndAlso
                                             Not New Diagnostics.StackTrace().GetFrames().Any(Function(q) q.GetMethod().Name = f.Name & "_Load") Then
                                             ' Answered once its load (which lets messages through) is over.
                                             Respostas.Remove(f.Name)
                                             Respondidas(f) = 0
                                             ' Posted, so that the answer runs on the dialog's loop and not inside the timer.
                                             Dim Dialogo = f
                                             f.BeginInvoke(New MethodInvoker(Sub()
                                                                                 Try
                                                                                     r(Dialogo)
                                                                                 Catch ex As Exception
                                                                                     Programa.Anotar("Exceção: " & ex.ToString())
                                                                                 End Try
                                                                             End Sub))
                                         ElseIf f.Visible AndAlso Respostas.ContainsKey(f.Name) AndAlso Not Vistas.ContainsKey(f) Then
                                             Vistas(f) = 0
                                         ElseIf f.Visible AndAlso Respondidas.ContainsKey(f) Then
                                             ' A dialog that stays open once answered refused the answer.
                                             Respondidas(f) += 1
                                             If Respondidas(f) > 40 Then
                                                 Respondidas.Remove(f)
                                                 Programa.Anotar("Ficou aberta: " & f.Name)
                                                 f.Dispose()
                                             End If
                                         End If
                                     Next
                                 End Sub
        Relogio.Start()
    End Sub

    Private Shared Function Campo(Of T As Control)(f As Form, Nome As String) As T
        Return CType(f.Controls.Find(Nome, True).Single(), T)
    End Function

    ' The main window, shown here while frm_Logon is still the modal window of the run, is the
    ' operator's window.
    Friend Shared Sub Pressionar(Principal As prj_PDV.frm_Principal, Tecla As Keys)
        VendaTests.Tecla(Principal, New KeyEventArgs(Tecla))
    End Sub

    Friend Shared Sub Ler(Principal As prj_PDV.frm_Principal, Codigo As String, Optional Quantidade As String = "1")
        CType(VendaTests.Membro(Principal, "txt_NrQuantidade"), TextBox).Text = Quantidade
        CType(VendaTests.Membro(Principal, "txt_Codigo_Barra"), TextBox).Text = Codigo
        GetType(prj_PDV.frm_Principal).GetMethod("txt_Codigo_Barra_KeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(Principal, {VendaTests.Membro(Principal, "txt_Codigo_Barra"), New KeyPressEventArgs(ChrW(Keys.Enter))})
    End Sub

    Friend Shared Sub Pagar(Principal As prj_PDV.frm_Principal, Forma As String, Valor As String)
        Dim Formas = CType(VendaTests.Membro(Principal, "cmb_FormaPagamento"), ComboBox)
        Formas.SelectedIndex = Formas.Items.Cast(Of Object).ToList().FindIndex(Function(i) CStr(i).StartsWith(Forma))
        Dim Valor_Pagar = CType(VendaTests.Membro(Principal, "txt_VlPagar"), TextBox)
        Valor_Pagar.Text = Valor
        VendaTests.Tecla(Valor_Pagar, New KeyPressEventArgs(ChrW(Keys.Enter)))
    End Sub

    Private Shared Sub VenderNaNFCe(Logon As Form)
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        Ler(Principal, "7891234567895")
        Ler(Principal, "7891234567901", "2")
        Ler(Principal, "7891234567895")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Programa.Anotar("Cupom: " & Cupom)
        If Not IsNumeric(Cupom) Then Return
        Try
            Responder("frm_Descontos_Acrescimo_Item", Sub(f)
                                                         Campo(Of TextBox)(f, "txt_NrItem").Text = "1"
                                                         Campo(Of RadioButton)(f, "X_DescValor").Checked = True
                                                         Campo(Of TextBox)(f, "txt_Desconto").Text = "1,00"
                                                         Campo(Of Button)(f, "Cmd_Confirmar").PerformClick()
                                                     End Sub)
            Pressionar(Principal, (Keys.Control Or Keys.D))
            Responder("frm_Cancelar_Item", Sub(f)
                                              Campo(Of TextBox)(f, "txt_NrItem").Text = "3"
                                              Campo(Of Button)(f, "btn_Confirmar").PerformClick()
                                          End Sub)
            Pressionar(Principal, (Keys.F4))
            Responder("frm_Informar_CPF", Sub(f)
                                             ' Typed and left (Enter goes to Confirmar): the CPF isn't registered, the question
                                             ' to register it, answered No, comes once and shows the name and address.
                                             Campo(Of TextBox)(f, "txt_NrCNPJ").Focus()
                                             Campo(Of TextBox)(f, "txt_NrCNPJ").Text = "52998224725"
                                             Campo(Of Button)(f, "btn_Confirmar").Focus()
                                             Campo(Of TextBox)(f, "txt_Nome").Focus()
                                             Campo(Of TextBox)(f, "txt_Endereco").Focus()
                                             Campo(Of TextBox)(f, "txt_Nome").Text = "JOSE DA SILVA"
                                             Campo(Of TextBox)(f, "txt_Endereco").Text = "RUA DAS FLORES 10"
                                             Campo(Of Button)(f, "btn_Confirmar").PerformClick()
                                         End Sub)
            Pressionar(Principal, (Keys.Shift Or Keys.I))
            Pressionar(Principal, (Keys.F5))
            Responder("frm_Descontos", Sub(f)
                                          Campo(Of RadioButton)(f, "X_DescValor").Checked = True
                                          Campo(Of TextBox)(f, "txt_Desconto").Text = "2,00"
                                          Campo(Of Button)(f, "btn_Confirmar").PerformClick()
                                      End Sub)
            Pressionar(Principal, (Keys.Control Or Keys.F4))
            Programa.Anotar("A pagar: " & CType(VendaTests.Membro(Principal, "txt_VlPagar"), TextBox).Text)
            ' The dedicated TEF module, as a granted licence sets it.
            GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_TEF_Dedicado").SetValue(Nothing, "True")
            Pagar(Principal, "2 - ", CType(VendaTests.Membro(Principal, "txt_VlPagar"), TextBox).Text)
            VendaTests.AnotarLinhas("Após cartão: ", "SELECT CD_STATUS FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
            ' On a SAT till the closed receipt's CF-e is sent, and its DANFE printed as set.
            Responder("frm_SATCFe_Transmitir", Sub(f) Campo(Of Button)(f, "btn_Transmitir").PerformClick())
            Responder("frm_Configuracoes_Impressao", Sub(f) Campo(Of Button)(f, "btn_Imprimir").PerformClick())
            Pagar(Principal, "1 - ", "50,00")
            VendaTests.AnotarLinhas("Item: ", "SELECT CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_TOTAL, VL_DESCONTO_ITEM, X_CANCELADO FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & Cupom & " ORDER BY CD_ITEM")
            VendaTests.AnotarLinhas("Fechado: ", "SELECT CD_STATUS, VL_DESCONTO, VL_TOTAL_CUPOM, VL_TROCO, NR_ITENS, NR_CPFCNPJ, X_INFORMOU_CPFCNPJ_CUPOM, NR_TIPO_NFE FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
            VendaTests.AnotarLinhas("Pago: ", "SELECT CD_FORMA_PAGAMENTO, VL_PAGAMENTO, VL_TROCO FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS WHERE CD_PDV = " & Cupom)
            VendaTests.AnotarLinhas("DANFE: ", "SELECT COUNT(*) AS ITENS, SUM(VL_TOTAL) AS TOTAL FROM DBO.TMP_NFE_DANFE_PRODUTOS_SERVICOS WHERE CD_LANCAMENTO = " & Cupom)
            ' The NFC-e issued (in contingency): its totals, buyer, series and time.
            VendaTests.AnotarLinhas("NFC-e: ", "SELECT substring(IM_XML from '<serie>([^<]*)</serie>') AS NR_SERIE, substring(IM_XML from '<dest>.*</dest>') AS DS_DEST, " &
                                    "substring(IM_XML from '<vDesc>([^<]*)</vDesc><vII>') AS VL_DESC, substring(IM_XML from '<vNF>([^<]*)</vNF>') AS VL_NF, substring(IM_XML from '<vTroco>([^<]*)</vTroco>') AS VL_TROCO, " &
                                    "substring(IM_XML from '<dhEmi>([^<]{19})') = to_char(HR_CUPOM_FISCAL, 'YYYY-MM-DD""T""HH24:MI:SS') AND HR_CUPOM_FISCAL <> DATE_TRUNC('day', HR_CUPOM_FISCAL) AS X_HORA FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
            VendaTests.AnotarLinhas("Cabeçalho: ", "SELECT D.DS_CLIENTE, D.DS_ENDERECO_CLIENTE, D.NR_SERIE_DANFE, D.VL_PRODUTOS, D.VL_DESCONTO, D.VL_TOTAL, D.NR_DOCUMENTO = P.NR_CUPOM_FISCAL AND P.NR_CUPOM_FISCAL > 0 AS X_NUMERO FROM DBO.TMP_NFE_DANFE D JOIN DBO.TBL_PDV P ON P.CD_PDV = D.CD_LANCAMENTO WHERE D.CD_LANCAMENTO = " & Cupom)
            VendaTests.AnotarLinhas("SAT: ", "SELECT NR_CUPOM_FISCAL, CD_STATUS_NFE_RETORNO, LEFT(NR_CHAVE_NFE, 5) AS CHAVE, LENGTH(NR_CHAVE_NFE) AS TAMANHO, " &
                                    "POSITION('<dest><CPF>52998224725</CPF><xNome>JOSE DA SILVA</xNome></dest>' IN IM_XML) > 0 AS CPF_NOME, " &
                                    "POSITION('<vDescSubtot>2.00</vDescSubtot>' IN IM_XML) > 0 AS DESCONTO FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
            VendaTests.AnotarLinhas("DANFE SAT: ", "SELECT COUNT(*) AS ITENS, SUM(VL_TOTAL) AS TOTAL FROM DBO.TMP_SAT_DANFE_PRODUTOS_SERVICOS WHERE CD_LANCAMENTO = " & Cupom)
        Finally
            GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_TEF_Dedicado").SetValue(Nothing, "")
            Relogio?.Dispose()
            Relogio = Nothing
            Respostas.Clear()
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Cupom)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub NFCe_DescontosCancelamentoCpfCartaoRecusadoEDinheiro()
        Dim Textos = Programa.Executar(AddressOf VenderNaNFCe)
        Respondidas.Clear()
        Vistas.Clear()
        Dim Erros = Textos.Where(Function(t) t.StartsWith("Erro: "))
        Assert.True(Not Erros.Any(), String.Join(vbLf, Erros))
        ' The item discount (1,00 on item 1) and the cancelled item 3 (deleted on an NFC-e till, the
        ' others renumbered); the CPF kept; 19,00 less the total discount of 2,00 is 17,00.
        Assert.Equal({"Item: CD_ITEM 1,00, CD_MATERIAL 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00, VL_DESCONTO_ITEM 1,00, X_CANCELADO False",
                      "Item: CD_ITEM 2,00, CD_MATERIAL 2,00, NR_QUANTIDADE 2,00, VL_TOTAL 10,00, VL_DESCONTO_ITEM 0,00, X_CANCELADO False"}, Textos.Where(Function(t) t.StartsWith("Item: ")))
        Assert.Contains("Confirma Cancelamento do Item 3 ?", Textos)
        Assert.Single(Textos.Where(Function(t) t.StartsWith("NENHUM CLIENTE ENCONTRADO")))
        Assert.Contains("A pagar: 17,00", Textos)
        ' The card the TEF refused leaves the receipt open (status 1); cash then closes it.
        Assert.Contains("Após cartão: CD_STATUS 1,00", Textos)
        Assert.Equal({"Fechado: CD_STATUS 2,00, VL_DESCONTO 2,00, VL_TOTAL_CUPOM 17,00, VL_TROCO 33,00, NR_ITENS 2,00, NR_CPFCNPJ 529.982.247-25, X_INFORMOU_CPFCNPJ_CUPOM True, NR_TIPO_NFE 9,00",
                      "Pago: CD_FORMA_PAGAMENTO 1,00, VL_PAGAMENTO 50,00, VL_TROCO 33,00",
                      "DANFE: ITENS 2,00, TOTAL 20,00"}, Textos.Where(Function(t) t.StartsWith("Fechado: ") OrElse t.StartsWith("Pago: ") OrElse t.StartsWith("DANFE: ")))
        ' The DANFE's header: the name typed with the CPF, the items' total and the NFC-e's number.
        Assert.Contains("Cabeçalho: DS_CLIENTE JOSE DA SILVA, DS_ENDERECO_CLIENTE RUA DAS FLORES 10, NR_SERIE_DANFE 1, VL_PRODUTOS 20,00, VL_DESCONTO 3,00, VL_TOTAL 17,00, X_NUMERO True", Textos)
        ' Its NFC-e: series 1 (not the series' code 2), the buyer with the name, both discounts, what was paid and the sale's time.
        Assert.Contains("NFC-e: NR_SERIE 1, DS_DEST <dest><CPF>52998224725</CPF><xNome>JOSE DA SILVA</xNome><indIEDest>9</indIEDest></dest>, VL_DESC 3.00, VL_NF 17.00, VL_TROCO 33.00, X_HORA True", Textos)
    End Sub

    ' An open receipt: its payment panel (F5) left with Esc, back at the items, the same product sold
    ' again on a second line, and the receipt then cancelled with F6, the cancelling authorised by a user who may
    ' (frm_Autoriza_Credito): the receipt is cancelled (status 4), its stock returned and hashed, and the till is free again.
    Private Shared Sub CancelarCupom(Logon As Form)
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        Const Estoque As String = "SELECT CD_MATERIAL, NR_ESTOQUE_DISPONIVEL FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL IN (1, 2) ORDER BY CD_MATERIAL"
        VendaTests.AnotarLinhas("Antes: ", Estoque)
        Ler(Principal, "7891234567895")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Programa.Anotar("Cupom: " & Cupom)
        If Not IsNumeric(Cupom) Then Return
        Try
            Pressionar(Principal, Keys.F5)
            Programa.Anotar("Pagamento: " & CType(VendaTests.Membro(Principal, "pnl_Dados_Produto"), Control).Enabled)
            ' The customer's box, where the panel put the focus, emptied before the panel is left.
            CType(VendaTests.Membro(Principal, "txt_Cliente"), Control).Text = ""
            Pressionar(Principal, Keys.Escape)
            Programa.Anotar("Itens: " & CType(VendaTests.Membro(Principal, "pnl_Dados_Produto"), Control).Enabled)
            Ler(Principal, "7891234567895")
            VendaTests.AnotarLinhas("Aberto: ", "SELECT CD_STATUS, VL_TOTAL_CUPOM, (SELECT COUNT(*) FROM DBO.TBL_PDV_ITENS I WHERE I.CD_PDV = P.CD_PDV) AS ITENS FROM DBO.TBL_PDV P WHERE CD_PDV = " & Cupom)
            Responder("frm_Autoriza_Credito", Sub(f)
                                                 Campo(Of TextBox)(f, "txt_Usuario").Text = "ADMIN"
                                                 Campo(Of TextBox)(f, "txt_Senha").Text = "admin"
                                                 Campo(Of Button)(f, "cmd_Confirmar").PerformClick()
                                             End Sub)
            Pressionar(Principal, Keys.F6)
            VendaTests.AnotarLinhas("Cancelado: ", "SELECT CD_STATUS, CD_USUARIO_CANCELOU FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
            ' The branch's stock as it was before the receipt.
            VendaTests.AnotarLinhas("Estoque: ", Estoque)
            ' The product's stock row holds the hash that the PAF-ECF check computes for it (none is empty).
            Programa.Anotar("Hash alterado: " & String.Join(", ", Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_MATERIAL",
                            "SELECT * FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL = 1", VendaTests.Banco())))
            Programa.Anotar("Caixa: " & VendaTests.Membro(Principal, "st_PDV").Text & " " & VendaTests.Membro(Principal, "lbl_Produto").Text)
        Finally
            Relogio?.Dispose()
            Relogio = Nothing
            Respostas.Clear()
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Cupom)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub NFCe_EscVoltaAosItensEF6CancelaCupom()
        Dim Textos = Programa.Executar(AddressOf CancelarCupom)
        Respondidas.Clear()
        Vistas.Clear()
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse (t.StartsWith("Exceção: ") AndAlso Not t.Contains("ToolStripDropDown.OnHandleCreated"))), String.Join(vbLf, Textos))
        Assert.Contains("Pagamento: False", Textos)
        Assert.Contains("Itens: True", Textos)
        ' The customer's code is asked for only while the panel is in use.
        Assert.DoesNotContain("CÓDIGO DO CLIENTE É OBRIGATÓRIO.", Textos)
        Assert.Contains("Aberto: CD_STATUS 1,00, VL_TOTAL_CUPOM 20,00, ITENS 2,00", Textos)
        Assert.Contains("Cancelado: CD_STATUS 4,00, CD_USUARIO_CANCELOU 1,00", Textos)
        Assert.Contains("Caixa: 0 PDV LIVRE", Textos)
        Assert.Contains("Hash alterado: ", Textos)
        ' The stock the sale took is back.
        Assert.Equal(2, Textos.Where(Function(t) t.StartsWith("Antes: ")).Count())
        Assert.Equal(Textos.Where(Function(t) t.StartsWith("Antes: ")).Select(Function(t) "Estoque: " & t.Substring(7)), Textos.Where(Function(t) t.StartsWith("Estoque: ")))
    End Sub

    ' A receipt with one item and a total discount of 2,00, left open as the program is closed.
    Private Shared Sub DeixarCupomAberto(Logon As Form)
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        Ler(Principal, "7891234567895")
        Programa.Anotar("Cupom: " & VendaTests.Membro(Principal, "st_PDV").Text)
        Try
            Pressionar(Principal, Keys.F5)
            Responder("frm_Descontos", Sub(f)
                                          Campo(Of RadioButton)(f, "X_DescValor").Checked = True
                                          Campo(Of TextBox)(f, "txt_Desconto").Text = "2,00"
                                          Campo(Of Button)(f, "btn_Confirmar").PerformClick()
                                      End Sub)
            Pressionar(Principal, (Keys.Control Or Keys.F4))
        Finally
            Relogio?.Dispose()
            Relogio = Nothing
            Respostas.Clear()
        End Try
    End Sub

    ' The next start brings the open receipt back with its item and discount, and it is paid in
    ' cash. A new process knows of no open receipt nor discount: the run's statics are set back.
    Private Shared Sub RetomarCupom(Logon As Form)
        Dim Variaveis = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis")
        Variaveis.GetField("X_Cupom_Aberto_NFCE_SAT").SetValue(Nothing, False)
        Variaveis.GetField("Vl_Desconto").SetValue(Nothing, Space(14))
        Variaveis.GetField("Vl_Acrescimo").SetValue(Nothing, Space(14))
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Dim Itens = CType(VendaTests.Membro(Principal, "dgv_Produtos"), DataGridView).Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow)
        Programa.Anotar("Reaberto: " & Cupom & " " & String.Join(", ", Itens.Select(Function(r) r.Cells("DS_MATERIAL").Value)))
        Try
            Pressionar(Principal, Keys.F5)
            Programa.Anotar("A pagar: " & CType(VendaTests.Membro(Principal, "txt_VlPagar"), TextBox).Text)
            Pagar(Principal, "1 - ", "10,00")
            VendaTests.AnotarLinhas("Fechado: ", "SELECT CD_STATUS, VL_DESCONTO, VL_TOTAL_CUPOM, VL_TROCO FROM DBO.TBL_PDV WHERE CD_PDV = " & Val(Cupom))
        Finally
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Val(Cupom))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub NFCe_CupomAbertoVoltaAoReiniciar()
        Dim Cupom As String = Programa.Executar(AddressOf DeixarCupomAberto).Single(Function(t) t.StartsWith("Cupom: ")).Substring(7)
        Dim Textos = Programa.Executar(AddressOf RetomarCupom)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ")), String.Join(vbLf, Textos))
        Assert.Contains("Reaberto: " & Cupom & " PRODUTO PADRAO", Textos)
        Assert.Contains("A pagar: 8,00", Textos)
        Assert.Contains("Fechado: CD_STATUS 2,00, VL_DESCONTO 2,00, VL_TOTAL_CUPOM 8,00, VL_TROCO 2,00", Textos)
    End Sub

    ' A message box of the program answered Yes: the run's own closer (Programa) is held meanwhile.
    Private Shared Sub Confirmar(Principal As prj_PDV.frm_Principal, Tecla As Keys)
        Dim Fechador = CType(GetType(Programa).GetField("Relogio", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Timer)
        Fechador.Stop()
        Try
            Responder("", Sub(f)
                              Programa.Anotar(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                              f.DialogResult = DialogResult.Yes
                          End Sub)
            Pressionar(Principal, Tecla)
        Finally
            Respostas.Remove("")
            Fechador.Start()
        End Try
    End Sub

    ' The cash session of the seed's ADMIN, who works on the till's cash account (1): opened
    ' (Ctrl+F11), a sale of 20,00 on credit (the instalments form, its window generating them), a
    ' cash sale of 10,00, a top-up of 50,00 (F8), a withdrawal of 20,00 (F9), the till's closing
    ' withdrawal of 40,00 (F11), each typed in frm_Sangria_Suprimento, and the session closed
    ' (Ctrl+F11) with its totals. The seed's open session is put back after.
    Private Shared Sub MovimentarCaixa(Logon As Form)
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        Dim Cupom As String = "0", Credito As String = "0"
        For Each Tabela In {"TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS", "TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS", "TBL_FINANCEIRO_CAIXA"}
            VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela)
        Next
        Try
            Confirmar(Principal, Keys.Control Or Keys.F11)
            Ler(Principal, "7891234567895", "2")
            Credito = VendaTests.Membro(Principal, "st_PDV").Text
            Pressionar(Principal, Keys.F5)
            Responder("frm_Financeiro_Forma_Pagamento_Parcelas", Sub(f)
                                                                     ClientesTests.Menu(f, "btn_GerarParcelas")
                                                                     ClientesTests.Fechar(f)
                                                                 End Sub)
            Pagar(Principal, "3 - ", "20,00")
            Ler(Principal, "7891234567895")
            Cupom = VendaTests.Membro(Principal, "st_PDV").Text
            Pressionar(Principal, Keys.F5)
            Pagar(Principal, "1 - ", "10,00")
            For Each Passo In {Tuple.Create(Keys.F8, "50,00"), Tuple.Create(Keys.F9, "20,00"), Tuple.Create(Keys.F11, "40,00")}
                Dim Valor = Passo.Item2
                Responder("frm_Sangria_Suprimento", Sub(f)
                                                       Campo(Of TextBox)(f, "txt_Valor").Text = Valor
                                                       Campo(Of Button)(f, "btn_Confirmar").PerformClick()
                                                   End Sub)
                Pressionar(Principal, Passo.Item1)
            Next
            VendaTests.AnotarLinhas("Transferência: ", "SELECT CD_CONTA_CORRENTE_SAIDA, CD_CONTA_CORRENTE_ENTRADA, VL_TRANSFERENCIA FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS ORDER BY VL_TRANSFERENCIA")
            VendaTests.AnotarLinhas("Lançamento: ", "SELECT CD_CONTA_CORRENTE, VL_ENTRADA FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS")
            Confirmar(Principal, Keys.Control Or Keys.F11)
            VendaTests.AnotarLinhas("Caixa: ", "SELECT COUNT(*) AS FECHADOS FROM DBO.TBL_FINANCEIRO_CAIXA WHERE DT_FECHAMENTO IS NOT NULL")
        Finally
            Relogio?.Dispose()
            Relogio = Nothing
            Respostas.Clear()
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & Val(Credito) & ")")
            For Each Tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER", "TBL_PDV_PARCELAS", "TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV IN (" & Val(Cupom) & ", " & Val(Credito) & ")")
            Next
            For Each Tabela In {"TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS", "TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS", "TBL_FINANCEIRO_CAIXA", "TBL_PDV_DEMAIS_DOCUMENTOS"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela)
            Next
            VendaTests.Banco().Execute("INSERT INTO DBO.TBL_FINANCEIRO_CAIXA (CD_USUARIO, CD_EMPRESA, CD_FILIAL, CD_CONTA_CORRENTE, DT_ABERTURA) VALUES (1, 1, 1, 1, LOCALTIMESTAMP)")
        End Try
    End Sub

    <Fact>
    Public Sub Caixa_AberturaVendaSuprimentoSangriaEFechamento()
        Dim Textos = Programa.Executar(AddressOf MovimentarCaixa)
        Respondidas.Clear()
        Vistas.Clear()
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse (t.StartsWith("Exceção: ") AndAlso Not t.Contains("ToolStripDropDown.OnHandleCreated"))), String.Join(vbLf, Textos))
        ' The top-up comes from the safe (2) into the till's cash (1); the withdrawal and the
        ' closing withdrawal go back to the safe.
        Assert.Equal({"Transferência: CD_CONTA_CORRENTE_SAIDA 1,00, CD_CONTA_CORRENTE_ENTRADA 2,00, VL_TRANSFERENCIA 20,00",
                      "Transferência: CD_CONTA_CORRENTE_SAIDA 1,00, CD_CONTA_CORRENTE_ENTRADA 2,00, VL_TRANSFERENCIA 40,00",
                      "Transferência: CD_CONTA_CORRENTE_SAIDA 2,00, CD_CONTA_CORRENTE_ENTRADA 1,00, VL_TRANSFERENCIA 50,00"}, Textos.Where(Function(t) t.StartsWith("Transferência: ")))
        ' The closing shows the day's sales per form, the top-up and the withdrawals, and closes; the
        ' cash balance counts only the cash form's sale (type 0), not the credit one (type 1).
        Assert.Contains(Textos, Function(t) t.StartsWith("Caixa ") AndAlso t.Contains("Vendas CREDIARIO: 20,00" & vbCrLf & "Vendas DINHEIRO: 10,00" & vbCrLf & "Suprimentos: 50,00" & vbCrLf & "Sangrias: 60,00" & vbCrLf & "Saldo em dinheiro: 0,00"))
        Assert.Contains("Caixa: FECHADOS 1,00", Textos)
    End Sub

    ' A sale of 20,00 paid with the form sold in instalments (3 - CREDIARIO): paying opens its
    ' instalments window, whose Gerar Parcelas makes them (30 and 60 days); the closed sale's
    ' receivable is then searched in the receivables window (frm_Financeiro_Baixa_Titulos) and its
    ' first instalment ticked and settled there.
    Private Shared Sub VenderACredito(Logon As Form)
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        Ler(Principal, "7891234567895", "2")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Dim Titulo As String = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & Val(Cupom)
        Try
            Pressionar(Principal, Keys.F5)
            ' The customer typed into the closing panel's box: an unknown code is told, a known one named.
            For Each Codigo In {"99", "6"}
                ClientesTests.Digitar(Principal, "txt_Cliente", Codigo)
            Next
            Programa.Anotar("Cliente: " & VendaTests.Membro(Principal, "lbl_Cliente").Text)
            Responder("frm_Financeiro_Forma_Pagamento_Parcelas", Sub(f)
                                                                     ClientesTests.Menu(f, "btn_GerarParcelas")
                                                                     ClientesTests.Fechar(f)
                                                                 End Sub)
            Pagar(Principal, "3 - ", "20,00")
            VendaTests.AnotarLinhas("Título: ", "SELECT t.CD_CLIENTE, t.CD_FORMA_PAGAMENTO, t.VL_TITULO, t.NR_PARCELAS, t.NR_DOCUMENTO = p.NR_CUPOM_FISCAL AS X_NUMERO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER t JOIN DBO.TBL_PDV p ON p.CD_PDV = t.CD_PDV WHERE t.CD_PDV = " & Cupom)
            Dim Titulos = ClientesTests.Janela("frm_Financeiro_Baixa_Titulos")
            ClientesTests.Abrir(Titulos)
            Application.DoEvents()
            ClientesTests.Tecla(Titulos, "Cd_Pesquisar")
            Dim Lancamento = VendaTests.Banco().Execute(Titulo).Fields(0).Value
            Dim Grade = CType(Titulos.Controls.Find("dgv_Contas_AReceber", True).Single(), DataGridView)
            Dim Linhas = Grade.Rows.Cast(Of DataGridViewRow).Where(Function(l) l.Cells("CD_LANCAMENTO").Value.Equals(Lancamento)).ToList()
            For Each Linha In Linhas
                Programa.Anotar(String.Format("Na lista: {0} {1} em {2} dias {3:0.00}", Linha.Cells("NR_PARCELA").Value, Linha.Cells("DS_CLIENTE").Value, (CDate(Linha.Cells("DT_VENCIMENTO").Value) - Today).Days, Linha.Cells("VL_SALDO").Value))
            Next
            Dim Primeira = Linhas.Single(Function(l) CInt(l.Cells("NR_PARCELA").Value) = 1)
            Primeira.Cells("X_BAIXAR").Value = 1
            Grade.CurrentCell = Primeira.Cells("CD_LANCAMENTO")
            Using Respostas = RecebimentosTests.Responder()
                CType(Titulos.Controls.Find("nav_Bar", True).Single(), ToolStrip).Items("btn_Baixar").PerformClick()
            End Using
            VendaTests.AnotarLinhas("Baixado: ", "SELECT p.NR_PARCELA, p.VL_SALDO, b.VL_PAGAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS p JOIN DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS b ON b.CD_LANCAMENTO = p.CD_LANCAMENTO AND b.NR_PARCELA = p.NR_PARCELA WHERE p.CD_LANCAMENTO = " & Lancamento)
        Finally
            Relogio?.Dispose()
            Relogio = Nothing
            Respostas.Clear()
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_ORIGEM = 6 AND CD_LANCAMENTO IN (" & Titulo & ")")
            For Each Tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS", "TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_LANCAMENTO IN (" & Titulo & ")")
            Next
            For Each Tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER", "TBL_PDV_PARCELAS", "TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Val(Cupom))
            Next
        End Try
    End Sub

    ' The receivable: the customer typed at the closing, the sale's form, total and instalments, under the receipt's number;
    ' listed with the instalments' due dates and balances; the first one settled in full.
    <Fact>
    Public Sub Crediario_VendaParceladaGeraOTituloAReceber()
        Dim Textos = Programa.Executar(AddressOf VenderACredito)
        Respondidas.Clear()
        Vistas.Clear()
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse (t.StartsWith("Exceção: ") AndAlso Not t.Contains("ToolStripDropDown.OnHandleCreated"))), String.Join(vbLf, Textos))
        Assert.Contains("NENHUM REGISTRO COM ESTE CÓDIGO", Textos)
        Assert.Contains("Cliente: CLIENTE A PRAZO", Textos)
        Assert.Equal({"Título: CD_CLIENTE 6,00, CD_FORMA_PAGAMENTO 3,00, VL_TITULO 20,00, NR_PARCELAS 2,00, X_NUMERO True"}, Textos.Where(Function(t) t.StartsWith("Título: ")))
        Assert.Equal({"Na lista: 1 CLIENTE A PRAZO em 30 dias 10,00", "Na lista: 2 CLIENTE A PRAZO em 60 dias 10,00"}, Textos.Where(Function(t) t.StartsWith("Na lista: ")).OrderBy(Function(t) t))
        Assert.Equal({"Baixado: NR_PARCELA 1,00, VL_SALDO 0,00, VL_PAGAMENTO 10,00"}, Textos.Where(Function(t) t.StartsWith("Baixado: ")))
    End Sub

    ' A cash sale of the items read (the seed's product) on another till model: the fiscal printer (1)
    ' prints the receipt on the stand-in printer of stubs/ecf-printer; a SAT till (11) sends the CF-e in
    ' frm_SATCFe_Transmitir.
    Private Shared Sub VenderNoModelo(Logon As Form)
        Vender_Lidos(Logon, "7891234567895")
    End Sub

    Private Shared Sub Vender_Lidos(Logon As Form, ParamArray Lidos As String())
        ' A fiscal printer's day begins with the cash opening (Abrir_Caixa_Global) as the window loads.
        Responder("frm_Sangria_Suprimento", Sub(f)
                                               Programa.Anotar("Abertura: " & f.Text)
                                               Campo(Of TextBox)(f, "txt_Valor").Text = "100,00"
                                               Campo(Of Button)(f, "btn_Confirmar").PerformClick()
                                           End Sub)
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        For Each Codigo In Lidos
            Ler(Principal, Codigo)
        Next
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Programa.Anotar("Cupom: " & Cupom)
        If Not IsNumeric(Cupom) Then Return
        Try
            Responder("frm_SATCFe_Transmitir", Sub(f) Campo(Of Button)(f, "btn_Transmitir").PerformClick())
            ' The SAT DANFE's print settings, confirmed as shown.
            Responder("frm_Configuracoes_Impressao", Sub(f) Campo(Of Button)(f, "btn_Imprimir").PerformClick())
            Pressionar(Principal, Keys.F5)
            Pagar(Principal, "1 - ", "20,00")
            VendaTests.AnotarLinhas("Fechado: ", "SELECT CD_STATUS, VL_TOTAL_CUPOM, VL_TROCO, NR_CUPOM_FISCAL, DS_CHAVE_CONSULTA_SAT, CD_STATUS_NFE_RETORNO FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
            VendaTests.AnotarLinhas("CF-e: ", "SELECT substring(IM_XML from '<det nItem=""1""><prod><cProd>([0-9]*)<') AS CD_ITEM_1, substring(IM_XML from '<det nItem=""2""><prod><cProd>([0-9]*)<') AS CD_ITEM_2 FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
        Finally
            ' The SAT's sending leaves its caller's name, which a new process would not know.
            GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("frm_Nome").SetValue(Nothing, "")
            Relogio?.Dispose()
            Relogio = Nothing
            Respostas.Clear()
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Cupom)
            Next
        End Try
    End Sub

    ' The till's model is the one config_pdv.xml beside the program names.
    Private Shared Function VenderComModelo(Modelo As Integer, Venda As Programa.AcaoLogon) As List(Of String)
        Dim Arquivo As String = IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(Programa).Assembly.CodeBase).LocalPath), "config_pdv.xml")
        Dim Original As String = IO.File.ReadAllText(IO.Path.Combine(IO.Path.GetDirectoryName(Arquivo), "../../../../../db/config_pdv.xml"))
        IO.File.WriteAllText(Arquivo, Original.Replace("<modelo>9</modelo>", "<modelo>" & Modelo & "</modelo>"))
        ' The printer's configuration file as installed: the run writes the printer's serial and GT into it.
        Dim Configuracao As String = IO.Path.Combine(IO.Path.GetDirectoryName(Arquivo), "ConfigECF.txt")
        Dim Instalada As String = IO.File.ReadAllText(Configuracao)
        IO.File.Copy(IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(Arquivo), "../../../../../db/ConfigECF.txt")), Configuracao, True)
        Try
            Return Programa.Executar(Venda)
        Finally
            IO.File.WriteAllText(Configuracao, Instalada)
            IO.File.WriteAllText(Arquivo, Original)
            Respondidas.Clear()
            Vistas.Clear()
        End Try
    End Function

    ' The day opens with 100,00 (a supply, 19 "SU"), the item goes to the printer as substitution
    ' (FF), the cash payment (48, form 01, 20,00) and the closing follow; the receipt keeps the
    ' printer's number.
    <Fact>
    Public Sub ECF_VendeEImprimeCupom()
        Dim Log As String = IO.Path.Combine(IO.Path.GetTempPath(), "prjPDV.Tests", "comandos.log")
        IO.File.WriteAllText(Log, "")
        Dim Textos = VenderComModelo(1, AddressOf VenderNoModelo)
        Dim Comandos = IO.File.ReadAllLines(Log)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse (t.StartsWith("Exceção: ") AndAlso Not t.Contains("ToolStripDropDown.OnHandleCreated"))), String.Join(vbLf, Textos))
        Assert.Contains("19 SU00000000010000", Comandos)
        Assert.True(Comandos.Any(Function(c) c.StartsWith("09 ") AndAlso c.Contains("PRODUTO PADRAO") AndAlso c.Contains("FF0001000000010000")), String.Join(vbLf, Textos) & vbLf & String.Join(vbLf, Comandos))
        Assert.Contains("48 0100000000002000", Comandos)
        Assert.Contains(Textos, Function(t) t.StartsWith("Fechado: CD_STATUS 2,00, VL_TOTAL_CUPOM 10,00, VL_TROCO 10,00, NR_CUPOM_FISCAL ") AndAlso Not t.Contains("NR_CUPOM_FISCAL 0,00"))
    End Sub

    ' The whole sale of the NFC-e till on a SAT till (11): once paid, frm_SATCFe_Transmitir sends
    ' the CF-e (with the CPF and the name typed at the till, and the total discount as the
    ' subtotal's) to the SAT device (the dllsat stand-in); the receipt keeps the device's number,
    ' return code and access key, and its DANFE is printed.
    <Fact>
    Public Sub SAT_VendaCompletaTransmiteCFe()
        Dim Textos = VenderComModelo(11, AddressOf VenderNaNFCe)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse (t.StartsWith("Exceção: ") AndAlso Not t.Contains("ToolStripDropDown.OnHandleCreated"))), String.Join(vbLf, Textos))
        Assert.Contains("Após cartão: CD_STATUS 1,00", Textos)
        Assert.Contains(Textos, Function(t) t.StartsWith("Fechado: CD_STATUS 2,00, VL_DESCONTO 2,00, VL_TOTAL_CUPOM 17,00, VL_TROCO 33,00, NR_ITENS 2,00, NR_CPFCNPJ 529.982.247-25, X_INFORMOU_CPFCNPJ_CUPOM True"))
        Assert.Contains("CF-e transmitida com sucesso para SAT.", Textos)
        Assert.Contains(Textos, Function(t) t.StartsWith("SAT: NR_CUPOM_FISCAL ") AndAlso Not t.StartsWith("SAT: NR_CUPOM_FISCAL 0,00") AndAlso
                            t.EndsWith(", CD_STATUS_NFE_RETORNO 6000,00, CHAVE CFe35, TAMANHO 47,00, CPF_NOME True, DESCONTO True"))
        Assert.Contains("DANFE SAT: ITENS 2,00, TOTAL 20,00", Textos)
    End Sub

    ' A SAT sale of product 28 (its nature gives the CF-e its CFOP, origin and situation), then the
    ' seed's product: the CF-e is sent, its items numbered in the sale's order.
    <Fact>
    Public Sub SAT_VendeOutroProdutoNaOrdemDaVenda()
        Dim Textos = VenderComModelo(11, Sub(Logon) Vender_Lidos(Logon, "7891234567925", "7891234567895"))
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse (t.StartsWith("Exceção: ") AndAlso Not t.Contains("ToolStripDropDown.OnHandleCreated"))), String.Join(vbLf, Textos))
        Assert.Contains("CF-e transmitida com sucesso para SAT.", Textos)
        Assert.Contains(Textos, Function(t) t.StartsWith("Fechado: CD_STATUS 2,00, VL_TOTAL_CUPOM 14,50, VL_TROCO 5,50, ") AndAlso t.EndsWith("CD_STATUS_NFE_RETORNO 6000,00"))
        Assert.Contains("CF-e: CD_ITEM_1 28, CD_ITEM_2 1", Textos)
    End Sub

End Class

Imports System.Reflection
Imports Xunit

''' <summary>
''' Credit at the till and in the receivables, the customers' credit check, the counter quote's
''' situation, the history log and the login's record, as the seed's ADMIN works them behind the
''' licence check (Programa). What a test writes is deleted after it.
''' </summary>
Public Class CreditoTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    ' A sale of 20,00 (the seed's product, twice) paid with 5,00 in cash and the rest in CREDIARIO:
    ' its instalments window, closed at first without instalments, takes no payment; opened again,
    ' its Gerar Parcelas makes them and the sale closes.
    Private Shared Sub VenderEmDinheiroECrediario(Logon As Form)
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        VendaCompletaTests.Ler(Principal, "7891234567895", "2")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Try
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            VendaCompletaTests.Pagar(Principal, "1 - ", "5,00")
            ClientesTests.NaJanela("frm_Financeiro_Forma_Pagamento_Parcelas", Sub(f) Programa.Anotar("Parcelar: " & ClientesTests.Texto(f, "ed_VlLancamento")))
            VendaCompletaTests.Pagar(Principal, "3 - ", "15,00")
            VendaTests.AnotarLinhas("Sem parcelas: ", "SELECT CD_STATUS FROM DBO.TBL_PDV WHERE CD_PDV = " & Val(Cupom))
            ClientesTests.NaJanela("frm_Financeiro_Forma_Pagamento_Parcelas", Sub(f) ClientesTests.Menu(f, "btn_GerarParcelas"))
            VendaCompletaTests.Pagar(Principal, "3 - ", "15,00")
            VendaTests.AnotarLinhas("Título: ", "SELECT p.CD_STATUS, t.CD_FORMA_PAGAMENTO, t.CD_CARTEIRA, t.DS_ESPECIE, t.VL_TITULO, t.NR_PARCELAS, " &
                                    "(SELECT SUM(x.VL_PARCELA) FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS x WHERE x.CD_LANCAMENTO = t.CD_LANCAMENTO) AS VL_PARCELAS " &
                                    "FROM DBO.TBL_PDV p JOIN DBO.TBL_FINANCEIRO_TITULOS_ARECEBER t ON t.CD_PDV = p.CD_PDV WHERE p.CD_PDV = " & Val(Cupom))
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & Val(Cupom) & ")")
            For Each Tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER", "TBL_PDV_PARCELAS", "TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Val(Cupom))
            Next
        End Try
    End Sub

    ' The window details the 15,00 paid on credit; the receivable is of those 15,00 alone, in the
    ' credit form's wallet and species, its two instalments summing to it.
    <Fact>
    Public Sub Crediario_ComDinheiroGeraOTituloDaParteACredito()
        Dim Textos = Programa.Executar(AddressOf VenderEmDinheiroECrediario)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse (t.StartsWith("Exceção: ") AndAlso Not t.Contains("ToolStripDropDown.OnHandleCreated"))), String.Join(vbLf, Textos))
        Assert.Equal({"Parcelar: 15,00"}, Textos.Where(Function(t) t.StartsWith("Parcelar: ")))
        Assert.Equal({"Sem parcelas: CD_STATUS 1,00"}, Textos.Where(Function(t) t.StartsWith("Sem parcelas: ")))
        Assert.Equal({"Título: CD_STATUS 2,00, CD_FORMA_PAGAMENTO 3,00, CD_CARTEIRA 1,00, DS_ESPECIE CRE, VL_TITULO 15,00, NR_PARCELAS 2,00, VL_PARCELAS 15,00"}, Textos.Where(Function(t) t.StartsWith("Título: ")))
    End Sub

    ' The receivables window listing the seed's open titles (its search key).
    Private Shared Function Titulos() As Form
        Programa.Principal().Show()
        Dim Janela = ClientesTests.Janela("frm_Financeiro_Baixa_Titulos")
        ClientesTests.Abrir(Janela)
        Application.DoEvents()
        ClientesTests.Tecla(Janela, "Cd_Pesquisar")
        Return Janela
    End Function

    Private Shared Function Linha(Grade As DataGridView, Lancamento As Long) As DataGridViewRow
        Return Grade.Rows.Cast(Of DataGridViewRow).First(Function(l) CLng(l.Cells("CD_LANCAMENTO").Value) = Lancamento)
    End Function

    ' The seed's first title ticked (as the window's own Marcar ticks it): the list drawn, the dark
    ' points of each title's tick box counted.
    Private Shared Sub DesenharMarcados(Logon As Form)
        Dim Grade = CType(Titulos().Controls.Find("dgv_Contas_AReceber", True).Single(), DataGridView)
        Linha(Grade, 1).Cells("X_BAIXAR").Value = 1
        Using Imagem As New Drawing.Bitmap(Grade.Width, Grade.Height)
            Grade.DrawToBitmap(Imagem, New Drawing.Rectangle(0, 0, Grade.Width, Grade.Height))
            For Each Lancamento In {1, 2}
                Dim Caixa = Grade.GetCellDisplayRectangle(Grade.Columns("X_BAIXAR").Index, Linha(Grade, Lancamento).Index, False)
                Dim Escuros = 0
                For x = Caixa.Left + 1 To Caixa.Right - 2
                    For y = Caixa.Top + 1 To Caixa.Bottom - 2
                        If Imagem.GetPixel(x, y).GetBrightness() < 0.3 Then Escuros += 1
                    Next
                Next
                Programa.Anotar("Caixa " & Lancamento & ": " & Escuros)
            Next
        End Using
    End Sub

    ' The ticked title's box is drawn with its tick: more dark points than the unticked one's.
    <Fact>
    Public Sub Recebimentos_TituloMarcadoDesenhadoMarcado()
        Dim Textos = Programa.Executar(AddressOf DesenharMarcados)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Dim Escuros = Function(Lancamento As Integer) CInt(Textos.Single(Function(t) t.StartsWith("Caixa " & Lancamento & ": ")).Split(" "c).Last())
        Assert.True(Escuros(1) > Escuros(2) + 10, String.Join(vbLf, Textos))
    End Sub

    ' The seed's titles 2 and 3 of the credit customer (6) grouped into one, which falls due (its
    ' instalment's date moved to yesterday); a quote for the customer given the grouped boleto (4, a
    ' credit form) lists the customer's pending titles.
    Private Shared Sub AgruparVencido(Logon As Form)
        Dim Janela = Titulos()
        Dim Grade = CType(Janela.Controls.Find("dgv_Contas_AReceber", True).Single(), DataGridView)
        For Each Lancamento In {2, 3}
            Linha(Grade, Lancamento).Cells("X_BAIXAR").Value = 1
        Next
        ' The titles there are before, earlier tests' included: the grouped one is the title not among them.
        Dim Antes = VendaTests.Banco().Execute("SELECT string_agg(CD_LANCAMENTO::text, ',') FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER").Fields(0).Value
        Dim Agrupado As Object = Nothing
        Try
            CType(Janela.Controls.Find("nav_Bar", True).Single(), ToolStrip).Items("btn_GeraCR_Agrupado").PerformClick()
            Agrupado = VendaTests.Banco().Execute("SELECT max(CD_LANCAMENTO) FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO NOT IN (" & Antes & ")").Fields(0).Value
            Programa.Anotar("Agrupado: " & Agrupado)
            VendaTests.Banco().Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET DT_VENCIMENTO = CURRENT_DATE - 1 WHERE CD_LANCAMENTO = " & Val(Agrupado))
            Dim Orcamentos = ClientesTests.Janela("frm_Orcamentos")
            ClientesTests.Abrir(Orcamentos)
            Application.DoEvents()
            ClientesTests.Tecla(Orcamentos, "Cd_Novo")
            ' The window opens each time the quote is validated again: its rows are noted the first time.
            Dim Vistas = 0
            Dim Relogio As New Timer With {.Interval = 300}
            AddHandler Relogio.Tick, Sub()
                                         Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(j) j.Name = "frm_Pendencias_Financeiras" AndAlso j.Visible)
                                         If f Is Nothing Then Return
                                         Vistas += 1
                                         If Vistas < 3 Then Return
                                         If Vistas = 3 Then
                                             For Each Pendencia As DataGridViewRow In CType(f.Controls.Find("dgv_Pendencias", True).Single(), DataGridView).Rows
                                                 Programa.Anotar(String.Format("Pendência: {0}/{1} {2:0.00}", Pendencia.Cells(0).Value, Pendencia.Cells(1).Value, Pendencia.Cells(3).Value))
                                             Next
                                         End If
                                         f.Close()
                                     End Sub
            Relogio.Start()
            ClientesTests.Digitar(Orcamentos, "txt_Cliente", "6")
            ClientesTests.Digitar(Orcamentos, "txt_FrPagto", "4")
            Relogio.Dispose()
        Finally
            If Agrupado IsNot Nothing AndAlso Not IsDBNull(Agrupado) Then
                VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = " & Val(Agrupado))
                VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = " & Val(Agrupado))
            End If
            VendaTests.Banco().Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET CD_LANCAMENTO_AGRUPADO = NULL WHERE CD_LANCAMENTO IN (2, 3)")
        End Try
    End Sub

    ' The grouped title, numbered by its code, is listed overdue beside the title left out (1).
    <Fact>
    Public Sub Pendencias_ListaOTituloAgrupadoVencido()
        Dim Textos = Programa.Executar(AddressOf AgruparVencido)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Dim Agrupado = CLng(Textos.Single(Function(t) t.StartsWith("Agrupado: ")).Substring(10))
        Assert.Equal({"Pendência: 000000101/1 100,00", String.Format("Pendência: {0:000000000}/1 80,00", Agrupado)}.OrderBy(Function(t) t, StringComparer.Ordinal), Textos.Where(Function(t) t.StartsWith("Pendência: ")).OrderBy(Function(t) t, StringComparer.Ordinal))
    End Sub

    ' A box entered, typed into and left, as the user does.
    Private Shared Sub Digitar(Janela As Form, Nome As String, Texto As String)
        GetType(Control).GetMethod("OnGotFocus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Janela.Controls.Find(Nome, True).Single(), {EventArgs.Empty})
        ClientesTests.Digitar(Janela, Nome, Texto)
    End Sub

    ' A customer of the test's own (46).
    Private Shared Sub Cliente()
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = 46")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, DS_FANTASIA, NR_CPFCNPJ, NR_IE, DS_ENDERECO, NR_NUMERO, DS_BAIRRO, NR_CEP, CD_CIDADE, X_ATIVO, X_CLIENTE, X_FORNECEDOR, X_VENDEDOR, X_FUNCIONARIO, X_TRANSPORTADOR) " &
                                   "VALUES (46, 'CLIENTE CREDITO', 'CLIENTE', '123.456.789-09', 'ISENTO', 'RUA UM', 5, 'CENTRO', '01001000', 3550308, 1, 1, 0, 0, 0, 0)")
    End Sub

    ' A pre-sale (on a machine with no fiscal printer) for a customer with a credit limit of 100,00,
    ' in the grouped boleto (4, a credit form): saved, then its items typed in its items window,
    ' 1 x 10,00 and then 10 x 10,00, which passes the limit.
    Private Shared Sub PreVenderComLimite(Logon As Form)
        PreVendaComLimite("NR_QUANTIDADE", Sub(Itens)
                                               For Each Item In {({"1", "1", "10"}), ({"1", "10", "10"})}
                                                   ClientesTests.Tecla(Itens, "Cd_Novo")
                                                   Digitar(Itens, "txt_Produto", Item(0))
                                                   Digitar(Itens, "txt_NrQuantidade", Item(1))
                                                   Digitar(Itens, "txt_VlUnitario", Item(2))
                                                   Programa.Anotar("Item: " & Item(1))
                                                   ClientesTests.Tecla(Itens, "Cd_Salvar")
                                               Next
                                           End Sub)
    End Sub

    ' The same customer's pre-sale with one item of 60,00, saved, then opened from its row and
    ' raised to 70,00: the check counts the edited item once, so 70,00 of 100,00 asks nothing.
    Private Shared Sub EditarItemComLimite(Logon As Form)
        PreVendaComLimite("VL_TOTAL", Sub(Itens)
                                          ClientesTests.Tecla(Itens, "Cd_Novo")
                                          Digitar(Itens, "txt_Produto", "1")
                                          Digitar(Itens, "txt_NrQuantidade", "1")
                                          Digitar(Itens, "txt_VlUnitario", "60")
                                          ClientesTests.Tecla(Itens, "Cd_Salvar")
                                          Dim Grade = CType(Itens.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView)
                                          Grade.CurrentCell = Grade.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                          GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
                                          ClientesTests.Tecla(Itens, "Cd_Editar")
                                          Digitar(Itens, "txt_VlUnitario", "70")
                                          ClientesTests.Tecla(Itens, "Cd_Salvar")
                                      End Sub)
    End Sub

    ' The pre-sale saved in its window for customer 46 with a limit of 100,00, its items window
    ' driven by NosItens; then the items' Coluna as saved.
    Private Shared Sub PreVendaComLimite(Coluna As String, NosItens As Action(Of Form))
        Cliente()
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ANALISE_CREDITO (CD_ENTIDADE, CD_USUARIO, VL_LIMITE) VALUES (46, 1, 100)")
        Dim Serie = GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("Nr_Fabricacao")
        Dim Do_Caixa = Serie.GetValue(Nothing)
        Serie.SetValue(Nothing, "")
        Dim Codigo = ""
        Try
            Dim Principal = Programa.Principal()
            Principal.Show()
            ClientesTests.NaJanela("frm_Pre_Venda", Sub(Janela)
                                                        ClientesTests.Tecla(Janela, "Cd_Novo")
                                                        For Each Campo In {({"txt_Cliente", "46"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "4"})}
                                                            Digitar(Janela, Campo(0), Campo(1))
                                                        Next
                                                        ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                        Codigo = ClientesTests.Texto(Janela, "lbl_Cod")
                                                        Programa.Anotar("Gravada: " & Codigo)
                                                        ClientesTests.NaJanela("frm_Pre_Venda_Itens", Sub(Itens)
                                                                                                          NosItens(Itens)
                                                                                                          ClientesTests.Fechar(Itens)
                                                                                                      End Sub)
                                                        ClientesTests.Menu(Janela, "btn_Detalhamento_Itens")
                                                    End Sub)
            ClientesTests.Menu(Principal, "mnu_Cadastros_Pre_Venda")
            VendaTests.AnotarLinhas("Salvo: ", "SELECT " & Coluna & " FROM DBO.TBL_PDV_PRE_VENDA_ITENS WHERE CD_PRE_VENDA = " & Val(Codigo) & " ORDER BY CD_ITEM")
        Finally
            Serie.SetValue(Nothing, Do_Caixa)
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_PRE_VENDA_ITENS WHERE CD_PRE_VENDA = " & Val(Codigo))
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_PRE_VENDA WHERE CD_PRE_VENDA = " & Val(Codigo))
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ANALISE_CREDITO WHERE CD_ENTIDADE = 46")
        End Try
    End Sub

    ' The pre-sale and its first item, within the limit, ask nothing; the second item, past it, is
    ' told so with the limit and the balance, and is not saved once the authorisation is declined.
    <Fact>
    Public Sub LimiteDeCredito_AvisaSoAlemDoLimite()
        Dim Textos = Programa.Executar(AddressOf PreVenderComLimite)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Dim Avisos = Textos.Where(Function(t) t.StartsWith("Item: ") OrElse t.StartsWith("Gravada: ") OrElse t.Contains("CRÉDITO") OrElse t.Contains("Crédito")).ToList()
        Assert.True(Avisos.Count = 5, String.Join(vbLf, Textos))
        Assert.StartsWith("Gravada: ", Avisos(0))
        Assert.Equal({"Item: 1", "Item: 10", "Limite de Crédito Insuficiente!" & vbCrLf & vbCrLf & "Limite de Crédito: " & vbTab & "100,00" & vbCrLf & "Saldo Atual: " & vbTab & "100,00", "DESEJA AUTORIZAR CRÉDITO/VENDA?"}, Avisos.Skip(1))
        Assert.Equal({"Salvo: NR_QUANTIDADE 1,00"}, Textos.Where(Function(t) t.StartsWith("Salvo: ")))
    End Sub

    <Fact>
    Public Sub LimiteDeCredito_ItemEditadoContaUmaVez()
        Dim Textos = Programa.Executar(AddressOf EditarItemComLimite)
        Assert.DoesNotContain(Textos, Function(t) t.Contains("CRÉDITO") OrElse t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Equal({"Salvo: VL_TOTAL 70,00"}, Textos.Where(Function(t) t.StartsWith("Salvo: ")))
    End Sub

    ' The credit's authorisation answered Yes and given in its window by the seed's ADMIN.
    Private Shared Sub Autorizar()
        Programa.Sim.Add("DESEJA AUTORIZAR CRÉDITO/VENDA?")
        ClientesTests.NaJanela("frm_Autoriza_Credito", Sub(f)
                                                          f.Controls.Find("txt_Usuario", True).Single().Text = "ADMIN"
                                                          f.Controls.Find("txt_Senha", True).Single().Text = "admin"
                                                          CType(f.Controls.Find("cmd_Confirmar", True).Single(), Button).PerformClick()
                                                      End Sub)
    End Sub

    ' Who authorised the quote, and whether when is kept.
    Private Shared Sub Autorizado(Codigo As String)
        VendaTests.AnotarLinhas("Autorizado: ", "SELECT CD_USUARIO_AUTORIZOU, DT_AUTORIZACAO IS NOT NULL AS X_DATA FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Codigo))
    End Sub

    ' What a quote window's status strip shows: who authorised the quote, and whether "Cadastrado em" is a date.
    Private Shared Sub AnotarRodape(Rotulo As String, Janela As Form)
        Dim Rodape = CType(Janela.Controls.Find("stb_Usuarios", True).Single(), StatusStrip).Items
        Programa.Anotar(Rotulo & "[" & Rodape("lbl_UsuarioAutorizou_Credito").Text & "] " & IsDate(Rodape("lbl_DtCadastro").Text))
    End Sub

    ' The quote in edit saved again past the limit with the box emptied: authorised by ADMIN, then
    ' stopped before it is written.
    Private Shared Sub AutorizadoEParado(Janela As Form, Nome As String)
        Digitar(Janela, Nome, "")
        Autorizar()
        ClientesTests.Tecla(Janela, "Cd_Salvar")
        Programa.Sim.Clear()
    End Sub

    ' Whether the box, entered, takes a 5 typed in it.
    Private Shared Function Aceita(Janela As Form, Nome As String) As Boolean
        Dim Caixa = Janela.Controls.Find(Nome, True).Single()
        Janela.ActiveControl = Caixa
        Dim Tecla As New KeyPressEventArgs("5"c)
        VendaTests.Tecla(Caixa, Tecla)
        Return Not Tecla.Handled
    End Function

    ' A quote (frm_Orcamentos) for the customer with a credit limit of 100,00, in the grouped boleto (4),
    ' in the seed's first situation, here one that checks the limit: saved, its item (the seed's product
    ' 20) 10 x 15,00 typed in its items window, which closes as its user closes it, then edited and saved
    ' again past the limit, which ADMIN authorises, and edited again (its header discounts typed into).
    ' Then a new quote in the same window, with no situation (no credit question): saved, its item
    ' 1 x 15,00 typed, and edited likewise.
    Private Shared Sub OrcarComLimite(Logon As Form)
        Cliente()
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ANALISE_CREDITO (CD_ENTIDADE, CD_USUARIO, VL_LIMITE) VALUES (46, 1, 100)")
        VendaTests.Banco().Execute("UPDATE DBO.TBL_STATUS_ORDEM_SERVICO SET X_VALIDA_LIMITE_CREDITO = true WHERE CD_STATUS = 1")
        Dim Codigos As New List(Of String)
        Try
            Programa.Principal().Show()
            ClientesTests.NaJanela("frm_Orcamentos", Sub(Janela)
                                                        For Each Quantidade In {"10", "1"}
                                                            ClientesTests.Tecla(Janela, "Cd_Novo")
                                                            For Each Campo In {({"txt_Cliente", "46"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "4"}), ({"txt_PrEntrega", "1"}), ({"txt_Status_Situacao", If(Quantidade = "10", "1", "")})}
                                                                Digitar(Janela, Campo(0), Campo(1))
                                                            Next
                                                            ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                            Codigos.Add(ClientesTests.Texto(Janela, "lbl_Cod"))
                                                            Programa.Anotar("Gravado: " & IsNumeric(Codigos.Last()))
                                                            AnotarRodape("Novo: ", Janela)
                                                            ClientesTests.NaJanela("frm_Orcamentos_Itens", Sub(Itens)
                                                                                                              ClientesTests.Tecla(Itens, "Cd_Novo")
                                                                                                              For Each Campo In {({"txt_Produto", "20"}), ({"txt_NrQuantidade", Quantidade}), ({"txt_VlUnitario", "15"})}
                                                                                                                  Digitar(Itens, Campo(0), Campo(1))
                                                                                                              Next
                                                                                                              Programa.Anotar("Desconto do item digitado: " & Aceita(Itens, "txt_VlDesconto"))
                                                                                                              ClientesTests.Tecla(Itens, "Cd_Salvar")
                                                                                                              Itens.Close()
                                                                                                              Programa.Anotar("Itens fechados: " & Not Itens.Visible)
                                                                                                              If Itens.Visible Then Itens.Dispose()
                                                                                                          End Sub)
                                                            ClientesTests.Menu(Janela, "btn_Detalhamento_Itens")
                                                            ClientesTests.Tecla(Janela, "Cd_Editar")
                                                            If Quantidade = "10" Then
                                                                Autorizar()
                                                                ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                                Programa.Sim.Clear()
                                                                AnotarRodape("Salvo: ", Janela)
                                                                ClientesTests.Tecla(Janela, "Cd_Editar")
                                                                AutorizadoEParado(Janela, "txt_PrEntrega")
                                                            End If
                                                            Programa.Anotar("Descontos digitados: " & Aceita(Janela, "txt_PrDesconto") & " " & Aceita(Janela, "txt_VlDesconto"))
                                                            ClientesTests.Tecla(Janela, "Cd_Cancelar")
                                                            AnotarRodape("Reaberto: ", Janela)
                                                        Next
                                                    End Sub)
            ClientesTests.Menu(Programa.Principal(), "mnu_Cadastros_Orcamentos")
            Codigos.ForEach(AddressOf Autorizado)
        Finally
            VendaTests.Banco().Execute("UPDATE DBO.TBL_STATUS_ORDEM_SERVICO SET X_VALIDA_LIMITE_CREDITO = false WHERE CD_STATUS = 1")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ANALISE_CREDITO WHERE CD_ENTIDADE = 46")
            For Each Codigo In Codigos
                For Each Tabela In {"TBL_ORCAMENTOS_ITENS_LOG", "TBL_ORCAMENTOS_ITENS", "TBL_ORCAMENTOS"}
                    VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_ORCAMENTO = " & Val(Codigo))
                Next
            Next
        End Try
    End Sub

    ' Under Mono its items window closes, the user is back on the quote, and the save past the limit
    ' is told so and asks for the credit's authorisation; the quote keeps who gave it, and when, and
    ' the next quote, after a save authorised and then stopped, does not.
    <Fact>
    Public Sub Orcamento_ItensFechadosEGravadoAlemDoLimite_AvisaOLimiteEGuardaQuemAutorizou()
        Dim Textos = Programa.Executar(AddressOf OrcarComLimite)
        Assert.True(Textos.Contains("Gravado: True") AndAlso Textos.Contains("Itens fechados: True"), String.Join(vbLf, Textos))
        Assert.True(Textos.Contains("Limite de Crédito Insuficiente!" & vbCrLf & vbCrLf & "Limite de Crédito: " & vbTab & "100,00" & vbCrLf & "Saldo Atual: " & vbTab & "100,00"), String.Join(vbLf, Textos))
        Assert.Equal(2, Textos.Where(Function(t) t = "DESEJA AUTORIZAR CRÉDITO/VENDA?").Count())
        Assert.Contains("Existem Campos que ainda não Foram Validados. Favor Corrigir!", Textos)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("A Natureza de Estoque"))
        ' The authorised quote names ADMIN and its header discounts take no key; the next quote saved in
        ' the same window has no authoriser, an empty label and discounts that take keys; each shows when
        ' it was made, new and reopened.
        Assert.Equal({"Autorizado: CD_USUARIO_AUTORIZOU 1,00, X_DATA True", "Autorizado: CD_USUARIO_AUTORIZOU , X_DATA False"}, Textos.Where(Function(t) t.StartsWith("Autorizado: ")))
        Assert.Equal({"Novo: [] True", "Salvo: [ADMIN] True", "Reaberto: [ADMIN] True", "Novo: [] True", "Reaberto: [] True"}, Textos.Where(Function(t) t.StartsWith("Novo: ") OrElse t.StartsWith("Salvo: ") OrElse t.StartsWith("Reaberto: ")))
        Assert.Equal({"Descontos digitados: False False", "Descontos digitados: True True"}, Textos.Where(Function(t) t.StartsWith("Descontos digitados: ")))
        Assert.Equal({"Desconto do item digitado: True", "Desconto do item digitado: True"}, Textos.Where(Function(t) t.StartsWith("Desconto do item digitado: ")))
    End Sub

    ' The counter quote likewise (its window the quotes' window): saved in the quotes' default situation,
    ' here one that checks the limit, its item 10 x 15,00 typed in its own grid, then edited and saved
    ' again past the limit, which ADMIN authorises; then a new one in the same window, saved.
    Private Shared Sub OrcarNoBalcaoComLimite(Logon As Form)
        Cliente()
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_ANALISE_CREDITO (CD_ENTIDADE, CD_USUARIO, VL_LIMITE) VALUES (46, 1, 100)")
        VendaTests.Banco().Execute("UPDATE DBO.TBL_STATUS_ORDEM_SERVICO SET X_VALIDA_LIMITE_CREDITO = true WHERE CD_STATUS = 1")
        VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 1")
        VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_ALTERA_VALOR_ORCAMENTO = 1 WHERE CD_CODUSUARIO = 1")
        Dim Codigo = "", Novo = ""
        Try
            Programa.Principal().Show()
            ClientesTests.NaJanela("frm_Orcamentos_Balcao", Sub(Janela)
                                                                ClientesTests.Tecla(Janela, "Cd_Novo")
                                                                For Each Campo In {({"txt_Cliente", "46"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "4"})}
                                                                    Digitar(Janela, Campo(0), Campo(1))
                                                                Next
                                                                ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                                Codigo = ClientesTests.Texto(Janela, "lbl_Cod")
                                                                DocumentosTests.ItensNaJanela(Janela, {"1", "10", "15"})
                                                                ClientesTests.Tecla(Janela, "Cd_Editar")
                                                                Autorizar()
                                                                ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                                Programa.Sim.Clear()
                                                                AnotarRodape("Salvo: ", Janela)
                                                                ClientesTests.Tecla(Janela, "Cd_Editar")
                                                                AutorizadoEParado(Janela, "txt_DtEntrega")
                                                                ClientesTests.Tecla(Janela, "Cd_Cancelar")
                                                                ' The next quote in the same window.
                                                                ClientesTests.Tecla(Janela, "Cd_Novo")
                                                                For Each Campo In {({"txt_Cliente", "46"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "4"})}
                                                                    Digitar(Janela, Campo(0), Campo(1))
                                                                Next
                                                                ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                                Novo = ClientesTests.Texto(Janela, "lbl_Cod")
                                                                AnotarRodape("Novo: ", Janela)
                                                                ClientesTests.Fechar(Janela)
                                                            End Sub)
            ClientesTests.Menu(Programa.Principal(), "mnu_Cadastros_Orcamentos")
            Autorizado(Codigo)
            Autorizado(Novo)
        Finally
            VendaTests.Banco().Execute("UPDATE DBO.TBL_STATUS_ORDEM_SERVICO SET X_VALIDA_LIMITE_CREDITO = false WHERE CD_STATUS = 1")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 0")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_ALTERA_VALOR_ORCAMENTO = 0 WHERE CD_CODUSUARIO = 1")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ANALISE_CREDITO WHERE CD_ENTIDADE = 46")
            For Each Tabela In {"TBL_ORCAMENTOS_ITENS_LOG", "TBL_ORCAMENTOS_ITENS", "TBL_ORCAMENTOS"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_ORCAMENTO IN (" & Val(Codigo) & ", " & Val(Novo) & ")")
            Next
        End Try
    End Sub

    ' The authorised counter quote names ADMIN; the next one saved in the same window, after a save
    ' authorised and then stopped, has no authoriser and an empty label; each shows when it was made.
    <Fact>
    Public Sub OrcamentoBalcao_AutorizadoAlemDoLimite_GuardaQuemAutorizou()
        Dim Textos = Programa.Executar(AddressOf OrcarNoBalcaoComLimite)
        Assert.True(Textos.Where(Function(t) t = "DESEJA AUTORIZAR CRÉDITO/VENDA?").Count() = 2, String.Join(vbLf, Textos))
        Assert.Equal({"Autorizado: CD_USUARIO_AUTORIZOU 1,00, X_DATA True", "Autorizado: CD_USUARIO_AUTORIZOU , X_DATA False"}, Textos.Where(Function(t) t.StartsWith("Autorizado: ")))
        Assert.Equal({"Salvo: [ADMIN] True", "Novo: [] True"}, Textos.Where(Function(t) t.StartsWith("Salvo: ") OrElse t.StartsWith("Novo: ")))
    End Sub

    ' A counter quote saved in its window with an item on the seed's quote settings, the counter quote
    ' window set as the quotes' window and the company's flow of the seed's three situations: new, it
    ' shows the quotes' default situation, the flow's first, locked; found again, edited (F2), saved and
    ' moved forward.
    Private Shared Sub OrcarComSituacaoPadrao(Logon As Form)
        Cliente()
        VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 1")
        ' ADMIN types the item's price; the branch's stock of the product, which the window shows.
        VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_ALTERA_VALOR_ORCAMENTO = 1 WHERE CD_CODUSUARIO = 1")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL = 1")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (1, 1, 1, 100)")
        Dim Codigo = ""
        Try
            Dim Principal = Programa.Principal()
            Principal.Show()
            ClientesTests.NaJanela("frm_Orcamentos_Balcao", Sub(Janela)
                                                                ClientesTests.Tecla(Janela, "Cd_Novo")
                                                                For Each Campo In {({"txt_Cliente", "46"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})}
                                                                    Digitar(Janela, Campo(0), Campo(1))
                                                                Next
                                                                Mostrada(Janela)
                                                                ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                                Codigo = ClientesTests.Texto(Janela, "lbl_Cod")
                                                                ' Its item (product 1, 1 x 10,00), saved by Enter on its last box.
                                                                Programa.Sim.Add("Confirma Gravar o Item?")
                                                                Digitar(Janela, "txt_Produto", "1")
                                                                Digitar(Janela, "txt_NrQuantidade", "1")
                                                                Digitar(Janela, "txt_VlUnitario", "10")
                                                                VendaTests.Tecla(Janela.Controls.Find("txt_PrDesconto_Item", True).Single(), New KeyEventArgs(Keys.Enter))
                                                                Programa.Sim.Clear()
                                                                VendaTests.AnotarLinhas("Situação: ", "SELECT CD_STATUS_SITUACAO FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Codigo))
                                                                ClientesTests.Tecla(Janela, "Cd_Cancelar")
                                                                Digitar(Janela, "txt_Codigo", Codigo)
                                                                ClientesTests.Tecla(Janela, "Cd_Editar")
                                                                Programa.Anotar("Editando: " & CType(Janela.GetType().GetField("_btn_Salvar", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Janela), ToolStripItem).Enabled)
                                                                Mostrada(Janela)
                                                                ClientesTests.Tecla(Janela, "Cd_Salvar")
                                                                VendaTests.AnotarLinhas("Situação: ", "SELECT CD_STATUS_SITUACAO FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Codigo))
                                                                Programa.Sim.Add("Confirma Atualizar Status do Orçamento Nr.: " & Codigo & "?" & vbCrLf & vbCrLf & "CLIENTE: CLIENTE CREDITO")
                                                                ClientesTests.Menu(Janela, "btn_Atualiza_Status")
                                                                Programa.Sim.Clear()
                                                                VendaTests.AnotarLinhas("Situação: ", "SELECT CD_STATUS_SITUACAO FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Codigo))
                                                                VendaTests.AnotarLinhas("Log: ", "SELECT DS_TABELA, DS_CAMPO, DS_DADOS_ANTERIORES, DS_DADOS_ATUAIS FROM DBO.TBL_LOG WHERE DS_FORMULARIO = 'frm_Orcamentos' AND CD_CHAVE_TABELA = '" & Val(Codigo) & "'")
                                                                ClientesTests.Fechar(Janela)
                                                            End Sub)
            ClientesTests.Menu(Principal, "mnu_Cadastros_Orcamentos")
        Finally
            VendaTests.Banco().Execute("UPDATE DBO.TBL_CONFIGURACOES_ORCAMENTOS SET NR_TELA_ORCAMENTO_ABRIR = 0")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET X_ALTERA_VALOR_ORCAMENTO = 0 WHERE CD_CODUSUARIO = 1")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL = 1")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS_ITENS_LOG WHERE CD_ORCAMENTO = " & Val(Codigo))
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_LOG WHERE CD_CHAVE_TABELA = '" & Val(Codigo) & "'")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Val(Codigo))
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Val(Codigo))
        End Try
    End Sub

    ' The situation box as the user sees it: code, name, and whether it takes keys.
    Private Shared Sub Mostrada(Janela As Form)
        Programa.Anotar("Mostrada: " & String.Join(" ", {"txt_Status_Situacao", "lbl_Status_Situacao"}.Select(Function(c) ClientesTests.Texto(Janela, c))) & " " & Janela.Controls.Find("txt_Status_Situacao", True).Single().Enabled)
    End Sub

    ' The quote, new and edited, shows and is saved with the default situation; moving it forward takes
    ' it to the flow's next situation and writes its row in the history log, with no warning.
    <Fact>
    Public Sub OrcamentoBalcao_SituacaoPadraoEditadoESituacaoNoLog()
        Dim Textos = Programa.Executar(AddressOf OrcarComSituacaoPadrao)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.StartsWith("Usuário sem Permissão") OrElse t.StartsWith("Banco de Dados de Log")), String.Join(vbLf, Textos))
        Assert.Contains("Editando: True", Textos)
        Assert.Equal({"Mostrada: 1 EM ABERTO False", "Mostrada: 1 EM ABERTO False"}, Textos.Where(Function(t) t.StartsWith("Mostrada: ")))
        Assert.Equal({"Situação: CD_STATUS_SITUACAO 1,00", "Situação: CD_STATUS_SITUACAO 1,00", "Situação: CD_STATUS_SITUACAO 2,00"}, Textos.Where(Function(t) t.StartsWith("Situação: ")))
        Assert.Equal({"Log: DS_TABELA TBL_ORCAMENTOS, DS_CAMPO txt_Status, DS_DADOS_ANTERIORES 1, DS_DADOS_ATUAIS 2"}, Textos.Where(Function(t) t.StartsWith("Log: ")))
    End Sub

    ' The login window's Conectar clicked with the seed's ADMIN, as the user logs in.
    Private Shared Sub Conectar(Logon As Form)
        Dim Campo = Function(Nome As String) Logon.Controls.Find(Nome, True).Single()
        Campo("cmb_Conexao").Text = "PDV"
        Campo("txt_Usuario").Text = "ADMIN"
        Campo("txt_Senha").Text = "admin"
        CType(Campo("cmd_Conectar"), Button).PerformClick()
    End Sub

    Private Shared Sub ConectarDuasVezes(Logon As Form)
        Conectar(Logon)
        Conectar(Logon)
    End Sub

    ' A start after one in which the licence check refused the login twice: its login reaches the
    ' licence check again, with no error on the logins the refused ones left open.
    <Fact>
    Public Sub Logon_DepoisDeDuasRecusas_ChegaNaLicencaSemErro()
        Dim Recusas = Programa.Executar(AddressOf ConectarDuasVezes)
        Assert.Equal(2, Recusas.Where(Function(t) t.StartsWith("Licença não encontrada")).Count())
        Dim Textos = Programa.Executar(AddressOf Conectar)
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ")), String.Join(vbLf, Textos))
        Assert.Contains(Textos, Function(t) t.StartsWith("Licença não encontrada"))
    End Sub

End Class

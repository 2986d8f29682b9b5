' Sells a receipt at the till, links it into an other note of type 8 through the coupons' window,
' then reopens the note, logging what the database holds at each step. Vincular sets up handlers
' with OutrasNotasTests.Quando, which run as each window opens, and only then calls
' OutrasNotasTests.Abrir. Codigo is set inside the note's handler and read by the Finally block,
' which deletes the note's and the receipt's rows. The test runs Vincular through
' Programa.Executar and checks the logged lines.
Imports Xunit

''' <summary>
''' Referenced coupons, behind the licence check: a coupon sold at the till linked into an other note
''' of the referenced coupons' document type (frm_Outras_Notas, frm_Importar_Cupom), and what the
''' program wrote read back.
''' </summary>
Public Class CuponsTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    ' A receipt sold at the till (the seed's product, paid in cash); then an other note of type 8
    ' (referenced coupons) on the branch's series 4: the type typed opens the coupons' window, where
    ' the customer's receipts of the day are searched, the till's receipt ticked and the note made
    ' ("Gerar"); the note the window opens on is saved, and reopened from the notes' search.
    Private Shared Sub Vincular(Logon As Form)
        ' The main window sells the receipt whose code is later searched for in the coupons' grid.
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        VendaCompletaTests.Ler(Principal, "7891234567895")
        ' st_PDV shows the receipt's code (CD_PDV), which is used to find the grid row and to
        ' delete the receipt's rows afterwards.
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        ' When no receipt was opened, the method returns before the Try, so there is nothing to
        ' clean up; the test then fails on its missing success message.
        If Not IsNumeric(Cupom) Then Return
        Dim Codigo As String = ""
        Try
            VendaTests.Tecla(Principal, New KeyEventArgs(Keys.F5))
            ' The 20,00 paid is more than the item's 10,00 total that the assertions expect.
            CType(VendaTests.Membro(Principal, "txt_VlPagar"), TextBox).Text = "20,00"
            VendaTests.Tecla(CType(VendaTests.Membro(Principal, "txt_VlPagar"), TextBox), New KeyPressEventArgs(ChrW(Keys.Enter)))
            ' This confirmation is added before any window opens, so it is already queued when the
            ' coupons' import asks for it.
            Programa.Sim.Add("Confirmar Importar Cupons?")
            ' Both handlers are registered before Abrir, so each one is in place when its window
            ' appears.
            OutrasNotasTests.Quando("frm_Outras_Notas", Sub(Nota)
                                                             ClientesTests.Tecla(Nota, "Cd_Novo")
                                                             ClientesTests.Digitar(Nota, "txt_SerieNF", "4")
                                                             ClientesTests.Digitar(Nota, "txt_TipoDoc", "8")
                                                             ' The note's code is read after the type is typed,
                                                             ' so it is the note the coupons' window left open.
                                                             Codigo = ClientesTests.Texto(Nota, "lbl_Cod")
                                                             Programa.Anotar("Nota: " & Codigo & " " & ClientesTests.Texto(Nota, "lbl_TipoDoc"))
                                                             ' X_CUPOM and X_NUMERO are compared inside the SQL
                                                             ' so the logged line holds True or False instead of
                                                             ' generated keys, and the assertion can use fixed
                                                             ' text.
                                                             VendaTests.AnotarLinhas("Vínculo: ", "SELECT r.CD_PDV = " & Val(Cupom) & " AS X_CUPOM, r.NR_CUPOM = p.NR_CUPOM_FISCAL AS X_NUMERO, r.CD_IMPRESSORA, r.NR_CAIXA, r.CD_MODELO FROM DBO.TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS r JOIN DBO.TBL_PDV p ON p.CD_PDV = r.CD_PDV WHERE r.CD_NOTA = " & Val(Codigo))
                                                             ' The join has no link to the item: it only brings
                                                             ' in the receipt's fiscal number, to be compared
                                                             ' with each item's NR_CUPOM_REF.
                                                             VendaTests.AnotarLinhas("Item: ", "SELECT i.CD_ITEM, i.CD_MATERIAL, i.CD_CME, i.NR_QUANTIDADE, i.VL_TOTAL, i.NR_CUPOM_REF = p.NR_CUPOM_FISCAL AS X_NUMERO FROM DBO.TBL_NOTAS_EMITIDAS_ITENS i JOIN DBO.TBL_PDV p ON p.CD_PDV = " & Val(Cupom) & " WHERE i.CD_NOTA = " & Val(Codigo) & " ORDER BY i.CD_ITEM")
                                                             VendaTests.AnotarLinhas("Total: ", "SELECT CD_TIPODOCUMENTO, CD_SERIE_NF, CD_ENTIDADE, NR_ITENS, VL_TOTAL FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Codigo))
                                                             ' The note the coupons made has no NF-e purpose: the user gives it one, and the sale's presence.
                                                             ClientesTests.Tecla(Nota, "Cd_Editar")
                                                             ' Finalidade 1 and the combo's index 1 are read back
                                                             ' below as NR_FINALIDADE_NFE 1,00 and NR_IND_PRES
                                                             ' 1,00.
                                                             ClientesTests.Digitar(Nota, "txt_Finalidade_NFe", "1")
                                                             CType(Nota.Controls.Find("cmb_Nr_Ind_Pres", True).Single(), ComboBox).SelectedIndex = 1
                                                             ClientesTests.Tecla(Nota, "Cd_Salvar")
                                                             VendaTests.AnotarLinhas("Salva: ", "SELECT NR_FINALIDADE_NFE, NR_IND_PRES, NR_ITENS, VL_TOTAL FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = " & Val(Codigo))
                                                             ' Registered before Cd_Pesquisar, so the search
                                                             ' window finds its handler when it opens.
                                                             OutrasNotasTests.Quando("frm_PesqOutras_Notas", Sub(Notas)
                                                                                                                  ' Searched by its code (the list holds other tests' notes too), and chosen.
                                                                                                                  CType(Notas.Controls.Find("cmb_Campos", True).Single(), ComboBox).SelectedIndex = 0
                                                                                                                  ' Val then CStr gives the search box a plain number
                                                                                                                  ' built from the label's text.
                                                                                                                  Notas.Controls.Find("txt_Texto", True).Single().Text = CStr(Val(Codigo))
                                                                                                                  ClientesTests.Menu(Notas, "btn_Pesquisar")
                                                                                                                  ClientesTests.Menu(Notas, "btn_MultiSelecao")
                                                                                                              End Sub)
                                                             ' Mono validates every box as the window closes: the type's again opens the coupons' window, closed.
                                                             OutrasNotasTests.Quando("frm_Importar_Cupom", AddressOf OutrasNotasTests.Fechar)
                                                             ClientesTests.Tecla(Nota, "Cd_Pesquisar")
                                                             ' When the reopened code matches, the line says "a
                                                             ' nota", so the assertion matches fixed text
                                                             ' whatever code was generated.
                                                             Programa.Anotar("Reaberta: " & If(ClientesTests.Texto(Nota, "lbl_Cod") = Codigo, "a nota", ClientesTests.Texto(Nota, "lbl_Cod")) & ", " & ClientesTests.Texto(Nota, "lbl_TipoDoc") & ", " & ClientesTests.Texto(Nota, "txt_OBS"))
                                                             ' The link is logged a second time after reopening;
                                                             ' the test expects it to equal the first.
                                                             VendaTests.AnotarLinhas("Vínculo: ", "SELECT r.CD_PDV = " & Val(Cupom) & " AS X_CUPOM, r.NR_CUPOM = p.NR_CUPOM_FISCAL AS X_NUMERO, r.CD_IMPRESSORA, r.NR_CAIXA, r.CD_MODELO FROM DBO.TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS r JOIN DBO.TBL_PDV p ON p.CD_PDV = r.CD_PDV WHERE r.CD_NOTA = " & Val(Codigo))
                                                             OutrasNotasTests.Fechar(Nota)
                                                         End Sub)
            OutrasNotasTests.Quando("frm_Importar_Cupom", Sub(Cupons)
                                                               ' Each pair holds a box name and its value; the
                                                               ' dates run from today to tomorrow, so the receipt
                                                               ' sold today falls inside the range.
                                                               For Each Campo In {({"txt_Entidade", "2"}), ({"txt_DtInicial", Date.Today.ToString("dd/MM/yyyy")}), ({"txt_DtFinal", Date.Today.AddDays(1).ToString("dd/MM/yyyy")})}
                                                                   ClientesTests.Digitar(Cupons, Campo(0), Campo(1))
                                                               Next
                                                               ClientesTests.Tecla(Cupons, "Cd_Pesquisar")
                                                               Dim Grade = CType(Cupons.Controls.Find("dgv_Cupom", True).Single(), DataGridView)
                                                               ' Single throws unless exactly one row has this
                                                               ' receipt's code, so other receipts from the day do
                                                               ' not matter.
                                                               Dim Linha = Grade.Rows.Cast(Of DataGridViewRow).Single(Function(l) CStr(l.Cells("CD_PDV").Value) = Cupom)
                                                               Linha.Cells("X_GERAR").Value = True
                                                               ' This logs the values the window took from the
                                                               ' receipt before they are overwritten.
                                                               Programa.Anotar(String.Format("Do cupom: carteira {0}, forma {1}, vendedor {2}", ClientesTests.Texto(Cupons, "txt_Carteira"), ClientesTests.Texto(Cupons, "txt_FrPagto"), ClientesTests.Texto(Cupons, "txt_Vendedor")))
                                                               ClientesTests.Digitar(Cupons, "txt_Carteira", "1")
                                                               ClientesTests.Digitar(Cupons, "txt_Vendedor", "3")
                                                               ' The button is read through reflection as an
                                                               ' instance property, public or not, and clicked.
                                                               CType(Cupons.GetType().GetProperty("btn_Gerar_Arquivo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(Cupons), ToolStripItem).PerformClick()
                                                               ' The window is closed only if the generation left
                                                               ' it open.
                                                               If Not Cupons.IsDisposed AndAlso Cupons.Visible Then OutrasNotasTests.Fechar(Cupons)
                                                           End Sub)
            OutrasNotasTests.Abrir()
        Finally
            ' Cleanup runs even when a step throws, and undoes the shared state: the clock, the
            ' queued confirmations, and the temporary link table, which is emptied completely.
            OutrasNotasTests.Relogio.Dispose()
            Programa.Sim.Clear()
            VendaTests.Banco().Execute("DELETE FROM DBO.TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS")
            ' Rows are deleted child tables first, then the note, and then the receipt's child
            ' tables before TBL_PDV.
            For Each Tabela In {"TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS", "TBL_NOTAS_EMITIDAS_ITENS", "TBL_NOTAS_EMITIDAS"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_NOTA = " & Val(Codigo))
            Next
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Cupom)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub CuponsReferenciados_VinculadosAUmaOutraNota()
        ' Executar returns the lines the run logged, and each assertion works on them.
        Dim Textos = Programa.Executar(AddressOf Vincular)
        ' Lines with these prefixes count as failures, and the whole log is shown as the message.
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.StartsWith("Falha: ") OrElse t.StartsWith("Aberta: ") OrElse t.StartsWith("Janela: frm_")), String.Join(vbLf, Textos))
        Assert.Contains("IMPORTAÇÃO GERADA COM SUCESSO!", Textos)
        Assert.Contains(Textos, Function(t) t.StartsWith("Nota: ") AndAlso t.EndsWith(" VENDA REF. CUPOM FISCAL"))
        ' The note's link to the receipt, kept on reopening, with the model of the note's series (99,
        ' not the first series' 55), and the receipt's item with its nature.
        Assert.Equal({"Vínculo: X_CUPOM True, X_NUMERO True, CD_IMPRESSORA 1,00, NR_CAIXA 1,00, CD_MODELO 99,00", "Vínculo: X_CUPOM True, X_NUMERO True, CD_IMPRESSORA 1,00, NR_CAIXA 1,00, CD_MODELO 99,00"}, Textos.Where(Function(t) t.StartsWith("Vínculo: ")))
        ' A single item, with the seed product's code and nature, and a fiscal number matching the
        ' receipt.
        Assert.Equal({"Item: CD_ITEM 1,00, CD_MATERIAL 1,00, CD_CME 1,00, NR_QUANTIDADE 1,00, VL_TOTAL 10,00, X_NUMERO True"}, Textos.Where(Function(t) t.StartsWith("Item: ")))
        ' The note keeps the type, series and customer typed in the windows, with the receipt's
        ' total.
        Assert.Contains("Total: CD_TIPODOCUMENTO 8,00, CD_SERIE_NF 4,00, CD_ENTIDADE 2,00, NR_ITENS 1,00, VL_TOTAL 10,00", Textos)
        Assert.Contains("Salva: NR_FINALIDADE_NFE 1,00, NR_IND_PRES 1,00, NR_ITENS 1,00, VL_TOTAL 10,00", Textos)
        ' The note's remark begins with the referenced-coupons text and ends with the receipt's
        ' printer.
        Assert.Contains(Textos, Function(t) t.StartsWith("Reaberta: a nota, VENDA REF. CUPOM FISCAL, NF. Ref. Cupons Fiscais Nr.: ") AndAlso t.EndsWith(" ECF: 1 - EMULADOR"))
    End Sub

End Class

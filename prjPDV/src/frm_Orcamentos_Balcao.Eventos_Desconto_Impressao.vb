' Event handlers for the counter quote form. They cover header discount entry (as an amount or a
' percentage), lookup of a quote by code, saving before the instalment breakdown, item save from
' the unit-price reason field, and the print buttons. Both discount handlers follow the same order
' of checks. Each first runs an upper cap, then the payment method's configured maximum, which can
' be overridden through frm_Autoriza_Credito. Next comes the optional removal of promotional rows
' from the base, and finally the other discount field is recalculated. Handlers share form state:
' txt_DescCampo short-circuits validation, frm_Chamou names the caller before a dialog opens, and
' X_Autorizou_Credito is read back after the authorization dialog.
Imports Mivorio.Empresarial.Design.ViewModels

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    Private Sub txt_VlDesconto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_VlDesconto.Validating
        Try
            ' The handler returns at once when the text equals txt_DescCampo. The percentage
            ' handler sets txt_DescCampo to the amount it computes, so this handler does not
            ' recompute the percentage from that amount.
            If txt_VlDesconto.Text = txt_DescCampo Then Exit Sub
            ' Fields are formatted before CDbl reads them. Any error icon left on the percentage
            ' field by an earlier check is cleared.
            Call Formata_Campos() : Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")
            ' Passes the typed amount, the item discount total and the quote code to Funcoes.
            ' Nothing here reads back a result.
            Call Funcoes.Zerar_Desconto_Cabecalho_Item(txt_VlDesconto.Text, Vl_Desconto_Itens, lbl_Cod.Text, 7)
            ' The cap here uses the quote total. With promotional items left out, the amount is
            ' checked again below against the product base without them, which the percentage uses.
            If CDbl(txt_VlDesconto.Text) > CDbl(ed_VlTotalNF.Text) Then
                MsgBox("Valor do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_VlDesconto.Text = 0 : txt_PrDesconto.Text = 0
                txt_VlDesconto.Focus() : Call Formata_Campos() : Exit Sub
            End If
            ' Records that the payment method limit was exceeded and the authorization dialog ran.
            ' When it is set, the final payment method check at the end is skipped.
            Dim MsgbInseriuSenhaDescontoFrPagto As Boolean = False
            Dim X_Msg As String = ""
            If IsNumeric(txt_FrPagto.Text) Then
                ' Reads the maximum discount amount for the selected payment method, and only when
                ' the payment code is numeric. A blank or non-numeric result becomes 0 below, and
                ' 0 means no limit is applied.
                X_Msg = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text, "", "", False)
            End If
            If Not IsNumeric(X_Msg) Then X_Msg = 0
            If X_Msg > 0 Then
                ' For example, a configured maximum of 50 with a typed discount of 60 shows the
                ' message and opens the authorization form. A discount of 50 passes.
                If CDbl(txt_VlDesconto.Text) > CDbl(X_Msg) Then
                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                           vbCrLf & "Valor Máximo de Desconto Configurado: " & X_Msg, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    MsgbInseriuSenhaDescontoFrPagto = True
                    ' frm_Chamou tells the authorization form which caller opened it. The outcome
                    ' is read from X_Autorizou_Credito right after the call. False resets both
                    ' discount fields to 0 and returns focus to the amount.
                    frm_Chamou = Me.Name & "_Desconto"
                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                    If X_Autorizou_Credito = False Then
                        txt_PrDesconto.Text = 0
                        txt_VlDesconto.Text = 0
                        txt_VlDesconto.Focus() : Call Formata_Campos() : Exit Sub
                    End If
                End If
            End If
            ' Both variables take their type from their initializers as text. The arithmetic below
            ' converts them implicitly, and VL_PROMOCAO = "0" keeps the base unchanged when
            ' nothing is excluded.
            Dim VL_VALOR_TOTAL = ed_VlProdutos.Text,
                VL_PROMOCAO = "0"
            ' Promotional rows are excluded only when the setting to spread the discount over
            ' promotional products is off. Otherwise VL_PROMOCAO stays 0 and the base is the full
            ' product value.
            If X_Ratear_Desconto_Produto_Promocao = False Then
                For I As Int64 = 0 To dgv_Detalhamento.RowCount - 1 Step 1
                    ' The DBNull test comes first, so rows with no promotion flag are skipped
                    ' instead of failing the comparison with 1.
                    If Not IsDBNull(dgv_Detalhamento.Rows(I).Cells("X_PROMOCAO").Value) AndAlso dgv_Detalhamento.Rows(I).Cells("X_PROMOCAO").Value = 1 Then
                        'Não Zerar o Detalhamento, Pois iria Deletar o Desconto no Banco de Dados
                        VL_PROMOCAO += CDbl(dgv_Detalhamento.Rows(I).Cells("VL_TOTAL").Value)
                    End If
                Next I
                If Not IsNumeric(VL_PROMOCAO) Then VL_PROMOCAO = 0
                ' The warning appears on every validation that finds a promotional total above
                ' zero, before the discount is applied.
                If VL_PROMOCAO > 0 Then MsgBox("ATENÇÃO..." &
                               vbCrLf & "O DESCONTO SERÁ CALCULADO SOMENTE AOS PRODUTOS SEM PROMOÇÃO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If
            VL_VALOR_TOTAL -= VL_PROMOCAO
            ' This catches amounts that pass the cap against the quote total but exceed the
            ' reduced base. For example, products 1000, promotional rows 200 and a discount of 900
            ' give a base of 800, so the discount is rejected.
            If VL_PROMOCAO > 0 AndAlso CDbl(txt_VlDesconto.Text) > CDbl(VL_VALOR_TOTAL) Then
                MsgBox("Valor do Desconto não pode ser Maior que o Valor dos Produtos sem Promoção", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_VlDesconto.Text = 0 : txt_PrDesconto.Text = 0
                txt_VlDesconto.Focus() : Call Formata_Campos() : Exit Sub
            End If
            ' The percentage is taken against the product value minus promotional items, not
            ' against ed_VlTotalNF. For example, products 1000, promotional rows 200 and a
            ' discount of 80 give a base of 800, so the percentage is 10. A zero base gives 0.
            txt_PrDesconto.Text = If(VL_VALOR_TOTAL > 0, ((txt_VlDesconto.Text / VL_VALOR_TOTAL) * 100), 0)
            ' The cascade label is cleared because a typed amount replaces any cascade discount.
            ' The percentage handler depends on this label being empty before it recomputes the
            ' amount.
            lbl_PrDesconto_Cascata.Text = "" : Call Formata_Campos()
            ' Runs only when the authorization dialog was not shown, so the user is not asked to
            ' authorize the same discount twice.
            If Not MsgbInseriuSenhaDescontoFrPagto Then Call Get_Verifica_Percentual_Desconto_FrPagto(False, True)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_PrDesconto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrDesconto.GotFocus
        Call Procedures.ComFocus(txt_PrDesconto, "Percentual de Desconto.", 0)
    End Sub
    Private Sub txt_PrDesconto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_PrDesconto.KeyPress
        ' Verifica_Itens decides whether the key is suppressed. Clearing the cascade label means
        ' any key typed here switches back to a plain percentage.
        e.Handled = Verifica_Itens() : lbl_PrDesconto_Cascata.Text = ""
        ' '+' opens the cascade discount form, and "_Cabecalho" in frm_Chamou marks this as a
        ' header discount.
        If e.KeyChar = "+" Then
            frm_Chamou = Me.Name & "_Cabecalho"
            Centra_Pesquisa_Sem_Maximizar(frm_Pedidos_Desconto_Cascata)
        End If
        ' The item discount check runs only when Verifica_Itens did not already suppress the key.
        If e.Handled = False Then e.Handled = Funcoes.Validar_Desconto_Cabecalho_Item(Vl_Desconto_Itens)
        ' NumerosD filters the character using the active control's current text, so characters it
        ' does not allow are replaced before they reach the field.
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_PrDesconto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrDesconto.LostFocus
        Call Procedures.SemFocus(txt_PrDesconto, 1)
    End Sub
    Private Sub txt_PrDesconto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_PrDesconto.Validating
        Try
            ' Same guard as the amount handler. Returning here keeps the field unchanged when the
            ' text still matches txt_DescCampo.
            If txt_PrDesconto.Text = txt_DescCampo Then Exit Sub
            Call Formata_Campos() : Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")
            Call Funcoes.Zerar_Desconto_Cabecalho_Item(txt_PrDesconto.Text, Vl_Desconto_Itens, lbl_Cod.Text, 7)
            ' The text is compared with 100 through implicit numeric conversion. A value such as
            ' 100.5 resets both fields to 0, and exactly 100 is allowed.
            If txt_PrDesconto.Text > 100 Then
                MsgBox("Percentual do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_PrDesconto.Text = 0 : txt_VlDesconto.Text = 0
                txt_PrDesconto.Focus() : Call Formata_Campos() : Exit Sub
            End If
            Dim MsgbInseriuSenhaDescontoFrPagto As Boolean = False
            Dim X_Msg As String = ""
            If IsNumeric(txt_FrPagto.Text) Then
                ' Same lookup as the amount handler, but it reads the maximum percentage
                ' configured for the payment method.
                X_Msg = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text, "", "", False)
            End If
            If Not IsNumeric(X_Msg) Then X_Msg = 0
            If X_Msg > 0 Then
                ' For example, a configured maximum of 5 with a typed 8 opens the authorization
                ' form. Declining it zeroes both fields.
                If CDbl(txt_PrDesconto.Text) > CDbl(X_Msg) Then
                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." &
                           vbCrLf & "Percentual Máximo de Desconto Configurado: " & X_Msg, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    MsgbInseriuSenhaDescontoFrPagto = True
                    frm_Chamou = Me.Name & "_Desconto"
                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                    If X_Autorizou_Credito = False Then
                        txt_PrDesconto.Text = 0
                        txt_VlDesconto.Text = 0
                        txt_PrDesconto.Focus() : Call Formata_Campos() : Exit Sub
                    End If
                End If
            End If
            ' The same base calculation as in the amount handler, so both fields use the product
            ' value without promotional rows when spreading is off.
            Dim VL_VALOR_TOTAL = ed_VlProdutos.Text,
                VL_PROMOCAO = "0"
            If X_Ratear_Desconto_Produto_Promocao = False Then
                For I As Int64 = 0 To dgv_Detalhamento.RowCount - 1 Step 1
                    If Not IsDBNull(dgv_Detalhamento.Rows(I).Cells("X_PROMOCAO").Value) AndAlso dgv_Detalhamento.Rows(I).Cells("X_PROMOCAO").Value = 1 Then
                        'Não Zerar o Detalhamento, Pois iria Deletar o Desconto no Banco de Dados
                        VL_PROMOCAO += CDbl(dgv_Detalhamento.Rows(I).Cells("VL_TOTAL").Value)
                    End If
                Next I
                If Not IsNumeric(VL_PROMOCAO) Then VL_PROMOCAO = 0
                If VL_PROMOCAO > 0 Then MsgBox("ATENÇÃO..." &
                               vbCrLf & "O DESCONTO SERÁ CALCULADO SOMENTE AOS PRODUTOS SEM PROMOÇÃO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If
            VL_VALOR_TOTAL -= VL_PROMOCAO
            ' The amount is derived only when no cascade discount is active. For example, a base
            ' of 800 and 10 percent give 80. While the cascade label has text, the amount set by
            ' the cascade form is kept.
            If Trim(lbl_PrDesconto_Cascata.Text) = "" Then txt_VlDesconto.Text = (VL_VALOR_TOTAL * (txt_PrDesconto.Text / 100))
            Call Formata_Campos()
            ' Storing the computed amount in txt_DescCampo makes the amount field's validation
            ' return early when focus passes through it unchanged. A percentage of 0 leaves the
            ' guard as it was.
            If txt_PrDesconto.Text > 0 Then txt_DescCampo = txt_VlDesconto.Text
            ' Runs only when the authorization dialog was not shown. The arguments mirror the
            ' amount handler's call with their order reversed.
            If Not MsgbInseriuSenhaDescontoFrPagto Then Call Get_Verifica_Percentual_Desconto_FrPagto(True, False)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Codigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Codigo.GotFocus
        Call Procedures.ComFocus(txt_Codigo, "Código para Pesquisar.", 0)
    End Sub
    Private Sub txt_Codigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Codigo.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Codigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Codigo.LostFocus
        Call Procedures.SemFocus(txt_Codigo, 1)
    End Sub
    Private Sub txt_Codigo_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Codigo.Validating
        Try
            ' The early return keeps a revisited, unchanged code from reloading the quote.
            ' Non-numeric text skips the search and only resets the status bar.
            If txt_Codigo.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Codigo.Text) Then
                Dim TbLocalizacao As New ADODB.Recordset
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados." : Application.DoEvents()
                TbLocalizacao.ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount report the real number of rows, which the
                ' found/not-found test below depends on.
                TbLocalizacao.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Dim StrSql, sWhereSQL As String
                sWhereSQL = "(CD_ORCAMENTO = " & txt_Codigo.Text & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")"
                ' When viewing other sellers' quotes is blocked and the user is linked to a
                ' seller, only that seller's quotes can be found.
                If X_Bloquear_Visualizar_Orcamentos_Outros_Vendedores AndAlso Codigo_Usuario_Vendedor > 0 Then sWhereSQL &= " AND (CD_VENDEDOR = " & Codigo_Usuario_Vendedor & ")"
                StrSql = "SELECT CD_ORCAMENTO FROM DBO.TBL_ORCAMENTOS WHERE (" & sWhereSQL & ")"
                ' The open is retried while Get_DeadLock returns true for the failure. Any other
                ' failure leaves the loop.
                Do
                    Try
                        TbLocalizacao.Open(StrSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        Exit Do
                    Catch exBanco As Exception
                        If Not Procedures.Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, exBanco.Message & vbCrLf & "Comando: " & StrSql) Then Exit Do
                    End Try
                Loop
                StrSql = String.Empty
                ' A match loads the quote through Localizar using Codigo_Pesquisado. No match
                ' clears the code and starts a new blank quote with Novo(0).
                If TbLocalizacao.RecordCount > 0 Then
                    Codigo_Pesquisado = TbLocalizacao.Fields("CD_ORCAMENTO").Value
                    Call Localizar()
                Else
                    MsgBox("Nenhum Registro Localizado!" &
                           vbCrLf & "O Código Digitado é Utilizado Apenas para Pesquisa.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    If txt_Codigo.Enabled = True Then txt_Codigo.Focus()
                    txt_Codigo.Text = "" : Call Novo(0)
                End If
                TbLocalizacao.Close()
                TbLocalizacao = Nothing
            End If
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The fiscal document check runs only when the non-fiscal check returns False.
    ''' </summary>
    Private Sub btn_Orcamento_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Funcoes.Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) = False Then Funcoes.Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True)
    End Sub
    Private Sub btn_Detalhamento_Parcelas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Detalhamento_Parcelas.Click
        Try
            ' A locked record stops the handler before any save or dialog.
            If Set_Registro_Bloqueado(True, 1, TbCabecalho, Me) = True Then Exit Sub
            ' A new quote is saved first so the instalment form has a code. If the code is still
            ' not numeric after Gravar, the save did not produce a record and the form is not
            ' opened.
            If Not IsNumeric(lbl_Cod.Text) Then
                Call Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            Else
                ' For an existing quote, the save prompt appears only when the user has change
                ' permission and the edit button is disabled. Otherwise the form opens straight
                ' away.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then Call Gravar(0)
                    End If
                End If
            End If
            frm_Chamou = Me.Name & "_PDV" : Call Centra_Detalhamento(frm_Orcamentos_Parcelas, 1)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Motivo_VlUnitario_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Motivo_VlUnitario.GotFocus
        Call Procedures.ComFocus(txt_Motivo_VlUnitario, "Motivo Valor Unitário Abaixo Valor Mínimo Permitido", 0)
    End Sub
    Private Sub txt_Motivo_VlUnitario_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Motivo_VlUnitario.KeyDown
        ' Enter saves the item from this field only when packaging type is disabled, cost is
        ' hidden and commission is not both visible and enabled.
        If txt_Tipo_Embalagem.Enabled = True OrElse txt_VlCusto.Visible = True OrElse (txt_PrComissao.Visible = True And txt_PrComissao.Enabled = True) Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            Call Formata_Campos()
            If MsgBox("Confirma Gravar o Item?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                If IsNumeric(lbl_Cod.Text) Then
                    Dim Vl As String = ""
                    ' A numeric NR_CUPOM_FISCAL in TBL_PDV for this quote means a fiscal receipt
                    ' is already linked. The item is not saved, and the quote is reloaded to
                    ' discard the edits.
                    Vl = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)
                    If IsNumeric(Vl) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." &
                               vbCrLf & "Cupom Fiscal Nr.: " & Vl, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(lbl_Cod.Text) Then Codigo_Pesquisado = lbl_Cod.Text : Localizar()
                        Exit Sub
                    End If
                End If
                Call Gravar_Itens(0)
            End If
        End If
    End Sub
    Private Sub txt_Motivo_VlUnitario_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Motivo_VlUnitario.LostFocus
        Call Procedures.SemFocus(txt_Motivo_VlUnitario, 1)
    End Sub
    Private Sub txt_Motivo_VlUnitario_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Motivo_VlUnitario.Validating
        If txt_Motivo_VlUnitario.Text = txt_DescCampo Then Exit Sub
        ' A blank reason only sets the error icon. Validation is not cancelled, so focus can still
        ' leave the field.
        If Trim(txt_Motivo_VlUnitario.Text) = "" Then
            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Motivo Valor Unitário é Obrigatório.")
        Else
            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
        End If
    End Sub

    Private Sub btn_Copiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Copiar.Click
        Call Copiar_Registro()
    End Sub
    Private Sub btn_ImprimirPedido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ImprimirPedido.Click
        Try
            ' Printing is triggered by sending the keystroke configured in Cd_Imprimir. The form's
            ' own key handling for that key does the work, wrapped in braces as SendKeys expects.
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_ImprimirPedido_Modelo2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ImprimirPedido_Modelo2.Click
        Call Relatorio(1)
    End Sub
    Private Sub btn_ImprimirPedido_Modelo3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ImprimirPedido_Modelo3.Click
        Call Relatorio(2)
    End Sub
    Private Sub txt_Impostos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Impostos.GotFocus
        Call Procedures.ComFocus(txt_Impostos, "Descrição dos Impostos do Orçamento.", 0)
    End Sub
    Private Sub txt_Impostos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Impostos.KeyPress
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub
    Private Sub txt_Impostos_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Impostos.LostFocus
        Call Procedures.SemFocus(txt_Impostos, 1)
    End Sub
    Private Sub txt_Impostos_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Impostos.Validating
        Try
            If txt_Impostos.Text = txt_DescCampo Then Exit Sub
            ' As with the reason field, an empty description only flags the field without
            ' cancelling validation.
            If Trim(txt_Impostos.Text) = "" Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Impostos, "Descrição dos Impostos é Obrigatório.")
            Else
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Impostos, "")
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Validade_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Validade.GotFocus
        Try
            Call Procedures.ComFocus(txt_Validade, "Prazo de Validade do Orçamento.", 0)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Validade_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Validade.KeyPress
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub
    Private Sub txt_Validade_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Validade.LostFocus
        Try
            Call Procedures.SemFocus(txt_Validade, 1)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Validade_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Validade.Validating
        Try
            If txt_Validade.Text = txt_DescCampo Then Exit Sub
            ' The validity text is filtered by Funcoes.Letras on key press. Here it is only
            ' checked for being non-blank.
            If Trim(txt_Validade.Text) = "" Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Validade, "Prazo de Validade do Orçamento é Obrigatório.")
            Else
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Validade, "")
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_ImprimirPedido_Modelo4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ImprimirPedido_Modelo4.Click
        Call Relatorio(4)
    End Sub
    Private Sub btn_Imprimir_DAV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Imprimir_DAV.Click
        ' The DAV report prints only when neither the non-fiscal nor the fiscal check returns
        ' True.
        If Funcoes.Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) = True Then Exit Sub
        If Funcoes.Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) = True Then Exit Sub
        Call Relatorio_DAV()
    End Sub
    Private Sub txt_Status_Situacao_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Status_Situacao.GotFocus
        Call Procedures.ComFocus(txt_Status_Situacao, "Código da Carteira.", 1)
    End Sub
    Private Sub txt_Status_Situacao_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Status_Situacao.LostFocus
        Call Procedures.SemFocus(txt_Status_Situacao, 1)
    End Sub
    Private Sub txt_Status_Situacao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Status_Situacao.KeyPress
        ' Numeros maps the key code to the character kept, so only characters it allows reach the
        ' status field.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

End Class

' Handles keyboard, focus and validation events for the unit price, quantity, total and product
' fields of the counter budget form. Pressing Enter in the price or quantity field asks for
' confirmation and saves the item through Gravar_Itens, but only when no secondary input is
' pending. For a budget that already has a code, it first refuses changes when a fiscal coupon is
' linked or the document has been printed. Leaving the price field runs the minimum-sale-price
' check, which can open a credit authorization form and require a reason. Enter in the quantity
' field applies the product's weight index once, tracked by X_Qtd_Indice_Aplicado, which the
' quantity TextChanged handler clears.
Imports System.ComponentModel

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds a key made of the product text, a pipe and the quantity after a weight index was
    ''' applied. It is empty when no scaling is recorded. Any change to the quantity text clears it.
    ''' </summary>
    Private X_Qtd_Indice_Aplicado As String = ""


    ''' <summary>
    ''' Enter only acts when typed cost is off and none of the other inputs (reason, value or
    ''' percent discount, packaging type, cost, or an enabled commission) is active. Otherwise this
    ''' handler does nothing.
    ''' </summary>
    Private Sub txt_VlUnitario_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_VlUnitario.KeyDown
        If X_Utiliza_Custo_Digitado = False Then
            If txt_Motivo_VlUnitario.Visible = False Then
                If txt_VlDesconto_Item.Visible = False Then
                    If txt_PrDesconto_Item.Visible = False Then
                        If txt_Tipo_Embalagem.Enabled = False Then
                            If txt_VlCusto.Visible = False Then
                                If Not (txt_PrComissao.Visible = True And txt_PrComissao.Enabled = True) Then
                                    If e.KeyCode = Keys.Enter Then
                                        Call Formata_Campos()

                                        ' Answering No returns without saving; Yes continues to
                                        ' the checks and then to Gravar_Itens(0).
                                        If MsgBox("Confirma Gravar o Item?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                                            ' The coupon and print checks run only when the budget
                                            ' already has a numeric code. A budget without one
                                            ' goes straight to the save.
                                            If IsNumeric(lbl_Cod.Text) = True Then
                                                Dim Existe_Fiscal As String = ""
                                                ' Looks up NR_CUPOM_FISCAL in TBL_PDV for this DAV.
                                                ' A numeric result means a fiscal coupon is linked
                                                ' and the item must not be changed.
                                                Existe_Fiscal = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)

                                                If IsNumeric(Existe_Fiscal) = True Then
                                                    MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & Existe_Fiscal, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                                    ' Reloads the stored budget through Localizar, using
                                                    ' Variaveis.Codigo_Pesquisado, so the screen shows
                                                    ' the saved state instead of the edit that was
                                                    ' refused.
                                                    If IsNumeric(lbl_Cod.Text) Then
                                                        Variaveis.Codigo_Pesquisado = lbl_Cod.Text
                                                        Localizar()
                                                    End If
                                                    Exit Sub
                                                End If

                                                frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                                                ' Lets the status text repaint before the print
                                                ' checks run.
                                                Application.DoEvents()

                                                ' The non-fiscal check runs first, then the fiscal
                                                ' one. If either returns True, the item is not
                                                ' saved.
                                                If Funcoes.Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) = True Then
                                                    Exit Sub
                                                End If

                                                If Funcoes.Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) = True Then
                                                    Exit Sub
                                                End If
                                            End If

                                            Call Gravar_Itens(0)
                                        Else
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the product code is not numeric the key is suppressed. Otherwise NumerosD filters the
    ''' character using the active control's current text.
    ''' </summary>
    Private Sub txt_VlUnitario_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlUnitario.KeyPress
        If IsNumeric(txt_Produto.Text) = False Then
            e.Handled = True
        End If
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlUnitario_LostFocus(sender As Object, e As System.EventArgs) Handles txt_VlUnitario.LostFocus
        Call Procedures.SemFocus(txt_VlUnitario, 1)
    End Sub

    ''' <summary>
    ''' Skips everything when the value equals Variaveis.txt_DescCampo. A zero or negative price
    ''' keeps any error already shown. The Boolean from Get_Valor_Minimo_Venda is ignored here,
    ''' because the result is reported through the ErrorProvider. e.Cancel is never set, so focus
    ''' can always leave the field.
    ''' </summary>
    Private Sub txt_VlUnitario_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlUnitario.Validating
        Try
            If CDbl(txt_VlUnitario.Text) = Variaveis.txt_DescCampo Then Exit Sub
            Call Formata_Campos()

            If CDbl(txt_VlUnitario.Text) > 0 Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
            End If


            Call Get_Valor_Minimo_Venda()

            lbl_Tabela_Preco.Text = ""
            label39.Text = ""

        Catch EX As Exception
            Call Procedures.Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the product code is not numeric, when the price meets the minimum, or when
    ''' it is below the minimum but authorized and a reason is filled in. It returns False when it
    ''' is below the minimum without both of these, or when an exception goes to Trata_Erros, since
    ''' the return value is then left at its default.
    ''' </summary>
    Private Function Get_Valor_Minimo_Venda() As Boolean
        Try
            Call Formata_Campos()

            If IsNumeric(txt_Produto.Text) = False Then
                Get_Valor_Minimo_Venda = True
                Exit Function
            End If
            Dim X_Venda As String = CDbl(txt_VlUnitario.Text)
            ' With discount validation on, the per-unit share of the item discount is subtracted
            ' before the comparison. For example, price 10, discount 6 and quantity 3 give 10 -
            ' 6/3 = 8 as the value checked.
            If X_Validar_Desconto_Vl_Minimo_Venda = True Then
                X_Venda = X_Venda - (CDbl(txt_VlDesconto_Item.Text) / CDbl(txt_NrQuantidade.Text))
            End If

            ' Verifica_Valor_Minimo also receives the price table label, the portfolio, the
            ' payment form and the special-condition values. False means the effective price is
            ' below the allowed minimum.
            If Funcoes.Verifica_Valor_Minimo(CLng(txt_Produto.Text), CDbl(X_Venda), lbl_Tabela_Preco.Text, txt_Carteira.Text, txt_FrPagto.Text, _
                                            X_Produto_Condicao_Especial, Vl_Unitario_Condicao_Especial) = False Then

                ' Tells frm_Autoriza_Credito which form called it. The authorization result is
                ' read back from Variaveis.X_Autorizou_Credito as soon as the call returns.
                Variaveis.frm_Chamou = Me.Name & "_Valor_Minimo_Venda"

                Call Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                If Variaveis.X_Autorizou_Credito = False Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "Valor de Venda Informado Menor que o Minimo Permitido.")
                Else
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
                End If

                ' The reason field is shown whether or not authorization was granted. A blank
                ' reason gets its own error.
                txt_Motivo_VlUnitario.Visible = True
                lab_Motivo_VlUnitario.Visible = True
                If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Informe o Motivo do Valor ser Abaixo do Mínimo Permitido.")
                Else
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
                End If

                If txt_Motivo_VlUnitario.Visible = True Then txt_Motivo_VlUnitario.Focus()

                ' Passes only when authorization was granted and the reason is not blank. The flag
                ' is then reset so the next check needs a new authorization; on the False path it
                ' is left as it is.
                If Not (Variaveis.X_Autorizou_Credito = False Or Trim(txt_Motivo_VlUnitario.Text) = "") Then
                    Variaveis.X_Autorizou_Credito = False
                    Get_Valor_Minimo_Venda = True
                    Exit Function
                End If

                Get_Valor_Minimo_Venda = False
                Exit Function
            End If

            ' The price is at or above the minimum, so the reason is cleared and hidden, both
            ' errors are removed and the authorization flag is reset.
            txt_Motivo_VlUnitario.Text = ""
            txt_Motivo_VlUnitario.Visible = False
            lab_Motivo_VlUnitario.Visible = False
            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")


            Variaveis.X_Autorizou_Credito = False
            Get_Valor_Minimo_Venda = True
        Catch EX As Exception
            Call Procedures.Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function


    ''' <summary>
    ''' Shows the quantity hint when the field gets focus.
    ''' </summary>
    Private Sub txt_NrQuantidade_GotFocus(sender As Object, e As System.EventArgs) Handles txt_NrQuantidade.GotFocus
        Call Procedures.ComFocus(txt_NrQuantidade, "Informa a Quantidade.", 0)
    End Sub

    ''' <summary>
    ''' Does nothing while the product field is blank. Enter looks up the weight index, applies it,
    ''' then follows the same save sequence as the price field.
    ''' </summary>
    Private Sub txt_NrQuantidade_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_NrQuantidade.KeyDown
        Try
            If Trim(txt_Produto.Text) = "" Then Exit Sub

            If e.KeyCode = Keys.Enter Then
                Call Formata_Campos()

                ' Single quotes are doubled for the text comparisons. A non-numeric code becomes
                ' NULL, so CD_MATERIAL = NULL matches no row and only barcode or identification
                ' can match.
                Dim Produto_Sql As String = Replace(txt_Produto.Text, "'", "''")
                Dim Material_Sql As String = If(IsNumeric(txt_Produto.Text), txt_Produto.Text, "NULL")

                ' Filters to active items whose type is not '07' and that belong to the current
                ' branch. A null branch list, an exact match, or the code at the start, middle or
                ' end of a semicolon list all count. For example, branch 02 matches "01;02;03",
                ' "01;02" and "02;05".
                Variaveis.Nr_Indice_Calculo_Peso_Produto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_INDICE_CALCULO_QUANTIDADE_PESO", "DBO.SEL_MATERIAIS", _
                                                        "(CD_MATERIAL = " & Material_Sql & " OR " & _
                                                         "CD_CODBARRA = '" & Produto_Sql & "' OR " & _
                                                         "CD_IDENTIFICACAO = '" & Produto_Sql & "') AND " & _
                                                         "(CD_TIPO_ITEM <> '07') AND " & _
                                                         "(X_ATIVO = 1) AND " & _
                                                         "(CD_FILIAL_MATERIAL IS NULL OR " & _
                                                         "CD_FILIAL_MATERIAL = '" & Variaveis.Codigo_Filial & "' OR " & _
                                                         "CD_FILIAL_MATERIAL LIKE '%;" & Variaveis.Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Variaveis.Codigo_Filial & "' OR " & _
                                                         "CD_FILIAL_MATERIAL LIKE '" & Variaveis.Codigo_Filial & ";%')", "", "", False)

                ' A positive weight index scales the typed quantity once, until the quantity or
                ' product changes. For example, quantity 3 with index 0.5 becomes 1.5. An index of
                ' zero leaves the quantity as typed.
                If CDbl(Variaveis.Nr_Indice_Calculo_Peso_Produto) > 0 AndAlso X_Qtd_Indice_Aplicado <> txt_Produto.Text & "|" & CDbl(txt_NrQuantidade.Text) Then
                    txt_NrQuantidade.Text = CDbl(txt_NrQuantidade.Text) * CDbl(Variaveis.Nr_Indice_Calculo_Peso_Produto)
                    Call Formata_Campos()
                    ' The key is written only after the text changes, because setting Text raises
                    ' TextChanged, which clears it. Written earlier, it would be wiped and a
                    ' second Enter would scale the quantity again.
                    X_Qtd_Indice_Aplicado = txt_Produto.Text & "|" & CDbl(txt_NrQuantidade.Text)
                End If

                ' If any of these fields is open, Enter stops after scaling. Unlike the price
                ' handler, this does not consider X_Utiliza_Custo_Digitado or the percent discount
                ' field.
                If txt_VlUnitario.Enabled = True Then Exit Sub
                If txt_VlDesconto_Item.Enabled = True Then Exit Sub
                If txt_Tipo_Embalagem.Enabled = True Then Exit Sub
                If txt_Motivo_VlUnitario.Visible = True Then Exit Sub
                If txt_VlCusto.Visible = True Then Exit Sub
                If txt_PrComissao.Visible = True And txt_PrComissao.Enabled = True Then Exit Sub

                ' Uses the same confirmation, coupon and print checks as the price field before
                ' calling Gravar_Itens(0).
                If MsgBox("Confirma Gravar o Item?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                    If IsNumeric(lbl_Cod.Text) = True Then
                        Dim Existe_Fiscal As String = ""
                        Existe_Fiscal = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)

                        If IsNumeric(Existe_Fiscal) = True Then
                            MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & Existe_Fiscal, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            If IsNumeric(lbl_Cod.Text) Then
                                Variaveis.Codigo_Pesquisado = lbl_Cod.Text
                                Localizar()
                            End If
                            Exit Sub
                        End If

                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                        Application.DoEvents()

                        If Funcoes.Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) = True Then
                            Exit Sub
                        End If

                        If Funcoes.Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) = True Then
                            Exit Sub
                        End If
                    End If

                    Call Gravar_Itens(0)
                Else
                    Exit Sub
                End If
            End If

        Catch EX As Exception
            Call Procedures.Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Any quantity change, typed or set by code, clears the key so the index can be applied again.
    ''' </summary>
    Private Sub txt_NrQuantidade_TextChanged(sender As Object, e As System.EventArgs) Handles txt_NrQuantidade.TextChanged
        X_Qtd_Indice_Aplicado = ""
    End Sub

    Private Sub txt_NrQuantidade_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrQuantidade.KeyPress
        If IsNumeric(txt_Produto.Text) = False Then
            e.Handled = True
        End If
        ' Whole-unit products use Numeros; others use NumerosD, which also looks at the current
        ' text.
        If X_Unidade_Inteira = False Then
            e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
        Else
            e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
        End If

    End Sub

    Private Sub txt_NrQuantidade_LostFocus(sender As Object, e As System.EventArgs) Handles txt_NrQuantidade.LostFocus
        Call Procedures.SemFocus(txt_NrQuantidade, 1)
    End Sub

    ''' <summary>
    ''' When quantity discounts are enabled, Get_Desconto_Quantidade fills the discount fields
    ''' first. A positive percent then recalculates the value discount from the total. For example,
    ''' unit price 20 and quantity 5 give a total of 100, and 10% gives a discount of 10. A zero
    ''' total or a zero percent sets both discount fields to 0, and the total is only updated when
    ''' the percent is positive.
    ''' </summary>
    Private Sub txt_NrQuantidade_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_NrQuantidade.Validating
        Try
            If Variaveis.X_Utiliza_Desconto_Quantidade = True Then
                Call Funcoes.Get_Desconto_Quantidade(txt_Produto.Text, txt_NrQuantidade.Text, txt_VlUnitario.Text, txt_VlDesconto_Item, txt_PrDesconto_Item)
            End If

            If CDbl(txt_PrDesconto_Item.Text) > 0 Then
                ed_VlTotal.Text = CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text)
                If CDbl(ed_VlTotal.Text) > 0 Then
                    txt_VlDesconto_Item.Text = CDbl(ed_VlTotal.Text) * (CDbl(txt_PrDesconto_Item.Text) / 100)
                Else
                    txt_VlDesconto_Item.Text = 0
                    txt_PrDesconto_Item.Text = 0
                End If
            Else
                txt_VlDesconto_Item.Text = 0
                txt_PrDesconto_Item.Text = 0
            End If

            Call Formata_Campos()

            ' The quantity error is cleared only for a positive quantity.
            If CDbl(txt_NrQuantidade.Text) > 0 Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "")
            End If


        Catch EX As Exception
            Call Procedures.Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub ed_VlTotal_GotFocus(sender As Object, e As System.EventArgs) Handles ed_VlTotal.GotFocus
        Call Procedures.ComFocus(ed_VlTotal, "Valor Total do Produtos.", 0)
    End Sub

    Private Sub ed_VlTotal_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ed_VlTotal.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub ed_VlTotal_LostFocus(sender As Object, e As System.EventArgs) Handles ed_VlTotal.LostFocus
        Call Procedures.SemFocus(ed_VlTotal, 1)
    End Sub

    Private Sub ed_VlTotal_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles ed_VlTotal.Validating
        Try
            ' Compares the text directly with Variaveis.txt_DescCampo, whereas the price handler
            ' compares numerically.
            If ed_VlTotal.Text = Variaveis.txt_DescCampo Then Exit Sub
            Call Formata_Campos()
        Catch EX As Exception
            Call Procedures.Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Produto_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Produto.GotFocus
        Call Procedures.ComFocus(txt_Produto, "Código do Produto.", 0)
    End Sub

    Private Sub txt_Produto_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Produto.LostFocus
        Call Procedures.SemFocus(txt_Produto, 1)
    End Sub

    Private Sub txt_Produto_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Produto.KeyDown
        Try
            ' Pressing the key held in Variaveis.Cd_Campo_Pesq opens the product search as if its
            ' button were clicked.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then Call btn_Produto_Click(sender, e)

        Catch EX As Exception
            Call Procedures.Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Produto_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Produto.KeyPress
        ' Each character typed in the product field passes through Funcoes.Letras.
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub

End Class

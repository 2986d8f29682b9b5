' Lets the user type a cascade of percentages such as "10+5" and applies each one in turn to a
' total taken from the form that opened this one. At Load the global frm_Chamou names the calling
' form; it is copied into frm_Chamou_Desconto and picks which caller's fields are read and later
' written. When the percentage box is validated, the discounted total and discount value are
' computed, checked against the caller's payment method limits, and a credit authorization form
' may be opened. cmd_Calcular then copies the cascade text, discount value and summed percentage
' back to the caller and closes the form.
Imports System.Reflection
Imports System.ComponentModel

Public Class frm_Pedidos_Desconto_Cascata

    ''' <summary>
    ''' Name of the calling form, copied from the global frm_Chamou at Load; every Select Case in
    ''' the form switches on it, and an unknown name leaves all fields untouched.
    ''' </summary>
    Dim frm_Chamou_Desconto As String = ""
    ''' <summary>
    ''' Running plain sum of the typed percentages, not the effective cascaded rate: "10+5" gives 15
    ''' here, though the real discount is 14.5%.
    ''' </summary>
    Dim Vl_Soma_Descontos As String = "0"

    '
    'FORMULARIO
    '
    Private Sub Carrega_Imagens()

        ' Icons come from the main form's shared image list, so this needs frm_Principal to be
        ' loaded first.
        Try
            bar_Menu.ImageList = frm_Principal.img_Menus
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub Formata_Campos()

        Try
            ' The status text is repainted through DoEvents before the work starts.
            st_Pesquisa.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            ' Non-numeric text is reset to zero first so the CDbl calls below cannot throw.
            If (Not IsNumeric(txt_VlDesconto.Text)) Then
                txt_VlDesconto.Text = CStr(0)
            End If

            If (Not IsNumeric(ed_VlTotalNF.Text)) Then
                ed_VlTotalNF.Text = CStr(0)
            End If

            ' Values are shown with two decimals and thousand separators in the current culture,
            ' e.g. 1234.5 becomes 1,234.50 with a period decimal separator.
            txt_VlDesconto.Text = Format(CDbl(txt_VlDesconto.Text), "#,##0.00")
            ed_VlTotalNF.Text = Format(CDbl(ed_VlTotalNF.Text), "#,##0.00")

            st_Pesquisa.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Pedidos_Desconto_Cascata_FormClosed(ByVal sender As System.Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed

        ' The shared globals are cleared so the next form opened does not inherit this form's
        ' caller.
        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Pedidos_Desconto_Cascata_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Try
            ' Only the exit key without Shift closes the form; btn_Sair sends this same key so
            ' both paths end here.
            If (e.KeyCode = Cd_Sair And e.Shift = 0) Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Pedidos_Desconto_Cascata_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        Try
            ' Enter moves focus through Enter_Tab and Escape (27) closes the form.
            Select Case Asc(e.KeyChar)
                Case 13
                    Call Enter_Tab(Me, e)
                Case 27
                    Me.Close()
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Pedidos_Desconto_Cascata_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' The global is cleared right after being copied, so later code must use
            ' frm_Chamou_Desconto; ObterAutorizacaoDesconto overwrites the global again.
            frm_Chamou_Desconto = frm_Chamou
            frm_Chamou = ""

            ' The starting total shown here comes from each caller's total field; for the counter
            ' header it is ed_VlTotalNF, for the counter item ed_VlTotal.
            Select Case frm_Chamou_Desconto
                Case "frm_Orcamentos_Itens"
                    ed_VlTotalNF.Text = frm_Orcamentos_Itens.ed_VlTotal.Text
                Case "frm_Orcamentos"
                    ed_VlTotalNF.Text = frm_Orcamentos.ed_VlTotal.Text
                Case "frm_Notas_Faturamento_Itens"
                    ed_VlTotalNF.Text = frm_Notas_Faturamento_Itens.ed_VlTotal.Text
                Case "frm_Orcamentos_Balcao_Cabecalho"
                    ed_VlTotalNF.Text = frm_Orcamentos_Balcao.ed_VlTotalNF.Text
                Case "frm_Orcamentos_Balcao_Itens"
                    ed_VlTotalNF.Text = frm_Orcamentos_Balcao.ed_VlTotal.Text
            End Select

            ' Formata_Campos runs last so the copied total is normalized to two decimals.
            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, bar_Menu)
            Call Carrega_Configuracoes_Formulario(Me)
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Pedidos_Desconto_Cascata_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Try
            ' If the global is still empty after Load cleared it, frm_Nome is put back into it.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    '
    'BOTOES
    '
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click

        Try
            ' Sends the exit key as a keystroke, routing the close through the KeyDown handler.
            System.Windows.Forms.SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Sair) + "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    '
    'TEXTBOX
    '
    Private Sub txt_NrQuantidade_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrDescontoCascata.GotFocus

        ' Entering the field calls ComFocus with a hint and leaving it calls SemFocus.
        Call ComFocus(Me.txt_PrDescontoCascata, "Informe a Quantidade.", 0)

    End Sub

    Private Sub txt_NrQuantidade_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrDescontoCascata.LostFocus

        Call SemFocus(Me.txt_PrDescontoCascata, 1)

    End Sub

    Private Sub txt_NrQuantidade_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_PrDescontoCascata.KeyPress

        e.KeyChar = Convert.ToChar(Convert.ToInt32(e.KeyChar))

    End Sub

    ''' <summary>
    ''' Computes the cascade when focus leaves the percentage box, then enforces the payment method
    ''' limits, possibly asking for authorization and undoing the discount if refused.
    ''' </summary>
    Private Sub txt_NrQuantidade_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_PrDescontoCascata.Validating

        Dim Campos() As String = Nothing
        Dim Vl_Total As String = "0"
        Dim Fpg As FormaDePagamento = New FormaDePagamento()
        Dim vl_TotalAtual As Double = 0
        Dim CodFormaPagamento As Integer = 0

        Try

            ' The whole calculation is skipped when the box holds the same text as txt_DescCampo.
            If txt_PrDescontoCascata.Text <> txt_DescCampo Then

                ' The sum restarts from zero on each validation so repeated edits do not
                ' accumulate.
                Vl_Soma_Descontos = "0"

                ' Reads the base total and builds the payment method from the caller; for item
                ' forms the method code is looked up in the database by the order or entry number.
                Select Case frm_Chamou_Desconto
                    Case "frm_Orcamentos"
                        Vl_Total = frm_Orcamentos.ed_VlTotal.Text
                        vl_TotalAtual = If(String.IsNullOrEmpty(frm_Orcamentos.ed_VlTotal.Text), 0, CDbl(frm_Orcamentos.ed_VlTotal.Text))
                        Fpg = New FormaDePagamento(Convert.ToInt32(frm_Orcamentos.txt_FrPagto.Text))

                    Case "frm_Orcamentos_Itens"
                        Vl_Total = frm_Orcamentos_Itens.ed_VlTotal.Text

                        CodFormaPagamento = Convert.ToInt32(Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "CD_FORMA_PAGAMENTO", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " + Val(frm_Orcamentos_Itens.ed_Orcamento.Text).ToString(System.Globalization.CultureInfo.InvariantCulture), "", "", False))
                        vl_TotalAtual = If(String.IsNullOrEmpty(frm_Orcamentos_Itens.ed_VlTotal.Text), 0, CDbl(frm_Orcamentos_Itens.ed_VlTotal.Text))
                        Fpg = New FormaDePagamento(CodFormaPagamento)

                    Case "frm_Notas_Faturamento_Itens"
                        Vl_Total = frm_Notas_Faturamento_Itens.ed_VlTotal.Text

                        CodFormaPagamento = Convert.ToInt32(Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "CD_FORMA_PAGAMENTO", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " + Val(frm_Notas_Faturamento_Itens.ed_Lancamento.Text).ToString(System.Globalization.CultureInfo.InvariantCulture), "", "", False))
                        vl_TotalAtual = If(String.IsNullOrEmpty(frm_Notas_Faturamento_Itens.ed_VlTotal.Text), 0, CDbl(frm_Notas_Faturamento_Itens.ed_VlTotal.Text))
                        Fpg = New FormaDePagamento(CodFormaPagamento)

                    Case "frm_Orcamentos_Balcao_Cabecalho"
                        Vl_Total = frm_Orcamentos_Balcao.ed_VlTotalNF.Text
                        vl_TotalAtual = If(String.IsNullOrEmpty(frm_Orcamentos_Balcao.ed_VlTotalNF.Text), 0, CDbl(frm_Orcamentos_Balcao.ed_VlTotalNF.Text))
                        Fpg = New FormaDePagamento(Convert.ToInt32(frm_Orcamentos_Balcao.txt_FrPagto.Text))

                    Case "frm_Orcamentos_Balcao_Itens"
                        Vl_Total = frm_Orcamentos_Balcao.ed_VlTotal.Text

                        ' For counter items the item total is the base, the same total the
                        ' discount is applied to.
                        If (String.IsNullOrEmpty(frm_Orcamentos_Balcao.ed_VlTotalNF.Text) OrElse CDbl(frm_Orcamentos_Balcao.ed_VlTotalNF.Text) = 0) Then
                            ' With no header total the raw item total is used; otherwise it is
                            ' rounded to two decimals by a format and parse round trip.
                            vl_TotalAtual = CDbl(Vl_Total)
                        Else
                            vl_TotalAtual = CDbl(Format(CDbl(Vl_Total), "#,##0.00"))
                        End If

                        Fpg = New FormaDePagamento(Convert.ToInt32(frm_Orcamentos_Balcao.txt_FrPagto.Text))
                End Select

                ' Empty text leaves Campos as Nothing, so no percentage is applied and the
                ' discount stays zero.
                If (Trim(txt_PrDescontoCascata.Text) <> "") Then
                    Campos = Split(txt_PrDescontoCascata.Text, "+")
                End If

                If (Not Campos Is Nothing) Then
                    ' Non-numeric pieces are skipped, so "10+abc+5" applies only 10 and 5.
                    For f As Integer = 0 To Campos.Length - 1
                        If (IsNumeric(Campos(f))) Then
                            ' Each percentage applies to the result of the previous one: 100 with
                            ' "10+5" becomes 90, then 90 - 4.5 = 85.5.
                            Vl_Total = CDbl(Vl_Total) - ((CDbl(Vl_Total)) * (CDbl(Campos(f)) / 100))
                            ' The sum uses the raw percentages, so the example above stores 15.
                            Vl_Soma_Descontos = CDbl(Vl_Soma_Descontos) + CDbl(Campos(f))
                        End If
                    Next
                End If

                Select Case frm_Chamou_Desconto
                    Case "frm_Orcamentos_Itens"
                        ' The expression reduces to the discounted total, and the discount is the
                        ' caller's total minus it: 100 - 85.5 = 14.5.
                        ed_VlTotalNF.Text = CDbl(frm_Orcamentos_Itens.ed_VlTotal.Text) - (CDbl(frm_Orcamentos_Itens.ed_VlTotal.Text) - CDbl(Vl_Total))
                        txt_VlDesconto.Text = CDbl(frm_Orcamentos_Itens.ed_VlTotal.Text) - CDbl(Vl_Total)

                    Case "frm_Orcamentos"
                        ed_VlTotalNF.Text = CDbl(frm_Orcamentos.ed_VlTotal.Text) - (CDbl(frm_Orcamentos.ed_VlTotal.Text) - CDbl(Vl_Total))
                        txt_VlDesconto.Text = CDbl(frm_Orcamentos.ed_VlTotal.Text) - CDbl(Vl_Total)

                    Case "frm_Notas_Faturamento_Itens"
                        ed_VlTotalNF.Text = CDbl(frm_Notas_Faturamento_Itens.ed_VlTotal.Text) - (CDbl(frm_Notas_Faturamento_Itens.ed_VlTotal.Text) - CDbl(Vl_Total))
                        txt_VlDesconto.Text = CDbl(frm_Notas_Faturamento_Itens.ed_VlTotal.Text) - CDbl(Vl_Total)

                    Case "frm_Orcamentos_Balcao_Cabecalho"
                        ed_VlTotalNF.Text = CDbl(frm_Orcamentos_Balcao.ed_VlTotalNF.Text) - (CDbl(frm_Orcamentos_Balcao.ed_VlTotalNF.Text) - CDbl(Vl_Total))
                        txt_VlDesconto.Text = CDbl(frm_Orcamentos_Balcao.ed_VlTotalNF.Text) - CDbl(Vl_Total)

                    Case "frm_Orcamentos_Balcao_Itens"
                        ed_VlTotalNF.Text = CDbl(frm_Orcamentos_Balcao.ed_VlTotal.Text) - (CDbl(frm_Orcamentos_Balcao.ed_VlTotal.Text) - CDbl(Vl_Total))
                        txt_VlDesconto.Text = CDbl(frm_Orcamentos_Balcao.ed_VlTotal.Text) - CDbl(Vl_Total)
                End Select

                ' Formats the new values before limits are checked, so a reset after refusal
                ' starts from formatted text.
                Call Formata_Campos()

                Dim VlMaximoDesconto As Decimal = Fpg.ValorMaximoDescontoPeloPercentual(vl_TotalAtual)
                ' Amount taken off the original total, rounded to two decimals: 100 - 85.5 gives
                ' 14.5.
                Dim VlDeducao As Decimal = Math.Round((vl_TotalAtual - Math.Round(CDbl(Vl_Total), 2)), 2)

                ' Payment limits are checked when the payment method has a maximum percentage above
                ' zero, or a maximum value above zero and a discount is given.
                If (Fpg.Pr_Maximo_Desconto > 0 OrElse (Fpg.Vl_Maximo_Desconto > 0 AndAlso VlDeducao > 0)) Then
                    ' ValidarDesconto decides whether the discounted total stays within the
                    ' method's limits.
                    If (Fpg.Pr_Maximo_Desconto > 0 OrElse Fpg.Vl_Maximo_Desconto > 0) Then
                        If (Not Fpg.ValidarDesconto(vl_TotalAtual, Vl_Total)) Then
                            ' The message reports the value limit when no percentage limit is set,
                            ' otherwise the percentage limit.
                            If (Fpg.Pr_Maximo_Desconto = 0) Then
                                MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." + vbNewLine +
                                       "Valor Máximo de Desconto Configurado: R$ " + Format(CDbl(Fpg.Vl_Maximo_Desconto), "#,##0.00"), vbExclamation, My.Application.Info.Title)
                            Else
                                MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." + vbNewLine +
                                       "Percentual Máximo de Desconto Configurado: " + Format(CDbl(Fpg.Pr_Maximo_Desconto), "#,##0.00") + "%.", vbExclamation, My.Application.Info.Title)
                            End If

                            ' A refused authorization restores the original total and stops; an
                            ' accepted one lets the discount through.
                            If (Not ObterAutorizacaoDesconto()) Then
                                ' Only ed_VlTotalNF is restored here; ObterAutorizacaoDesconto has
                                ' already cleared the discount fields.
                                ed_VlTotalNF.Text = Format(vl_TotalAtual, "#,##0.00")
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                ' A summed percentage of 100 or more always requires authorization; the warning is
                ' shown only when the method has a percentage limit.
                If (CDbl(Vl_Soma_Descontos) >= 100) Then
                    If (Fpg.Pr_Maximo_Desconto > 0) Then
                        MsgBox("O Percentual do Desconto não pode ser Maior que o Valor Total.", vbExclamation, My.Application.Info.Title)
                    End If

                    If (Not ObterAutorizacaoDesconto()) Then
                        ed_VlTotalNF.Text = Format(vl_TotalAtual, "#,##0.00")
                        Exit Sub
                    End If
                End If

                ' Reformats the fields after any authorization step has run.
                Call Formata_Campos()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Opens frm_Autoriza_Credito and returns the global X_Autorizou_Credito it leaves behind; on
    ''' refusal clears the sum, discount value and cascade text and returns focus to the box.
    ''' </summary>
    Private Function ObterAutorizacaoDesconto() As Boolean

        Dim valAutorizado As Boolean = False

        Try
            ' The authorization form is told who called it through the shared frm_Chamou global.
            frm_Chamou = Me.Name + "_Desconto"
            Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
            ' Read after the call returns, so the authorization form must set this global before
            ' it closes.
            valAutorizado = X_Autorizou_Credito
            If (Not valAutorizado) Then
                Vl_Soma_Descontos = 0
                txt_VlDesconto.Text = 0
                txt_PrDescontoCascata.Text = ""
                txt_PrDescontoCascata.Focus()
                Call Formata_Campos()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

        ' An exception is passed to Trata_Erros and the function returns False.
        Return valAutorizado

    End Function

    Private Sub cmd_Calcular_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Calcular.Click

        ' Rechecks the summed percentage so a total discount of 100% or more is never written
        ' back; the fields are reset and the form stays open.
        If (CDbl(Vl_Soma_Descontos) >= 100) Then
            MsgBox("Percentual do Desconto não pode ser Maior que o Valor Total", vbExclamation, My.Application.Info.Title)
            Vl_Soma_Descontos = 0
            txt_VlDesconto.Text = 0
            txt_PrDescontoCascata.Focus()
            Call Formata_Campos()
            Exit Sub
        End If

        ' Each caller receives the cascade text, the discount value and the summed percentage, not
        ' the effective cascaded rate.
        Select Case frm_Chamou_Desconto
            Case "frm_Orcamentos_Itens"
                frm_Orcamentos_Itens.lbl_PrDesconto_Cascata.Text = txt_PrDescontoCascata.Text
                frm_Orcamentos_Itens.txt_VlDesconto.Text = Format(CDbl(txt_VlDesconto.Text), "#,##0.00")
                frm_Orcamentos_Itens.txt_PrDesconto.Text = Format(CDbl(Vl_Soma_Descontos), "#,##0.00")

            Case "frm_Orcamentos"
                frm_Orcamentos.lbl_PrDesconto_Cascata.Text = txt_PrDescontoCascata.Text
                frm_Orcamentos.txt_VlDesconto.Text = Format(CDbl(txt_VlDesconto.Text), "#,##0.00")
                frm_Orcamentos.txt_PrDesconto.Text = Format(CDbl(Vl_Soma_Descontos), "#,##0.00")

            Case "frm_Notas_Faturamento_Itens"
                frm_Notas_Faturamento_Itens.lbl_PrDesconto_Cascata.Text = txt_PrDescontoCascata.Text
                frm_Notas_Faturamento_Itens.txt_VlDesconto.Text = Format(CDbl(txt_VlDesconto.Text), "#,##0.00")
                frm_Notas_Faturamento_Itens.txt_PrDesconto.Text = Format(CDbl(Vl_Soma_Descontos), "#,##0.00")

            Case "frm_Orcamentos_Balcao_Cabecalho"
                frm_Orcamentos_Balcao.lbl_PrDesconto_Cascata.Text = txt_PrDescontoCascata.Text
                frm_Orcamentos_Balcao.txt_VlDesconto.Text = Format(CDbl(txt_VlDesconto.Text), "#,##0.00")
                frm_Orcamentos_Balcao.txt_PrDesconto.Text = Format(CDbl(Vl_Soma_Descontos), "#,##0.00")

            Case "frm_Orcamentos_Balcao_Itens"
                ' The counter item case writes to item-level fields instead of the header ones.
                frm_Orcamentos_Balcao.lbl_PrDesconto_Cascata_Item.Text = txt_PrDescontoCascata.Text
                frm_Orcamentos_Balcao.txt_VlDesconto_Item.Text = Format(CDbl(txt_VlDesconto.Text), "#,##0.00")
                frm_Orcamentos_Balcao.txt_PrDesconto_Item.Text = Format(CDbl(Vl_Soma_Descontos), "#,##0.00")
        End Select

        ' Closing runs FormClosed, which clears the shared globals.
        Me.Close()

    End Sub

End Class

' Handles the discount, increase and reason fields of the pre-sale item form, and checks typed
' discounts against per-payment-method limits read from TBL_FINANCEIRO_FORMAS_PAGAMENTO. Discount
' value and percentage are kept in step: validating one box recomputes the other from ed_VlTotal,
' then Get_Verifica_Percentual_Desconto_FrPagto checks the other side's limit. Any breach opens
' frm_Autoriza_Credito, and the code reads the shared X_Autorizou_Credito flag afterwards.
' Variaveis.txt_DescCampo is shared state: the discount and increase Validating handlers return
' early when the box text equals it, and handlers set it to skip or force the next validation.
' Discount and increase are kept exclusive by the KeyDown handlers, and Enter in the increase
' percentage box leads to saving the item.
Partial Public Class frm_Pre_Venda_Itens
    Inherits System.Windows.Forms.Form

#Region "Variaveis Declaradas"

#End Region

#Region "Procedures"

    ''' <summary>
    ''' Looks up VL_MAXIMO_DESCONTO and PR_MAXIMO_DESCONTO for the payment method typed on
    ''' frm_Pre_Venda, restricted to rows with X_SOMENTE_VENDA = 1. With both flags False it fills
    ''' the discount from the configured maximum percentage. With X_Verifica_Valor it checks the
    ''' discount value against the value limit, and with X_Verifica_Percentual it checks the
    ''' percentage against the percentage limit. The discount Validating handlers call it with the
    ''' flag for the side they did not check themselves.
    ''' </summary>
    Private Sub Get_Verifica_Percentual_Desconto_FrPagto(Optional X_Verifica_Valor As Boolean = False, Optional X_Verifica_Percentual As Boolean = False)
        Dim RsX As New ADODB.Recordset

        Try
            ' A non-numeric payment code leaves every field untouched and no query runs.
            If Not (IsNumeric(frm_Pre_Venda.txt_FrPagto.Text)) Then
                Exit Sub
            End If

            ' DoEvents lets the status bar repaint before the query blocks the UI thread.
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Desconto Forma de Pagamento."
            Application.DoEvents()

            Dim Sql_Desconto As String = ""

            With RsX
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount report the real row count, which the
                ' check below depends on.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' State 1 is adStateOpen; closing first lets the recordset be reopened with the
                ' new query.
                If RsX.State = 1 Then RsX.Close()

                ' Val turns the typed code into a number, so only a number is placed into the SQL
                ' text.
                Sql_Desconto = "SELECT VL_MAXIMO_DESCONTO, PR_MAXIMO_DESCONTO " &
                    "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO " &
                    "WHERE CD_FORMA_PAGAMENTO = " & Val(frm_Pre_Venda.txt_FrPagto.Text) & " AND (X_SOMENTE_VENDA = 1)"

                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RsX, Sql_Desconto)

                Sql_Desconto = String.Empty

                ' No matching payment method, or one not flagged with X_SOMENTE_VENDA, skips all
                ' checks and leaves the discount fields as they are.
                If .RecordCount > 0 Then
                    ' In default mode PR_MAXIMO_DESCONTO becomes the discount percentage and the
                    ' value is derived from the total. For example, a limit of 5 with ed_VlTotal
                    ' 200 gives a discount of 10, while a zero limit sets the value to 0.
                    If Not X_Verifica_Valor And Not X_Verifica_Percentual Then
                        Me.txt_PrDesconto.Text = .Fields("PR_MAXIMO_DESCONTO").Value

                        If CDbl(txt_PrDesconto.Text) > 0 Then
                            Me.txt_VlDesconto.Text = CDbl(ed_VlTotal.Text) * (CDbl(Me.txt_PrDesconto.Text) / 100)
                        Else
                            Me.txt_VlDesconto.Text = 0
                        End If
                    End If

                    ' While X_Autorizou_Credito is True no limit is checked, so an earlier
                    ' authorization covers later edits for as long as the flag stays True.
                    If X_Autorizou_Credito = False Then

                        If X_Verifica_Valor Then
                            ' A VL_MAXIMO_DESCONTO of zero means no value limit; only a positive
                            ' limit can reject the discount.
                            If CDbl(.Fields("VL_MAXIMO_DESCONTO").Value) > 0 Then
                                If CDbl(Me.txt_VlDesconto.Text) > CDbl(.Fields("VL_MAXIMO_DESCONTO").Value) Then
                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbNewLine &
                                           "Valor Máximo de Desconto Configurado: " & .Fields("VL_MAXIMO_DESCONTO").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                    ' frm_Chamou gets the _Desconto suffix here, whereas the
                                    ' Validating handlers set the bare Me.Name, so code reading it
                                    ' can tell this path apart.
                                    frm_Chamou = Me.Name & "_Desconto"

                                    Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                                    ' The flag is read right after the authorization form returns.
                                    ' If it is still False, the discount is cleared, marked on the
                                    ' error provider, and focus goes back to the value box.
                                    If X_Autorizou_Credito = False Then
                                        Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlDesconto, "O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual.")
                                        Me.txt_PrDesconto.Text = 0
                                        Me.txt_VlDesconto.Text = 0
                                        Me.txt_VlDesconto.Focus()
                                    Else
                                        Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlDesconto, "")
                                    End If
                                End If
                            End If
                        End If

                        ' Same pattern as the value check but against PR_MAXIMO_DESCONTO. For
                        ' example, 8% typed with a limit of 5 opens the authorization form.
                        If X_Verifica_Percentual Then
                            If CDbl(.Fields("PR_MAXIMO_DESCONTO").Value) > 0 Then
                                If CDbl(Me.txt_PrDesconto.Text) > CDbl(.Fields("PR_MAXIMO_DESCONTO").Value) Then
                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbNewLine &
                                               "Percentual Máximo de Desconto Configurado: " & .Fields("PR_MAXIMO_DESCONTO").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                    frm_Chamou = Me.Name & "_Desconto"

                                    Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                                    If X_Autorizou_Credito = False Then
                                        Provider_Erro(frm_Principal.ErrorProvider, Me.txt_PrDesconto, "O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual.")
                                        Me.txt_PrDesconto.Text = 0
                                        Me.txt_VlDesconto.Text = 0
                                        Me.txt_PrDesconto.Focus()
                                    Else
                                        Provider_Erro(frm_Principal.ErrorProvider, Me.txt_PrDesconto, "")
                                    End If
                                End If
                            End If
                        End If

                    End If

                    ' Fields are reformatted whenever a record was found, whether or not a check
                    ' ran.
                    Formata_Campos()
                End If

                .Close()

            End With

            RsX = Nothing

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' On failure the recordset is closed if still open before the error is reported, and
            ' the status bar keeps its waiting text.
            If RsX IsNot Nothing AndAlso RsX.State = 1 Then RsX.Close()
            Trata_Erros(ex.Message & vbNewLine &
                      "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Ações dos Botoões e Menus"

#Region "Motivo Valor Unitário é < do que o Previsto"

    Private Sub txt_Motivo_VlUnitario_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Motivo_VlUnitario.GotFocus
        Call ComFocus(txt_Motivo_VlUnitario, "Motivo Valor Unitário Abaixo Valor Mínimo Permitido", 0)
    End Sub

    Private Sub txt_Motivo_VlUnitario_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Motivo_VlUnitario.LostFocus
        Call SemFocus(txt_Motivo_VlUnitario, 1)
    End Sub

    ''' <summary>
    ''' A reason is required once the text differs from txt_DescCampo: blank text sets an
    ''' error-provider message, and other text clears it. e.Cancel is never set, so focus can still
    ''' leave the box.
    ''' </summary>
    Private Sub txt_Motivo_VlUnitario_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Motivo_VlUnitario.Validating
        If Me.txt_Motivo_VlUnitario.Text = txt_DescCampo Then
            Exit Sub
        Else
            If Trim(Me.txt_Motivo_VlUnitario.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Motivo Valor Unitário é Obrigatório.")
                Exit Sub
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
            End If
        End If
    End Sub
#End Region

#Region "Valor Desconto"

    Private Sub txt_VlDesconto_GotFocus(sender As Object, e As System.EventArgs) Handles txt_VlDesconto.GotFocus
        Call ComFocus(txt_VlDesconto, "Valor do Desconto.", 0)
    End Sub

    Private Sub txt_VlDesconto_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_VlDesconto.KeyDown
        ' Runs on every key, not only Enter. When an increase is present and a discount has been
        ' typed, both discount boxes are reset to 0,00, keeping discount and increase exclusive.
        If (Me.txt_VlAcrescimo.Text > "0,00" Or Me.txt_PrAcrescimo.Text > "0,00") Then
            If (Me.txt_VlDesconto.Text > "0,00" Or Me.txt_PrDesconto.Text > "0,00") Then
                MsgBox("Já Existe Valor de Acréscimo Informado na Pré-Venda Atual!" & vbNewLine &
                       "Não é Permitido Informar Valor de Desconto.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Me.txt_VlDesconto.Text = "0,00"
                Me.txt_PrDesconto.Text = "0,00"
            End If
        End If
    End Sub

    Private Sub txt_VlDesconto_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlDesconto.KeyPress
        ' NumerosD gets the typed character code and the current text of the active control, and
        ' the code it returns replaces the keystroke.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlDesconto_LostFocus(sender As Object, e As System.EventArgs) Handles txt_VlDesconto.LostFocus
        Call SemFocus(txt_VlDesconto, 1)
    End Sub

    ''' <summary>
    ''' Validates a typed discount value. It rejects values above ed_VlTotal, checks
    ''' VL_MAXIMO_DESCONTO of the payment method without the X_SOMENTE_VENDA filter, and derives the
    ''' percentage. It then lets Get_Verifica_Percentual_Desconto_FrPagto check the percentage
    ''' limit.
    ''' </summary>
    Private Sub txt_VlDesconto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlDesconto.Validating
        Dim Vl_Maximo_Desconto As String

        Try
            ' Text equal to txt_DescCampo counts as unchanged, so no checks run.
            If Me.txt_VlDesconto.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            Else
                Vl_Maximo_Desconto = String.Empty

                Call Formata_Campos()

                ' A zero discount skips every check and leaves the percentage as it is.
                If CDbl(Me.txt_VlDesconto.Text) > 0 Then
                    ' This also keeps a zero total away from the division below, because any
                    ' positive value exceeds a total of 0 and is rejected here.
                    If CDbl(Me.txt_VlDesconto.Text) > CDbl(Me.ed_VlTotal.Text) Then
                        MsgBox("Valor do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Me.txt_VlDesconto.Text = 0
                        Me.txt_PrDesconto.Text = 0
                        Me.txt_VlDesconto.Focus()
                        Call Formata_Campos()
                        Exit Sub
                    End If
                    ' Becomes True once the authorization form has been opened, and then the
                    ' follow-up percentage check is skipped.
                    Dim X_Liberou_Credito = False
                    Vl_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "VL_MAXIMO_DESCONTO",
                                                  "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                                  "CD_FORMA_PAGAMENTO = " & Val(frm_Pre_Venda.txt_FrPagto.Text), "", "", False)
                    ' A missing or non-numeric limit becomes 0, which disables the value limit.
                    If Not IsNumeric(Vl_Maximo_Desconto) Then
                        Vl_Maximo_Desconto = 0
                    End If
                    If CDbl(Vl_Maximo_Desconto) > 0 Then
                        If CDbl(Me.txt_VlDesconto.Text) > CDbl(Vl_Maximo_Desconto) Then
                            MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbNewLine &
                                                  "Valor Máximo de Desconto Configurado: " & Vl_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            X_Liberou_Credito = True
                            frm_Chamou = Me.Name
                            Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                            ' A refusal clears both discount boxes and returns before the
                            ' percentage is recomputed.
                            If X_Autorizou_Credito = False Then
                                Me.txt_PrDesconto.Text = 0
                                Me.txt_VlDesconto.Text = 0
                                Me.txt_PrDesconto.Focus()
                                Call Formata_Campos()
                                Exit Sub
                            End If
                        End If
                    End If

                    ' Percentage = value / total * 100. For example, 15 on a total of 300 gives 5.
                    Me.txt_PrDesconto.Text = ((CDbl(Me.txt_VlDesconto.Text) / CDbl(Me.ed_VlTotal.Text)) * 100)

                    Me.lbl_PrDesconto_Cascata.Text = ""

                    ' Storing the derived percentage in txt_DescCampo makes
                    ' txt_PrDesconto_Validating return early while that box still shows this
                    ' value, so it is not rechecked as if typed.
                    Variaveis.txt_DescCampo = Me.txt_PrDesconto.Text

                    Call Formata_Campos()

                    If X_Liberou_Credito = False Then
                        ' The value limit was already checked above, so only the percentage limit
                        ' is checked here.
                        Call Get_Verifica_Percentual_Desconto_FrPagto(False, True)
                    End If
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                      "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Percentual Desconto"

    Private Sub txt_PrDesconto_GotFocus(sender As Object, e As System.EventArgs) Handles txt_PrDesconto.GotFocus
        Call ComFocus(txt_PrDesconto, "Percentual de Desconto.", 0)
    End Sub

    Private Sub txt_PrDesconto_LostFocus(sender As Object, e As System.EventArgs) Handles txt_PrDesconto.LostFocus
        Call SemFocus(txt_PrDesconto, 1)
    End Sub

    ''' <summary>
    ''' Only Enter triggers the exclusivity check here, after reformatting, whereas the value box
    ''' checks on every key.
    ''' </summary>
    Private Sub txt_PrDesconto_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_PrDesconto.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Call Formata_Campos()

                If (Me.txt_VlAcrescimo.Text > "0,00" Or Me.txt_PrAcrescimo.Text > "0,00") Then
                    If (Me.txt_VlDesconto.Text > "0,00" Or Me.txt_PrDesconto.Text > "0,00") Then
                        MsgBox("Já Existe Valor de Acréscimo Informado na Pré-Venda Atual!" & vbNewLine &
                               "Não é Permitido Informar Valor de Desconto.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Me.txt_VlDesconto.Text = "0,00"
                        Me.txt_PrDesconto.Text = "0,00"
                    End If
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                      "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_PrDesconto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrDesconto.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    ''' <summary>
    ''' Mirrors the value handler. It rejects percentages above 100, checks PR_MAXIMO_DESCONTO,
    ''' derives the value from ed_VlTotal, and then has Get_Verifica_Percentual_Desconto_FrPagto
    ''' check the value limit.
    ''' </summary>
    Private Sub txt_PrDesconto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_PrDesconto.Validating
        Dim Pr_Maximo_Desconto As String
        Dim X_Liberou_Credito = False

        Try
            If Me.txt_PrDesconto.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            Else
                ' Clears any earlier error mark before rechecking.
                Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")

                Call Formata_Campos()

                ' Checked again after Formata_Campos. If formatting made the text match
                ' txt_DescCampo, the limit checks are skipped, but the value below is still
                ' recomputed.
                If Me.txt_PrDesconto.Text <> Variaveis.txt_DescCampo Then
                    If CDbl(Me.txt_PrDesconto.Text) > 100 Then
                        MsgBox("Percentual do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Me.txt_PrDesconto.Text = 0
                        Me.txt_VlDesconto.Text = 0
                        Me.txt_PrDesconto.Focus()
                        Call Formata_Campos()
                        Exit Sub
                    End If

                    Pr_Maximo_Desconto = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "PR_MAXIMO_DESCONTO",
                                                "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                                "CD_FORMA_PAGAMENTO = " & Val(frm_Pre_Venda.txt_FrPagto.Text), "", "", False)
                    ' A missing or non-numeric limit becomes 0, which disables the percentage
                    ' limit.
                    If Not IsNumeric(Pr_Maximo_Desconto) Then
                        Pr_Maximo_Desconto = 0
                    End If
                    If CDbl(Pr_Maximo_Desconto) > 0 Then
                        If CDbl(Me.txt_PrDesconto.Text) > CDbl(Pr_Maximo_Desconto) Then
                            MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbNewLine &
                                         "Percentual Máximo de Desconto Configurado: " & Pr_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                            X_Liberou_Credito = True

                            frm_Chamou = Me.Name

                            Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                            ' A refusal clears both boxes and returns before the value is
                            ' recomputed.
                            If X_Autorizou_Credito = False Then
                                Me.txt_PrDesconto.Text = 0
                                Me.txt_VlDesconto.Text = 0
                                Me.txt_PrDesconto.Focus()
                                Call Formata_Campos()
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                ' Value = total * percent / 100. For example, 10% of 250 gives 25.
                Me.txt_VlDesconto.Text = CDbl(Me.ed_VlTotal.Text) * (CDbl(Me.txt_PrDesconto.Text) / 100)

                Call Formata_Campos()

                If X_Liberou_Credito = False Then
                    ' The percentage limit was already checked above, so only the value limit is
                    ' checked here.
                    Call Get_Verifica_Percentual_Desconto_FrPagto(True, False)
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                      "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As System.EventArgs) Handles btn_Historico_Alteracoes.Click

    End Sub

    ''' <summary>
    ''' Opens the price-table search. If the unit price changed, it reruns unit-price validation as
    ''' if the user had edited it, and keeps the chosen table code.
    ''' </summary>
    Private Sub btn_TabelaPreco_Click(sender As Object, e As EventArgs) Handles btn_TabelaPreco.Click
        Dim X_Valor_Unitario As String
        Dim Cd_Tabela_Preco As String

        Try
            X_Valor_Unitario = Me.txt_VlUnitario.Text

            ' Without a numeric product code the search is not opened.
            If Not IsNumeric(Me.txt_Produto.Text) Then Exit Sub

            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqTabela_Precos_Itens, "frm_Tabela_Precos_Itens")

            ' An unchanged price means no table entry was applied, so no revalidation runs.
            If X_Valor_Unitario <> Me.txt_VlUnitario.Text Then
                Cd_Tabela_Preco = ""
                If IsNumeric(lbl_Tabela_Preco.Text) Then Cd_Tabela_Preco = lbl_Tabela_Preco.Text

                ' Setting txt_DescCampo to the old price makes the Validating handler see the new
                ' price as a change instead of returning early.
                Variaveis.txt_DescCampo = X_Valor_Unitario
                Call txt_VlUnitario_Validating(Me, New System.ComponentModel.CancelEventArgs())

                ' The table code read before validation is written back afterwards, and also into
                ' Cod_Tabela_Preco_Validar. The label therefore ends with that code regardless of
                ' what validation did to it.
                If IsNumeric(Cd_Tabela_Preco) Then
                    lbl_Tabela_Preco.Text = Cd_Tabela_Preco
                    Cod_Tabela_Preco_Validar = Cd_Tabela_Preco
                End If
            End If

            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                      "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Usar_Desconto_Vinculado_Forma_Pagamento()
        Try
            ' When X_Usa_Desconto_Valor is True both discount boxes are locked; when False they
            ' are editable again.
            If X_Usa_Desconto_Valor Then
                txt_PrDesconto.Enabled = False
                txt_VlDesconto.Enabled = False
            Else
                txt_PrDesconto.Enabled = True
                txt_VlDesconto.Enabled = True
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                      "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Item_Click(sender As Object, e As EventArgs) Handles btn_Excluir_Item.Click
        Try
            ' Braces turn the key name from Busca_Descricao_Tecla into SendKeys named-key syntax,
            ' so the button acts as if the configured key had been pressed.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Excluir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                      "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Multiplos_Click(sender As Object, e As EventArgs)

    End Sub

#Region "Valor Acréscimo"

    Private Sub txt_VlAcrescimo_GotFocus(sender As Object, e As System.EventArgs) Handles txt_VlAcrescimo.GotFocus
        Call ComFocus(txt_VlAcrescimo, "Valor do Acréscimo.", 0)
    End Sub

    Private Sub txt_VlAcrescimo_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_VlAcrescimo.KeyDown
        ' Mirrors the discount rule: on any key, with a discount present and an increase typed,
        ' both increase boxes are reset to 0,00.
        If (Me.txt_VlDesconto.Text > "0,00" Or Me.txt_PrDesconto.Text > "0,00") Then
            If (Me.txt_VlAcrescimo.Text > "0,00" Or Me.txt_PrAcrescimo.Text > "0,00") Then
                MsgBox("Já Existe Valor de Desconto Informado na Pré-Venda Atual!" & vbNewLine &
                       "Não é Permitido Informar Valor de Acréscimo.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Me.txt_VlAcrescimo.Text = "0,00"
                Me.txt_PrAcrescimo.Text = "0,00"
            End If
        End If
    End Sub

    Private Sub txt_VlAcrescimo_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlAcrescimo.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlAcrescimo_LostFocus(sender As Object, e As System.EventArgs) Handles txt_VlAcrescimo.LostFocus
        Call SemFocus(txt_VlAcrescimo, 1)
    End Sub

    ''' <summary>
    ''' Works like the discount value handler but with no payment-method limit. It rejects values
    ''' above ed_VlTotal, derives the percentage, and stores it in txt_DescCampo.
    ''' </summary>
    Private Sub txt_VlAcrescimo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlAcrescimo.Validating
        Dim X As String

        Try
            If Me.txt_VlAcrescimo.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            Else
                X = String.Empty

                Call Formata_Campos()

                If CDbl(Me.txt_VlAcrescimo.Text) > 0 Then
                    ' Any positive value exceeds a zero total, so the division below never sees a
                    ' total of 0.
                    If CDbl(Me.txt_VlAcrescimo.Text) > CDbl(Me.ed_VlTotal.Text) Then
                        MsgBox("Valor do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Me.txt_VlAcrescimo.Text = 0
                        Me.txt_PrAcrescimo.Text = 0
                        Me.txt_VlAcrescimo.Focus()
                        Call Formata_Campos()
                        Exit Sub
                    End If

                    ' For example, 20 on a total of 400 gives 5.
                    Me.txt_PrAcrescimo.Text = ((CDbl(Me.txt_VlAcrescimo.Text) / CDbl(Me.ed_VlTotal.Text)) * 100)

                    Me.lbl_PrAcrescimo_Cascata.Text = ""

                    Variaveis.txt_DescCampo = Me.txt_PrAcrescimo.Text

                    Call Formata_Campos()
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                      "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Percentual Acréscimo"

    Private Sub txt_PrAcrescimo_GotFocus(sender As Object, e As System.EventArgs) Handles txt_PrAcrescimo.GotFocus
        Call ComFocus(txt_PrAcrescimo, "Percentual de Acréscimo.", 0)
    End Sub

    Private Sub txt_PrAcrescimo_LostFocus(sender As Object, e As System.EventArgs) Handles txt_PrAcrescimo.LostFocus
        Call SemFocus(txt_PrAcrescimo, 1)
    End Sub

    ''' <summary>
    ''' Enter ends item entry: exclusivity check, formatting and confirmation, then saving.
    ''' </summary>
    Private Sub txt_PrAcrescimo_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_PrAcrescimo.KeyDown
        Dim Nr_Cupom_Fiscal As String
        Try
            If e.KeyCode = Keys.Enter Then
                If (Me.txt_VlDesconto.Text > "0,00" Or Me.txt_PrDesconto.Text > "0,00") Then
                    If (Me.txt_VlAcrescimo.Text > "0,00" Or Me.txt_PrAcrescimo.Text > "0,00") Then
                        MsgBox("Já Existe Valor de Desconto Informado na Pré-Venda Atual!" & vbNewLine &
                               "Não é Permitido Informar Valor de Acréscimo.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Me.txt_VlAcrescimo.Text = "0,00"
                        Me.txt_PrAcrescimo.Text = "0,00"
                    End If
                End If

                Call Formata_Campos()

                If MsgBox("Confirma Gravar o Item?", vbQuestion + vbYesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                    ' Without a numeric pre-sale number no receipt lookup runs and the save goes
                    ' ahead.
                    If IsNumeric(ed_Pedido.Text) Then
                        Nr_Cupom_Fiscal = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL",
                                                  "TBL_PDV",
                                                  "CD_PRE_VENDA = " & Val(ed_Pedido.Text), "", "", False)
                        ' A numeric NR_CUPOM_FISCAL in TBL_PDV for this pre-sale blocks the save.
                        ' The pre-sale is then reloaded through Localizar using Codigo_Pesquisado.
                        If IsNumeric(Nr_Cupom_Fiscal) Then
                            MsgBox("Existe Cupom Fiscal Vinculado a Pré-Venda Atual! Impossível Alterar." & vbNewLine &
                                    "Cupom Fiscal Nr.: " & Nr_Cupom_Fiscal, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            If IsNumeric(ed_Pedido.Text) Then
                                Codigo_Pesquisado = ed_Pedido.Text
                                Call Localizar()
                            End If
                            Exit Sub
                        End If
                    End If
                    ' Reached only after confirmation and when no fiscal receipt blocks the
                    ' change.
                    Call Gravar(0)
                End If
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                      "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#End Region

#Region "Declaracões Private (Protected) Windows Form Designer"

#End Region

End Class

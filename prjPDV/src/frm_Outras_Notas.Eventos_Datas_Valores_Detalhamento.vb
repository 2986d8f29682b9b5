' Handles the events of the other-notes form: it validates the issue and launch dates, filters and
' recalculates the four value fields, fills the invoice series when the branch changes, and opens
' the detail forms or generates the note only after the record is saved. Most actions share one
' save-first sequence. A non-numeric lbl_Cod marks a note that has no code yet, so Gravar(0) runs
' first. A disabled btn_Editar marks edit mode, so the user is asked whether to save. After a
' detail form, the note is reloaded through Codigo_Pesquisado and Localizar. Shared variables such
' as txt_DescCampo, frm_Nome and X_Alterou_Valores carry state between these handlers and the
' lookup forms.
Imports ADODB

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    'Permitir Digitação de Venda Retroativa a x dias atras

    Private Sub txt_DtEmissao_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtEmissao.Validating
        Try
            ' A blank issue date is accepted with no check. Otherwise Format_Data tests the text,
            ' and a False result cancels validation so focus stays in the box. When
            ' X_Digitacao_Retroativa is False the date must equal Busca_DataHora_Servidor(1). A
            ' mismatch here only sets an error-provider message and does not cancel, so the user
            ' can leave the field while the error stays on frm_Principal.ErrorProvider, which
            ' FormClosing later passes to Verifica_ErrorProvider.
            If Trim(txt_DtEmissao.Text) = "" Then
                Exit Sub
            Else
                If Format_Data(txt_DtEmissao, txt_DtEmissao.Text) = False Then
                    e.Cancel = True
                Else
                    'Permitir Digitação de Venda Retroativa a x dias atras
                    If X_Digitacao_Retroativa = False Then
                        If CDate(txt_DtEmissao.Text) <> Busca_DataHora_Servidor(1) Then
                            Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "A Data não pode ser diferente da Data Atual.")
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Every Try block in this form reports failures the same way: the exception message,
            ' the running method's name taken by reflection and this form's Name go to
            ' Trata_Erros, so the exception does not escape the event.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_DtLancamento_GotFocus(sender As Object, e As System.EventArgs) Handles txt_DtLancamento.GotFocus
        ' ComFocus receives the hint text for the field. SemFocus on LostFocus is its counterpart,
        ' and the entry fields here pair them with 0 and 1.
        ComFocus(txt_DtLancamento, "Data de Saída.", 0)
    End Sub
    Private Sub txt_DtLancamento_LostFocus(sender As Object, e As System.EventArgs) Handles txt_DtLancamento.LostFocus
        SemFocus(txt_DtLancamento, 1)
    End Sub
    Private Sub txt_DtLancamento_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtLancamento.KeyPress
        ' Numeros maps the typed character code to the code that should reach the box, and the
        ' result is turned back into a Char, so every keystroke is filtered before the TextBox
        ' sees it.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_DtLancamento_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtLancamento.Validating
        Try
            If Trim(txt_DtLancamento.Text) = "" Then
                Exit Sub
            Else
                If Format_Data(txt_DtLancamento, txt_DtLancamento.Text) = False Then
                    e.Cancel = True
                Else
                    If X_Digitacao_Retroativa = False Then

                        ' Unlike the issue date, a launch date other than the server date is
                        ' refused outright: a message box is shown and Cancel keeps focus here.
                        ' IsDate guards CDate, so text that Format_Data accepted but that is still
                        ' not a date does not throw into the Catch.
                        If IsDate(txt_DtLancamento.Text) = True Then

                            If CDate(txt_DtLancamento.Text) <> Busca_DataHora_Servidor(1) Then

                                MsgBox("A Data não pode ser diferente da Data Atual.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                e.Cancel = True

                            End If
                        End If

                    End If

                End If
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click

        Dim X_Codigo_Serie As String

        Dim e1 As New System.ComponentModel.CancelEventArgs

        ' frm_Nome is set to this form's Name before Centra_Pesquisa opens the branch lookup, so
        ' the shared variable names the caller while the lookup is open.
        frm_Nome = Name

        Call Centra_Pesquisa(frm_PesqFilial, "frm_Filial")

        ' The branch box is compared with txt_DescCampo after the lookup closes. Only a different
        ' value starts the series search, so picking the same branch again does nothing.
        If ed_Filial.Text <> txt_DescCampo Then

            frm_Principal.st_Status.Text = "Buscando Série NF da Filial."

            ' DoEvents lets the status bar repaint before the query blocks the form.
            Application.DoEvents()

            ' The filter is built by concatenation. Val turns the branch text into a number, so
            ' "3" yields CD_FILIAL = 3 and text with no leading digits yields CD_FILIAL = 0. Only
            ' an active series (X_ATIVO = 1) of the current company counts.
            X_Codigo_Serie = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "CD_SERIE", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "CD_FILIAL = " & Val(ed_Filial.Text) & " AND CD_EMPRESA = " & Codigo_Empresa & " AND X_ATIVO = 1", "", "", False)

            ' A non-numeric result means no active series was found, so the series box and its
            ' label are cleared after the message.
            If IsNumeric(X_Codigo_Serie) Then

                frm_Principal.st_Status.Text = "Buscando dados da Série."

                Application.DoEvents()

                txt_SerieNF.Text = X_Codigo_Serie

                ' The series handler is called directly with a new CancelEventArgs, so it runs as
                ' if the user had typed the code. Whatever it sets on e1.Cancel is not read
                ' afterwards.
                txt_SerieNF_Validating(Me, e1)

                ' txt_DescCampo is emptied so the next comparison against it starts from nothing.
                txt_DescCampo = ""

            Else

                MsgBox("Nenhuma Série de Nota Fiscal esta Vinculada para a Filial Atual.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                txt_SerieNF.Text = ""

                lbl_SerieNF.Text = ""

            End If
        End If
    End Sub
    Private Sub txt_Documento_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ed_Documento.Validating
    End Sub
    Private Sub frm_Outras_Notas_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Try

            ' The unsaved-changes prompt runs only for users whose permission row allows changes.
            ' With X_Alterar False the form closes without any check.
            If TbPermissoes.Fields("X_Alterar").Value = True Then

                If btn_Editar.Enabled = False Then

                    ' DefaultButton3 makes Cancel the default, so pressing Enter keeps the form
                    ' open.
                    Select Case MsgBox(Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)

                        Case MsgBoxResult.Yes

                            Call Gravar(0)

                        Case MsgBoxResult.No

                            frm_Principal.ErrorProvider.Clear()

                            ' When No is chosen while the MDI parent is itself closing, the form
                            ' is disposed here.
                            If e.CloseReason = CloseReason.MdiFormClosing Then

                                Me.Dispose()

                            End If

                        Case MsgBoxResult.Cancel

                            e.Cancel = True

                            Exit Sub

                    End Select

                End If

                ' After Yes, after No, or when no prompt was shown, the close is cancelled if
                ' Verifica_ErrorProvider reports errors for this form. This assignment replaces
                ' whatever Cancel held before.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlFrete_NF_GotFocus(sender As Object, e As EventArgs) Handles txt_VlFrete_NF.GotFocus
        Try

            Call ComFocus(Me.txt_VlFrete_NF, "Valor do Frete da Nota Fiscal.", 0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlFrete_NF_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlFrete_NF.KeyPress
        ' When Verifica_Itens returns True, the keystroke is marked handled and never reaches the
        ' box. While that holds, freight, other values, discount and insurance take no typing,
        ' because the same pair of lines guards all four fields.
        e.Handled = Verifica_Itens() 'Itens já Informados
        ' NumerosD receives the key code and the current text of ActiveControl, which during this
        ' event is the field being typed in, so the filter can weigh a key against the text
        ' already there.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub
    Private Sub txt_VlFrete_NF_LostFocus(sender As Object, e As EventArgs) Handles txt_VlFrete_NF.LostFocus
        Try

            Call SemFocus(txt_VlFrete_NF, 1)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlFrete_NF_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlFrete_NF.Validating
        Try

            ' Formata_Campos is skipped when the text equals txt_DescCampo, so leaving the field
            ' with a value that matches it causes no recalculation. Any other text, including a
            ' cleared box, triggers it.
            If txt_VlFrete_NF.Text = txt_DescCampo Then

                Exit Sub

            Else

                Call Formata_Campos()

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlFrete_NF_TextChanged(sender As Object, e As EventArgs) Handles txt_VlFrete_NF.TextChanged
        ' The flag is set on every change, including changes made by code, and none of these
        ' handlers clears it.
        X_Alterou_Valores = True
    End Sub
    Private Sub txt_VlOutras_GotFocus(sender As Object, e As EventArgs) Handles txt_VlOutras.GotFocus
        Call ComFocus(Me.txt_VlOutras, "Outros Valores.", 0)
    End Sub
    Private Sub txt_VlOutras_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlOutras.KeyPress
        e.Handled = Verifica_Itens() 'Itens já Informados
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub
    Private Sub txt_VlOutras_LostFocus(sender As Object, e As EventArgs) Handles txt_VlOutras.LostFocus
        Call SemFocus(txt_VlOutras, 1)
    End Sub
    Private Sub txt_VlOutras_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlOutras.Validating
        Try

            ' Same rule as the freight field: Formata_Campos runs only when the text differs from
            ' txt_DescCampo.
            If txt_VlOutras.Text = txt_DescCampo Then

                Exit Sub

            Else

                Call Formata_Campos()

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlOutras_TextChanged(sender As Object, e As EventArgs) Handles txt_VlOutras.TextChanged
        X_Alterou_Valores = True
    End Sub
    Private Sub txt_VlDesconto_GotFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.GotFocus
        Try

            Call ComFocus(Me.txt_VlDesconto, "Valor do Desconto.", 0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlDesconto_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlDesconto.KeyPress
        e.Handled = Verifica_Itens() 'Itens já Informados
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub
    Private Sub txt_VlDesconto_LostFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.LostFocus
        Try

            Call SemFocus(txt_VlDesconto, 1)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlDesconto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlDesconto.Validating
        Try

            ' Discount follows the freight pattern, so an unchanged value against txt_DescCampo
            ' causes no recalculation.
            If txt_VlDesconto.Text = txt_DescCampo Then

                Exit Sub

            Else

                Call Formata_Campos()

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlDesconto_TextChanged(sender As Object, e As EventArgs) Handles txt_VlDesconto.TextChanged
        X_Alterou_Valores = True
    End Sub
    Private Sub txt_VlSeguro_GotFocus(sender As Object, e As EventArgs) Handles txt_VlSeguro.GotFocus
        Call ComFocus(Me.txt_VlSeguro, "Valor do Seguro.", 0)
    End Sub
    Private Sub txt_VlSeguro_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlSeguro.KeyPress
        e.Handled = Verifica_Itens() 'Itens já Informados
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub
    Private Sub txt_VlSeguro_LostFocus(sender As Object, e As EventArgs) Handles txt_VlSeguro.LostFocus
        Call SemFocus(txt_VlSeguro, 1)
    End Sub
    Private Sub txt_VlSeguro_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlSeguro.Validating
        Try

            ' Insurance follows the same pattern as the other three value fields.
            If txt_VlSeguro.Text = txt_DescCampo Then

                Exit Sub

            Else

                Call Formata_Campos()

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlSeguro_TextChanged(sender As Object, e As EventArgs) Handles txt_VlSeguro.TextChanged
        X_Alterou_Valores = True
    End Sub
    Private Sub ed_Filial_KeyDown(sender As Object, e As KeyEventArgs) Handles ed_Filial.KeyDown
        Try
            ' Cd_Campo_Pesq holds the key code that opens a lookup. Pressing it in the branch box
            ' runs the button handler, passing the KeyEventArgs in place of click arguments.
            If e.KeyCode = Cd_Campo_Pesq Then

                Call btn_Filial_Click(sender, e)

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_FrPagto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_FrPagto.KeyDown
        Try
            ' The same lookup key in the payment box runs the payment-method button handler.
            If e.KeyCode = Cd_Campo_Pesq Then

                Call btn_FrPagto_Click(sender, e)

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Detalhamento_Parcelas_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Parcelas.Click
        Try

            ' A header with no numeric code is saved first. If the code is still not numeric after
            ' Gravar(0), the detail is not opened, since Codigo_Pesquisado would have no note to
            ' point at.
            If IsNumeric(lbl_Cod.Text) = False Then

                Call Gravar(0)

                If IsNumeric(lbl_Cod.Text) = False Then

                    Exit Sub

                End If

            Else

                ' For a note that already has a code, the save prompt appears only when the user
                ' may alter records and the form is in edit mode. Answering No opens the detail
                ' without saving.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If

            ' The detail form opens first. The header is then reloaded from its own code through
            ' Codigo_Pesquisado and Localizar.
            Call Centra_Detalhamento(frm_Outras_Notas_Parcelas, 1)

            Codigo_Pesquisado = lbl_Cod.Text

            Call Localizar()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Detalhamento_Itens_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Itens.Click
        Try

            If IsNumeric(lbl_Cod.Text) = False Then

                Call Gravar(0)

                If IsNumeric(lbl_Cod.Text) = False Then

                    Exit Sub

                End If

            Else

                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If

            ' Items follow the same order as parcels: open the item detail, then reload this note
            ' by its code.
            Call Centra_Detalhamento(frm_Outras_Notas_Itens, 1)

            Codigo_Pesquisado = lbl_Cod.Text

            Call Localizar()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Detalhamento_Servicos_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Servicos.Click
        Try

            ' Services use the same save-first rule. After it, the current note is only reloaded
            ' through Codigo_Pesquisado and Localizar.
            If IsNumeric(lbl_Cod.Text) = False Then

                Call Gravar(0)

                If IsNumeric(lbl_Cod.Text) = False Then

                    Exit Sub

                End If

            Else

                If TbPermissoes.Fields("X_ALTERAR").Value = True Then

                    If btn_Editar.Enabled = False Then

                        If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then

                            Call Gravar(0)

                        End If
                    End If
                End If
            End If

            Codigo_Pesquisado = lbl_Cod.Text

            Call Localizar()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_OBS_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS.GotFocus
        Call ComFocus(Me.txt_OBS, "Observações Gerais.", 0)
    End Sub
    Private Sub txt_OBS_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS.LostFocus
        Call SemFocus(txt_OBS, 1)
    End Sub
    Private Sub txt_OBS_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_OBS.KeyDown

        Try
            ' Any key pressed with Control returns at once and reaches the notes box unchanged.
            If e.Modifiers = Keys.Control Then Exit Sub

            If e.KeyCode = Keys.Enter Then

                ' Enter is swallowed so it adds no line break to the notes. It instead runs the
                ' save-first sequence, here with No as the default answer.
                e.SuppressKeyPress = True

                If IsNumeric(lbl_Cod.Text) = False Then

                    Call Gravar(0)

                    If IsNumeric(lbl_Cod.Text) = False Then

                        Exit Sub

                    End If

                Else

                    If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                        If btn_Editar.Enabled = False Then
                            If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                                Call Gravar(0)
                            End If
                        End If
                    End If
                End If

                If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Space Then

                    ' SendKeys queues a Tab, so focus moves to the next control after the save.
                    SendKeys.Send("{TAB }")

                End If

                ' A disabled Save button is the condition for offering the item detail, which is
                ' opened by reusing its click handler.
                If btn_Salvar.Enabled = False Then

                    If MsgBox("Deseja Informar os Itens?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then

                        Call btn_Detalhamento_Itens_Click(Me, e)

                    End If
                End If

            Else

                ' With any other key, the lookup key opens the standard message lookup. frm_Nome
                ' gets the suffix _Mensagem, so the caller name differs from the one used for the
                ' branch lookup.
                If e.KeyCode = Cd_Campo_Pesq Then
                    frm_Nome = Name & "_Mensagem"
                    Call Centra_Pesquisa(frm_PesqPadrao, "frm_Mensagem")
                End If

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Nota_Click(sender As Object, e As EventArgs) Handles btn_Nota.Click

        ' The button stays hidden while this handler runs. Each early exit on a failed or declined
        ' save shows it again.
        btn_Nota.Visible = False

        If IsNumeric(lbl_Cod.Text) = False Then

            Call Gravar(0)

            If IsNumeric(lbl_Cod.Text) = False Then

                btn_Nota.Visible = True
                Exit Sub

            End If

        Else

            If TbPermissoes.Fields("X_ALTERAR").Value = True Then

                If btn_Editar.Enabled = False Then

                    ' Unlike the detail buttons, answering No here stops the generation instead of
                    ' going on with unsaved edits.
                    If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then

                        Call Gravar(0)

                    Else

                        btn_Nota.Visible = True
                        Exit Sub

                    End If

                End If

            End If

        End If

        frm_Principal.st_Status.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."

        frm_Principal.lbl_Produto.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."

        Application.DoEvents()

        ' The UF on the main form decides the check. For the seven listed states the reduction
        ' check is skipped and generation follows directly, after which the button is shown again.
        Select Case frm_Principal.st_UF.Text

            Case "DF", "GO", "MS", "MA", "RJ", "SC", "TO"

                btn_Nota.Visible = False

                Exit Select

            Case Else

                ' The latest Z reduction date for this printer, branch and company is read and
                ' moved one day forward. Example: a last reduction on day D gives D+1, and the
                ' coupon count below looks only at D+1. With no reduction row, Data_Reducao
                ' returns its fallback date, and the day after it is used.
                Dim C_Data_Movimento As Date = Data_Reducao(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "TOP 1 DT_MOVIMENTO", "TBL_PDV_REDUCAO_Z", "CD_IMPRESSORA = " & Cd_Impressora & " AND CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " ORDER BY DT_MOVIMENTO DESC", "", "", False))

                C_Data_Movimento = C_Data_Movimento.AddDays(1)

                Dim C_Data_Ult_Red_Z As Date = Data_Reducao(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "TOP 1 DT_MOVIMENTO", "TBL_PDV_REDUCAO_Z", "CD_IMPRESSORA = " & Cd_Impressora & " AND CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " ORDER BY DT_MOVIMENTO DESC", "", "", False))

                ' CONVERT style 120 renders the column as yyyy-mm-dd, matching Format with
                ' "yyyy-MM-dd", so coupons are matched by calendar day whatever their time.
                Dim X_Ultimo_Cupom As String = Busca_Count("TBL_PDV", "CD_IMPRESSORA = " & Cd_Impressora & " AND CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " AND CONVERT(VARCHAR(10), DT_CUPOM_FISCAL, 120) = '" & Format(C_Data_Movimento, "yyyy-MM-dd") & "'")

                Dim X_Data_Ult_Red_Z As String = String.Empty
                Dim X_Data_Movimento As String = String.Empty

                If IsDate(C_Data_Ult_Red_Z) = False Then

                    C_Data_Ult_Red_Z = CDate("01/01/1900")

                End If

                X_Data_Ult_Red_Z = Format(C_Data_Ult_Red_Z, "dd/MM/yyyy")
                X_Data_Movimento = Format(C_Data_Movimento, "dd/MM/yyyy")

                ' Generation goes on only when the reduction date differs from the formatted
                ' movement date and the count comes back as the string "0". Otherwise the button
                ' is hidden and the handler ends without generating.
                If C_Data_Ult_Red_Z <> X_Data_Movimento And X_Ultimo_Cupom = "0" Then

                    btn_Nota.Visible = True

                Else

                    btn_Nota.Visible = False
                    Exit Sub

                End If

        End Select

        Dim lArquivo As String

        'Gera XML Nota Fiscal eletrônica no padrão da NF-e
        Documento_NotaFiscal(False, False)

        btn_Nota.Visible = True

        'ASSINA MD5 DA NOTA FISCAL
        lArquivo = "TBL_NOTAS_EMITIDAS"

        ' The header row and its item rows are both keyed by CD_NOTA = lbl_Cod.Text. It is numeric
        ' here, because every earlier path without a numeric code has already returned.
        Call GravarMD5("CD_NOTA = " & lbl_Cod.Text, lArquivo, "")

        lArquivo = "TBL_NOTAS_EMITIDAS_ITENS"

        Call GravarMD5("CD_NOTA = " & lbl_Cod.Text, lArquivo, "")

    End Sub

    Private Function Data_Reducao(ByVal Valor As Object) As Date
        ' Turns a lookup result into a Date. Anything IsDate accepts is converted with CDate, and
        ' anything else, such as Nothing or DBNull from a query with no row, yields the fallback
        ' date.
        If IsDate(Valor) Then Return CDate(Valor)
        Return CDate("01/01/1900")
    End Function

End Class

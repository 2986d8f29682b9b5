' Handles the header events of the billing-note form: picking a branch loads its active invoice
' series, the document, date and status fields take digit keys through Numeros, and the freight,
' other, discount and insurance fields flag changed values and reformat when validated. The
' installment and item buttons, Enter in the notes box and the note button all make sure the
' record is saved first, with a numeric lbl_Cod taken as proof that it exists. Then they open a
' child form or issue the note and reload with Localizar. Shared state moves through Variaveis:
' frm_Nome tells the opened form who called it, and txt_DescCampo is compared with a field's text
' so validators skip unchanged values.
Imports System.ComponentModel
Imports ADODB

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The branch text is stored in txt_DescCampo before the search form opens. The series lookup
    ''' only runs when the search has changed that text.
    ''' </summary>
    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click

        Try
            Variaveis.frm_Nome = Me.Name
            Variaveis.txt_DescCampo = ed_Filial.Text

            Call Centra_Pesquisa(frm_PesqFilial, "frm_Filial")

            ' An unchanged branch leaves the series fields as they are and avoids a database round
            ' trip.
            If ed_Filial.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Buscando Série NF da Filial."
            Application.DoEvents()

            Dim CD_SERIE_NF As String

            ' CLng(Val(...)) takes the leading number of the text, so "12abc" queries CD_FILIAL =
            ' 12 and an empty field queries 0. Only series rows with X_ATIVO = 1 for the current
            ' company are considered.
            CD_SERIE_NF = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "CD_SERIE", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "CD_FILIAL = " & CLng(Val(ed_Filial.Text)) & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND X_ATIVO = 1", "", "", False)

            ' Only a numeric result counts as a found series. Any other result warns the user and
            ' clears both the series code and its label.
            If IsNumeric(CD_SERIE_NF) Then

                Dim e_Serie As New CancelEventArgs
                frm_Principal.st_Status.Text = "Buscando dados da Série."
                Application.DoEvents()
                txt_SerieNF.Text = CD_SERIE_NF
                ' The series Validating handler is called directly with a new CancelEventArgs, so
                ' the series data loads as if the user had typed the code. Whatever it sets in
                ' Cancel is not read here.
                Call txt_SerieNF_Validating(Me, e_Serie)
                ' Clearing txt_DescCampo keeps the stored branch text from matching a later field
                ' comparison.
                Variaveis.txt_DescCampo = ""
            Else
                MsgBox("Nenhuma Série de Nota Fiscal esta Vinculada para a Filial Atual.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_SerieNF.Text = ""
                lbl_SerieNF.Text = ""
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Documento_GotFocus(sender As Object, e As EventArgs) Handles ed_Documento.GotFocus
        Call ComFocus(ed_Documento, "Número do Documento fiscal.", 0)
    End Sub

    Private Sub txt_Documento_LostFocus(sender As Object, e As EventArgs) Handles ed_Documento.LostFocus
        Call SemFocus(ed_Documento, 1)
    End Sub

    Private Sub txt_Documento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_Documento.KeyPress
        ' Filtering works by substitution: the typed character is replaced with whatever code
        ' Numeros returns for it, rather than by setting e.Handled.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtEmissao_GotFocus(sender As Object, e As EventArgs) Handles txt_DtEmissao.GotFocus
        Call ComFocus(txt_DtEmissao, "Data de Emissão.", 0)
    End Sub

    Private Sub txt_DtEmissao_LostFocus(sender As Object, e As EventArgs) Handles txt_DtEmissao.LostFocus
        Call SemFocus(txt_DtEmissao, 1)
    End Sub

    Private Sub txt_DtEmissao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtEmissao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtEmissao_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtEmissao.Validating
        Try

            ' An empty date only sets the shared ErrorProvider message and does not cancel, so
            ' focus can still leave the field.
            If txt_DtEmissao.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "A Data de Emissão é Obrigatório.")
            Else
                ' Text of spaces only passes the empty test above but fails this one, so it is
                ' neither flagged nor formatted.
                If Trim(txt_DtEmissao.Text) <> "" Then
                    ' Format_Data's result is converted with CBool, and a failed format cancels
                    ' validation so focus stays in the field.
                    If Not CBool(Format_Data(txt_DtEmissao, txt_DtEmissao.Text)) Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    ' When retroactive entry is off, the date must equal the value of
                    ' Busca_DataHora_Servidor(1). A mismatch only sets the ErrorProvider message,
                    ' and that provider is what FormClosing later passes to
                    ' Verifica_ErrorProvider.
                    If Not X_Digitacao_Retroativa Then
                        If CDate(txt_DtEmissao.Text) <> Busca_DataHora_Servidor(1) Then
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "A Data não pode ser diferente da Data Atual.")
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Documento_Validating(sender As Object, e As CancelEventArgs) Handles ed_Documento.Validating
    End Sub

    Private Sub frm_Notas_Faturamento_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Try

            If TbPermissoes.Fields("X_Alterar").Value = True Then 'Verifica se tem permissão para alterar.
                ' An enabled Edit button is read as the record being in a saved state, so no
                ' prompt is shown. The prompt appears only while editing.
                If btn_Editar.Enabled Then
                Else
                    ' DefaultButton3 makes Cancel the default answer. Cancel keeps the form open,
                    ' Yes saves with Gravar(0), and No drops the changes.
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?",
                           MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                        Case MsgBoxResult.Yes
                            Call Gravar(0)
                        Case MsgBoxResult.No
                            ' On No, the pending field errors are cleared first, so the
                            ' Verifica_ErrorProvider check below does not block the close. The
                            ' form is disposed here only when the MDI parent is closing.
                            Call frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                Me.Dispose()
                            End If
                    End Select
                End If
                ' Runs after every path except Cancel, so errors still on the provider, including
                ' any left after a Yes save, decide whether the close is cancelled.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlFrete_NF_GotFocus(sender As Object, e As EventArgs) Handles txt_VlFrete_NF.GotFocus
        Try
            Call ComFocus(txt_VlFrete_NF, "Valor do Frete da Nota Fiscal.", 0)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlFrete_NF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlFrete_NF.KeyPress
        ' Verifica_Itens(False) decides whether the keystroke is swallowed. NumerosD receives the
        ' control's current text along with the key code to pick the character to keep.
        e.Handled = Verifica_Itens(False)
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlFrete_NF_LostFocus(sender As Object, e As EventArgs) Handles txt_VlFrete_NF.LostFocus
        Try
            Call SemFocus(txt_VlFrete_NF, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlFrete_NF_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlFrete_NF.Validating
        Try
            ' Reformatting happens only when the text differs from txt_DescCampo, which avoids
            ' rewriting an untouched value.
            If txt_VlFrete_NF.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlFrete_NF_TextChanged(sender As Object, e As EventArgs) Handles txt_VlFrete_NF.TextChanged
        ' TextChanged fires for typed and code-set text alike, so any reformatting also raises
        ' X_Alterou_Valores.
        X_Alterou_Valores = True
    End Sub

    Private Sub txt_VlOutras_GotFocus(sender As Object, e As EventArgs) Handles txt_VlOutras.GotFocus
        Call ComFocus(txt_VlOutras, "Outros Valores.", 0)
    End Sub

    Private Sub txt_VlOutras_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlOutras.KeyPress
        e.Handled = Verifica_Itens(False)
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlOutras_LostFocus(sender As Object, e As EventArgs) Handles txt_VlOutras.LostFocus
        Call SemFocus(txt_VlOutras, 1)
    End Sub

    Private Sub txt_VlOutras_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlOutras.Validating
        Try
            If txt_VlOutras.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlOutras_TextChanged(sender As Object, e As EventArgs) Handles txt_VlOutras.TextChanged
        X_Alterou_Valores = True
    End Sub

    Private Sub txt_VlDesconto_GotFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.GotFocus
        Call ComFocus(txt_VlDesconto, "Valor do Desconto.", 0)
    End Sub

    Private Sub txt_VlDesconto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlDesconto.KeyPress
        ' Two checks can block a key: Verifica_Itens(True), and then, only if it allowed the key,
        ' Validar_Desconto_Cabecalho_Item with the summed item discount Vl_Desconto_Itens.
        e.Handled = Verifica_Itens(True) 'Chamada Melhorada com Passagem de Parâmetro.
        If e.Handled = False Then
            e.Handled = Validar_Desconto_Cabecalho_Item(Vl_Desconto_Itens)
        End If
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlDesconto_LostFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.LostFocus
        Call SemFocus(txt_VlDesconto, 1)
    End Sub

    Private Sub txt_VlDesconto_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlDesconto.Validating
        Try
            If txt_VlDesconto.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If
            ' An empty message clears any earlier discount error before the new value is
            ' processed.
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "")
            Call Formata_Campos()
            ' The header discount is reconciled with the item discounts for this record before the
            ' percentage is derived from the field's current text.
            Call Zerar_Desconto_Cabecalho_Item(txt_VlDesconto.Text, Vl_Desconto_Itens, lbl_Cod.Text, 0)
            ' The percentage is the discount over the note total. For example, 15 on a total of
            ' 300 gives 15 / 300 * 100 = 5. Both texts are parsed with CDbl in the current
            ' culture.
            Pr_Desconto = CDbl(txt_VlDesconto.Text) / CDbl(ed_VlTotalNF.Text) * 100
            ' The derived percentage is checked against the payment-method rules through
            ' Get_Verifica_Percentual_Desconto_FrPagto, with True as its second argument.
            Call Get_Verifica_Percentual_Desconto_FrPagto(Pr_Desconto, True)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlDesconto_TextChanged(sender As Object, e As EventArgs) Handles txt_VlDesconto.TextChanged
        X_Alterou_Valores = True
    End Sub

    Private Sub txt_VlSeguro_GotFocus(sender As Object, e As EventArgs) Handles txt_VlSeguro.GotFocus
        Call ComFocus(txt_VlSeguro, "Valor do Seguro.", 0)
    End Sub

    Private Sub txt_VlSeguro_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlSeguro.KeyPress
        e.Handled = Verifica_Itens(False)
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlSeguro_LostFocus(sender As Object, e As EventArgs) Handles txt_VlSeguro.LostFocus
        Call SemFocus(txt_VlSeguro, 1)
    End Sub

    Private Sub txt_VlSeguro_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlSeguro.Validating
        Try
            If txt_VlSeguro.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlSeguro_TextChanged(sender As Object, e As EventArgs) Handles txt_VlSeguro.TextChanged
        X_Alterou_Valores = True
    End Sub

    Private Sub btn_Detalhamento_Parcelas_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Parcelas.Click

        Try

            ' With no numeric code the record was never saved, so it is saved first. If the code
            ' is still not numeric, the save did not complete and the detail form is not opened.
            If Not IsNumeric(lbl_Cod.Text) Then
                Call Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            Else
                ' For an existing record, the save prompt appears only for users with change
                ' permission who are in edit mode (Edit button disabled). Answering No still opens
                ' the details.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then                                               '<== Verifica se tem permissão para alterar.
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If

            ' frm_Nome must be set before the child form opens so it knows its caller. Afterwards,
            ' Codigo_Pesquisado and Localizar reload this record so totals changed in the child
            ' show up.
            Variaveis.frm_Nome = Me.Name
            Call Centra_Detalhamento(frm_Notas_Faturamento_Parcelas, 1)
            Variaveis.Codigo_Pesquisado = lbl_Cod.Text
            Call Localizar()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Detalhamento_Itens_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Itens.Click

        Try

            If Not IsNumeric(lbl_Cod.Text) Then
                Call Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then                                               '<== Verifica se tem permissão para alterar.
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If

            Variaveis.frm_Nome = Me.Name
            Call Centra_Detalhamento(frm_Notas_Faturamento_Itens, 1)
            Variaveis.Codigo_Pesquisado = lbl_Cod.Text
            Call Localizar()

            ' After the items are reloaded, the cost detail opens on its own only when the total
            ' is positive, the Costs button is enabled and X_Detalhar_Custos_Automatico is on.
            Dim e_Custos As New CancelEventArgs

            If CDbl(ed_VlTotalNF.Text) > 0 Then
                If btn_Custos.Enabled = True Then
                    If X_Detalhar_Custos_Automatico Then
                        Call btn_Custos_Click(Me, e_Custos)
                    End If
                End If
            End If


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Detalhamento_Servicos_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Servicos.Click
    End Sub
    Private Sub txt_OBS_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS.GotFocus
        Call ComFocus(txt_OBS, "Observações Gerais.", 1)
    End Sub

    Private Sub txt_OBS_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS.LostFocus
        Call SemFocus(txt_OBS, 1)
    End Sub

    Private Sub txt_OBS_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_OBS.KeyDown

        Try

            ' Any key pressed with Control as the only modifier is left to the text box.
            If e.Modifiers = Keys.Control Then Exit Sub

            If e.KeyCode = Keys.Enter Then
                ' Enter is suppressed so it runs the save and next-step flow instead of inserting
                ' a line break.
                e.SuppressKeyPress = True
                If Not IsNumeric(lbl_Cod.Text) Then
                    Call Gravar(0)
                    If Not IsNumeric(lbl_Cod.Text) Then
                        Exit Sub
                    End If
                Else
                    If TbPermissoes.Fields("X_ALTERAR").Value = True Then                                               '<== Verifica se tem permissão para alterar.
                        If btn_Editar.Enabled = False Then
                            ' DefaultButton2 makes No the default here, unlike the detail buttons.
                            If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbYes Then
                                Call Gravar(0)
                            End If
                        End If
                    End If
                End If
                ' A disabled Save button is taken as the record being saved. Only then is the user
                ' offered the next step: items for ordinary series, or services when X_Serie_NFSE
                ' or X_Serie_NFS is set.
                If btn_Salvar.Enabled = False Then
                    If X_Serie_NFSE = False And X_Serie_NFS = False Then
                        If MsgBox("Deseja Informar os Itens?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                            Call btn_Detalhamento_Itens_Click(Me, e)
                        End If
                    Else
                        If MsgBox("Deseja Informar os Serviços?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                            Call btn_Detalhamento_Servicos_Click(Me, e)
                        End If
                    End If
                End If
            ElseIf e.KeyCode = Cd_Campo_Pesq Then
                Variaveis.frm_Nome = Me.Name & "_Mensagem"
                Call Centra_Pesquisa(frm_PesqPadrao, "frm_Mensagem")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Nota_Click(sender As Object, e As EventArgs) Handles btn_Nota.Click

        Try

            ' The button is hidden while processing so it cannot be clicked again. Every early
            ' exit shows it again, except the reduction check below, which leaves it hidden.
            btn_Nota.Visible = False

            If Not IsNumeric(lbl_Cod.Text) Then
                Call Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then
                    btn_Nota.Visible = True
                    Exit Sub
                End If
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then                                           ' Verifica se tem permissão para alterar.
                    If btn_Editar.Enabled = False Then
                        ' Here, declining the save cancels issuing the note, whereas the detail
                        ' buttons go on without saving.
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                            Call Gravar(0)
                        Else
                            btn_Nota.Visible = True
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' A total of zero or less stops the process before any fiscal check.
            If CDbl(ed_VlTotalNF.Text) <= 0 Then
                MsgBox("Lançamento Atual Igual a 0 (Zero). Processo não pode ser Realizado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                btn_Nota.Visible = True
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."
            frm_Principal.lbl_Produto.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."
            Application.DoEvents()

            ' For the listed states the reduction check is skipped, and the flow goes straight to
            ' issuing the note. The button is shown again after the issue.
            Select Case frm_Principal.st_UF.Text
                Case "DF", "GO", "MA", "MS", "RJ", "SC", "TO"
                    btn_Nota.Visible = False
                Case Else
                    Dim Dt_Reducao As DateTime
                    Dim Dt_Ultima_Reducao As DateTime
                    Dim strData As String
                    Dim strDataUltimaReducao As String
                    Dim X_Cupom_Emitido As String

                    ' Both the latest Z reduction date for this printer, branch and company and
                    ' the next day are derived from the same query. Dt_Reducao is moved forward
                    ' one day, so a reduction on day D gives D+1.
                    Dt_Reducao = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "TOP 1 DT_MOVIMENTO", "TBL_PDV_REDUCAO_Z", "CD_IMPRESSORA = " & Cd_Impressora & " AND CD_FILIAL = " & Variaveis.Codigo_Filial & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & " ORDER BY DT_MOVIMENTO DESC", "", "", False)
                    Dt_Reducao = Dt_Reducao.AddDays(1)

                    Dt_Ultima_Reducao = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "TOP 1 DT_MOVIMENTO", "TBL_PDV_REDUCAO_Z", "CD_IMPRESSORA = " & Cd_Impressora & " AND CD_FILIAL = " & Variaveis.Codigo_Filial & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & " ORDER BY DT_MOVIMENTO DESC", "", "", False)
                    ' Counts the coupons printed on the day after the last reduction, matching on
                    ' the yyyy-MM-dd text of DT_CUPOM_FISCAL.
                    X_Cupom_Emitido = Busca_Count("TBL_PDV", "CD_IMPRESSORA = " & Cd_Impressora & " AND CD_FILIAL = " & Variaveis.Codigo_Filial & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CONVERT(VARCHAR(10), DT_CUPOM_FISCAL, 120) = '" & Format(Dt_Reducao, "yyyy-MM-dd") & "'")

                    strData = ""
                    strDataUltimaReducao = ""

                    If Not IsDate(Dt_Ultima_Reducao) Then
                        Dt_Ultima_Reducao = "01/01/1900"
                    End If

                    strDataUltimaReducao = Format(Dt_Ultima_Reducao, "dd/MM/yyyy")

                    strData = Format(Dt_Reducao, "dd/MM/yyyy")

                    ' The note proceeds only when the last reduction date differs from the
                    ' day-after date (rebuilt from dd/MM/yyyy text with CDate) and no coupon was
                    ' counted on that day. Otherwise the button stays hidden and the method exits.
                    If Not Dt_Ultima_Reducao = CDate(strData) And X_Cupom_Emitido = "0" Then
                        btn_Nota.Visible = True
                    Else
                        btn_Nota.Visible = False
                        Exit Sub
                    End If

            End Select

            ' Issues the fiscal document for the current record with all three flags False.
            Call Documento_NotaFiscal(False, False, False)

            btn_Nota.Visible = True

            ' After a successful issue, MD5 records are written for the header row and the item
            ' rows of this launch code. They are skipped if an exception is thrown earlier.
            Call GravarMD5($"CD_LANCAMENTO = {lbl_Cod.Text}", "TBL_NOTAS_FATURAMENTO", "")
            Call GravarMD5($"CD_LANCAMENTO = {lbl_Cod.Text}", "TBL_NOTAS_FATURAMENTO_ITENS", "")
        Catch ex As Exception
            ' Shows the button again on any error so the user can retry.
            btn_Nota.Visible = True
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub ed_Status_GotFocus(sender As Object, e As EventArgs) Handles ed_Status.GotFocus
        Call ComFocus(ed_Status, "Código do Status.", 1)
    End Sub

    Private Sub ed_Status_LostFocus(sender As Object, e As EventArgs) Handles ed_Status.LostFocus
        Call SemFocus(ed_Status, 1)
    End Sub

    Private Sub ed_Status_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_Status.KeyPress
        ' The status code takes digits through the same Numeros substitution as the document
        ' field.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

End Class

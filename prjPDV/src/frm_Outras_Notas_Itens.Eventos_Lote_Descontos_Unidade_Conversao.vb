' Handles the item form's events for the lot, additional information, ICMS rate, discount,
' conversion unit and pre-calculation cost fields. Lot validation looks up the lot, appends a
' description of it to txt_OBS and remembers that text in Obs_Lote_Anterior, so a later lot
' replaces it. The discount percentage and discount value recompute each other from ed_VlTotal,
' and each edit ends in Formata_Campos. The unit field and its search button look up the unit and
' then call Conversao_Unidade. The pre-calculation button multiplies the cost by a typed rate and,
' depending on the note status, either saves it to the database or only updates the screen.
Imports System.ComponentModel

Partial Public Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the lot text last appended to txt_OBS. It is removed before a new lot is applied, so
    ''' switching lots replaces the old text instead of adding to it. Empty means there is nothing
    ''' to remove.
    ''' </summary>
    Private Obs_Lote_Anterior As String = ""

    Private Sub txt_Lote_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_Lote.Validating
        Try
            ' An empty lot shows an error but does not set e.Cancel, so focus can still leave the
            ' field.
            If txt_Lote.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "Código do Histórico é Obrigatório.")
                Exit Sub
            End If

            If txt_Lote.Text = txt_DescCampo Then Exit Sub

            ' Only numeric text reaches the query, whose SQL is built by concatenating this text.
            If IsNumeric(txt_Lote.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Lote."
                Application.DoEvents()

                Dim Tbl_Lotes As New ADODB.Recordset
                Dim SQL As String

                With Tbl_Lotes
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                SQL = "SELECT DS_LOTE, CD_SAFRA, DS_SAFRA, DS_ESPECIE, DS_PENEIRA, DS_CERTIFICADO FROM DBO.SEL_LOTES WHERE CD_LOTE = " & txt_Lote.Text
                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Name, Tbl_Lotes, SQL)
                SQL = String.Empty

                With Tbl_Lotes
                    ' An unknown code cancels validation, so focus stays on the field until a
                    ' valid code is typed.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "Nenhum Registro Encontrado com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Lote.Text = .Fields("DS_LOTE").Value
                        ' Replace removes every occurrence of the previous lot text. If the user
                        ' edited that text inside txt_OBS, nothing matches and the old text stays.
                        If Obs_Lote_Anterior <> "" Then txt_OBS.Text = Replace(txt_OBS.Text, Obs_Lote_Anterior, "")
                        ' Cleared before the expiry check, so an expired lot leaves no lot text in
                        ' txt_OBS and nothing to remove next time.
                        Obs_Lote_Anterior = ""
                        ' Each null field adds nothing. For example, DS_LOTE "A1" with CD_SAFRA 2
                        ' and the other fields null gives " Lote: A1 Safra: 2".
                        Dim Obs_Lote As String = " Lote: " & .Fields("DS_LOTE").Value &
                                       IIf(IsDBNull(.Fields("CD_SAFRA").Value), "", " Safra: " & .Fields("CD_SAFRA").Value) &
                                       IIf(IsDBNull(.Fields("DS_SAFRA").Value), "", " " & .Fields("DS_SAFRA").Value) &
                                       IIf(IsDBNull(.Fields("DS_ESPECIE").Value), "", " Espécie: " & .Fields("DS_ESPECIE").Value) &
                                       IIf(IsDBNull(.Fields("DS_PENEIRA").Value), "", " Peneira: " & .Fields("DS_PENEIRA").Value) &
                                       IIf(IsDBNull(.Fields("DS_CERTIFICADO").Value), "", " Certificado: " & .Fields("DS_CERTIFICADO").Value)

                        ' The error is cleared first, so the expiry check below can set its own
                        ' message.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "")

                        ' An expired lot cancels validation and is not appended. A valid lot is
                        ' both appended and remembered for later removal.
                        If Verifica_Lote_Vencido(txt_Lote.Text) Then
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "Lote Informado Está Vencido.")
                            e.Cancel = True
                        Else
                            Obs_Lote_Anterior = Obs_Lote
                            txt_OBS.Text = txt_OBS.Text & Obs_Lote
                        End If
                    End If
                    .Close()
                End With
                Tbl_Lotes = Nothing
            Else
                ' Non-numeric text clears the description and the error without a query.
                lbl_Lote.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the lot search only when a numeric product is set, after frm_Chamou and frm_Nome are
    ''' assigned this form's name.
    ''' </summary>
    Private Sub btn_Lote_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Lote.Click
        Try
            If Not IsNumeric(txt_Produto.Text) Then
                Exit Sub
            End If

            frm_Chamou = Me.Name
            frm_Nome = Me.Name

            Centra_Pesquisa_Sem_Maximizar(frm_Consulta_Estoque_Lotes)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_OBS_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_OBS.GotFocus
        ComFocus(txt_OBS, "Informações Adicionais do Produto. [NF-e]", 0)
    End Sub

    Private Sub txt_OBS_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_OBS.LostFocus
        SemFocus(txt_OBS, 1)
    End Sub

    Private Sub txt_OBS_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_OBS.KeyDown
        ' Any key combined with Ctrl is ignored here, so Ctrl+Enter does not save the item.
        If e.Modifiers = Keys.Control Then
            Exit Sub
        End If

        If e.KeyCode = Keys.Enter Then
            ' vbDefaultButton2 makes No the default, so pressing Enter twice does not save by
            ' accident.
            If MsgBox("Confirma Gravar o Item?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbYes Then
                Gravar(0)
            End If
        ElseIf e.KeyCode = Cd_Campo_Pesq Then
            ' The lookup key opens the identification code search only for a numeric product.
            If IsNumeric(txt_Produto.Text) Then
                frm_Nome = Name
                Centra_Pesquisa(frm_PesqMateriais_Codigos_Identificacao, "frm_Materiais_Codigos_Identificacao")
            End If
        End If
    End Sub

    Private Sub txt_Motivo_VlUnitario_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Motivo_VlUnitario.GotFocus
        ComFocus(txt_Motivo_VlUnitario, "Motivo Valor Unitário Abaixo Valor Mínimo Permitido", 0)
    End Sub

    Private Sub txt_Motivo_VlUnitario_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Motivo_VlUnitario.LostFocus
        SemFocus(txt_Motivo_VlUnitario, 1)
    End Sub

    Private Sub txt_Motivo_VlUnitario_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_Motivo_VlUnitario.Validating
        If txt_Motivo_VlUnitario.Text <> txt_DescCampo Then
            ' Trim makes a reason of only spaces count as empty. The error is shown, but
            ' validation is not cancelled.
            If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Motivo Valor Unitário é Obrigatório.")

            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")

            End If
        End If
    End Sub

    Private Sub txt_Aliquota_ICMS_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Aliquota_ICMS.GotFocus
        ComFocus(txt_Aliquota_ICMS, "Aliquota de ICMS.", 0)
    End Sub

    Private Sub txt_Aliquota_ICMS_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Aliquota_ICMS.KeyPress
        ' Passes each key through NumerosD with the box's current text, like the other numeric
        ' fields of this form.
        e.KeyChar = ChrW(NumerosD(AscW(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_Aliquota_ICMS_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Aliquota_ICMS.LostFocus
        SemFocus(txt_Aliquota_ICMS, 1)
    End Sub

    Private Sub txt_Aliquota_ICMS_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_Aliquota_ICMS.Validating
        Try
            If txt_Aliquota_ICMS.Text = txt_DescCampo Then Exit Sub
            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_PrDesconto_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_PrDesconto.GotFocus
        ComFocus(txt_PrDesconto, "Percentual de Desconto.", 0)
    End Sub

    Private Sub txt_PrDesconto_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_PrDesconto.KeyPress
        e.KeyChar = ChrW(NumerosD(AscW(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrDesconto_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_PrDesconto.LostFocus
        SemFocus(txt_PrDesconto, 1)
    End Sub

    Private Sub txt_PrDesconto_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_PrDesconto.Validating
        ' The check against txt_DescCampo skips all recalculation.
        If txt_PrDesconto.Text <> txt_DescCampo Then
            Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")
            ' Formata_Campos runs before the CDbl reads below, which parse the text of the
            ' percentage and total fields.
            Formata_Campos()

            ' The value is set from the percentage before the range check. For example, a total of
            ' 200 and 10 percent give 20.
            txt_VlDesconto.Text = CDbl(ed_VlTotal.Text) * (CDbl(txt_PrDesconto.Text) / 100)

            ' Above 100, both fields are reset to 0 and focus goes back to the percentage.
            ' e.Cancel is not set.
            If CDbl(txt_PrDesconto.Text) > 100 Then
                MsgBox("Percentual do Desconto não pode ser Maior que o Valor Total", vbExclamation + vbOKOnly, My.Application.Info.Title)
                txt_PrDesconto.Text = 0
                txt_VlDesconto.Text = 0
                txt_PrDesconto.Focus()
                Formata_Campos()
                Exit Sub
            End If
            Formata_Campos()
        End If
    End Sub

    Private Sub txt_VlDesconto_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_VlDesconto.GotFocus
        ComFocus(txt_VlDesconto, "Valor do Desconto.", 0)
    End Sub

    Private Sub txt_VlDesconto_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_VlDesconto.KeyPress
        e.KeyChar = ChrW(NumerosD(AscW(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlDesconto_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_VlDesconto.LostFocus
        SemFocus(txt_VlDesconto, 1)
    End Sub

    Private Sub txt_VlDesconto_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_VlDesconto.Validating
        ' The value is checked against the total before the percentage is derived from it.
        If txt_VlDesconto.Text = txt_DescCampo Then Exit Sub
        Formata_Campos()

        ' A value above the total resets both fields to 0 and refocuses the value field without
        ' cancelling validation.
        If CDbl(txt_VlDesconto.Text) > CDbl(ed_VlTotal.Text) Then
            MsgBox("Valor do Desconto não pode ser Maior que o Valor Total", vbExclamation + vbOKOnly, My.Application.Info.Title)
            txt_VlDesconto.Text = 0
            txt_PrDesconto.Text = 0
            txt_VlDesconto.Focus()
            Formata_Campos()
            Exit Sub
        End If

        ' A zero total gives a percentage of 0 instead of dividing by zero. At that point the
        ' value can only be 0 or less, because a larger value is caught above.
        If CDbl(ed_VlTotal.Text) = 0 Then
            txt_PrDesconto.Text = 0
        Else
            ' For example, a value of 30 on a total of 200 gives 30 / 200 * 100 = 15 percent.
            txt_PrDesconto.Text = CDbl(txt_VlDesconto.Text) / CDbl(ed_VlTotal.Text) * 100
        End If
        Formata_Campos()
    End Sub

    Private Sub btn_Historico_Alteracoes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Historico_Alteracoes.Click

    End Sub

    Private Sub txt_Unidade_Conversao_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Unidade_Conversao.GotFocus
        ComFocus(txt_Unidade_Conversao, "Código da Unidade.", 0)
    End Sub

    Private Sub txt_Unidade_Conversao_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Unidade_Conversao.LostFocus
        SemFocus(txt_Unidade_Conversao, 1)
    End Sub

    Private Sub txt_Unidade_Conversao_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Unidade_Conversao.KeyDown
        Try
            ' The lookup key opens the same unit search as the button, passing the key event on as
            ' its EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Unidade_Conversao_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Unidade_Conversao_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Unidade_Conversao.KeyPress
        ' Only Numeros filters this field, with the key code alone and without the current text.
        e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_Unidade_Conversao_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_Unidade_Conversao.Validating
        Try
            ' Empty text clears the error and returns without resetting Nr_Fator_Conversao or the
            ' converted labels.
            If Trim(txt_Unidade_Conversao.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Unidade_Conversao, "")
                Exit Sub
            End If

            If txt_Unidade_Conversao.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Unidade_Conversao.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Unidade."
                Application.DoEvents()

                Dim Tbl_Lotes As New ADODB.Recordset
                Dim SQL As String

                With Tbl_Lotes
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                SQL = "SELECT NR_FATOR_CONVERSAO, DS_UNIDADE, DS_ABREVIATURA FROM DBO.TBL_MATERIAIS_UNIDADE WHERE CD_UNIDADE = " & txt_Unidade_Conversao.Text
                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Name, Tbl_Lotes, SQL)
                SQL = String.Empty

                With Tbl_Lotes
                    ' An unknown unit cancels validation and leaves the previous conversion values
                    ' as they were.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Unidade_Conversao, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Unidade_Conversao.Text = .Fields("DS_UNIDADE").Value

                        ' lbl_Unidade shows the abbreviation only when
                        ' X_Utiliza_Abreviatura_Un_Conversao is set.
                        If X_Utiliza_Abreviatura_Un_Conversao Then
                            lbl_Unidade.Text = .Fields("DS_ABREVIATURA").Value
                        End If

                        Provider_Erro(frm_Principal.ErrorProvider, txt_Unidade_Conversao, "")
                        ' Runs after the labels are filled and only for a unit that was found.
                        Conversao_Unidade()
                    End If
                    .Close()
                End With
                Tbl_Lotes = Nothing

            Else
                ' Non-numeric text zeroes the conversion factor and both converted labels, without
                ' a query.
                Nr_Fator_Conversao = 0
                lbl_NrQuantidade_Convertida.Text = 0
                lbl_VlUnitario_Convertido.Text = 0

                lbl_Unidade_Conversao.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Unidade_Conversao, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Unidade_Conversao_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Unidade_Conversao.Click
        Dim SQL As String

        Try
            ' The "_Unidade" suffix on frm_Nome is set before the search opens.
            frm_Nome = Name & "_Unidade"

            Centra_Pesquisa(frm_PesqPadrao_Tres_Colunas, "frm_Materiais_Unidade")

            ' After Centra_Pesquisa returns, the abbreviation is read again for whatever code
            ' txt_Unidade_Conversao now holds. This happens only when abbreviations are in use.
            If X_Utiliza_Abreviatura_Un_Conversao Then
                If IsNumeric(txt_Unidade_Conversao.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Unidade."
                    Application.DoEvents()

                    Dim Tbl_Lotes As New ADODB.Recordset

                    With Tbl_Lotes
                        .ActiveConnection = CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    End With

                    SQL = "SELECT DS_ABREVIATURA FROM DBO.TBL_MATERIAIS_UNIDADE WHERE CD_UNIDADE = " & txt_Unidade_Conversao.Text
                    Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Name, Tbl_Lotes, SQL)
                    SQL = String.Empty

                    With Tbl_Lotes
                        If .RecordCount > 0 Then
                            lbl_Unidade.Text = .Fields("DS_ABREVIATURA").Value
                        End If
                        .Close()
                    End With
                    Tbl_Lotes = Nothing
                End If
            End If

            ' Called whether or not the code is numeric or a unit was found.
            Conversao_Unidade()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_ImportarPreCalculo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ImportarPreCalculo.Click
        ' Status 2 or 99 saves the converted cost to the database. Any other status only converts
        ' the cost on screen and needs a product instead of a note and item.
        If frm_Outras_Notas.ed_Status.Text = 2 Or frm_Outras_Notas.ed_Status.Text = 99 Then
            If IsNumeric(ed_Nota.Text) And IsNumeric(ed_Item.Text) Then
                If MsgBox("Confirma Atualizar Custo [Pré-Cálculo] do Produto?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then Exit Sub
                Dim cotacao_moeda As String

                cotacao_moeda = InputBox("Digite a Cotação da Moeda : ", "Cotação da Moeda")

                ' The rate must be numeric and at most 100. A failing rate exits before
                ' Formata_Campos and before any change.
                If Not IsNumeric(cotacao_moeda) Then
                    MsgBox("Cotação da Moeda Inválida! Custo [Pré-Cálculo não Importado]", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Exit Sub
                ElseIf cotacao_moeda > 100 Then
                    MsgBox("Cotação da Moeda não pode ser Maior que 100! Custo [Pré-Cálculo não Importado]", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Exit Sub
                Else
                    ' Multiplies the label's current text, with no Tag kept. For example, a cost
                    ' of 10 and a rate of 5 give 50.
                    lbl_VlCusto_Unitario_PreCalculo.Text = lbl_VlCusto_Unitario_PreCalculo.Text * cotacao_moeda
                End If

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Custo Valor Pré-Cálculo."
                Application.DoEvents()

                ' Format with an empty pattern and the comma-to-dot Replace put both numbers into
                ' the SQL with a dot as the decimal separator. The WHERE clause matches a single
                ' note and item.
                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS SET VL_CUSTO_UNITARIO_PRE_CALCULO = " & Replace(Format(CDbl(lbl_VlCusto_Unitario_PreCalculo.Text), ""), ",", ".") & ", VL_COTACAO_PRE_CALCULO = " & Replace(Format(CDbl(cotacao_moeda), ""), ",", ".") & " WHERE (CD_NOTA = " & ed_Nota.Text & ") AND (CD_ITEM = " & ed_Item.Text & ")")
                ' Runs after the UPDATE, on the same note and item key.
                GravarMD5(String.Format("CD_NOTA = {0} AND CD_ITEM = {1}", ed_Nota.Text, ed_Item.Text), "TBL_NOTAS_EMITIDAS_ITENS", "")

                ' Codigo_Pesquisado is set before Localizar, which reloads the item just updated.
                Codigo_Pesquisado = ed_Item.Text
                Call Localizar()
            Else
                MsgBox("Nenhum Item Selecionado!", vbInformation + vbOKOnly, My.Application.Info.Title)
            End If
        Else
            If IsNumeric(txt_Produto.Text) Then
                Dim cotacao_moeda As String

                cotacao_moeda = InputBox("Digite a Cotação da Moeda : ", "Cotação da Moeda")

                If Not IsNumeric(cotacao_moeda) Then
                    MsgBox("Cotação da Moeda Inválida! Custo [Pré-Cálculo não Importado]", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Exit Sub
                ElseIf cotacao_moeda > 100 Then
                    MsgBox("Cotação da Moeda não pode ser Maior que 100! Custo [Pré-Cálculo não Importado]", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Exit Sub
                Else
                    ' The cost before the first conversion stays in Tag, so a rate typed again replaces the last one.
                    If lbl_VlCusto_Unitario_PreCalculo.Tag Is Nothing Then lbl_VlCusto_Unitario_PreCalculo.Tag = lbl_VlCusto_Unitario_PreCalculo.Text
                    ' For example, an original cost of 10 with a rate of 5 gives 50, and a later
                    ' rate of 4 gives 40, not 200.
                    lbl_VlCusto_Unitario_PreCalculo.Text = lbl_VlCusto_Unitario_PreCalculo.Tag * cotacao_moeda
                    lbl_VlCusto_Unitario_PreCalculo.Visible = True

                    Busca_Natureza_Tipo_Documento()
                End If
            End If
        End If

        ' Reached on every path that does not exit early, including the cancelled confirmation's
        ' skipped branches and the status without a numeric product.
        Formata_Campos()
    End Sub

End Class

' Event handlers of the service quotation form's item-entry area: focus prompts, keystroke
' filtering, field validation, department and sub-department lookups, the price-table and
' save-on-Enter paths, and the delete buttons. On entry the focus handlers call ComFocus with a
' prompt and 0, and on exit they call SemFocus with 1. KeyPress handlers replace the typed
' character with what Numeros or NumerosD returns. Each Validating handler returns at once when
' the text still equals the shared txt_DescCampo value. Lookups open ADO recordsets on CnBanco and
' flag results through Provider_Erro on frm_Principal's ErrorProvider.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ADODB
Partial Public Class frm_Orcamentos_Servicos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns the percentage into an amount. For example, a total of 200 and a percentage of 10 give
    ''' 200 * (10 / 100) = 20, written to txt_VlDesconto. This handler has no Try block, so a CDbl
    ''' failure on non-numeric text is not passed to Trata_Erros.
    ''' </summary>
    Private Sub txt_PrDesconto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_PrDesconto.Validating
        If txt_PrDesconto.Text = txt_DescCampo Then Exit Sub

        ' Passes an empty message to remove any earlier mark on the percentage box before the new
        ' amount is computed.
        Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")

        ' Formata_Campos is called before the CDbl conversions and again afterward, so the new
        ' discount text also goes through it.
        Formata_Campos()
        txt_VlDesconto.Text = CDbl(ed_VlTotal.Text) * (CDbl(txt_PrDesconto.Text) / 100)
        Formata_Campos()
    End Sub

    Private Sub txt_VlTotal_GotFocus(sender As Object, e As System.EventArgs) Handles ed_VlTotal.GotFocus
        Try

            ComFocus(ed_VlTotal, "Valor Total do Produtos.", 0)

        Catch ex As System.Exception
            ' Same error pattern as the other Try blocks: the message plus the running handler's
            ' name, found through reflection, and the form name go to Trata_Erros.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlTotal_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ed_VlTotal.KeyPress
        ' Reads the text of Me.ActiveControl rather than the sender, so it relies on the total box
        ' being the focused control while typing.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlTotal_LostFocus(sender As Object, e As System.EventArgs) Handles ed_VlTotal.LostFocus
        Try

            SemFocus(ed_VlTotal, 1)

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlTotal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ed_VlTotal.Validating
        Try
            ' Only Formata_Campos runs after a change; this handler does not recompute the
            ' discount.
            If ed_VlTotal.Text = txt_DescCampo Then Exit Sub


            Formata_Campos()
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Servico_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Servico.KeyDown
        Try

            ' Cd_Campo_Pesq holds the configured search key. Its KeyEventArgs is passed on as the
            ' EventArgs of the button handler.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Produto_Click(sender, e)

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Detalhamento_DoubleClick(sender As Object, e As System.EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try

            With dgv_Detalhamento
                ' The scroll position is taken before Localizar reloads the grid so that the view
                ' can be put back afterward. For example, a top row of 5 and a clicked row of 12
                ' end with row 5 at the top and row 12's first cell selected.
                iTopRow = .FirstDisplayedScrollingRowIndex
                If dgv_Detalhamento.RowCount <= 0 Then Exit Sub

                ' CD_ITEM from the clicked row becomes the key that Localizar loads, and the row
                ' index is kept in Linha_Atual for reselection.
                Codigo_Pesquisado = CLng(dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value)
                Linha_Atual = dgv_Detalhamento.CurrentRow.Index
                Localizar()

                .FirstDisplayedScrollingRowIndex = iTopRow
                ' If the reload leaves fewer rows than Linha_Atual, Rows.Item raises, and the
                ' Catch sends that to Trata_Erros.
                dgv_Detalhamento.Rows.Item(Linha_Atual).Cells(0).Selected = True
            End With

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_OBS_GotFocus(sender As Object, e As System.EventArgs) Handles txt_OBS.GotFocus
        ComFocus(txt_OBS, "Informações Adicionais do Produto. [NF-e]", 0)
    End Sub

    Private Sub txt_OBS_LostFocus(sender As Object, e As System.EventArgs) Handles txt_OBS.LostFocus
        SemFocus(txt_OBS, 1)
    End Sub

    Private Sub txt_OBS_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_OBS.KeyDown
        ' Enter saves unless Control is the modifier. Shift+Enter also saves, because its
        ' Modifiers value is not Keys.Control.
        If (e.Modifiers <> Keys.Control) AndAlso (e.KeyCode = Keys.Return) Then
            ' vbDefaultButton2 makes No the default answer, so a second Enter press does not
            ' confirm the save.
            If MsgBox("Confirma Gravar o Item?",
                      vbYesNo + vbQuestion + vbDefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                ' A numeric lbl_ID means an existing quotation. The fiscal-receipt check applies
                ' only there; a non-numeric ID goes straight to Gravar.
                If IsNumeric(lbl_ID.Text) Then
                    Dim Cupom As String = ""
                    ' Looks up NR_CUPOM_FISCAL in TBL_PDV for the row whose CD_DAV matches this
                    ' quotation. A numeric result means a receipt already exists.
                    Cupom = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_ID.Text, "", "", False)
                    If IsNumeric(Cupom) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf &
                               "Cupom Fiscal Nr.: " & Cupom, vbExclamation, My.Application.Info.Title)

                        If IsNumeric(lbl_ID.Text) Then
                            ' Reloads the saved quotation through Localizar, replacing the unsaved
                            ' edits on screen before leaving without saving.
                            Codigo_Pesquisado = CLng(lbl_ID.Text)
                            Localizar()
                        End If

                        Exit Sub
                    End If
                End If

                Gravar(0)
            End If
        End If
    End Sub

    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As System.EventArgs) Handles btn_Historico_Alteracoes.Click
    End Sub

    Private Sub txt_AliquotaISS_GotFocus(sender As Object, e As System.EventArgs) Handles txt_AliquotaISS.GotFocus
        ComFocus(txt_AliquotaISS, "Aliquota de ISS.", 0)
    End Sub

    Private Sub txt_AliquotaISS_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_AliquotaISS.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_AliquotaISS_LostFocus(sender As Object, e As System.EventArgs) Handles txt_AliquotaISS.LostFocus
        SemFocus(txt_AliquotaISS, 1)
    End Sub

    Private Sub txt_AliquotaISS_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_AliquotaISS.Validating
        Try
            If txt_AliquotaISS.Text = txt_DescCampo Then Exit Sub

            Formata_Campos()
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_TabelaPreco_Click(sender As Object, e As EventArgs) Handles btn_TabelaPreco.Click
        Try

            ' The unit price is kept so the handler can tell whether the price-table search
            ' changed txt_VlUnitario.
            Dim Valor_Atual As String = txt_VlUnitario.Text


            ' Only a numeric service code opens the price table. Otherwise the handler exits
            ' before Formata_Campos.
            If Not IsNumeric(txt_Servico.Text) Then
                Exit Sub
            End If

            ' frm_Nome is set to the plain form name here, while the department search uses Name &
            ' "_Departamentos", so each search leaves a different value in it.
            frm_Nome = MyBase.Name
            Centra_Pesquisa(frm_PesqTabela_Precos_Itens, "frm_Tabela_Precos_Itens")

            If Valor_Atual <> txt_VlUnitario.Text Then
                Dim Tabela_Cliente As String = ""
                ' The customer price-table code is saved only if it is numeric, and it is written
                ' back after validation, replacing anything the validation puts in
                ' lbl_Tabela_Preco.
                If IsNumeric(lbl_Tabela_Preco.Text) Then Tabela_Cliente = lbl_Tabela_Preco.Text

                ' txt_DescCampo is set to the old price before the Validating handler is called
                ' directly. The fresh CancelEventArgs is not checked afterward.
                txt_DescCampo = Valor_Atual
                Dim Cancelar As New System.ComponentModel.CancelEventArgs
                txt_VlUnitario_Validating(Me, Cancelar)

                If IsNumeric(Tabela_Cliente) Then lbl_Tabela_Preco.Text = Tabela_Cliente
            End If

            Formata_Campos()
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Departamento_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Departamento.GotFocus
        ComFocus(txt_Departamento, "Código do Departamento.", 0)
    End Sub

    Private Sub txt_Departamento_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Departamento.KeyDown
        Try

            If e.KeyCode = Cd_Campo_Pesq Then btn_Departamento_Click(sender, e)

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Departamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Departamento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Departamento_LostFocus(sender As Object, e As EventArgs) Handles txt_Departamento.LostFocus
        SemFocus(txt_Departamento, 1)
    End Sub

    Private Sub txt_Departamento_Validating(sender As Object, e As CancelEventArgs) Handles txt_Departamento.Validating
        Try
            If txt_Departamento.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Departamento.Text) Then
                ' DoEvents lets the status text repaint before the query blocks the UI thread.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Departamento."
                Application.DoEvents()

                Dim Retorno As New Recordset
                Dim SQL As String = ""

                With Retorno
                    .ActiveConnection = CnBanco
                    ' A client-side cursor gives an ADO recordset a real RecordCount, which the
                    ' zero test below relies on.
                    .CursorLocation = CursorLocationEnum.adUseClient
                    SQL = "SELECT DS_DEPARTAMENTO FROM DBO.TBL_DEPARTAMENTOS" &
                          " WHERE CD_DEPARTAMENTO = " & txt_Departamento.Text
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Retorno, SQL)
                    SQL = String.Empty

                    ' With no match, the error mark and e.Cancel = True keep focus in the box
                    ' until a valid code is entered or the box is cleared.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "Nenhum Registro Encontrado com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Departamento.Text = .Fields("DS_DEPARTAMENTO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "")
                    End If

                    ' The recordset is closed on both branches. The status text set above is not
                    ' reset here.
                    .Close()
                    Retorno = Nothing
                End With
            Else
                ' Non-numeric text, including an empty box, clears the description and the error
                ' mark and lets focus leave.
                lbl_Departamento.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Departamento_Click(sender As Object, e As EventArgs) Handles btn_Departamento.Click
        Try

            frm_Nome = MyBase.Name & "_Departamentos"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Departamentos")

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_SubDepartamento_GotFocus(sender As Object, e As System.EventArgs) Handles txt_SubDepartamento.GotFocus
        ComFocus(txt_SubDepartamento, "Código do Sub-Departamento.", 0)
    End Sub

    Private Sub txt_SubDepartamento_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_SubDepartamento.KeyDown
        Try

            If e.KeyCode = Cd_Campo_Pesq Then btn_SubDepartamento_Click(sender, e)

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_SubDepartamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_SubDepartamento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_SubDepartamento_LostFocus(sender As Object, e As EventArgs) Handles txt_SubDepartamento.LostFocus
        SemFocus(txt_SubDepartamento, 1)
    End Sub

    Private Sub txt_SubDepartamento_Validating(sender As Object, e As CancelEventArgs) Handles txt_SubDepartamento.Validating
        Try
            If txt_SubDepartamento.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_SubDepartamento.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Sub-Departamento."
                Application.DoEvents()

                Dim Retorno As New Recordset
                Dim SQL As String = ""

                With Retorno
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' The sub-department query also returns its parent department, so one valid
                    ' sub-department code fills both pairs of fields.
                    SQL = "SELECT CD_DEPARTAMENTO, DS_DEPARTAMENTO, DS_SUBDEPARTAMENTO" &
                          " FROM DBO.SEL_SUBDEPARTAMENTOS" &
                          " WHERE CD_SUBDEPARTAMENTO = " & txt_SubDepartamento.Text
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Retorno, SQL)
                    SQL = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_SubDepartamento, "Nenhum Registro Encontrado com este Código.")
                        e.Cancel = True
                    Else
                        ' Setting txt_Departamento.Text from code does not raise its Validating
                        ' event, so the department is not queried again.
                        txt_Departamento.Text = .Fields("CD_DEPARTAMENTO").Value
                        lbl_Departamento.Text = .Fields("DS_DEPARTAMENTO").Value
                        lbl_SubDepartamento.Text = .Fields("DS_SUBDEPARTAMENTO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_SubDepartamento, "")
                    End If

                    .Close()
                    Retorno = Nothing
                End With
            Else
                ' Only the sub-department description is cleared here; the department fields keep
                ' whatever they held.
                lbl_SubDepartamento.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_SubDepartamento, "")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_SubDepartamento_Click(sender As Object, e As EventArgs) Handles btn_SubDepartamento.Click
    End Sub

    Private Sub btn_Excluir_Item_Click(sender As System.Object, e As System.EventArgs)
        Try

            ' Simulates the configured delete key by wrapping its name from Busca_Descricao_Tecla
            ' in SendKeys braces, so deletion runs through that key's handler.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Multiplos_Click(sender As System.Object, e As System.EventArgs)
    End Sub

    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click
        Try

            ' Same key simulation as the item delete button, so both buttons lead to the same
            ' delete key handling.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, MyBase.Name, Nothing)
        End Try
    End Sub

End Class

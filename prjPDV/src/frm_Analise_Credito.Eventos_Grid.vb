' Handles the grid and button events for the sub-lists on the credit-analysis form: partners,
' assets, bank accounts, references, consultations and guarantees. A cell click on the asset,
' account, reference, consultation or guarantee grid copies the current row's columns into that
' section's edit controls. Database nulls become empty text, "0,00" or the first combo item, and
' focus then moves to the section's first field. A content click on a grid's delete-button column
' asks for confirmation, runs a DELETE by the row's ID through CnBanco and reloads that grid with
' its Carrega_Grid_ routine. The "Novo" buttons clear a section's edit controls, including the ID
' label.
Partial Public Class frm_Analise_Credito
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the BTN_EXCLUIR_SOCIO column triggers a deletion, and clicks on other columns do
    ''' nothing. The row is read through CurrentRow rather than e.RowIndex, so the clicked row must
    ''' already be the current one.
    ''' </summary>
    Private Sub dgv_Socios_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Socios.CellContentClick

        Try

            If dgv_Socios.Columns(e.ColumnIndex).Name = "BTN_EXCLUIR_SOCIO" Then

                ' Only a "No" answer stops the deletion. The prompt names the partner from the
                ' DS_SOCIO cell.
                If MsgBox("Confirma Remover Sócio " & dgv_Socios.CurrentRow.Cells("DS_SOCIO").Value & " ?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Excluindo Sócio."
                ' DoEvents lets the status bar repaint before the blocking Execute call runs.
                Application.DoEvents()

                ' CLng throws on a DBNull or non-numeric ID. The Catch below then reports it, so
                ' no DELETE is sent for a row without an ID.
                CnBanco.Execute("DELETE FROM DBO.TBL_ANALISE_CREDITO_SOCIOS WHERE CD_ID = " & CLng(dgv_Socios.CurrentRow.Cells("CD_ID_SOCIO").Value))

                ' Reloading right after the delete keeps the grid in line with the table. The
                ' status text set above is not reset here.
                Carrega_Grid_Socios()

            End If

        Catch ex As Exception
            ' The report adds the handler's own name from reflection, so each of these identical
            ' Catch blocks can be told apart in the error output.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' There is no Try here, so a missing column name or a failing combo assignment raises out of
    ''' the event. The RowCount check skips the copy when the grid is empty. The cell values go into
    ''' Text by implicit conversion, so numbers and dates show in the current culture's format.
    ''' </summary>
    Private Sub dgv_Bens_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Bens.CellClick

        If dgv_Bens.RowCount > 0 Then

            If Not IsDBNull(dgv_Bens.CurrentRow.Cells("CD_ID_BEM").Value) Then
                lbl_IDBem.Text = dgv_Bens.CurrentRow.Cells("CD_ID_BEM").Value
            Else
                lbl_IDBem.Text = ""
            End If

            If Not IsDBNull(dgv_Bens.CurrentRow.Cells("DS_TIPO").Value) Then
                ' Setting Text on the combo relies on matching an item's text. The null fallback,
                ' SelectedIndex = 0, throws if the combo has no items.
                cmb_Tipo_Bem.Text = dgv_Bens.CurrentRow.Cells("DS_TIPO").Value
            Else
                cmb_Tipo_Bem.SelectedIndex = 0
            End If

            If Not IsDBNull(dgv_Bens.CurrentRow.Cells("VL_BEM").Value) Then
                txt_Valor_Bem.Text = dgv_Bens.CurrentRow.Cells("VL_BEM").Value
            Else
                ' The null fallback uses a comma decimal ("0,00"), matching the format of the
                ' value box.
                txt_Valor_Bem.Text = "0,00"
            End If
            If Not IsDBNull(dgv_Bens.CurrentRow.Cells("DS_ENDERECO").Value) Then
                txt_Endereco_Bem.Text = dgv_Bens.CurrentRow.Cells("DS_ENDERECO").Value
            Else
                txt_Endereco_Bem.Text = ""
            End If
            If Not IsDBNull(dgv_Bens.CurrentRow.Cells("DS_LOCALIDADE").Value) Then
                txt_Localidade.Text = dgv_Bens.CurrentRow.Cells("DS_LOCALIDADE").Value
            Else
                txt_Localidade.Text = ""
            End If
            If Not IsDBNull(dgv_Bens.CurrentRow.Cells("DS_OBSERVACOES").Value) Then
                txt_Observacoes.Text = dgv_Bens.CurrentRow.Cells("DS_OBSERVACOES").Value
            Else
                txt_Observacoes.Text = ""
            End If

            If Not IsDBNull(dgv_Bens.CurrentRow.Cells("DS_NOME_PROPRIEDADE").Value) Then
                txt_NomePropriedade.Text = dgv_Bens.CurrentRow.Cells("DS_NOME_PROPRIEDADE").Value
            Else
                txt_NomePropriedade.Text = ""
            End If

            ' Focus goes to the value field, the first editable field of the asset section.
            txt_Valor_Bem.Focus()

        End If

    End Sub

    ''' <summary>
    ''' This follows the same confirm, delete and reload sequence as the partner handler, but for
    ''' the BTN_EXCLUIR_BEM column and the asset table.
    ''' </summary>
    Private Sub dgv_Bens_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Bens.CellContentClick

        Try

            If dgv_Bens.Columns(e.ColumnIndex).Name = "BTN_EXCLUIR_BEM" Then

                ' The confirmation identifies the asset by its address (DS_ENDERECO) rather than
                ' by its name or type.
                If MsgBox("Confirma Remover Bem " & dgv_Bens.CurrentRow.Cells("DS_ENDERECO").Value & " ?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Excluindo Bem/Propriedade."
                Application.DoEvents()

                ' The key is read from CD_ID_BEM, the same column the cell click copies into
                ' lbl_IDBem.
                CnBanco.Execute("DELETE FROM DBO.TBL_ANALISE_CREDITO_BENS WHERE CD_ID = " & CLng(dgv_Bens.CurrentRow.Cells("CD_ID_BEM").Value))

                Carrega_Grid_Bens()

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The bank code goes into an editable box, and its description goes into lbl_Bacen, a label
    ''' the user cannot edit.
    ''' </summary>
    Private Sub dgv_Contas_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Contas.CellClick

        If dgv_Contas.RowCount > 0 Then

            If Not IsDBNull(dgv_Contas.CurrentRow.Cells("CD_ID_CONTA").Value) Then
                lbl_IDConta.Text = dgv_Contas.CurrentRow.Cells("CD_ID_CONTA").Value
            Else
                lbl_IDConta.Text = ""
            End If

            If Not IsDBNull(dgv_Contas.CurrentRow.Cells("CD_BACEN").Value) Then
                txt_Bacen.Text = dgv_Contas.CurrentRow.Cells("CD_BACEN").Value
            Else
                txt_Bacen.Text = ""
            End If
            If Not IsDBNull(dgv_Contas.CurrentRow.Cells("DS_BACEN").Value) Then
                lbl_Bacen.Text = dgv_Contas.CurrentRow.Cells("DS_BACEN").Value
            Else
                lbl_Bacen.Text = ""
            End If
            If Not IsDBNull(dgv_Contas.CurrentRow.Cells("DS_GERENTE").Value) Then
                txt_Gerente_Conta.Text = dgv_Contas.CurrentRow.Cells("DS_GERENTE").Value
            Else
                txt_Gerente_Conta.Text = ""
            End If
            If Not IsDBNull(dgv_Contas.CurrentRow.Cells("NR_AGENCIA").Value) Then
                txt_Agencia_Conta.Text = dgv_Contas.CurrentRow.Cells("NR_AGENCIA").Value
            Else
                txt_Agencia_Conta.Text = ""
            End If
            If Not IsDBNull(dgv_Contas.CurrentRow.Cells("NR_CONTA").Value) Then
                txt_Conta.Text = dgv_Contas.CurrentRow.Cells("NR_CONTA").Value
            Else
                txt_Conta.Text = ""
            End If
            If Not IsDBNull(dgv_Contas.CurrentRow.Cells("NR_TELEFONE_CONTA").Value) Then
                txt_Telefone_Conta.Text = dgv_Contas.CurrentRow.Cells("NR_TELEFONE_CONTA").Value
            Else
                txt_Telefone_Conta.Text = ""
            End If
            If Not IsDBNull(dgv_Contas.CurrentRow.Cells("DT_ABERTURA").Value) Then
                txt_DtAbertura_Conta.Text = dgv_Contas.CurrentRow.Cells("DT_ABERTURA").Value
            Else
                txt_DtAbertura_Conta.Text = ""
            End If
            If Not IsDBNull(dgv_Contas.CurrentRow.Cells("DS_OBS").Value) Then
                txt_OBS_Conta.Text = dgv_Contas.CurrentRow.Cells("DS_OBS").Value
            Else
                txt_OBS_Conta.Text = ""
            End If
            If Not IsDBNull(dgv_Contas.CurrentRow.Cells("X_UTILIZA_DDA").Value) Then
                ' The stored X_UTILIZA_DDA number is used directly as the combo index. For
                ' example, 1 selects the second item. A value at or beyond the item count throws
                ' ArgumentOutOfRangeException, which nothing here catches.
                cmb_Utiliza_DDA.SelectedIndex = Convert.ToInt32(dgv_Contas.CurrentRow.Cells("X_UTILIZA_DDA").Value)
            Else
                cmb_Utiliza_DDA.SelectedIndex = 0
            End If
            ' Focus returns to the bank code box, the first field of the account section.
            txt_Bacen.Focus()

        End If

    End Sub

    Private Sub dgv_Contas_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Contas.CellContentClick

        Try

            ' The account deletion is keyed on CD_ID_CONTA, and its confirmation shows the account
            ' number from NR_CONTA.
            If dgv_Contas.Columns(e.ColumnIndex).Name = "BTN_EXCLUIR_CONTA" Then

                If MsgBox("Confirma Remover Conta " & dgv_Contas.CurrentRow.Cells("NR_CONTA").Value & " ?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Excluindo Conta."
                Application.DoEvents()

                ' The ID is converted with CLng before it is joined into the SQL text, so only a
                ' numeric value reaches the statement.
                CnBanco.Execute("DELETE FROM DBO.TBL_ANALISE_CREDITO_CONTAS WHERE CD_ID = " & CLng(dgv_Contas.CurrentRow.Cells("CD_ID_CONTA").Value))

                Carrega_Grid_Contas()

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' This mirrors the asset click: each reference column is copied into its control, and nulls
    ''' become empty text. None of the reference fields has a numeric or combo fallback.
    ''' </summary>
    Private Sub dgv_Referencias_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Referencias.CellClick

        If dgv_Referencias.RowCount > 0 Then

            If Not IsDBNull(dgv_Referencias.CurrentRow.Cells("CD_ID_REFERENCIA").Value) Then
                lbl_IDReferencia.Text = dgv_Referencias.CurrentRow.Cells("CD_ID_REFERENCIA").Value
            Else
                lbl_IDReferencia.Text = ""
            End If

            If Not IsDBNull(dgv_Referencias.CurrentRow.Cells("DS_NOME_REFERENCIA").Value) Then
                txt_Nome_Referencia.Text = dgv_Referencias.CurrentRow.Cells("DS_NOME_REFERENCIA").Value
            Else
                txt_Nome_Referencia.Text = ""
            End If
            If Not IsDBNull(dgv_Referencias.CurrentRow.Cells("DS_EMPRESA_REFERENCIA").Value) Then
                txt_Empresa_Referencia.Text = dgv_Referencias.CurrentRow.Cells("DS_EMPRESA_REFERENCIA").Value
            Else
                txt_Empresa_Referencia.Text = ""
            End If
            If Not IsDBNull(dgv_Referencias.CurrentRow.Cells("NR_TELEFONE_REFERENCIA").Value) Then
                txt_Telefone_Referencia.Text = dgv_Referencias.CurrentRow.Cells("NR_TELEFONE_REFERENCIA").Value
            Else
                txt_Telefone_Referencia.Text = ""
            End If
            If Not IsDBNull(dgv_Referencias.CurrentRow.Cells("DS_OBS_REFERENCIA").Value) Then
                txt_OBS_Referencia.Text = dgv_Referencias.CurrentRow.Cells("DS_OBS_REFERENCIA").Value
            Else
                txt_OBS_Referencia.Text = ""
            End If
            
            txt_Nome_Referencia.Focus()

        End If

    End Sub

    ''' <summary>
    ''' The reference deletion is confirmed by the contact's name (DS_NOME_REFERENCIA) and keyed on
    ''' CD_ID_REFERENCIA.
    ''' </summary>
    Private Sub dgv_Referencias_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Referencias.CellContentClick

        Try

            If dgv_Referencias.Columns(e.ColumnIndex).Name = "BTN_EXCLUIR_REFERENCIA" Then

                If MsgBox("Confirma Remover Referência " & dgv_Referencias.CurrentRow.Cells("DS_NOME_REFERENCIA").Value & " ?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Excluindo Referência."
                Application.DoEvents()

                CnBanco.Execute("DELETE FROM DBO.TBL_ANALISE_CREDITO_REFERENCIAS WHERE CD_ID = " & CLng(dgv_Referencias.CurrentRow.Cells("CD_ID_REFERENCIA").Value))

                Carrega_Grid_Referencias()

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The consultation date is copied as text. An empty box stands for a null date, so any later
    ''' parsing of txt_DtConsulta must allow for "".
    ''' </summary>
    Private Sub dgv_Consultas_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Consultas.CellClick

        If dgv_Consultas.RowCount > 0 Then

            If Not IsDBNull(dgv_Consultas.CurrentRow.Cells("CD_ID_CONSULTA").Value) Then
                lbl_IDConsulta.Text = dgv_Consultas.CurrentRow.Cells("CD_ID_CONSULTA").Value
            Else
                lbl_IDConsulta.Text = ""
            End If

            If Not IsDBNull(dgv_Consultas.CurrentRow.Cells("DT_CONSULTA").Value) Then
                txt_DtConsulta.Text = dgv_Consultas.CurrentRow.Cells("DT_CONSULTA").Value
            Else
                txt_DtConsulta.Text = ""
            End If
            If Not IsDBNull(dgv_Consultas.CurrentRow.Cells("DS_RESULTADO").Value) Then
                txt_ResultadoConsulta.Text = dgv_Consultas.CurrentRow.Cells("DS_RESULTADO").Value
            Else
                txt_ResultadoConsulta.Text = ""
            End If
            If Not IsDBNull(dgv_Consultas.CurrentRow.Cells("DS_ORGAO").Value) Then
                cmb_OrgaoConsulta.Text = dgv_Consultas.CurrentRow.Cells("DS_ORGAO").Value
            Else
                ' A null agency falls back to the first combo item, so cmb_OrgaoConsulta needs at
                ' least one item.
                cmb_OrgaoConsulta.SelectedIndex = 0
            End If
            If Not IsDBNull(dgv_Consultas.CurrentRow.Cells("DS_OBS_CONSULTA").Value) Then
                txt_OBSConsulta.Text = dgv_Consultas.CurrentRow.Cells("DS_OBS_CONSULTA").Value
            Else
                txt_OBSConsulta.Text = ""
            End If

            txt_DtConsulta.Focus()

        End If

    End Sub

    ''' <summary>
    ''' The consultation deletion is confirmed by its date (DT_CONSULTA) and keyed on
    ''' CD_ID_CONSULTA.
    ''' </summary>
    Private Sub dgv_Consultas_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Consultas.CellContentClick

        Try

            If dgv_Consultas.Columns(e.ColumnIndex).Name = "BTN_EXCLUIR_CONSULTA" Then

                If MsgBox("Confirma Remover Consulta " & dgv_Consultas.CurrentRow.Cells("DT_CONSULTA").Value & " ?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Excluindo Consulta."
                Application.DoEvents()

                CnBanco.Execute("DELETE FROM DBO.TBL_ANALISE_CREDITO_CONSULTAS WHERE CD_ID = " & CLng(dgv_Consultas.CurrentRow.Cells("CD_ID_CONSULTA").Value))

                Carrega_Grid_Consultas()

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The guarantee fields follow the asset pattern. A null type selects combo item 0, and a null
    ''' value becomes "0,00".
    ''' </summary>
    Private Sub dgv_Garantia_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Garantia.CellClick

        If dgv_Garantia.RowCount > 0 Then

            If Not IsDBNull(dgv_Garantia.CurrentRow.Cells("CD_ID_GARANTIA").Value) Then
                lbl_IDGarantia.Text = dgv_Garantia.CurrentRow.Cells("CD_ID_GARANTIA").Value
            Else
                lbl_IDGarantia.Text = ""
            End If

            If Not IsDBNull(dgv_Garantia.CurrentRow.Cells("DS_GARANTIA").Value) Then
                txt_Garantia.Text = dgv_Garantia.CurrentRow.Cells("DS_GARANTIA").Value
            Else
                txt_Garantia.Text = ""
            End If
            If Not IsDBNull(dgv_Garantia.CurrentRow.Cells("DS_GARANTIA_TIPO").Value) Then
                cmb_Garantia_Tipo.Text = dgv_Garantia.CurrentRow.Cells("DS_GARANTIA_TIPO").Value
            Else
                cmb_Garantia_Tipo.SelectedIndex = 0
            End If
            If Not IsDBNull(dgv_Garantia.CurrentRow.Cells("VL_GARANTIA").Value) Then
                txt_Garantia_Valor.Text = dgv_Garantia.CurrentRow.Cells("VL_GARANTIA").Value
            Else
                txt_Garantia_Valor.Text = "0,00"
            End If
            If Not IsDBNull(dgv_Garantia.CurrentRow.Cells("DS_GARANTIA_OBS").Value) Then
                txt_Garantia_OBS.Text = dgv_Garantia.CurrentRow.Cells("DS_GARANTIA_OBS").Value
            Else : txt_Garantia_OBS.Text = ""
            End If

            txt_Garantia.Focus()

        End If

    End Sub

    ''' <summary>
    ''' The guarantee deletion is confirmed by its description (DS_GARANTIA) and removes the row
    ''' from TBL_ANALISE_CREDITO_GARANTIA by CD_ID_GARANTIA.
    ''' </summary>
    Private Sub dgv_Garantia_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Garantia.CellContentClick

        Try

            If dgv_Garantia.Columns(e.ColumnIndex).Name = "BTN_EXCLUIR_GARANTIA" Then

                If MsgBox("Confirma Remover Garantia " & dgv_Garantia.CurrentRow.Cells("DS_GARANTIA").Value & " ?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Excluindo Consulta."
                Application.DoEvents()

                CnBanco.Execute("DELETE FROM DBO.TBL_ANALISE_CREDITO_GARANTIA WHERE CD_ID = " & CLng(dgv_Garantia.CurrentRow.Cells("CD_ID_GARANTIA").Value))

                ' The guarantee grid is reloaded after the delete, but the edit fields above keep
                ' whatever a previous cell click put in them.
                Carrega_Grid_Garantia()

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Clears every partner field, including the lbl_IDSocio label.
    ''' </summary>
    Private Sub btn_Novo_Socio_Click(sender As Object, e As EventArgs) Handles btn_Novo_Socio.Click
        lbl_IDSocio.Text = ""
        txt_Nome_Socio.Text = ""
        txt_Cargo_Socio.Text = ""
        txt_CNPJ_Socio.Text = ""
        txt_Cotas_Socio.Text = ""
    End Sub

    ''' <summary>
    ''' Clears the asset section, including the ID label that a row click fills, so the fields no
    ''' longer carry the previously selected asset's ID.
    ''' </summary>
    Private Sub btn_Novo_Bem_Click(sender As Object, e As EventArgs) Handles btn_Novo_Bem.Click
        lbl_IDBem.Text = ""
        ' Resetting the type to item 0 throws if cmb_Tipo_Bem has no items.
        cmb_Tipo_Bem.SelectedIndex = 0
        ' The value is cleared to empty text here, whereas a row with a null value gets "0,00" on
        ' cell click.
        txt_Valor_Bem.Text = ""
        txt_Endereco_Bem.Text = ""
        txt_NomePropriedade.Text = ""
        txt_Observacoes.Text = ""
        txt_Localidade.Text = ""
    End Sub

    ''' <summary>
    ''' Clears the consultation section the same way. lbl_IDConsulta is emptied so the fields no
    ''' longer carry the clicked consultation's ID.
    ''' </summary>
    Private Sub btn_Novo_Consulta_Click(sender As Object, e As EventArgs) Handles btn_Novo_Consulta.Click
        lbl_IDConsulta.Text = ""
        txt_DtConsulta.Text = ""
        txt_ResultadoConsulta.Text = ""
        ' As in the cell click, the agency combo falls back to its first item.
        cmb_OrgaoConsulta.SelectedIndex = 0
        txt_OBSConsulta.Text = ""
    End Sub


End Class

' Handles the buttons, the detail grid and the entry fields of a form for service-order equipment
' and vehicle data. The seven toolbar handlers do no work here: each one sends a keystroke with
' SendKeys, so the action runs wherever that key is handled. Entry fields follow one pattern.
' GotFocus and LostFocus call ComFocus and SemFocus, KeyPress runs each typed character through a
' filter helper, and Validating reads the code from the database through an ADODB recordset, then
' either fills the related labels or cancels the move. Handlers pass exceptions to Trata_Erros.
' Shared state such as Codigo_Pesquisado, Linha_Atual and frm_Nome is set before Localizar or a
' search form is called.
Imports System.ComponentModel
Partial Public Class frm_Ordem_Servico_Equipamentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gets the name of the key bound to Cd_Excluir from Busca_Descricao_Tecla and wraps it in
    ''' braces, because SendKeys takes named keys in the form "{NAME}". The keystroke goes to the
    ''' active control, so the delete action behaves exactly as if the user had pressed that key.
    ''' </summary>
    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click
        Try

            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Excluir) + "}")

        Catch ex As Exception
            ' Each handler reports the exception message plus its own name from GetCurrentMethod
            ' and this form's Name, so the report shows which event failed.
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the key bound to Cd_Imprimir, in the same way as btn_Excluir_Click.
    ''' </summary>
    Private Sub btn_Imprimir_Click(sender As Object, e As EventArgs) Handles btn_Imprimir.Click
        Try

            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Imprimir) + "}")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the key bound to Cd_Salvar. Saving therefore goes through the keyboard path rather
    ''' than through a direct call.
    ''' </summary>
    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try

            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Salvar) + "}")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the key bound to Cd_Cancelar.
    ''' </summary>
    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try

            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Cancelar) + "}")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the key bound to Cd_Ajuda.
    ''' </summary>
    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try

            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Ajuda) + "}")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Uses Cd_InfoTab, which does not follow the button's name the way the other handlers do.
    ''' </summary>
    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try

            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_InfoTab) + "}")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the key bound to Cd_Sair.
    ''' </summary>
    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try

            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Sair) + "}")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the double-clicked item and puts the grid back in the same place. The top visible row
    ''' and the current row index are saved before Localizar runs, then applied again afterwards.
    ''' </summary>
    Private Sub dgv_Detalhamento_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try

            With dgv_Detalhamento

                '#####################################################################
                iTopRow = .FirstDisplayedScrollingRowIndex
                '#####################################################################

                If dgv_Detalhamento.RowCount > 0 Then
                    ' The CD_ITEM cell of the current row becomes the code that Localizar looks
                    ' up. Linha_Atual records the row so it can be selected again once Localizar
                    ' returns.
                    Codigo_Pesquisado = dgv_Detalhamento.CurrentRow.Cells.Item("CD_ITEM").Value
                    Linha_Atual = dgv_Detalhamento.CurrentRow.Index

                    ' If the grid no longer has a row at Linha_Atual after this call, selecting
                    ' the cell below throws. The Catch then passes that exception to Trata_Erros.
                    Localizar()

                    '#####################################################################
                    .FirstDisplayedScrollingRowIndex = iTopRow
                    '#####################################################################
                    dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
                End If

            End With

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the number of decimal places for quantities and for unit values, for the current
    ''' company and branch.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Filial()
        Try

            ' DoEvents lets the status text repaint before the query blocks the UI thread.
            st_Status.Text = "Aguarde... Carregando Configurações Filial."
            Application.DoEvents()

            Dim rsTXT As New ADODB.Recordset
            Dim SQL As String

            With rsTXT
                .ActiveConnection = CnBanco
                ' In ADO, 3 is adUseClient. A client-side cursor gives a real RecordCount, which
                ' the check below relies on.
                .CursorLocation = 3

                SQL = "SELECT NR_CASAS_DECIMAIS_QUANTIDADES, NR_CASAS_DECIMAIS_VALOR_UNITARIO " &
                      "FROM DBO.TBL_EMPRESAS_FILIAIS " &
                      "WHERE CD_FILIAL = " & Codigo_Filial &
                      " AND CD_EMPRESA = " & Codigo_Empresa

                Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Name, rsTXT, SQL)
                SQL = String.Empty

                ' When the row exists, a column that is not numeric (for example NULL) leaves the
                ' previous value of that setting in place. When there is no row, both settings
                ' fall back to 2.
                If .RecordCount > 0 Then

                    If IsNumeric(.Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value) = True Then
                        Numero_Casas_Decimais_Quantidade = .Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value
                    End If

                    If IsNumeric(.Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value) = True Then
                        Numero_Casas_Decimais_Vl_Unitario = .Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value
                    End If

                Else

                    'Valores Padrão:
                    Numero_Casas_Decimais_Quantidade = 2
                    Numero_Casas_Decimais_Vl_Unitario = 2

                End If

                ' Closes the recordset only on the normal path. If an exception is thrown first,
                ' the Catch runs and the recordset stays open.
                .Close()
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_OBS_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS.GotFocus
        ComFocus(txt_OBS, "Informações Adicionais do Produto. [NF-e]", 0)
    End Sub

    Private Sub txt_OBS_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS.LostFocus
        SemFocus(txt_OBS, 1)
    End Sub

    ''' <summary>
    ''' Pressing Enter in the notes field asks to save the item. Only a modifier state of exactly
    ''' Control is excluded: Ctrl+Enter does nothing, but Shift+Enter or Ctrl+Shift+Enter still
    ''' reach the prompt.
    ''' </summary>
    Private Sub txt_OBS_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_OBS.KeyDown

        If e.Modifiers <> Keys.Control Then

            If e.KeyCode = Keys.Enter Then
                ' DefaultButton2 makes No the default, so a second Enter on the dialog declines
                ' the save.
                If MsgBox("Confirma Gravar o Item?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                    If IsNumeric(ed_Pedido.Text) Then

                        Dim Nr_NFCe As String = ""
                        ' Looks for a fiscal receipt number in TBL_PDV linked to this order
                        ' through CD_DAV_OS. A numeric result means a receipt exists, and the item
                        ' is then locked.
                        Nr_NFCe = Busca_Campo_Tabela(Reflection.MethodInfo.GetCurrentMethod.Name, Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Pedido.Text, "", "", False)

                        If IsNumeric(Nr_NFCe) Then
                            MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine &
                                   "Cupom Fiscal Nr.: " & Nr_NFCe, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                            ' Reloads the order from the database so the screen drops the edits
                            ' the user could not save, then leaves without calling Gravar.
                            If IsNumeric(ed_Pedido.Text) Then
                                Codigo_Pesquisado = ed_Pedido.Text
                                Localizar()
                            End If

                            Exit Sub

                        Else
                            Gravar(0)

                        End If
                    Else

                        ' A non-numeric order number (for example an order not yet saved) skips
                        ' the receipt check and saves at once.
                        Gravar(0)

                    End If

                End If
            End If

        End If

    End Sub

    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As EventArgs) Handles btn_Historico_Alteracoes.Click

    End Sub

    Private Sub txt_Equipamento_GotFocus(sender As Object, e As EventArgs) Handles txt_Equipamento.GotFocus
        ComFocus(txt_Equipamento, "Código do Equipamento.", 0)
    End Sub

    Private Sub txt_Equipamento_LostFocus(sender As Object, e As EventArgs) Handles txt_Equipamento.LostFocus
        SemFocus(txt_Equipamento, 1)
    End Sub

    Private Sub txt_Equipamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Equipamento.KeyPress
        ' The typed character is replaced by the character code that Numeros returns for it, so
        ' Numeros decides what reaches the text box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Equipamento_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Equipamento.KeyDown
        Try

            ' The search key Cd_Campo_Pesq opens the same search as the button beside the field.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Equipamento_Click(sender, e)

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Equipamento_Validating(sender As Object, e As CancelEventArgs) Handles txt_Equipamento.Validating
        Try

            ' When the text equals txt_DescCampo, validation is skipped.
            If txt_Equipamento.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Non-numeric text, including an empty field, clears the description and the error
            ' without cancelling. Only a numeric code is looked up.
            If IsNumeric(txt_Equipamento.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Equipamento."
                Application.DoEvents()

                Dim rsTXT As New ADODB.Recordset
                Dim SQL As String

                With rsTXT
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3

                    SQL = "SELECT DS_MATERIAL FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = " & txt_Equipamento.Text

                    Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Name, rsTXT, SQL)
                    SQL = String.Empty

                    ' An unknown code shows the error and sets e.Cancel, so focus stays in the
                    ' field until it is corrected.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Equipamento, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else

                        lbl_Equipamento.Text = .Fields("DS_MATERIAL").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Equipamento, "")

                        ' The description read from TBL_MATERIAIS is passed, together with the
                        ' field and the supplier text, to Get_Equipamentos_Entidades. Its result
                        ' replaces the label.
                        lbl_Equipamento.Text = Get_Equipamentos_Entidades(txt_Equipamento, lbl_Equipamento.Text, ed_Fornecedor.Text)

                    End If

                    .Close()
                End With

            Else
                lbl_Equipamento.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Equipamento, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Equipamento_Click(sender As Object, e As EventArgs) Handles btn_Equipamento.Click
        Try

            ' Writes this form's Name to the shared frm_Nome before the materials search opens.
            frm_Nome = Name
            Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")

            ' After Centra_Pesquisa returns, the label is rebuilt from whatever txt_Equipamento
            ' and lbl_Equipamento then hold.
            lbl_Equipamento.Text = Get_Equipamentos_Entidades(txt_Equipamento, lbl_Equipamento.Text, ed_Fornecedor.Text)

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Hora_Inicio_GotFocus(sender As Object, e As EventArgs) Handles txt_Hora_Inicio.GotFocus
        ComFocus(txt_Hora_Inicio, "Hora de Início do Serviço.", 0)
    End Sub

    Private Sub txt_Hora_Inicio_LostFocus(sender As Object, e As EventArgs) Handles txt_Hora_Inicio.LostFocus
        SemFocus(txt_Hora_Inicio, 1)
    End Sub

    Private Sub txt_Hora_Inicio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Hora_Inicio.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Hora_Inicio_Validating(sender As Object, e As CancelEventArgs) Handles txt_Hora_Inicio.Validating
        Try

            ' A blank time is accepted and clears any earlier error. A non-blank time must pass
            ' Format_Hora, or focus stays in the field.
            If Trim(txt_Hora_Inicio.Text) <> "" Then
                If Format_Hora(txt_Hora_Inicio, txt_Hora_Inicio.Text) = False Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Hora_Inicio, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Quilometragem_GotFocus(sender As Object, e As EventArgs) Handles txt_Quilometragem.GotFocus
        ComFocus(txt_Quilometragem, "Quilometragem/KM do Veículo.", 0)
    End Sub

    Private Sub txt_Quilometragem_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Quilometragem.KeyPress
        ' Unlike Numeros, NumerosD also receives the text already in the field. While the field
        ' has focus that is Me.ActiveControl, so the choice can depend on what was typed before.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_Quilometragem_LostFocus(sender As Object, e As EventArgs) Handles txt_Quilometragem.LostFocus
        SemFocus(txt_Quilometragem, 1)
    End Sub

    Private Sub txt_Quilometragem_Validating(sender As Object, e As CancelEventArgs) Handles txt_Quilometragem.Validating
        ' Formata_Campos runs on every validation except when the text equals txt_DescCampo. This
        ' handler never cancels.
        If txt_Quilometragem.Text <> txt_DescCampo Then
            Formata_Campos()
        End If
    End Sub

    Private Sub txt_Ano_Fabricacao_GotFocus(sender As Object, e As EventArgs) Handles txt_Ano_Fabricacao.GotFocus
        ComFocus(txt_Ano_Fabricacao, "Ano de Fabricação.", 1)
    End Sub

    Private Sub txt_Ano_Fabricacao_LostFocus(sender As Object, e As EventArgs) Handles txt_Ano_Fabricacao.LostFocus
        SemFocus(txt_Ano_Fabricacao, 1)
    End Sub

    Private Sub txt_Ano_Fabricacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Ano_Fabricacao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Ano_Modelo_GotFocus(sender As Object, e As EventArgs) Handles txt_Ano_Modelo.GotFocus
        ComFocus(txt_Ano_Modelo, "Ano Modelo Fabricação.", 1)
    End Sub

    Private Sub txt_Ano_Modelo_LostFocus(sender As Object, e As EventArgs) Handles txt_Ano_Modelo.LostFocus
        SemFocus(txt_Ano_Modelo, 1)
    End Sub

    Private Sub txt_Ano_Modelo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Ano_Modelo.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrPlaca_GotFocus(sender As Object, e As EventArgs) Handles txt_NrPlaca.GotFocus
        ComFocus(txt_NrPlaca, "Número da Placa.", 1)
    End Sub

    Private Sub txt_NrPlaca_LostFocus(sender As Object, e As EventArgs) Handles txt_NrPlaca.LostFocus
        SemFocus(txt_NrPlaca, 1)
    End Sub

    Private Sub txt_NrPlaca_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrPlaca.KeyPress
        ' Letras takes and returns a Char directly, with no integer code conversion as in the
        ' numeric filters.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_NrRenavam_GotFocus(sender As Object, e As EventArgs) Handles txt_NrRenavam.GotFocus
        ComFocus(txt_NrRenavam, "Número do Renavam.", 1)
    End Sub

    Private Sub txt_NrRenavam_LostFocus(sender As Object, e As EventArgs) Handles txt_NrRenavam.LostFocus
        SemFocus(txt_NrRenavam, 1)
    End Sub

    Private Sub txt_NrRenavam_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrRenavam.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_NrSerie_GotFocus(sender As Object, e As EventArgs) Handles txt_NrSerie.GotFocus
        ComFocus(txt_NrSerie, "Código/Número de Série.", 1)
    End Sub

    Private Sub txt_NrSerie_LostFocus(sender As Object, e As EventArgs) Handles txt_NrSerie.LostFocus
        SemFocus(txt_NrSerie, 1)
    End Sub

    Private Sub txt_NrSerie_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrSerie.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Veiculo_GotFocus(sender As Object, e As EventArgs) Handles txt_Veiculo.GotFocus
        ComFocus(txt_Veiculo, "Código do Veículo.", 0)
    End Sub

    Private Sub txt_Veiculo_LostFocus(sender As Object, e As EventArgs) Handles txt_Veiculo.LostFocus
        SemFocus(txt_Veiculo, 1)
    End Sub

    Private Sub txt_Veiculo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Veiculo.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Veiculo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Veiculo.KeyDown
        Try

            If e.KeyCode = Cd_Campo_Pesq Then btn_Veiculo_Click(sender, e)

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Veiculo_Validating(sender As Object, e As CancelEventArgs) Handles txt_Veiculo.Validating
        Try

            ' The same guard as for the equipment code: text equal to txt_DescCampo is not looked
            ' up.
            If txt_Veiculo.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Only a numeric code is searched. Other text clears the vehicle label but leaves the
            ' detail fields (km, series, plate and the others) unchanged.
            If IsNumeric(txt_Veiculo.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Veículo."
                Application.DoEvents()

                Dim rsTXT As New ADODB.Recordset
                Dim SQL As String

                With rsTXT
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3

                    SQL = "SELECT DS_VEICULO, NR_QUILOMETRAGEM, NR_SERIE, NR_PLACA, NR_RENAVAM, NR_ANO_FABRICACAO, NR_ANO_MODELO " &
                          "FROM DBO.TBL_ENTIDADES_VEICULOS " &
                          "WHERE CD_VEICULO = " & txt_Veiculo.Text

                    Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Name, rsTXT, SQL)
                    SQL = String.Empty

                    ' When the code is not found, the error is shown and focus stays in the field.
                    ' The detail fields keep the values of the previous vehicle.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Veiculo, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else

                        lbl_Veiculo.Text = .Fields("DS_VEICULO").Value

                        ' Each detail field takes the column value; a NULL column clears the
                        ' field, so no value from a previously chosen vehicle stays on screen.
                        If IsDBNull(.Fields("NR_QUILOMETRAGEM").Value) = False Then
                            txt_Quilometragem.Text = .Fields("NR_QUILOMETRAGEM").Value
                        Else
                            txt_Quilometragem.Text = ""
                        End If

                        If IsDBNull(.Fields("NR_SERIE").Value) = False Then
                            txt_NrSerie.Text = .Fields("NR_SERIE").Value
                        Else
                            txt_NrSerie.Text = ""
                        End If

                        If IsDBNull(.Fields("NR_PLACA").Value) = False Then
                            txt_NrPlaca.Text = .Fields("NR_PLACA").Value
                        Else
                            txt_NrPlaca.Text = ""
                        End If

                        If IsDBNull(.Fields("NR_RENAVAM").Value) = False Then
                            txt_NrRenavam.Text = .Fields("NR_RENAVAM").Value
                        Else
                            txt_NrRenavam.Text = ""
                        End If

                        If IsDBNull(.Fields("NR_ANO_FABRICACAO").Value) = False Then
                            txt_Ano_Fabricacao.Text = .Fields("NR_ANO_FABRICACAO").Value
                        Else
                            txt_Ano_Fabricacao.Text = ""
                        End If

                        If IsDBNull(.Fields("NR_ANO_MODELO").Value) = False Then
                            txt_Ano_Modelo.Text = .Fields("NR_ANO_MODELO").Value
                        Else
                            txt_Ano_Modelo.Text = ""
                        End If

                        Provider_Erro(frm_Principal.ErrorProvider, txt_Veiculo, "")

                    End If

                    ' The recordset is closed on both the found and not-found paths, but not if an
                    ' exception is thrown while reading fields.
                    .Close()
                End With

            Else
                lbl_Veiculo.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Veiculo, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Veiculo_Click(sender As Object, e As EventArgs) Handles btn_Veiculo.Click
        Try

            ' The same frm_Nome setup as for the equipment search. Unlike that button, nothing on
            ' this form is refreshed after the vehicle search returns.
            frm_Nome = Name
            Centra_Pesquisa(frm_PesqTransportador_Veiculos, "frm_Transportador_Veiculos")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Marca_GotFocus(sender As Object, e As EventArgs) Handles txt_Marca.GotFocus
        ComFocus(txt_Marca, "Código da Marca.", 1)
    End Sub

    Private Sub txt_Marca_LostFocus(sender As Object, e As EventArgs) Handles txt_Marca.LostFocus
        SemFocus(txt_Marca, 1)
    End Sub

    Private Sub txt_Marca_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Marca.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Marca_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Marca.KeyDown
        Try

            ' The search key calls btn_Marca_Click directly, with the key event as its argument.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Marca_Click(sender, e)

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine +
                        "Natureza do Evento: " + Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

End Class

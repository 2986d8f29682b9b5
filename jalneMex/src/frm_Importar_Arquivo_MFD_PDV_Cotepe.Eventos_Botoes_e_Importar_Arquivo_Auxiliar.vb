' Handles the lookup fields, date range, deletion and validation buttons of the MFD COTEPE import
' form, and imports a coupon spreadsheet that reassigns the vendor on matching orders. The numeric
' lookup fields share one pattern. On Validating, a client-side ADODB recordset on the shared
' CnBanco connection fetches the row, a label shows its description, and a missing row cancels the
' focus change. Search buttons set the shared frm_Nome before calling Centra_Pesquisa with a
' search form. The generation-type combo decides which options can be used, and at index 1 it
' shows the spreadsheet import button, whose handler passes the chosen file to
' Importar_Arquivo_Auxiliar.
Imports System.IO
Imports ADODB.CursorLocationEnum
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports System.Data.OleDb

Partial Public Class frm_Importar_Arquivo_MFD_PDV_Cotepe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resolves the typed entity. A numeric value is matched either as CD_ENTIDADE or against
    ''' NR_CPFCNPJ passed through DBO.LIMPAR_CNPJ_ALFANUMERICO. An empty value clears the
    ''' description, and any other text opens the entity search instead.
    ''' </summary>
    Private Sub txt_Entidade_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Entidade.Validating
        Try

            ' When the text equals txt_DescCampo, the handler returns before any query and leaves
            ' the label and error state as they were.
            If txt_Entidade.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Entidade.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Entidade."

                ' DoEvents lets the status text repaint before the blocking query runs.
                Application.DoEvents()

                Dim Ds_SQL As String
                Dim Rs_Sel As New ADODB.Recordset

                With Rs_Sel

                    .ActiveConnection = CnBanco
                    ' With a client-side cursor, RecordCount below is a real row count rather than
                    ' the -1 that ADO can return for server cursors.
                    .CursorLocation = adUseClient

                    ' The same typed value feeds both conditions, so more than one row can come
                    ' back; only the first row's DS_ENTIDADE is shown.
                    Ds_SQL = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Entidade.Text & " OR DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '" & txt_Entidade.Text & "')"


                    .Open(Ds_SQL, , adOpenDynamic, adLockReadOnly)

                    Ds_SQL = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(ErrorProvider, txt_Entidade, "Nenhum Registro com este Código.")

                        ' Cancelling keeps focus in the field until an existing code is typed or
                        ' the text is emptied.
                        e.Cancel = True

                    Else

                        lbl_Entidade.Text = .Fields("DS_ENTIDADE").Value

                        ' After a successful lookup, an empty message is passed, the same call
                        ' used elsewhere to reset the field's error.
                        Call Provider_Erro(ErrorProvider, txt_Entidade, "")

                    End If

                    .Close()

                    ' Closing the recordset and dropping the reference leaves the CnBanco
                    ' connection open for the other handlers.
                    Rs_Sel = Nothing

                End With

            ElseIf txt_Entidade.Text = "" Then
                lbl_Entidade.Text = String.Empty

                Call Provider_Erro(ErrorProvider, txt_Entidade, String.Empty)
            Else

                ' If the form's Name equals its class name, Mid keeps the first 19 characters,
                ' "frm_Importar_Arquiv", so frm_Nome becomes "frm_Importar_Arquiv_Entidade". The
                ' search button builds Me.Name & "_Entidades" instead, so frm_Nome differs
                ' depending on which path opened the search.
                frm_Nome = Mid(Me.Name, 1, 19) & "_Entidade"

                Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes", False)

                ' The text is checked again after Centra_Pesquisa returns. If it still holds
                ' non-numeric text, the field, label and error are reset so no free text is left
                ' in the box.
                If IsNumeric(txt_Entidade.Text) = False Then
                    txt_Entidade.Text = ""

                    lbl_Entidade.Text = ""

                    Call Provider_Erro(ErrorProvider, txt_Entidade, "")

                End If

            End If

        Catch ex As Exception
            ' Any exception, including a failed query, is reported to Trata_Erros with its
            ' message, this method's name from reflection and the form name; the other handlers
            ' repeat this catch.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Entidade_Click(sender As System.Object, e As System.EventArgs) Handles btn_Entidade.Click
        Try

            ' frm_Nome has to be assigned before the search opens; here it is the full form name
            ' plus "_Entidades".
            frm_Nome = Me.Name & "_Entidades"

            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes", False)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub


    Private Sub cmb_Entidades_COTEPE_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmb_Entidades_COTEPE.SelectedValueChanged

        ' Index 0 disables and clears the whole entity group, so no entity code is left behind
        ' when entities are switched off. Any other index only re-enables the controls and keeps
        ' what was typed.
        If cmb_Entidades_COTEPE.SelectedIndex = 0 Then
            txt_Entidade.Enabled = False
            btn_Entidade.Enabled = False
            lbl_Entidade.Enabled = False
            lab_Entidade.Enabled = False

            txt_Entidade.Text = ""

            lbl_Entidade.Text = ""

            Call Provider_Erro(ErrorProvider, txt_Entidade, "")
        Else
            txt_Entidade.Enabled = True
            btn_Entidade.Enabled = True
            lbl_Entidade.Enabled = True
            lab_Entidade.Enabled = True

        End If
    End Sub

    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As EventArgs) Handles btn_Historico_Alteracoes.Click
        ' The change-history search receives the plain form name through frm_Nome and an empty
        ' string as the second argument.
        frm_Nome = Me.Name

        Centra_Pesquisa(frm_PesqLog_Alteracoes, "", False)
    End Sub

    Private Sub txt_Impressora_GotFocus(sender As System.Object, e As System.EventArgs) Handles txt_Impressora.GotFocus
        Call ComFocus(txt_Impressora, "Código da Impressora.", 1)
    End Sub


    Private Sub txt_Impressora_LostFocus(sender As System.Object, e As System.EventArgs) Handles txt_Impressora.LostFocus
        Call SemFocus(txt_Impressora, 1)
    End Sub

    Private Sub txt_Impressora_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Impressora.KeyPress
        ' The typed key's character code goes through Numeros, and the character it returns
        ' replaces the keystroke. The reduction Z and date boxes use the same filter.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub


    ''' <summary>
    ''' Looks up a printer by CD_IMPRESSORA in the SEL_PDV_IMPRESSORAS view and shows DS_IMPRESSORA.
    ''' Empty or non-numeric text returns at once, so the field can be left without an error from
    ''' this handler.
    ''' </summary>
    Private Sub txt_Impressora_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Impressora.Validating

        Try
            If Not IsNumeric(txt_Impressora.Text) Then Exit Sub

            If txt_Impressora.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Impressora.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Filial."

                Application.DoEvents()

                Dim Ds_SQL As String
                Dim Rs_Sel As New ADODB.Recordset

                With Rs_Sel

                    .ActiveConnection = CnBanco
                    .CursorLocation = adUseClient

                    Ds_SQL = "SELECT CD_IMPRESSORA, DS_IMPRESSORA, CD_FILIAL, CD_EMPRESA, DS_FILIAL, DS_EMPRESA FROM DBO.SEL_PDV_IMPRESSORAS WHERE CD_IMPRESSORA  = " & txt_Impressora.Text


                    ' Only the first row's DS_IMPRESSORA is used; this handler does not read the
                    ' other selected columns.
                    .Open(Ds_SQL, , adOpenDynamic, adLockReadOnly)

                    Ds_SQL = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(ErrorProvider, txt_Impressora, "Nenhum Registro com este Código")

                        ' As with the entity, cancelling holds focus until an existing printer
                        ' code is entered.
                        e.Cancel = True

                    Else

                        lbl_Impressora.Text = .Fields("DS_IMPRESSORA").Value

                        Call Provider_Erro(ErrorProvider, txt_Impressora, "")

                    End If

                    .Close()

                    Rs_Sel = Nothing

                End With
            Else
                lbl_Impressora.Text = ""

                Call Provider_Erro(ErrorProvider, txt_Impressora, "Código da Impressora é Obrigatório.")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Impressora_Click(sender As System.Object, e As System.EventArgs) Handles btn_Impressora.Click
        Try

            ' Unlike the entity button, frm_Nome here is the bare form name, and the form's own
            ' name is also passed as the second argument.
            frm_Nome = Me.Name

            Centra_Pesquisa(frm_PesqPDV_Impressoras, "frm_Importar_Arquivo_MFD_PDV_Cotepe", False)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_ReducaoZ_GotFocus(sender As System.Object, e As System.EventArgs) Handles txt_ReducaoZ.GotFocus
        Call ComFocus(txt_ReducaoZ, "Código da Impressora.", 1)
    End Sub


    Private Sub txt_ReducaoZ_LostFocus(sender As System.Object, e As System.EventArgs) Handles txt_ReducaoZ.LostFocus
        Call SemFocus(txt_ReducaoZ, 1)
    End Sub

    Private Sub txt_ReducaoZ_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_ReducaoZ.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub


    ''' <summary>
    ''' Looks up a reduction Z launch by CD_LANCAMENTO for the printer currently in txt_Impressora
    ''' and shows its DT_MOVIMENTO in the label.
    ''' </summary>
    Private Sub txt_ReducaoZ_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_ReducaoZ.Validating

        Try
            If Not IsNumeric(txt_ReducaoZ.Text) Then Exit Sub

            If txt_ReducaoZ.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_ReducaoZ.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Filial."

                Application.DoEvents()

                Dim Ds_SQL As String
                Dim Rs_Sel As New ADODB.Recordset

                With Rs_Sel

                    .ActiveConnection = CnBanco
                    .CursorLocation = adUseClient

                    ' The printer code passes through Val and CLng, so an empty or non-numeric
                    ' printer box becomes 0 and the query looks for CD_IMPRESSORA = 0. With
                    ' printer "5" and launch "12", it asks for CD_LANCAMENTO = 12 AND
                    ' CD_IMPRESSORA = 5.
                    Ds_SQL = "SELECT CD_LANCAMENTO, DT_MOVIMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_LANCAMENTO = " & txt_ReducaoZ.Text & " AND CD_IMPRESSORA = " & CLng(Val(txt_Impressora.Text))


                    .Open(Ds_SQL, , adOpenDynamic, adLockReadOnly)

                    Ds_SQL = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(ErrorProvider, txt_ReducaoZ, "Nenhum Registro com este Código")

                        e.Cancel = True

                    Else

                        ' DT_MOVIMENTO is assigned directly to the label text, so what is shown
                        ' follows the implicit conversion of the field value to a string.
                        lbl_ReducaoZ.Text = .Fields("DT_MOVIMENTO").Value

                        Call Provider_Erro(ErrorProvider, txt_ReducaoZ, "")

                    End If

                    .Close()

                    Rs_Sel = Nothing

                End With
            Else
                lbl_ReducaoZ.Text = ""

                Call Provider_Erro(ErrorProvider, txt_ReducaoZ, "Código da Redução Z é Obrigatório.")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_ReducaoZ_Click(sender As System.Object, e As System.EventArgs) Handles btn_ReducaoZ.Click
        Try

            ' The reduction Z search depends on a printer. An empty printer box gets the
            ' required-field error, its label is cleared, and the search form is not opened.
            If txt_Impressora.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_Impressora, "Código da Impressora é Obrigatório.")
                lbl_Impressora.Text = ""
                Exit Sub
            End If

            frm_Nome = Me.Name

            Centra_Pesquisa(frm_PesqPDV_ReducaoZ, "frm_Importar_Arquivo_MFD_PDV_Cotepe", False)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_ExcluirDados_Click(sender As System.Object, e As System.EventArgs) Handles btn_ExcluirDados.Click
        ' Each click switches the deletion group box between shown and hidden.
        If gb_ExcluirDados.Visible = True Then
            gb_ExcluirDados.Visible = False
        Else
            gb_ExcluirDados.Visible = True
        End If

    End Sub

    Private Sub btn_ExecutarExclusao_Click(sender As System.Object, e As System.EventArgs) Handles btn_ExecutarExclusao.Click

        ' Excluir_Movimentos receives True here and False from the partial-deletion button; that
        ' argument is the only difference between the two buttons.
        Call Excluir_Movimentos(True)

    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As System.Object, e As System.EventArgs) Handles txt_DtInicial.GotFocus
        ' The date boxes pass 0 as the third argument of ComFocus, while the code boxes pass 1;
        ' SemFocus gets 1 in every case.
        Call ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As System.Object, e As System.EventArgs) Handles txt_DtInicial.LostFocus
        Call SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub


    ''' <summary>
    ''' An empty date sets the required-field error but does not cancel, so focus can still leave. A
    ''' non-empty value must pass Format_Data, or focus is held in the box.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            If txt_DtInicial.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatório.")

                Exit Sub
            End If

            If Trim(txt_DtInicial.Text) <> "" Then
                If Not Format_Data(txt_DtInicial, txt_DtInicial.Text) Then
                    e.Cancel = True

                    Exit Sub
                End If

                ' If the final box does not yet hold a valid date, it receives the accepted
                ' initial date, so filling in only one end gives a one-day range.
                If Not IsDate(txt_DtFinal.Text) Then
                    txt_DtFinal.Text = txt_DtInicial.Text
                End If
            Else
                txt_DtFinal.Text = ""
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As System.Object, e As System.EventArgs) Handles txt_DtFinal.GotFocus
        Call ComFocus(txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As System.Object, e As System.EventArgs) Handles txt_DtFinal.LostFocus
        Call SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Mirrors the initial-date handler. A failed Format_Data cancels, and a final date accepted
    ''' while the initial box holds no valid date is copied into it.
    ''' </summary>
    Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try

            If txt_DtFinal.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatório.")

                Exit Sub
            End If

            If Trim(txt_DtFinal.Text) <> "" Then
                If Not Format_Data(txt_DtFinal, txt_DtFinal.Text) Then
                    e.Cancel = True

                    Exit Sub
                End If

                If Not IsDate(txt_DtInicial.Text) Then
                    txt_DtInicial.Text = txt_DtFinal.Text
                End If
            Else
                txt_DtFinal.Text = ""
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Validar_Arquivos_Click(sender As System.Object, e As System.EventArgs) Handles btn_Validar_Arquivos.Click

        Valida_Arquivo()

    End Sub

    Private Sub btn_SalvarTreeView_Click(sender As System.Object, e As System.EventArgs) Handles btn_SalvarTreeView.Click

        Call Gravar_Treeview_ArquivoTexto()


    End Sub

    Private Sub btn_ExecutarExclusaoParcial_Click(sender As System.Object, e As System.EventArgs) Handles btn_ExecutarExclusaoParcial.Click
        Call Excluir_Movimentos(False)
    End Sub

    Private Sub btn_Importar_Arquivo_Auxiliar_Click(sender As Object, e As EventArgs) Handles btn_Importar_Arquivo_Auxiliar.Click

        ' The handler acts only at generation index 1, the only index at which
        ' cmb_Tipo_Geracao_Arquivo_SelectedIndexChanged makes this button visible.
        If cmb_Tipo_Geracao_Arquivo.SelectedIndex = 1 Then
            btn_Importar_Arquivo_Auxiliar.Visible = True

            Dim OpenFile As New OpenFileDialog
            OpenFile.Title = "Selecione o Arquivo"
            ' The dialog opens in the application's own folder.
            OpenFile.InitialDirectory() = My.Application.Info.DirectoryPath
            OpenFile.Filter = "Arquivo Pedidos (*.xls*) |*.xls*"

            If OpenFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Only a confirmed dialog passes the chosen path on; cancelling does nothing.
                Importar_Arquivo_Auxiliar(OpenFile.FileName)
            End If
        End If

    End Sub

    Private Sub cmb_GeraFinanceiro_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmb_GeraFinanceiro.SelectedIndexChanged
        ' The E18 financial option can be used only while financial generation is at index 1, and
        ' the generation-type handler keeps this rule when it re-enables controls.
        If cmb_GeraFinanceiro.SelectedIndex = 1 Then
            cmb_Financeiro_E18.Enabled = True
        Else
            cmb_Financeiro_E18.Enabled = False
        End If

    End Sub

    Private Sub cmb_Tipo_Geracao_Arquivo_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmb_Tipo_Geracao_Arquivo.SelectedIndexChanged

        ' Index 1 is the spreadsheet mode. The subgroup, item type, nature and entity fields stay
        ' enabled, the cash, financial, trigger, change, ICMS decimal, product validation and
        ' transfer options are disabled, and the auxiliary import button appears.
        If cmb_Tipo_Geracao_Arquivo.SelectedIndex = 1 Then
            txt_SubGrupo.Enabled = True
            btn_SubGrupo.Enabled = True
            lbl_SubGrupo.Enabled = True
            txt_Tipo_Item.Enabled = True
            btn_Tipo_Item.Enabled = True
            lbl_Tipo_Item.Enabled = True
            txt_Natureza.Enabled = True
            btn_Natureza.Enabled = True
            lbl_Natureza.Enabled = True
            txt_Natureza_ST.Enabled = True
            btn_Natureza_ST.Enabled = True
            lbl_Natureza_ST.Enabled = True
            cmb_GeraFinanceiro.Enabled = False
            cmb_GeraFinanceiro_TEF.Enabled = False
            cmb_GeraValenoCaixa.Enabled = False
            cmb_Considera_Caixa_Movimento_ReducaoZ.Enabled = False
            ' While cmb_Entidades_COTEPE is disabled, its index-0 handler cannot switch the entity
            ' fields off, so they are turned on explicitly here.
            cmb_Entidades_COTEPE.Enabled = False
            txt_Entidade.Enabled = True
            btn_Entidade.Enabled = True
            lbl_Entidade.Enabled = True
            lab_Entidade.Enabled = True
            cmb_DesabiltarTrigger_PDV.Enabled = False
            cmb_Considera_Troco.Enabled = False
            cmb_Decimais_ICMS.Enabled = False
            cmb_ValidaProdutos.Enabled = False
            cmb_GeraTransferencia_Caixa.Enabled = False
            cmb_Financeiro_E18.Enabled = False
            btn_Importar_Arquivo_Auxiliar.Visible = True
        Else
            txt_SubGrupo.Enabled = True
            btn_SubGrupo.Enabled = True
            lbl_SubGrupo.Enabled = True
            txt_Tipo_Item.Enabled = True
            btn_Tipo_Item.Enabled = True
            lbl_Tipo_Item.Enabled = True
            txt_Natureza.Enabled = True
            btn_Natureza.Enabled = True
            lbl_Natureza.Enabled = True
            txt_Natureza_ST.Enabled = True
            btn_Natureza_ST.Enabled = True
            lbl_Natureza_ST.Enabled = True
            cmb_GeraFinanceiro.Enabled = True
            cmb_GeraFinanceiro_TEF.Enabled = True
            cmb_GeraValenoCaixa.Enabled = True
            cmb_Considera_Caixa_Movimento_ReducaoZ.Enabled = True
            cmb_Entidades_COTEPE.Enabled = True
            txt_Entidade.Enabled = True
            btn_Entidade.Enabled = True
            lbl_Entidade.Enabled = True
            lab_Entidade.Enabled = True
            cmb_DesabiltarTrigger_PDV.Enabled = True
            cmb_Considera_Troco.Enabled = True
            cmb_Decimais_ICMS.Enabled = True
            cmb_ValidaProdutos.Enabled = True
            cmb_GeraTransferencia_Caixa.Enabled = True
            ' E18 is not simply re-enabled; it follows cmb_GeraFinanceiro, so the rule in that
            ' combo's handler still holds after leaving spreadsheet mode.
            cmb_Financeiro_E18.Enabled = (cmb_GeraFinanceiro.SelectedIndex = 1)
            btn_Importar_Arquivo_Auxiliar.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Reads the VisualizaCupons sheet of the chosen workbook. For each row with a numeric COO, it
    ''' finds the vendor entity whose DS_ENTIDADE equals the Operador column, then writes that code
    ''' into CD_VENDEDOR of the order whose CD_INTEGRACAO equals the COO.
    ''' </summary>
    Private Sub Importar_Arquivo_Auxiliar(ByVal Ds_Arquivo As String)

        Try

            ' A missing file only shows a warning; nothing is read or changed.
            If Not File.Exists(Ds_Arquivo) Then
                MsgBox("Arquivo Auxiliar de Importação de Pedido não Localizado!", vbExclamation, My.Application.Info.Title)

                Exit Sub
            End If


            Dim Query As String = ""

            Dim ds As DataSet = New DataSet

            Dim dataView As BindingSource = New BindingSource

            Query = "SELECT * FROM [VisualizaCupons$]"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
            Application.DoEvents()


            ' The Jet 4.0 OLE DB provider with the "Excel 8.0" extended property opens the
            ' workbook as a database, so the sheet is queried by name as [VisualizaCupons$]. The
            ' sheet and its COO and Operador columns must exist, or the query or the row access
            ' throws into the catch block.
            Dim SQLConn As String = "Provider=Microsoft.Jet.OleDb.4.0;data source=" & Ds_Arquivo & ";Extended Properties=Excel 8.0;"

            Dim da As OleDbDataAdapter = New OleDbDataAdapter(Query, SQLConn)
            ' The adapter opens and closes its own connection during Fill, and the rows are read
            ' from ds.Tables(0), the only table used below.
            da.Fill(ds, 0)
            dataView.DataSource = ds


            Dim COO As String = ""
            Dim Cd_Vendedor As String = ""
            Dim Operador As String = ""

            ProgressBar.Value = 0
            ' The maximum is the total row count, but the bar advances only for rows with a
            ' numeric COO, so skipped rows leave it short of the maximum.
            ProgressBar.Maximum = ds.Tables(0).Rows.Count

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Gerando Dados."
            Application.DoEvents()

            Loading_Inicia()


            ' One recordset is reused for every row, so it is closed before each new query and
            ' again after the update; State 1 is adStateOpen.
            Dim Rs_Sel As New ADODB.Recordset

            If ds.Tables(0).Rows.Count > 0 Then

                For j As Integer = 0 To ds.Tables(0).Rows.Count - 1

                    COO = ds.Tables(0).Rows(j)("COO").ToString
                    Operador = ds.Tables(0).Rows(j)("Operador").ToString

                    If IsNumeric(COO) Then

                        frm_Principal.st_Status.Text = "Aguarde... Verificando Pedidos."
                        Application.DoEvents()

                        With Rs_Sel

                            .ActiveConnection = CnBanco
                            .CursorLocation = adUseClient

                            If .State = 1 Then .Close()

                            ' Apostrophes in the operator name are doubled so the name stays
                            ' inside the SQL string literal; for example, X'Y is sent as 'X''Y'.
                            Query = "SELECT  CD_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE X_VENDEDOR = 1 AND DS_ENTIDADE = '" & Replace(Operador, "'", "''") & "'"

                            Abrir_RecordSet(Rs_Sel, Query)

                            Query = String.Empty


                            If .RecordCount > 0 Then

                                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor do Cupom Auxiliar " & COO & "."
                                Application.DoEvents()

                                ' If several vendor entities share the name, the first row's
                                ' CD_ENTIDADE is taken.
                                Cd_Vendedor = .Fields("CD_ENTIDADE").Value

                            Else
                                ' When no vendor matches the operator name, vendor code 1 is used,
                                ' so a matching order is still updated, with CD_VENDEDOR = 1.
                                Cd_Vendedor = "1"
                            End If

                            ' The update runs only when exactly one order carries this integration
                            ' code. With none or with several, the row is passed over without a
                            ' message. For example, COO "345" with one matching order and an
                            ' unknown operator sets that order's CD_VENDEDOR to 1.
                            If Busca_Count("TBL_PEDIDOS", "(CD_INTEGRACAO = " & COO & ")") = 1 Then

                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Vendedor do Pedido Integração " & COO & "."
                                Application.DoEvents()

                                ' Each order is updated by its own Execute on CnBanco with no
                                ' transaction around the loop, so rows handled before an exception
                                ' stay updated.
                                CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS SET CD_VENDEDOR = " & Cd_Vendedor & " WHERE (CD_INTEGRACAO = " & COO & ")")

                            End If

                            If .State = 1 Then .Close()

                        End With

                        ProgressBar.Value = ProgressBar.Value + 1

                    End If

                Next

            Else
                'Sem Registros
                MsgBox("Arquivo Auxiliar de Importação de Pedido (VisualizaCupons.xls) em Branco/Vazio!", vbExclamation, My.Application.Info.Title)

                ' An empty sheet shows the warning and runs the same cleanup as the normal end,
                ' but skips the success message.
                ds = Nothing
                Rs_Sel = Nothing

                Loading_Fim()
                ProgressBar.Value = 0

                Exit Sub

            End If

            ds = Nothing
            Rs_Sel = Nothing

            Loading_Fim()
            ProgressBar.Value = 0

            ' The success message appears once the loop ends, however many rows were non-numeric
            ' or had no single matching order.
            MsgBox("Importação Executada com Sucesso!", vbInformation, My.Application.Info.Title)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class

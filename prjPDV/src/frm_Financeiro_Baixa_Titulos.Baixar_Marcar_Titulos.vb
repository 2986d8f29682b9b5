' Lets the user pick receivable titles in a grid and send them to the settlement window. When the
' form is shown it loads the company and branch, the server date and the default interest and fine
' rates, and the Limpar button reuses those rates later. The situation filters reload the grid
' through Contas_AReceber. Each click on a title's X_BAIXAR check box moves the selected saldo,
' juros, multa and grand total labels up or down, unless another ticked row already has the same
' lancamento and parcela. The Baixar button and a double-click on the grid open
' frm_Financeiro_Baixa_Titulos_Baixa, and only the "Contas a Receber" tab is handled.
Partial Public Class frm_Financeiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

#Region "Inclusao/Alteracao - Baixar Todos os Itens"

#Region "Campos"

    Private Sub txt_NrDocumento_Inicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDocumento_Inicial.KeyPress
        ' The typed character is replaced by the character code NumerosP returns for it, so what
        ' reaches the box depends on that mapping. The account field uses Numeros instead.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Inicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Inicial.LostFocus
        SemFocus(txt_NrDocumento_Inicial, 1)
    End Sub

    Private Sub txt_NrDocumento_Inicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrDocumento_Inicial.Validating
        Try
            ' Copying the first number into the final one makes a one-document range the default.
            ' The user can widen it by editing the final box afterwards, and the error marks on
            ' both boxes are cleared together.
            txt_NrDocumento_Final.Text = txt_NrDocumento_Inicial.Text
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrDocumento_Inicial, "")
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrDocumento_Final, "")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrDocumento_Final_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Final.GotFocus
        ComFocus(txt_NrDocumento_Final, "Número do Documento Final.", 0)
    End Sub

    Private Sub txt_NrDocumento_Final_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDocumento_Final.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Final_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Final.LostFocus
        SemFocus(txt_NrDocumento_Final, 1)
    End Sub

#End Region

#End Region

    Private Sub frm_Financeiro_Baixa_Titulos_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
    End Sub

    Private Sub frm_Financeiro_Baixa_Titulos_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            ' The order matters: permissions and form settings come first, and the fields are
            ' filled after them. Formata_Campos then formats the filled values, and Habilita_Campo
            ' sets the final enabled state.
            Call Get_Permissao_User()
            Call Dicas_BarraMenu(Me, nav_Bar)

            Call Alinha_Header()
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)

            ed_Empresa.Text = Codigo_Empresa
            ed_Filial.Text = Codigo_Filial
            ' The codes are joined straight into the filter text, so each lookup runs only when
            ' its code is numeric. The branch lookup is nested because its filter needs both the
            ' company and the branch code.
            If IsNumeric(ed_Empresa.Text) Then
                lbl_Empresa.Text = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & ed_Empresa.Text, "", "", False)
                If IsNumeric(ed_Filial.Text) Then
                    lbl_Filial.Text = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & ed_Filial.Text & " AND CD_EMPRESA = " & ed_Empresa.Text, "", "", False)
                End If
            End If

            gb_BaixaColetiva.Visible = False

            txt_DtBase_Juros.Text = Busca_DataHora_Servidor(1)
            Dim Ds_Conf_Gerais As New DataSet
            Ds_Conf_Gerais = Get_Configuracoes_Financeiras()
            ' The default rates are read from the first configuration row only. If no table or row
            ' comes back, Pr_Juro_Padrao and Pr_Multa_Padrao keep whatever values they already
            ' had.
            If Ds_Conf_Gerais.Tables.Count > 0 Then
                If Ds_Conf_Gerais.Tables(0).Rows.Count > 0 Then
                    Pr_Juro_Padrao = Ds_Conf_Gerais.Tables(0).Rows(0).Item("PR_JUROS_PADRAO").ToString()
                    Pr_Multa_Padrao = Ds_Conf_Gerais.Tables(0).Rows(0).Item("PR_MULTA_PADRAO").ToString()
                End If
            End If

            ' These module values are also what btn_Limpar_Click restores, and that handler does
            ' not query the configuration again.
            txt_PrJuros_Mensal.Text = Pr_Juro_Padrao
            txt_PrMulta_Mensal.Text = Pr_Multa_Padrao

            Call Formata_Campos()

            Call Habilita_Campo(1, Me)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Baixar_Click(sender As Object, e As EventArgs) Handles btn_Baixar.Click
        Try
            ' The tab is found by its caption text, so renaming the "Contas a Receber" tab would
            ' make this handler do nothing. Every other tab falls into the empty Case Else.
            Dim Tab_Ativa As String = tab_Titulos.SelectedTab.Text
            Select Case Tab_Ativa
                Case "Contas a Receber"
                    If dgv_Contas_AReceber.RowCount <= 0 Then Exit Sub
                    frm_Chamou = Me.Name & "_Contas_AReceber"
                    gb_BaixaColetiva.Visible = False
                    Dim [Continue] As Boolean = False
                    ' Settlement needs at least one row whose X_BAIXAR is 1. The search stops at
                    ' the first match, and rows holding DBNull are skipped.
                    For I As Integer = 0 To dgv_Contas_AReceber.RowCount - 1
                        If Not IsDBNull(dgv_Contas_AReceber.Rows(I).Cells("X_BAIXAR").Value) Then
                            If dgv_Contas_AReceber.Rows(I).Cells("X_BAIXAR").Value = 1 Then
                                [Continue] = True : Exit For
                            End If
                        End If
                    Next
                    If [Continue] = False Then
                        MsgBox("NENHUM TÍTULO SELECIONADO PARA BAIXA!", vbExclamation, My.Application.Info.Title) : Exit Sub
                    End If
                    ' Unlike the double-click path, this does not set Me.Tag, and it does not
                    ' reload the grid or reset the selected totals afterwards.
                    Call Centra_Detalhamento(frm_Financeiro_Baixa_Titulos_Baixa, 0)
                Case Else
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Pesquisar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            ' SendKeys sends the key that Busca_Descricao_Tecla describes for Cd_Pesquisar.
            ' Clicking the button therefore takes the same path as pressing that key, and
            ' btn_Sair_Click works the same way with Cd_Sair.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Contas_AReceber_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Contas_AReceber.DoubleClick
        Try
            If dgv_Contas_AReceber.RowCount <= 0 Then Exit Sub
            frm_Chamou = Me.Name & "_Contas_AReceber"
            gb_BaixaColetiva.Visible = False
            Me.Tag = frm_Chamou
            ' A double-click opens the settlement window without checking for ticked titles.
            ' Afterwards the grid is reloaded and the saldo, juros, multa and grand totals
            ' restart at zero.
            Call Centra_Detalhamento(frm_Financeiro_Baixa_Titulos_Baixa, 0)
            Call Contas_AReceber()
            lbl_VlSaldo_Selecionado.Text = "0,00"
            lbl_VlJuros_Selecionado.Text = "0,00"
            lbl_VlMulta_Selecionado.Text = "0,00"
            lbl_VlSaldo_Total_Selecionado.Text = "0,00"
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Contas_AReceber_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Contas_AReceber.CellContentClick
        Try
            If dgv_Contas_AReceber.RowCount <= 0 Then
                ' With an empty grid the four totals are set back to zero before leaving.
                lbl_VlSaldo_Selecionado.Text = 0
                lbl_VlJuros_Selecionado.Text = 0
                lbl_VlMulta_Selecionado.Text = 0
                lbl_VlSaldo_Total_Selecionado.Text = 0
                Exit Sub
            End If
            If dgv_Contas_AReceber.Columns(e.ColumnIndex).Name = "X_BAIXAR" Then
                ' Mono's check box cell is ticked in edit mode without marking the current cell dirty.
                If dgv_Contas_AReceber.IsCurrentCellDirty OrElse dgv_Contas_AReceber.IsCurrentCellInEditMode Then
                    ' Mono's check box cell reads only a Boolean, not the 0 or 1 held here, and ticks a ticked
                    ' title again: the click turns the title's tick over.
                    Dim Celula = CType(dgv_Contas_AReceber.CurrentRow.Cells("X_BAIXAR"), DataGridViewCheckBoxCell)
                    ' Here the edited check state is compared with the stored 0 or 1. When they
                    ' match, the edited state is inverted. For example, a stored value of 1 with
                    ' an editing value of True gives False, so EndEdit commits 0 and the untick
                    ' branch runs.
                    If Not IsDBNull(Celula.Value) AndAlso CBool(Celula.EditingCellFormattedValue) = (CDbl(Celula.Value) <> 0) Then Celula.EditingCellFormattedValue = (CDbl(Celula.Value) = 0)
                    dgv_Contas_AReceber.EndEdit()
                    Dim Builder As New OleDb.OleDbCommandBuilder
                    Ds_Contas_AReceber.Tables(0).GetChanges()
                    ' After the commit, a nonzero value adds the row to the totals and zero
                    ' subtracts it. Each label is parsed with CDbl, so it must hold a number in
                    ' the current culture. With saldo 100, juros 2 and multa 1.5, the grand total
                    ' rises or falls by 103.5.
                    If Not IsDBNull(dgv_Contas_AReceber.CurrentRow.Cells("X_BAIXAR").Value) And dgv_Contas_AReceber.CurrentRow.Cells("X_BAIXAR").Value <> 0 Then
                        ' The amounts move only if Considera_Lancamento_Parcial_Receber allows it.
                        ' So when another ticked row has the same lancamento and parcela, ticking
                        ' or unticking this row leaves all four totals unchanged.
                        If Considera_Lancamento_Parcial_Receber(False) = True Then
                            lbl_VlSaldo_Selecionado.Text = CDbl(lbl_VlSaldo_Selecionado.Text) + CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_SALDO").Value)
                            lbl_VlJuros_Selecionado.Text = CDbl(lbl_VlJuros_Selecionado.Text) + CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_JUROS_MENSAL").Value)
                            lbl_VlMulta_Selecionado.Text = CDbl(lbl_VlMulta_Selecionado.Text) + CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_MULTA_MENSAL").Value)
                            lbl_VlSaldo_Total_Selecionado.Text = CDbl(lbl_VlSaldo_Total_Selecionado.Text) + (CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_JUROS_MENSAL").Value) + CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_MULTA_MENSAL").Value) + CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_SALDO").Value))
                        End If
                    Else
                        If Considera_Lancamento_Parcial_Receber(False) = True Then
                            lbl_VlSaldo_Selecionado.Text = CDbl(lbl_VlSaldo_Selecionado.Text) - CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_SALDO").Value)
                            lbl_VlJuros_Selecionado.Text = CDbl(lbl_VlJuros_Selecionado.Text) - CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_JUROS_MENSAL").Value)
                            lbl_VlMulta_Selecionado.Text = CDbl(lbl_VlMulta_Selecionado.Text) - CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_MULTA_MENSAL").Value)
                            lbl_VlSaldo_Total_Selecionado.Text = CDbl(lbl_VlSaldo_Total_Selecionado.Text) - (CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_JUROS_MENSAL").Value) + CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_MULTA_MENSAL").Value) + CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_SALDO").Value))
                        End If
                    End If
                End If
            End If
            ' The totals are reformatted after every click, and this also runs for clicks outside
            ' the check box column.
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A title's tick (X_BAIXAR, 0 or 1) drawn as its check box: Mono's check box cell draws only a
    ''' Boolean value, and drew every title unticked.
    ''' </summary>
    Private Sub dgv_Contas_AReceber_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgv_Contas_AReceber.CellPainting
        ' Header cells (index -1) and values that are not numeric, such as DBNull, keep the grid's
        ' normal painting.
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse dgv_Contas_AReceber.Columns(e.ColumnIndex).Name <> "X_BAIXAR" OrElse Not IsNumeric(e.Value) Then Exit Sub
        e.Paint(e.CellBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.ContentForeground)
        ' The 13-pixel box is centred in the cell. In a cell 50 pixels wide, (50 - 13) \ 2 = 18
        ' pixels from the left edge. Setting Handled stops the grid from painting its own content
        ' over the box.
        ControlPaint.DrawCheckBox(e.Graphics, e.CellBounds.X + (e.CellBounds.Width - 13) \ 2, e.CellBounds.Y + (e.CellBounds.Height - 13) \ 2, 13, 13,
                                  If(CDbl(e.Value) <> 0, ButtonState.Checked, ButtonState.Normal))
        e.Handled = True
    End Sub

    Private Sub dgv_Contas_AReceber_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles dgv_Contas_AReceber.CellFormatting
        Try
            If dgv_Contas_AReceber.Columns(e.ColumnIndex).Name = "VL_SALDO" Then
                e.CellStyle.Format = "N2"
            End If
            If dgv_Contas_AReceber.Columns(e.ColumnIndex).Name = "VL_MULTA_MENSAL" Then
                e.CellStyle.Format = "N2"
            End If
            If dgv_Contas_AReceber.Columns(e.ColumnIndex).Name = "VL_JUROS_MENSAL" Then
                e.CellStyle.Format = "N2"
            End If

            ' A row whose NR_ATRASO_CR is numeric and greater than zero is coloured through its
            ' DefaultCellStyle, so the colour covers the whole row, not just this cell.
            If dgv_Contas_AReceber.Columns(e.ColumnIndex).Name = "NR_ATRASO_CR" Then
                If e.Value IsNot Nothing Then
                    If IsNumeric(e.Value.ToString()) Then
                        If e.Value.ToString() > 0 Then
                            dgv_Contas_AReceber.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.MistyRose
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when some other row is ticked (or any row when marcouTodos is True) and has
    ''' the same CD_LANCAMENTO and NR_PARCELA as the current row. Example: rows A and B are both
    ''' lancamento 10, parcela 2, and A is ticked, so clicking B gives False. Rows whose X_BAIXAR is
    ''' DBNull are skipped even when marcouTodos is True. If an exception is handled, the function
    ''' returns the Boolean default, False.
    ''' </summary>
    Private Function Considera_Lancamento_Parcial_Receber(ByVal marcouTodos As Boolean) As Boolean
        Try
            For I As Long = 0 To dgv_Contas_AReceber.RowCount - 1
                If Not IsDBNull(dgv_Contas_AReceber.Rows(I).Cells("X_BAIXAR").Value) Then
                    If (dgv_Contas_AReceber.Rows(I).Cells("X_BAIXAR").Value = 1 Or marcouTodos = True) And dgv_Contas_AReceber.CurrentRow.Cells("CD_LANCAMENTO").Value = dgv_Contas_AReceber.Rows(I).Cells("CD_LANCAMENTO").Value Then
                        If dgv_Contas_AReceber.CurrentRow.Cells("NR_PARCELA").Value = dgv_Contas_AReceber.Rows(I).Cells("NR_PARCELA").Value And dgv_Contas_AReceber.CurrentRow.Index <> dgv_Contas_AReceber.Rows(I).Index Then
                            Considera_Lancamento_Parcial_Receber = False
                            Exit Function
                        End If
                    End If
                End If
            Next
            Considera_Lancamento_Parcial_Receber = True
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Function

    Private Sub btn_Limpar_Click(sender As Object, e As EventArgs) Handles btn_Limpar.Click
        Try
            ' Type_Cast runs first. The defaults, company and branch are then written back just as
            ' on Shown, with Formata_Campos applied to the rates before the enabled state is set.
            Call Type_Cast(Me)

            txt_PrJuros_Mensal.Text = Pr_Juro_Padrao
            txt_PrMulta_Mensal.Text = Pr_Multa_Padrao
            Call Formata_Campos()
            ed_Empresa.Text = Codigo_Empresa
            ed_Filial.Text = Codigo_Filial
            If IsNumeric(ed_Empresa.Text) Then
                lbl_Empresa.Text = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & ed_Empresa.Text, "", "", False)
                If IsNumeric(ed_Filial.Text) Then
                    lbl_Filial.Text = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & ed_Filial.Text & " AND CD_EMPRESA = " & ed_Empresa.Text, "", "", False)
                End If
            End If
            Call Habilita_Campo(1, Me)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Conta_Corrente_GotFocus(sender As Object, e As EventArgs) Handles txt_Conta_Corrente.GotFocus
        ComFocus(txt_Conta_Corrente, "Código da Conta Corrente.", 0)
    End Sub
    Private Sub txt_Conta_Corrente_LostFocus(sender As Object, e As EventArgs) Handles txt_Conta_Corrente.LostFocus
        SemFocus(txt_Conta_Corrente, 1)
    End Sub
    Private Sub txt_Conta_Corrente_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Conta_Corrente.KeyDown
        Try
            ' Pressing the search key in the account box opens the same search window as the
            ' button beside it.
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Conta_Corrente_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Conta_Corrente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Conta_Corrente.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Conta_Corrente_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Conta_Corrente.Validating
        Try
            ' When the text equals txt_DescCampo, validation stops with no lookup and the error
            ' mark left as it is.
            If txt_Conta_Corrente.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Conta_Corrente.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Conta Corrente."
                ' DoEvents lets the status text paint before the query blocks the form.
                System.Windows.Forms.Application.DoEvents()
                Dim Rst_Conta_Corrente As New ADODB.Recordset
                With Rst_Conta_Corrente
                    .ActiveConnection = CnBanco
                    ' A client-side ADO cursor gives a real RecordCount, which the not-found test
                    ' below relies on.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                Dim Sql As String = "SELECT DS_CONTA_CORRENTE FROM DBO.SEL_FINANCEIRO_CONTA_CORRENTE WHERE CD_CONTA_CORRENTE = " & txt_Conta_Corrente.Text
                ' Unless X_Permitir_Baixar_Adto is set, accounts flagged
                ' X_CONTA_ADIANTAMENTO_CLIENTE are left out. Such a code then counts as not found.
                If X_Permitir_Baixar_Adto = False Then
                    Sql = Sql & " AND (X_CONTA_ADIANTAMENTO_CLIENTE = 0)"
                End If
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Conta_Corrente, Sql)
                Try
                    Sql = String.Empty
                    If Rst_Conta_Corrente.RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Corrente, "Nenhuma Conta Corrente com este Código.")
                        ' Cancelling keeps the focus in the box until a valid code is typed or the
                        ' box is cleared.
                        e.Cancel = True
                    Else
                        lbl_Conta_Corrente.Text = Rst_Conta_Corrente.Fields("DS_CONTA_CORRENTE").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Corrente, "")
                    End If
                Finally
                    ' The recordset is closed whether or not reading the description failed.
                    If Rst_Conta_Corrente.State = ADODB.ObjectStateEnum.adStateOpen Then Rst_Conta_Corrente.Close()
                End Try
                Rst_Conta_Corrente = Nothing
            Else
                ' Text that is not numeric, including an empty box, is accepted, and it clears
                ' both the description and the error mark.
                lbl_Conta_Corrente.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Corrente, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Conta_Corrente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Conta_Corrente.Click
        Try
            ' frm_Nome is set to this form's name before the search window opens.
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqFinanceiro_Conta_Corrente, "frm_Financeiro_Conta_Corrente")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub X_EmAberto_Click(sender As Object, e As EventArgs) Handles X_EmAberto.Click
        Dim Tab_Ativa As String = tab_Titulos.SelectedTab.Text
        Select Case Tab_Ativa
            Case "Contas a Receber"
                ' Every situation option runs the same reload, and the chosen option is not passed
                ' as an argument. Like btn_Baixar_Click, this acts only on the "Contas a Receber"
                ' tab.
                Call Contas_AReceber()
            Case Else
        End Select
    End Sub

    Private Sub X_AVencer_Click(sender As Object, e As EventArgs) Handles X_AVencer.Click
        Dim Tab_Ativa As String = tab_Titulos.SelectedTab.Text
        Select Case Tab_Ativa
            Case "Contas a Receber"
                Call Contas_AReceber()
            Case Else
        End Select
    End Sub

    Private Sub X_Baixados_Click(sender As Object, e As EventArgs) Handles X_Baixados.Click
        Dim Tab_Ativa As String = tab_Titulos.SelectedTab.Text
        Select Case Tab_Ativa
            Case "Contas a Receber"
                Call Contas_AReceber()
            Case Else
        End Select
    End Sub

    Private Sub X_Todos_Click(sender As Object, e As EventArgs) Handles X_Todos.Click
        Dim Tab_Ativa As String = tab_Titulos.SelectedTab.Text
        Select Case Tab_Ativa
            Case "Contas a Receber"
                Call Contas_AReceber()
            Case Else
        End Select
    End Sub


    Private Sub X_Vencidos_Click(sender As Object, e As EventArgs) Handles X_Vencidos.Click
        Dim Tab_Ativa As String = tab_Titulos.SelectedTab.Text
        Select Case Tab_Ativa
            Case "Contas a Receber"
                Call Contas_AReceber()
            Case Else
        End Select
    End Sub

    Private Sub btn_Todos_Click(sender As Object, e As EventArgs) Handles btn_Todos.Click
        Marcar_Titulos(1)
    End Sub

    Private Sub btn_Nenhum_Click(sender As Object, e As EventArgs) Handles btn_Nenhum.Click
        Marcar_Titulos(0)
    End Sub

    ''' <summary>
    ''' Ticks (1) or unticks (0) every title of the grid for settlement (X_BAIXAR).
    ''' </summary>
    Private Sub Marcar_Titulos(ByVal Marcar As Integer)
        Try
            For I As Integer = 0 To dgv_Contas_AReceber.RowCount - 1
                ' Values are written straight into the cells, which does not raise
                ' CellContentClick. So the selected total labels are not recalculated when every
                ' title is ticked or unticked at once.
                dgv_Contas_AReceber.Rows(I).Cells("X_BAIXAR").Value = Marcar
            Next
            ' EndEdit commits any check box still being edited, so it does not override the value
            ' just written.
            dgv_Contas_AReceber.EndEdit()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Situacao_Filtro_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Situacao_Filtro.SelectedIndexChanged
        ' Choosing a situation sends TAB, which moves focus on to the next control.
        SendKeys.Send("{TAB}")
    End Sub

End Class

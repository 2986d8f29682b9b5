' Keeps a per-user selection of receivable installments for settlement and hands it to the TEF
' payment form. Clicking the X_BAIXAR cell inserts or deletes the installment in
' TMP_FINANCEIRO_BAIXA_SELECAO, keyed by CD_ID_PARCELA, NR_PARCELA and CD_USUARIO, then reads that
' table's sums back into the selection labels. A double click reads the same table for the current
' user, builds the TEF title list and the totals, fills frm_Pagamento_Avuslo_TEF and closes this
' form. With nothing selected, the double click falls back to the current grid row. The temporary
' table is therefore the state shared between the two handlers, so titles must be ticked before
' the double click for a multi-title payment.
Partial Public Class frm_PesqFinanceiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

#Region "Procedimentos de Banco de Dados"

    ''' <summary>
    ''' Fires for a click on any cell content, but only the X_BAIXAR column inserts or deletes
    ''' selection rows. The totals refresh at the end runs for every column.
    ''' </summary>
    Private Sub dgv_Contas_AReceber_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Contas_AReceber.CellContentClick
        Try
            'Nessa função, é executada uma query que traz as informações necessárias para atualizar alguns labels. Estes labels fazem referencia
            ' aos valores dos titulos já selecionados e já no grid auxiliar.

            If dgv_Contas_AReceber.RowCount <= 0 Then
                ' With no rows there is no current row to read, so the labels are zeroed and the
                ' handler stops before touching the database.
                lbl_VlSaldo_Selecionado.Text = 0
                lbl_VlJuros_Selecionado.Text = 0
                lbl_VlMulta_Selecionado.Text = 0
                lbl_VlSaldo_Total_Selecionado.Text = 0
                Exit Sub
            End If

            ' Commits the pending checkbox edit, so the X_BAIXAR value read below is the state
            ' after the click and not the state before it.
            dgv_Contas_AReceber.EndEdit()
            Ds_Contas_AReceber.Tables(0).GetChanges()
            ' Holds the new tick state so the loop below can copy it onto every grid row of the
            ' same installment.
            Dim Checked As Boolean = True

            'TRECHO RESPONSÁVEL POR INSERIR UM TÍTULO SELECIONADO OU REMOVER SE JÁ SELECIONADO NAS TABELAS AUXILIARES

            If dgv_Contas_AReceber.Columns(e.ColumnIndex).Name = "X_BAIXAR" Then

                dgv_Contas_AReceber.EndEdit()

                Dim cmdBuilder As New OleDb.OleDbCommandBuilder

                Ds_Contas_AReceber.Tables(0).GetChanges()

                ' A DBNull checkbox counts as unticked and removes the title. Value 1 inserts, and
                ' any other value also removes.
                If Not IsDBNull(dgv_Contas_AReceber.Rows(e.RowIndex).Cells("X_BAIXAR").Value) Then

                    If dgv_Contas_AReceber.Rows(e.RowIndex).Cells("X_BAIXAR").Value = 1 Then 'INSERE O TÍTULO SELECIONADO
                        Dim Cmd_Inserir As New ADODB.Command
                        Cmd_Inserir.ActiveConnection = ConexaoBd.CnBanco
                        Cmd_Inserir.CommandType = ADODB.CommandTypeEnum.adCmdText
                        ' The IF NOT EXISTS guard means ticking an installment that is already
                        ' stored for this user adds no second row. The pair CD_ID_PARCELA and
                        ' NR_PARCELA, plus CD_USUARIO, identifies a selection row.
                        Cmd_Inserir.CommandText = "IF NOT EXISTS (SELECT * FROM DBO.TMP_FINANCEIRO_BAIXA_SELECAO WHERE CD_ID_PARCELA = ? AND NR_PARCELA = ? AND CD_USUARIO = ?) " & _
                                                " INSERT INTO DBO.TMP_FINANCEIRO_BAIXA_SELECAO (CD_USUARIO, CD_ID_PARCELA, CD_LANCAMENTO, NR_DOCUMENTO, NR_PARCELA, CD_CLIENTE, VL_JURO, VL_MULTA, VL_RECEBIDO, VL_DESCONTO, VL_SALDO ) VALUES " & _
                                                "( ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ? )"
                        ' Parameters bind to the ? marks by position. The first three fill the
                        ' EXISTS check, and the next eleven follow the INSERT column list. That is
                        ' why the user code is appended twice in a row here, once for the check
                        ' and once as the first inserted column.
                        Adicionar_Parametro(Cmd_Inserir, ADODB.DataTypeEnum.adBigInt, CLng(dgv_Contas_AReceber.CurrentRow.Cells("CD_ID").Value))
                        Adicionar_Parametro(Cmd_Inserir, ADODB.DataTypeEnum.adBigInt, CLng(dgv_Contas_AReceber.CurrentRow.Cells("NR_PARCELA").Value))
                        Adicionar_Parametro(Cmd_Inserir, ADODB.DataTypeEnum.adBigInt, Codigo_Usuario)
                        Adicionar_Parametro(Cmd_Inserir, ADODB.DataTypeEnum.adBigInt, Codigo_Usuario)
                        Adicionar_Parametro(Cmd_Inserir, ADODB.DataTypeEnum.adBigInt, CLng(dgv_Contas_AReceber.CurrentRow.Cells("CD_ID").Value))
                        Adicionar_Parametro(Cmd_Inserir, ADODB.DataTypeEnum.adBigInt, CLng(dgv_Contas_AReceber.CurrentRow.Cells("CD_LANCAMENTO").Value))
                        Adicionar_Parametro(Cmd_Inserir, ADODB.DataTypeEnum.adBigInt, CLng(dgv_Contas_AReceber.CurrentRow.Cells("NR_DOCUMENTO").Value))
                        Adicionar_Parametro(Cmd_Inserir, ADODB.DataTypeEnum.adBigInt, CLng(dgv_Contas_AReceber.CurrentRow.Cells("NR_PARCELA").Value))
                        Adicionar_Parametro(Cmd_Inserir, ADODB.DataTypeEnum.adBigInt, CLng(dgv_Contas_AReceber.CurrentRow.Cells("CD_CLIENTE").Value))
                        ' The grid's monthly interest and fine columns are stored as VL_JURO and
                        ' VL_MULTA. A DBNull in any of these cells makes CDbl throw, which goes to
                        ' the Catch, so neither the insert nor the label refresh happens.
                        Adicionar_Parametro(Cmd_Inserir, ADODB.DataTypeEnum.adDouble, CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_JUROS_MENSAL").Value))
                        Adicionar_Parametro(Cmd_Inserir, ADODB.DataTypeEnum.adDouble, CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_MULTA_MENSAL").Value))
                        Adicionar_Parametro(Cmd_Inserir, ADODB.DataTypeEnum.adDouble, CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_RECEBIDO").Value))
                        Adicionar_Parametro(Cmd_Inserir, ADODB.DataTypeEnum.adDouble, CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_DESCONTO").Value))
                        Adicionar_Parametro(Cmd_Inserir, ADODB.DataTypeEnum.adDouble, CDbl(dgv_Contas_AReceber.CurrentRow.Cells("VL_SALDO").Value))
                        Cmd_Inserir.Execute()
                        Checked = True
                    Else
                        Remover_Titulo_Selecao() 'REMOVE O TÍTULO SELECIONADO
                        Checked = False
                    End If
                Else
                    Remover_Titulo_Selecao() ' REMOVE SE O TÍTULO FOR DESMARCADO
                    Checked = False
                End If

                ' The same installment can show on several grid rows. Every row matching CD_ID and
                ' NR_PARCELA gets the same X_BAIXAR value, so all copies agree with the table. For
                ' example, if rows 2 and 5 both hold CD_ID 10 with parcel 1, ticking row 2 also
                ' sets row 5 to 1.
                For intLinha As Integer = 0 To dgv_Contas_AReceber.RowCount - 1
                    'TRECHO RESPONSÁVEL POR ATUALIZAR OS CHECKBOX'S APONTANDO QUAIS TÍTULOS SE APLICA A BAIXA DO datagridview principal
                    If dgv_Contas_AReceber.Rows(intLinha).Cells("CD_ID").Value = dgv_Contas_AReceber.CurrentRow.Cells("CD_ID").Value And dgv_Contas_AReceber.Rows(intLinha).Cells("NR_PARCELA").Value = dgv_Contas_AReceber.CurrentRow.Cells("NR_PARCELA").Value Then
                        dgv_Contas_AReceber.Rows(intLinha).Cells("X_BAIXAR").Value = IIf(Checked = True, 1, 0)
                    End If
                Next

            End If

            'TRECHO RESPONSÁVEL POR ATUALIZAR OS LABELS DE SOMATÓRIA
            Dim Rs_Somatoria_Selecao As New ADODB.Recordset
            Dim Sql As String = String.Empty

            With Rs_Somatoria_Selecao
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor is what gives the ADO RecordCount a real count, and the
                ' check below depends on it.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Only this user's rows are summed. ISNULL turns the sums of an empty selection
                ' into 0, so the labels drop to zero after the last title is removed.
                Sql = "  SELECT ISNULL(SUM(VL_JURO), 0) AS VL_JURO, ISNULL(SUM(VL_MULTA), 0) AS VL_MULTA, ISNULL(SUM(VL_RECEBIDO), 0) AS VL_RECEBIDO, ISNULL(SUM(VL_DESCONTO), 0) AS VL_DESCONTO, ISNULL(SUM(VL_SALDO), 0) AS VL_SALDO " & _
                      "FROM DBO.TMP_FINANCEIRO_BAIXA_SELECAO " & _
                      "WHERE CD_USUARIO = " & Codigo_Usuario

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                Me.Name,
                                Rs_Somatoria_Selecao,
                                Sql)

                Sql = String.Empty

                ' INÍCIO DA CONSULTA DE TÍTULOS
                If .RecordCount > 0 Then
                    lbl_VlSaldo_Selecionado.Text = .Fields("VL_SALDO").Value
                    lbl_VlJuros_Selecionado.Text = .Fields("VL_JURO").Value
                    lbl_VlMulta_Selecionado.Text = .Fields("VL_MULTA").Value
                    ' The total label is balance plus interest plus fine. For example, saldo 100,
                    ' juros 2.5 and multa 2 show 104.5, while the other three labels show their
                    ' own sums unchanged.
                    lbl_VlSaldo_Total_Selecionado.Text = (CDbl(.Fields("VL_SALDO").Value) + (CDbl(.Fields("VL_JURO").Value) + CDbl(.Fields("VL_MULTA").Value)))
                End If

                ' FIM DA CONSULTA DE TÍTULOS
                .Close()

            End With

            Rs_Somatoria_Selecao = Nothing

            Formata_Campos()

        Catch ex As Exception
            ' Every handler in this form catches its own exceptions and reports the message
            ' together with the handler name and the form name.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Appends an unnamed input parameter of size 0. With unnamed parameters, the order of calls
    ''' alone decides which ? each value fills.
    ''' </summary>
    Private Sub Adicionar_Parametro(Cmd As ADODB.Command, Tipo As ADODB.DataTypeEnum, Valor As Object)
        Cmd.Parameters.Append(Cmd.CreateParameter("", Tipo, ADODB.ParameterDirectionEnum.adParamInput, 0, Valor))
    End Sub

    ''' <summary>
    ''' Deletes the selection row of the current grid row's installment for this user. If no such
    ''' row exists, nothing is deleted, so unticking a title that was never stored has no effect.
    ''' </summary>
    Private Sub Remover_Titulo_Selecao()
        Dim Cmd_Remover As New ADODB.Command
        Cmd_Remover.ActiveConnection = ConexaoBd.CnBanco
        Cmd_Remover.CommandType = ADODB.CommandTypeEnum.adCmdText
        Cmd_Remover.CommandText = " DELETE FROM DBO.TMP_FINANCEIRO_BAIXA_SELECAO WHERE (CD_ID_PARCELA = ? AND NR_PARCELA = ? AND CD_USUARIO = ?) "
        Adicionar_Parametro(Cmd_Remover, ADODB.DataTypeEnum.adBigInt, CLng(dgv_Contas_AReceber.CurrentRow.Cells("CD_ID").Value))
        Adicionar_Parametro(Cmd_Remover, ADODB.DataTypeEnum.adBigInt, CLng(dgv_Contas_AReceber.CurrentRow.Cells("NR_PARCELA").Value))
        Adicionar_Parametro(Cmd_Remover, ADODB.DataTypeEnum.adBigInt, Codigo_Usuario)
        Cmd_Remover.Execute()
    End Sub

    ''' <summary>
    ''' Marks overdue rows by coloring the whole row, not just the delay cell.
    ''' </summary>
    Private Sub dgv_Contas_AReceber_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgv_Contas_AReceber.CellFormatting
        Try

            'TRECHO RESPONSÁVEL POR FORMATAR DE ACORDO COM AS COLUNAS(DATAGRIDVIEW DE TÍTULOS DISPONÍVEIS)

            If dgv_Contas_AReceber.Columns(e.ColumnIndex).Name = "NR_ATRASO_CR" Then
                ' Null and non-numeric values are skipped, so comparing the string value with 0
                ' through VB conversion does not throw. Any delay above zero turns the row
                ' MistyRose.
                If e.Value IsNot Nothing Then
                    If IsNumeric(e.Value.ToString()) Then
                        If e.Value.ToString() > 0 Then
                            dgv_Contas_AReceber.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.MistyRose
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Needs the grid to have rows, because the current row supplies the client name, due date and
    ''' fallback values.
    ''' </summary>
    Private Sub dgv_Contas_AReceber_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Contas_AReceber.DoubleClick
        'FUNÇÃO RESPONSÁVEL POR SELECIONAR OS TÍTULOS NOS CONTAS A RECEBER E INSERIR NAS TABELAS AUXILIARES PARA COMPOR A BAIXA FINANCEIRA
        Try
            If dgv_Contas_AReceber.RowCount <= 0 Then
                Exit Sub
            End If

            ' A new list replaces the previous one, so each double click rebuilds the TEF titles
            ' only from the current selection.
            Variaveis.Lista_Pagamento_TEF_Avulso = New List(Of Titulos_Baixa_TEF_Avulso)

            ' The totals start as empty strings. If the selection is empty they stay empty, the
            ' IsNumeric checks below fail, and the current row's values are used instead.
            Dim Cod_Lancamento As String = ""
            Dim Id As String = ""
            Dim Valor_Pagamento As String = ""
            Dim Saldo As String = ""
            Dim Juros As String = ""

            frm_Pagamento_Avuslo_TEF.lbl_Cliente.Text = dgv_Contas_AReceber.CurrentRow.Cells("DS_CLIENTE").Value
            frm_Pagamento_Avuslo_TEF.lbl_DtVencimento.Text = dgv_Contas_AReceber.CurrentRow.Cells("DT_VENCIMENTO").Value


            Dim Rs_Titulos_Selecionados As New ADODB.Recordset
            Dim Sql As String = String.Empty

            With Rs_Titulos_Selecionados
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Sql = "  SELECT * FROM DBO.TMP_FINANCEIRO_BAIXA_SELECAO WHERE CD_USUARIO = " & Codigo_Usuario

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                Me.Name,
                                Rs_Titulos_Selecionados,
                                Sql)

                Sql = String.Empty

                ' INÍCIO DA CONSULTA DE TÍTULOS
                If .RecordCount > 0 Then
                    ' Seeding the totals with "0" marks that the selection had rows, so the
                    ' fallbacks below are skipped.
                    Valor_Pagamento = "0"
                    Saldo = "0"
                    Juros = "0"
                    While Not .EOF
                        ' Id and Cod_Lancamento become lists ending in a hyphen. For example,
                        ' parcels 10 and 12 with launches 7 and 9 give "10-12-" and "7-9-".
                        If Trim(Id) = "" Then
                            Id = .Fields("CD_ID_PARCELA").Value & "-"
                            Cod_Lancamento = .Fields("CD_LANCAMENTO").Value & "-"
                        Else
                            Id = Id & .Fields("CD_ID_PARCELA").Value & "-"   'VARIÁVEL RESPONSÁVEL POR RECEBER O ID DO CONTAS A RECEBER
                            Cod_Lancamento = Cod_Lancamento & .Fields("CD_LANCAMENTO").Value & "-"
                        End If

                        ' For each row, the payment adds saldo, juro and multa, Juros adds juro
                        ' and multa, and Saldo adds the balance. For example, rows (100, 2, 1) and
                        ' (50, 0, 0) give payment 153, juros 3 and saldo 150. Each TEF list entry
                        ' carries the parcel id and the same three per-row amounts as strings.
                        Valor_Pagamento = CDbl(Valor_Pagamento) + CDbl(.Fields("VL_SALDO").Value) + CDbl(.Fields("VL_JURO").Value) + CDbl(.Fields("VL_MULTA").Value)
                        Juros = CDbl(Juros) + CDbl(.Fields("VL_JURO").Value) + CDbl(.Fields("VL_MULTA").Value)
                        Saldo = CDbl(Saldo) + CDbl(.Fields("VL_SALDO").Value)

                        'Atualiza a Lista de Pagamentos Para TEF Avulso
                        Lista_Pagamento_TEF_Avulso.Add(New Titulos_Baixa_TEF_Avulso(CStr(.Fields("CD_ID_PARCELA").Value), CStr(CDbl(.Fields("VL_SALDO").Value) + CDbl(.Fields("VL_JURO").Value) + CDbl(.Fields("VL_MULTA").Value)), CStr(CDbl(.Fields("VL_JURO").Value) + CDbl(.Fields("VL_MULTA").Value)), CStr(CDbl(.Fields("VL_SALDO").Value))))

                        .MoveNext()
                    End While


                End If
                .Close()

                ' FIM DA CONSULTA DE TÍTULOS
            End With

            Rs_Titulos_Selecionados = Nothing

            ' With an empty selection, Id comes from the current row's CD_ID. In that case
            ' Cod_Lancamento stays empty and the TEF list has no entries.
            If Trim(Id) = "" Then
                Id = dgv_Contas_AReceber.CurrentRow.Cells("CD_ID").Value & "-"
            End If

            If Not IsNumeric(Valor_Pagamento) Then
                ' The grid cells are added as Objects, which relies on VB late binding to sum them
                ' as numbers.
                Valor_Pagamento = (dgv_Contas_AReceber.CurrentRow.Cells("VL_SALDO").Value + dgv_Contas_AReceber.CurrentRow.Cells("VL_JUROS_MENSAL").Value + dgv_Contas_AReceber.CurrentRow.Cells("VL_MULTA_MENSAL").Value)
            End If

            If Not IsNumeric(Juros) Then
                Juros = (dgv_Contas_AReceber.CurrentRow.Cells("VL_JUROS_MENSAL").Value + dgv_Contas_AReceber.CurrentRow.Cells("VL_MULTA_MENSAL").Value)
            End If

            If Not IsNumeric(Saldo) Then
                Saldo = dgv_Contas_AReceber.CurrentRow.Cells("VL_SALDO").Value
            End If

            ' Values are written into the payment form's controls before this form closes. The
            ' payment form's fields therefore have to be filled before Close runs.
            frm_Pagamento_Avuslo_TEF.lbl_Cod_Lancamento.Text = Cod_Lancamento
            frm_Pagamento_Avuslo_TEF.lbl_ID.Text = Id
            frm_Pagamento_Avuslo_TEF.txt_VlPagamento.Text = Valor_Pagamento
            frm_Pagamento_Avuslo_TEF.txt_VlJuros.Text = Juros
            frm_Pagamento_Avuslo_TEF.txt_VlSaldo.Text = Saldo

            Formata_Campos()
            ' Closing this form after filling the payment form ends the search once a title set
            ' has been chosen.
            Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "Procedimentos dos Botões"
    ''' <summary>
    ''' Restores the session's company and branch codes and looks up their descriptions for the
    ''' labels.
    ''' </summary>
    Private Sub btn_Limpar_Click(sender As Object, e As EventArgs) Handles btn_Limpar.Click
        Try
            Call Type_Cast(Me)
            Call Formata_Campos()

            'TRECHO RESPONSÁVEL POR LIMPAR OS PARÂMETROS INICIAIS DO RELATÓRIO
            ed_Empresa.Text = Codigo_Empresa
            ed_Filial.Text = Codigo_Filial
            ' The lookups run only for numeric codes, because the codes are concatenated into the
            ' WHERE filter. The branch lookup runs only when the company is also numeric, since a
            ' branch is filtered together with CD_EMPRESA.
            If IsNumeric(ed_Empresa.Text) Then
                lbl_Empresa.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & ed_Empresa.Text, "", "", False)
                If IsNumeric(ed_Filial.Text) Then
                    lbl_Filial.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & ed_Filial.Text & " AND CD_EMPRESA = " & ed_Empresa.Text, "", "", False)
                End If
            End If

            Habilita_Campo(1, Me)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

 
#End Region

#Region "Procedimentos do Campo Conta"
    ''' <summary>
    ''' Routes focus changes for the account field to the shared focus helpers, which receive a hint
    ''' text on entry.
    ''' </summary>
    Private Sub txt_Conta_Corrente_GotFocus(sender As Object, e As EventArgs) Handles txt_Conta_Corrente.GotFocus
        Call ComFocus(txt_Conta_Corrente, "Código Da Conta Corrente.", 0)
    End Sub

    Private Sub txt_Conta_Corrente_LostFocus(sender As Object, e As EventArgs) Handles txt_Conta_Corrente.LostFocus
        Call SemFocus(txt_Conta_Corrente, 1)
    End Sub

    Private Sub txt_Conta_Corrente_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Conta_Corrente.KeyDown
        Try
            ' Pressing the key held in Cd_Campo_Pesq opens the account search the same way as
            ' clicking its button.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Conta_Corrente_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Conta_Corrente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Conta_Corrente.KeyPress
        ' Each typed character is passed by code to Numeros, and the returned code replaces it.
        ' Filtering works by substituting the character rather than by setting Handled.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
#End Region


End Class

' Manages the item grid of the counter quote form. Double-clicking a row loads that item back into
' the entry fields. Clicking the cancel column flags a product or service as cancelled, then
' recalculates taxes, totals and the payment-method discount. Helpers renumber the user's
' temporary import rows and read the customer's or branch's state for a quote. All database work
' runs on the shared CnBanco connection with SQL built by concatenation, and errors are passed to
' Trata_Erros rather than rethrown.
Imports ADODB

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Takes the current row's item number and product code, calls Localizar_Itens, then reselects
    ''' the row and restores the scroll position saved before the call.
    ''' </summary>
    Private Sub dgv_Detalhamento_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try
            With dgv_Detalhamento
                ' Read before the empty-grid check, so it can be restored after Localizar_Itens
                ' repopulates the view.
                iTopRow = .FirstDisplayedScrollingRowIndex
                If dgv_Detalhamento.RowCount <= 0 Then Exit Sub
                Linha_Atual = dgv_Detalhamento.CurrentRow.Index
                CODIGO_PESQUISADO = dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value
                txt_Produto.Text = dgv_Detalhamento.CurrentRow.Cells("CD_MATERIAL").Value
                Linha_Atual = dgv_Detalhamento.CurrentRow.Index
                Localizar_Itens()
                dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
                .FirstDisplayedScrollingRowIndex = iTopRow
            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels the clicked row only when not in edit mode, the grid has rows, and neither a
    ''' non-fiscal nor a fiscal document was printed for the quote. Clicks on any other column exit
    ''' at the Else below and leave the "Cancelando Dados" status text showing.
    ''' </summary>
    Private Sub dgv_Detalhamento_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Detalhamento.CellContentClick
        Try
            If btn_Editar.Enabled = True Then Exit Sub
            If dgv_Detalhamento.RowCount <= 0 Then Exit Sub
            frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
            Application.DoEvents()
            If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, Me.lbl_Cod.Text, True) = True Then Exit Sub
            If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, Me.lbl_Cod.Text, True) = True Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Cancelando Dados."
            Application.DoEvents()
            With dgv_Detalhamento
                If .Columns(e.ColumnIndex).Name = "BTN_EXCLUIR_PRODUTO" And CDbl(ed_Status.Text) <> 2 Then
                    ' A False X_SERVICO lookup for the row's material takes the product path. Any
                    ' other result cancels the row in the services table instead.
                    If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_SERVICO", "TBL_MATERIAIS", "CD_MATERIAL = " & dgv_Detalhamento.CurrentRow.Cells("CD_MATERIAL").Value, "", "", False) = False Then
                        If MsgBox("Confirma Cancelamento do Item " & dgv_Detalhamento.CurrentRow.Cells(2).Value & " ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
                        If IsNumeric(lbl_Cod.Text) Then
                            ' Before a product is cancelled, the item's and header's discounts are
                            ' zeroed and the header hash is rewritten. This step runs only when
                            ' the quote code is numeric, so the discount can be reapplied from the
                            ' new total further down.
                            CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_ITENS SET VL_DESCONTO = 0, PR_DESCONTO = 0 WHERE CD_ORCAMENTO = " & lbl_Cod.Text & " AND CD_MATERIAL = " & dgv_Detalhamento.CurrentRow.Cells("CD_MATERIAL").Value & " AND CD_ITEM = " & dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value)
                            Call Atualiza_Registro_D4(lbl_Cod.Text, dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value, "ORCAMENTO_ITEM", True, 1)
                            txt_VlDesconto.Text = "0,00"
                            txt_PrDesconto.Text = "0,00"
                            CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET VL_DESCONTO = 0, PR_DESCONTO = 0 WHERE CD_ORCAMENTO = " & lbl_Cod.Text)
                            GravarMD5(String.Format("CD_ORCAMENTO = {0}", lbl_Cod.Text), "TBL_ORCAMENTOS", "")
                            txt_VlDesconto.Text = "0,00"
                            txt_PrDesconto.Text = "0,00"
                            TbCabecalho.Requery()
                        End If
                        frm_Principal.st_Status.Text = "Aguarde... Cancelando Produto do Orçamento."
                        Application.DoEvents()
                        ' Cancellation only sets X_CANCELADO = 1. The row stays in the table and
                        ' is matched by CD_ITEM, which is grid column 0.
                        CnBanco.Execute("UPDATE TBL_ORCAMENTOS_ITENS SET X_CANCELADO = 1" & " WHERE (CD_ORCAMENTO = " & lbl_Cod.Text & ") AND (CD_ITEM = " & .CurrentRow.Cells(0).Value & ")")
                        Call Atualiza_Registro_D4(txt_Codigo.Text, .CurrentRow.Cells(0).Value, "ORCAMENTO_ITEM", True, 2)

                    Else
                        If MsgBox("Confirma Cancelar Produto " & dgv_Detalhamento.CurrentRow.Cells(2).Value & " ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
                        frm_Principal.st_Status.Text = "Aguarde... Cancelando Serviço do Orçamento."
                        Application.DoEvents()
                        CnBanco.Execute("UPDATE TBL_ORCAMENTOS_SERVICOS SET X_CANCELADO = 1" & " WHERE (CD_ORCAMENTO = " & lbl_Cod.Text & ") AND (CD_ITEM = " & .CurrentRow.Cells(0).Value & ")")
                        Call Atualiza_Registro_D4(lbl_Cod.Text, .CurrentRow.Cells(0).Value, "ORCAMENTO_SERVICO", True, 2)
                    End If
                    ' Moves the restored selection one row up. If the selection was row 0 it
                    ' becomes -1, and Carrega_Grid_Itens then skips restoring the selection.
                    Linha_Atual = Linha_Atual - 1
                    Atualiza_Item()
                    ' The header, item and service hashes are all rewritten after either path,
                    ' because both the header and one of the detail tables changed.
                    GravarMD5(String.Format("CD_ORCAMENTO = {0}", lbl_Cod.Text), "TBL_ORCAMENTOS", "")
                    GravarMD5(String.Format("CD_ORCAMENTO = {0}", lbl_Cod.Text), "TBL_ORCAMENTOS_ITENS", "")
                    GravarMD5(String.Format("CD_ORCAMENTO = {0}", lbl_Cod.Text), "TBL_ORCAMENTOS_SERVICOS", "")
                Else
                    Exit Sub
                End If
            End With
            ' Taxes, grid and totals are refreshed first because the payment-method discount below
            ' is computed from the new ed_VlProdutos.
            Verifica_Regra_Impostos(Me, lbl_Cod.Text, 5)
            Call Carrega_Grid_Itens()
            Call Carrega_Totais_NF()
            If X_Usa_Desconto_Valor = True Then
                Dim X_Desconto_Valor As String
                X_Desconto_Valor = Get_Desconto_Valor_Forma_Pagamento(Me, txt_FrPagto.Text, ed_VlProdutos.Text)
                If CDbl(X_Desconto_Valor) > 0 Then
                    ' The discount is the percentage applied to the products value. For example,
                    ' 200 at 5 gives 10. The comma is replaced with a dot so SQL reads the
                    ' decimal, and taxes and totals are then recomputed with the new discount.
                    txt_VlDesconto.Text = ed_VlProdutos.Text * (CDbl(X_Desconto_Valor) / 100)
                    CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET VL_DESCONTO = " & Replace(txt_VlDesconto.Text, ",", ".") & " WHERE CD_ORCAMENTO = " & lbl_Cod.Text)
                    GravarMD5(String.Format("CD_ORCAMENTO = {0}", lbl_Cod.Text), "TBL_ORCAMENTOS", "")
                    Call Verifica_Regra_Impostos(Me, lbl_Cod.Text, 5)
                    Call Carrega_Totais_NF()
                End If
            End If
            Call Novo_Itens(2)
            If txt_Produto.Enabled Then txt_Produto.Focus()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Renumbers CD_ITEM of the current user's temporary import rows as 1..n, keeping their
    ''' existing CD_ITEM order. For example, items 3, 7 and 9 become 1, 2 and 3. Each row gets its
    ''' own UPDATE keyed on CD_ID, while the read-only recordset is only iterated. CODIGO_PESQUISADO
    ''' is reset to 0.
    ''' </summary>
    Private Sub Ajusta_NrItens()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Ajustando Itens."
            Application.DoEvents()
            Dim rs As ADODB.Recordset
            Dim Sql As String
            rs = New ADODB.Recordset
            With rs
                .ActiveConnection = CnBanco
                ' The client-side cursor gives a real RecordCount for the check below.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Sql = "SELECT * FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE (CD_USUARIO = " & Codigo_Usuario & ") ORDER BY CD_ITEM"
                .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                CODIGO_PESQUISADO = 0
                Sql = String.Empty
                If .RecordCount > 0 Then
                    .MoveFirst()
                    Dim X_item As Int64 = 1
                    Do Until .EOF
                        CnBanco.Execute("UPDATE DBO.TMP_IMPORTAR_LANCAMENTOS SET CD_ITEM = " & X_item & " WHERE CD_ID = " & .Fields("CD_ID").Value)
                        X_item = X_item + 1
                        .MoveNext()
                    Loop
                End If
                rs.Close()
                rs = Nothing
            End With
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the quote customer's DS_UF from the view. It returns an empty string when no row is
    ''' found, the value is null, or an error is caught.
    ''' </summary>
    Private Function Busca_UF_Cliente_Orcamentos(Cd_Lancamento As Long) As String
        Try
            Dim RsTabela As ADODB.Recordset
            Dim Sql As String = ""
            Dim ComandoSql As String = ""
            RsTabela = New ADODB.Recordset
            With RsTabela
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Sql = "SELECT DS_UF FROM DBO.SEL_PESQUISA_UF_CLIENTE_ORCAMENTOS WHERE (CD_ORCAMENTO = " & Cd_Lancamento & ")"
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RsTabela, Sql)
                Sql = String.Empty
                ' Both the EOF and the DBNull checks guard the read, so a missing state yields an
                ' empty string rather than an exception.
                If Not .EOF AndAlso Not IsDBNull(.Fields("DS_UF").Value) Then
                    ComandoSql = .Fields("DS_UF").Value
                End If
                .Close()
                RsTabela = Nothing
                Return ComandoSql
            End With
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same lookup for the quote's branch, but the field is read without an EOF or null guard. No
    ''' row or a null DS_UF raises an exception, which is reported through Trata_Erros, and "" is
    ''' returned.
    ''' </summary>
    Private Function Busca_UF_Filial_Orcamentos(Cd_Lancamento As Long) As String
        Try
            Dim RsTabela As ADODB.Recordset
            Dim Sql As String = ""
            Dim ComandoSql As String = ""
            RsTabela = New ADODB.Recordset
            With RsTabela
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Sql = "SELECT DS_UF FROM DBO.SEL_PESQUISA_UF_FILIAL_ORCAMENTOS WHERE (CD_ORCAMENTO = " & Cd_Lancamento & ")"
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RsTabela, Sql)
                Sql = String.Empty
                ComandoSql = .Fields("DS_UF").Value
                .Close()
                RsTabela = Nothing
                Return ComandoSql
            End With
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
            Return ""
        End Try
    End Function

End Class

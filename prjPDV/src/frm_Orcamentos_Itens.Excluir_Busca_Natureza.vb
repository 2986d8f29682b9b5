' Handles two actions on a quote's item grid: cancelling the selected item and finding the nature
' code that applies to the product being entered. Excluir checks several guards first: the DAV
' must not be printed, the delete button must be enabled and the quote must not be expired. It
' then soft-cancels the saved item, zeroes the quote discount, and refreshes totals, tax rules and
' MD5 marks in a fixed order. Busca_Natureza tries four sources in turn (product per company,
' product, subgroup, branch) and returns the first numeric code it finds. At each source, whether
' the branch and the quote's client share a state picks the same-state or other-state column.
Imports ADODB

Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cancels the item loaded in the editor, or only discards the entry when the editor holds an
    ''' unsaved one. Any exception is routed to Trata_Erros, so callers never see it.
    ''' </summary>
    Private Sub Excluir()
        Try
            ' This guard runs before any other, so a quote already printed as a DAV cannot be
            ' changed through this path even when the button is enabled.
            If Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Val(ed_Orcamento.Text), "", "", False) = True Then
                MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' The button state is checked here as well as in the UI, so a call from a shortcut or
            ' other code cannot bypass a disabled button.
            If btn_Excluir.Enabled = False Then Exit Sub
            If Funcoes.Get_Lancamento_Vencido(frm_Orcamentos.txt_DtVencimento.Text, Me, True, False) = True Then Exit Sub

            st_Status.Text = "Aguarde... Cancelando Dados."
            ' DoEvents lets the status bar repaint before the database work blocks the UI thread.
            Application.DoEvents()

            ' A numeric lbl_ID means the editor shows an item that already exists in the database.
            ' Otherwise the user is only abandoning an unsaved entry, and nothing is written apart
            ' from the totals and MD5 steps below.
            If IsNumeric(lbl_ID.Text) = True Then

                ' An item that is already cancelled is reloaded through Localizar, using ed_Item
                ' as the search key, so the editor shows its stored state and nothing is written.
                If dgv_Detalhamento.CurrentRow.Cells("Cancelado").Value = "Sim" Then
                    MsgBox("Item já está cancelado!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Codigo_Pesquisado = ed_Item.Text
                    Localizar()
                    Exit Sub
                End If

                ' DefaultButton2 makes "No" the default answer, so pressing Enter does not cancel
                ' the item.
                If MsgBox("Confirma Cancelamento do Item : " & lbl_Produto.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

                Call Loading_Inicia()

                ' Zera os Valores de Desconto
                CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET VL_DESCONTO = 0, PR_DESCONTO = 0 WHERE CD_ORCAMENTO = " & Val(ed_Orcamento.Text))
                ' The discount is cleared in the database first and then re-signed with GravarMD5,
                ' so the stored hash matches the changed row.
                Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", Val(ed_Orcamento.Text)), "TBL_ORCAMENTOS", "")

                ' The quote form's discount box is reset to match the zeroed database value, using
                ' the comma decimal format.
                frm_Orcamentos.txt_VlDesconto.Text = "0,00"

                ' The item is flagged with X_CANCELADO = 1 instead of being deleted, and the same
                ' flag is written to the log table so both stay consistent.
                CnBanco.Execute("UPDATE TBL_ORCAMENTOS_ITENS SET X_CANCELADO = 1 WHERE (CD_ORCAMENTO = " & Val(ed_Orcamento.Text) & ") AND (CD_ITEM = " & Val(ed_Item.Text) & ")")
                CnBanco.Execute("UPDATE TBL_ORCAMENTOS_ITENS_LOG SET X_CANCELADO = 1 WHERE (CD_ORCAMENTO = " & Val(ed_Orcamento.Text) & ") AND (CD_ITEM = " & Val(ed_Item.Text) & ")")
                Call Atualiza_Registro_D4(ed_Orcamento.Text, ed_Item.Text, "ORCAMENTO_ITEM", True, 2)
                ' Linha_Atual drops by one because the cancelled row no longer counts as an active
                ' line.
                Linha_Atual -= 1

                Atualiza_Item()
                ' Tax rules are re-evaluated after the item state changes, because the set of
                ' active items has changed.
                Verifica_Regra_Impostos(Me, ed_Orcamento.Text, 5)
            Else
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
            End If
            ' Totals are reloaded in both branches, after any cancellation has been written.
            Call Carrega_Totais_Itens()

            ' Novo(2) clears the editor for the next entry. The argument selects a mode whose
            ' meaning is defined in Novo.
            Novo(2)

            'Marca registro(s) como Alterado.
            Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", Val(ed_Orcamento.Text)), "TBL_ORCAMENTOS", "")
            ' Both the quote header and its items are re-hashed, since the cancellation changed
            ' rows in both tables.
            Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", Val(ed_Orcamento.Text)), "TBL_ORCAMENTOS_ITENS", "")

            If txt_Produto.Enabled = True Then txt_Produto.Focus()

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            ' The error message gets the method name appended, so the log shows which event
            ' failed.
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the nature code as a string, or "" when the product code is not numeric or no level
    ''' yields a numeric value.
    ''' </summary>
    Private Function Busca_Natureza() As String
        Try
            Dim Codigo_Produto As String = txt_Produto.Text
            ' For a non-numeric product code, every query is skipped and the function returns "".
            If IsNumeric(Codigo_Produto) = True Then

                Dim Sql As String = ""
                Dim Retorno_Natureza As String = ""

                '-- 1 -- Primeiro busca parametros atrelado ao Produto/Filial no Cadastro de Produto.
                Dim Rst_Params_Filial As New ADODB.Recordset
                With Rst_Params_Filial
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    Sql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_MATERIAIS_CME_EMPRESA WHERE CD_MATERIAL = " & Codigo_Produto & " AND CD_EMPRESA = " & Codigo_Empresa
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Rst_Params_Filial, Sql)
                    Sql = ""
                    If .RecordCount > 0 Then
                        ' The same check decides the column at each of the four levels. For
                        ' example, if it returns True and CD_CME_DUF is 5102, the result is
                        ' "5102". If it returns False, CD_CME_FUF is used instead.
                        If Verifica_UF_Filial_Entidade(Codigo_Filial, frm_Orcamentos.txt_Cliente.Text) = True Then 'Mesmo Estado
                            If IsNumeric(.Fields("CD_CME_DUF").Value) = True Then
                                Retorno_Natureza = .Fields("CD_CME_DUF").Value
                            End If
                        Else 'Estado Diferentes
                            If IsNumeric(.Fields("CD_CME_FUF").Value) = True Then
                                Retorno_Natureza = .Fields("CD_CME_FUF").Value
                            End If
                        End If
                    End If

                    .Close()
                    Rst_Params_Filial = Nothing
                End With

                ' Only a numeric value stops the search. A null or non-numeric field leaves
                ' Retorno_Natureza empty, and the next level is tried.
                If IsNumeric(Retorno_Natureza) = True Then
                    Return Retorno_Natureza
                End If

                '-- 2 -- Caso não exista parametros para a natureza no Cadastro de Produto/Filial. Busca no Cadastro de Produto.
                Dim Rst_Params_Produto As New ADODB.Recordset
                frm_Principal.st_Status.Text = "Aguarde... Buscando Natureza Estoque Cadastro Produto."
                Application.DoEvents()
                With Rst_Params_Produto
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' A State of 1 means the recordset is open. It is closed so that
                    ' Abrir_RecordSet can open it again.
                    If .State = 1 Then
                        .Close()
                    End If

                    Sql = "SELECT CD_CME_DUF, CD_CME_FUF FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = " & Codigo_Produto & ""
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Rst_Params_Produto, Sql)
                    Sql = ""
                    If .RecordCount > 0 Then
                        If Verifica_UF_Filial_Entidade(Codigo_Filial, frm_Orcamentos.txt_Cliente.Text) = True Then 'Mesmo Estado
                            If IsNumeric(.Fields("CD_CME_DUF").Value) = True Then
                                Retorno_Natureza = .Fields("CD_CME_DUF").Value
                            End If
                        Else 'Estado Diferentes
                            If IsNumeric(.Fields("CD_CME_FUF").Value) = True Then
                                Retorno_Natureza = .Fields("CD_CME_FUF").Value
                            End If
                        End If
                    End If

                    .Close()
                    Rst_Params_Produto = Nothing
                End With

                If IsNumeric(Retorno_Natureza) = True Then
                    Return Retorno_Natureza
                End If

                '-- 3 -- Caso não existe parametros no Cadastro de Produto. Busca no Cadastro de SubGrupo.
                frm_Principal.st_Status.Text = "Aguarde... Buscando Natureza Estoque SubGrupo."
                Application.DoEvents()
                Dim Rst_Params_SubGrupo As New ADODB.Recordset
                With Rst_Params_SubGrupo
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    If .State = 1 Then
                        .Close()
                    End If

                    ' The subgroup level reaches the codes through the product's CD_SUBGRUPO. A
                    ' product with no matching subgroup returns no rows, so this level is skipped.
                    Sql = "SELECT dbo.TBL_MATERIAIS.CD_MATERIAL, dbo.TBL_MATERIAIS_SUBGRUPO.CD_CME_DUF, dbo.TBL_MATERIAIS_SUBGRUPO.CD_CME_FUF FROM dbo.TBL_MATERIAIS INNER JOIN dbo.TBL_MATERIAIS_SUBGRUPO ON dbo.TBL_MATERIAIS.CD_SUBGRUPO = dbo.TBL_MATERIAIS_SUBGRUPO.CD_SUBGRUPO WHERE dbo.TBL_MATERIAIS.CD_MATERIAL = " & Codigo_Produto & ""
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Rst_Params_SubGrupo, Sql)
                    Sql = ""
                    If .RecordCount > 0 Then
                        If Verifica_UF_Filial_Entidade(Codigo_Filial, frm_Orcamentos.txt_Cliente.Text) = True Then 'Mesmo Estado
                            If IsNumeric(.Fields("CD_CME_DUF").Value) = True Then
                                Retorno_Natureza = .Fields("CD_CME_DUF").Value
                            End If
                        Else 'Estado Diferentes
                            If IsNumeric(.Fields("CD_CME_FUF").Value) = True Then
                                Retorno_Natureza = .Fields("CD_CME_FUF").Value
                            End If
                        End If
                    End If

                    .Close()
                    Rst_Params_SubGrupo = Nothing
                End With

                If IsNumeric(Retorno_Natureza) = True Then
                    Return Retorno_Natureza
                End If

                ' -- 4 -- Caso não existe parametros no Cadastro de Produto/Subgrupo. Busca no Cadastro de Filial.
                frm_Principal.st_Status.Text = "Aguarde... Buscando Natureza Estoque Filial."
                Application.DoEvents()
                Dim Rst_Params_Empresa As New ADODB.Recordset
                With Rst_Params_Empresa
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    If .State = 1 Then
                        .Close()
                    End If

                    ' The last level filters by Codigo_Filial only and ignores the product, so it
                    ' acts as a branch-wide default.
                    Sql = "SELECT CD_CME_DUF, CD_CME_FUF FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & Codigo_Filial & ""
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Rst_Params_Empresa, Sql)
                    Sql = ""
                    If .RecordCount > 0 Then
                        If Verifica_UF_Filial_Entidade(Codigo_Filial, frm_Orcamentos.txt_Cliente.Text) = True Then 'Mesmo Estado
                            If IsNumeric(.Fields("CD_CME_DUF").Value) = True Then
                                Retorno_Natureza = .Fields("CD_CME_DUF").Value
                            End If
                        Else 'Estado Diferentes
                            If IsNumeric(.Fields("CD_CME_FUF").Value) = True Then
                                Retorno_Natureza = .Fields("CD_CME_FUF").Value
                            End If
                        End If
                    End If

                    .Close()
                    Rst_Params_Empresa = Nothing
                End With

                If IsNumeric(Retorno_Natureza) = True Then
                    Return Retorno_Natureza
                End If
            End If

            ' This line is reached only when all four levels fail to give a numeric code, or when
            ' the product code is not numeric.
            Return ""
        Catch ex As Exception
            ' Any failure is passed on to the caller, so it is not mistaken for "not found".
            Throw
        End Try
    End Function

End Class

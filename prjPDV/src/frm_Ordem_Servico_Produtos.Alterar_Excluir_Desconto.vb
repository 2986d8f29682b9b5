' Handles changing and cancelling items of a service order, and checking their discount
' percentage, inside this form. Alterar and Excluir first stop when the order's row in
' TBL_ORDEM_SERVICO carries a printed flag; Excluir then marks the current item as cancelled
' instead of deleting it, recomputes totals and resets the form.
' Validar_Desconto_Maximo_Saidas_Usuario calls Get_lbl_Desconto_Condicao_Especial to fill
' lbl_Desconto_especial, then weighs txt_PrDesconto against that value and the user's maximum,
' possibly asking for an authorization. The text in frm_Chamou_Item decides whether the parent
' form's status, payment method and discount value are consulted.
Partial Public Class frm_Ordem_Servico_Produtos
    Inherits System.Windows.Forms.Form

    Private Sub Alterar()
        Try
            ' A True X_IMPRIMIU_DAV for this order blocks editing; Numero_SQL throws on a
            ' non-numeric ed_Ordem, which lands in the Catch.
            If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & Numero_SQL(ed_Ordem.Text), "", "", False) = True Then
                MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If frm_Chamou_Item = "frm_Ordem_Servico" Then
                ' Status "2" (concluded/finalized) is tested only when the parent is
                ' frm_Ordem_Servico.
                If frm_Ordem_Servico.ed_Status.Text = "2" Then
                    MsgBox("Não é Possível Alterar uma Ordem de Serviço Concluída/Finalizada.", vbInformation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            If frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then
            End If

            ' Status "4" (cancelled) is read from frm_Ordem_Servico whatever frm_Chamou_Item
            ' holds.
            If frm_Ordem_Servico.ed_Status.Text = "4" Then
                MsgBox("Não é Possível Alterar uma Ordem de Serviço Cancelado.", vbInformation, My.Application.Info.Title)
                Exit Sub
            End If

            ' With X_PDV set, the flag X_IMPRIMIU_DAV_NAO_FISCAL blocks editing as well.
            If X_PDV Then
                If Busca_Campo_Tabela("", "", "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & Numero_SQL(ed_Ordem.Text), "", "", False) Then
                    MsgBox("DAV Atual já foi Emitido! Impossível Alterar.", vbExclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            ' All guards run before Controla_Botoes, so the form enters edit mode only when every
            ' check has passed.
            If btn_Editar.Enabled = False Then Exit Sub 'Evento de somente pesquisa => não permite que o usuário altere os dados nele.
            If Verifica_Dias_Alterar_Dados(Me, ed_DtCadastro.Text) = False Then Exit Sub
            Controla_Botoes(TytoControleBotao.Alterar)

            If txt_Produto.Enabled = True Then txt_Produto.Focus()

            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Cancelar()
        Try
            ' A numeric lbl_ID means a stored item is loaded, so cancelling reloads it through
            ' Localizar with ed_Item as key and drops unsaved edits; otherwise the form goes to
            ' Type_Cast and the buttons return to the cancelled state.
            If IsNumeric(lbl_ID.Text) Then
                Codigo_Pesquisado = ed_Item.Text
                Localizar()
            Else
                Type_Cast(Me)
                Controla_Botoes(TytoControleBotao.Cancelar)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Excluir()
        Try
            ' Same printed-order guard as in Alterar, applied before anything is cancelled.
            If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & Numero_SQL(ed_Ordem.Text), "", "", False) Then
                MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If btn_Excluir.Enabled = False Then Exit Sub
            st_Status.Text = "Aguarde... Cancelando Dados."
            ' DoEvents lets the status text repaint before the database work starts.
            Application.DoEvents()

            If IsNumeric(lbl_ID.Text) = True Then
                ' The Cancelado cell of the grid's current row is taken as the state of the loaded
                ' item; an item already cancelled is just reloaded.
                If dgv_Detalhamento.CurrentRow.Cells("Cancelado").Value = "Sim" Then
                    MsgBox("Item já está cancelado!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Codigo_Pesquisado = ed_Item.Text
                    Localizar()
                    Exit Sub
                End If

                If MsgBox("Confirma Cancelamento do Item : " + lbl_Produto.Text + "?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub
                Loading_Inicia()
                Dim CmdCancela As New ADODB.Command
                With CmdCancela
                    .ActiveConnection = CnBanco
                    ' The row stays in the table with X_CANCELADO = 1. Each parameter size is the
                    ' text length but at least 1, so item "7" gets size 1 and an empty text still
                    ' gets size 1.
                    .CommandText = "UPDATE TBL_ORDEM_SERVICO_ITENS SET X_CANCELADO = 1 WHERE (CD_ORDEM = ?) AND (CD_ITEM = ?)"
                    .Parameters.Append(.CreateParameter("CD_ORDEM", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(ed_Ordem.Text)), ed_Ordem.Text))
                    .Parameters.Append(.CreateParameter("CD_ITEM", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(ed_Item.Text)), ed_Item.Text))
                    .Execute()
                End With
                CmdCancela = Nothing
                ' Atualiza_Registro_D4 runs only after the UPDATE has executed without an
                ' exception.
                Atualiza_Registro_D4(ed_Ordem.Text, ed_Item.Text, "ORDEM_SERVICO_ITEM", True, TipoAcao.Cancelamento)
                'EXCLUI ITEM
                Linha_Atual -= 1
                Atualiza_Item()

                If X_Gerar_Anotacao_Agenda_Compromisso_Individual_Produto_Data_Entrega = True Then
                    ' Agenda rows tied to this order, material and item are removed; all three
                    ' texts must be numeric for Numero_SQL.
                    Deleta_Dados("TBL_AGENDA_COMPROMISSOS", "(CD_ORDEM_SERVICO = " & Numero_SQL(ed_Ordem.Text) & ") AND (CD_MATERIAL = " & Numero_SQL(txt_Produto.Text) & ") AND (CD_ITEM = " & Numero_SQL(ed_Item.Text) & ")")
                    Atualiza_Item_Agenda()
                End If
            Else
                'EXCLUI CADASTRO
                If MsgBox("Cancelar Cadastro?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub
            End If

            ' Reached after an item cancel or a confirmed record cancel; answering No to either
            ' question exits before totals are recomputed.
            Carrega_Totais_Itens()

            Novo(TytoControleBotao.Cancelar)
            ' The filter uses CD_ORDEM alone, so GravarMD5 covers every item row of the order,
            ' after Novo has reset the form.
            GravarMD5(String.Format("CD_ORDEM = {0}", Numero_SQL(ed_Ordem.Text)), "TBL_ORDEM_SERVICO_ITENS", "")

            If txt_Produto.Enabled = True Then txt_Produto.Focus()
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Get_lbl_Desconto_Condicao_Especial()
        Try
            ' Clearing the label first means every early exit leaves it empty, which
            ' Validar_Desconto_Maximo_Saidas_Usuario treats as no special condition.
            lbl_Desconto_especial.Text = ""
            If IsNumeric(txt_Produto.Text) = False Then Exit Sub
            If IsNumeric(ed_Fornecedor.Text) = False Then Exit Sub

            Dim X_CD_Forma_Pagamento_Principal As String = ""

            ' Only frm_Ordem_Servico supplies a main payment method; for other callers it stays
            ' empty and the second lookup below is skipped.
            If frm_Chamou_Item = "frm_Ordem_Servico" Then
                X_CD_Forma_Pagamento_Principal = frm_Ordem_Servico.txt_FrPagto.Text
            End If

            If frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then
            End If

            Dim X_CD_Forma_Pagamento As String = ""
            ' The entity's general condition (X_GERAL_CONDICAO_ESPECIAL = 1) supplies the payment
            ' method first; only when that yields nothing numeric is a condition for the parent's
            ' payment method searched.
            X_CD_Forma_Pagamento = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "CD_FORMA_PAGAMENTO", "SEL_ENTIDADES_CONDICOES_ESPECIAIS", "CD_ENTIDADE = " & ed_Fornecedor.Text & " AND X_GERAL_CONDICAO_ESPECIAL = 1", "", "", False)
            If IsNumeric(X_CD_Forma_Pagamento) = False And IsNumeric(X_CD_Forma_Pagamento_Principal) Then
                X_CD_Forma_Pagamento = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "CD_FORMA_PAGAMENTO", "TBL_ENTIDADES_CONDICOES_ESPECIAIS", "(CD_ENTIDADE = " & Numero_SQL(ed_Fornecedor.Text) & ") AND (CD_FORMA_PAGAMENTO = " & Numero_SQL(X_CD_Forma_Pagamento_Principal) & ")", "", "", False)
            End If

            ' Without a numeric payment method no discount lookup is made and the label stays
            ' empty.
            If IsNumeric(X_CD_Forma_Pagamento) = False Then Exit Sub

            Dim RsDados As New ADODB.Recordset, strSQL As String

            With RsDados
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Lookup goes from narrow to broad and stops at the first hit: material row, then
                ' subgroup row, then the row with both columns null. Example: product 10 in
                ' subgroup 3 with no row for material 10 tries subgroup 3, then the general row.
                strSQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS WHERE (CD_ENTIDADE = " & ed_Fornecedor.Text & ") AND (CD_FORMA_PAGAMENTO = " & X_CD_Forma_Pagamento & ") AND (CD_MATERIAL = " & txt_Produto.Text & ")"
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, RsDados, strSQL)
                strSQL = String.Empty

                If .RecordCount > 0 Then
                    ' The label is set only on a hit. When no level matches, it stays empty.
                    lbl_Desconto_especial.Text = .Fields("PR_DESCONTO").Value
                Else
                    st_Status.Text = "Aguarde... Pesquisando SubGrupo - Condições Especiais."
                    Application.DoEvents()

                    Dim X_TXT_Cd_SubGrupo As String
                    X_TXT_Cd_SubGrupo = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)
                    If IsNumeric(X_TXT_Cd_SubGrupo) Then
                        ' State 1 is adStateOpen; the recordset must be closed before it is
                        ' reopened with new SQL.
                        If .State = 1 Then .Close()

                        strSQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS WHERE (CD_ENTIDADE = " & ed_Fornecedor.Text & ") AND (CD_FORMA_PAGAMENTO = " & X_CD_Forma_Pagamento & ") AND (CD_SUBGRUPO = " & X_TXT_Cd_SubGrupo & ")"
                        Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, RsDados, strSQL)
                        strSQL = String.Empty
                    End If

                        ' When the subgroup is not numeric the recordset still holds the empty
                        ' material query, so the IsNumeric test sends the flow to the general
                        ' fallback.
                        If IsNumeric(X_TXT_Cd_SubGrupo) AndAlso .RecordCount > 0 Then
                            lbl_Desconto_especial.Text = .Fields("PR_DESCONTO").Value
                        Else
                            'Condição Especial Geral
                            If .State = 1 Then .Close()

                            strSQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS WHERE (CD_ENTIDADE = " & ed_Fornecedor.Text & ") AND (CD_FORMA_PAGAMENTO = " & X_CD_Forma_Pagamento & ")  AND (CD_SUBGRUPO IS NULL AND CD_MATERIAL IS NULL)"
                            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, RsDados, strSQL)

                            If .RecordCount > 0 Then
                                lbl_Desconto_especial.Text = .Fields("PR_DESCONTO").Value
                            End If
                        End If
                End If
                .Close()
                RsDados = Nothing
            End With

            ' Formata_Campos runs only when a lookup was made; early exits skip it.
            Formata_Campos()

            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Public Sub Validar_Desconto_Maximo_Saidas_Usuario()
        ' The label is refreshed first so the comparison uses the current product, entity and
        ' payment method.
        Get_lbl_Desconto_Condicao_Especial()

        If X_Permitir_Desconto_Condicao_Especial_Superior_Usuario = True Then
            If Trim(lbl_Desconto_especial.Text) <> "" Then
                ' With X_Permitir_Desconto_Condicao_Especial_Superior_Usuario set, a discount up
                ' to the special percentage passes without the user limit: special 15 with 12
                ' entered exits here, 20 entered goes on. There is no Try here, so a non-numeric
                ' txt_PrDesconto raises to the caller.
                If CDbl(lbl_Desconto_especial.Text) > 0 And CDbl(txt_PrDesconto.Text) <= CDbl(lbl_Desconto_especial.Text) Then Exit Sub
            End If
        End If

        ' A user maximum of 0 disables the check; with maximum 10 and 12 entered the authorization
        ' question appears.
        If CDbl(Pr_Maximo_Desconto_Usuario) > 0 Then
            If CDbl(txt_PrDesconto.Text) > CDbl(Pr_Maximo_Desconto_Usuario) Then 'Maior que o desconto permitido
                If MsgBox("DESCONTO SUPERIOR AO PERMITIDO PARA O USUÁRIO ATUAL!" + vbCrLf + vbCrLf + "DESEJA AUTORIZAR CRÉDITO/VENDA?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                    ' frm_Chamou tells frm_Autoriza_Credito who called it, and X_Autorizou_Credito
                    ' is read right after Centra_Pesquisa_Sem_Maximizar returns.
                    frm_Chamou = Me.Name & "_Desconto_Maximo"

                    Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                    If X_Autorizou_Credito = False Then
                        ' The outcome is reported only through the error provider on
                        ' txt_PrDesconto; an empty message clears it.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                    Else
                        Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")
                    End If
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' CDec parses with the current culture and the result is written with the invariant culture,
    ''' so "1,5" under a comma-decimal culture becomes "1.5"; non-numeric text throws.
    ''' </summary>
    Private Function Numero_SQL(ByVal Valor As String) As String
        Return CDec(Valor).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' True only when the parent is frm_Ordem_Servico and its txt_VlDesconto is above 0; any other
    ''' caller, or an error after Trata_Erros, gives False.
    ''' </summary>
    Private Function Verifica_Desconto() As Boolean
        Try
            If frm_Chamou_Item = "frm_Ordem_Servico" Then
                If CDbl(frm_Ordem_Servico.txt_VlDesconto.Text) > 0 Then
                    Verifica_Desconto = True
                    Exit Function
                End If
            End If

            Verifica_Desconto = False
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

End Class

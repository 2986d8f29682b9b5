' Runs the service-item editor of a budget: it gates the action buttons by the permission flags in
' TbPermissoes and a mode number, looks up the unit price, and handles the print, edit, undo and
' item-cancel actions. Controla_Botoes is the hub; Alterar calls it with 3, Cancelar with 1 for an
' unsaved record, and mode 4 compares Vetor_Dados_Atual with Vetor_Dados_Anterior to log changes.
' The handlers read state from frm_Orcamentos (client, payment form, currency, status, due date)
' and share Codigo_Pesquisado, Linha_Atual and Ds_Formula_Relatorio with unshown procedures. Every
' procedure routes exceptions to Trata_Erros with its own method name.
Imports ADODB
Partial Public Class frm_Orcamentos_Servicos
    Inherits System.Windows.Forms.Form

#Region "Variáveis Locais"

#End Region

#Region "Procedimentos/Funções"

    ''' <summary>
    ''' Sets the button states from Comando. Case 1 resets for a new item, 3 opens the current item
    ''' for change, and 4 returns to browsing. Any other value, such as 2, matches no case, so only
    ''' Tag and the status text change.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            st_Status.Text = "Aguarde... Configurando Menu."
            ' DoEvents lets the status text paint before the work below runs.
            Application.DoEvents()

            Me.Tag = ""

            ' With none of the three permissions, Comando is ignored and all four edit buttons are
            ' disabled. btn_Cancelar is left as it was.
            If TbPermissoes!X_INCLUIR.Value = False And TbPermissoes!X_EXCLUIR.Value = False And TbPermissoes!X_ALTERAR.Value = False Then
                Habilita_Campo(2, Me)

                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else
                Select Case Comando
                    Case 1
                        If TbPermissoes!X_INCLUIR.Value = True Then
                            Habilita_Campo(1, Me)

                            btn_Salvar.Enabled = True
                            ' In mode 1, btn_Excluir follows X_INCLUIR, not X_EXCLUIR, so a user
                            ' who may insert can also cancel while entering.
                            btn_Excluir.Enabled = True
                        Else
                            Habilita_Campo(2, Me)

                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If

                        ' Shrinking both snapshots to one element makes the Length > 1 test in
                        ' mode 4 fail, so the first return to mode 4 after a new entry writes no
                        ' change log.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)

                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True

                        lbl_Tabela_Preco.Text = ""
                        lbl_Tabela_Preco_Nome.Text = ""

                        If txt_Servico.Enabled = True Then
                            txt_Servico.Focus()
                        End If

                        ' The foreign-currency price is editable only when the parent form's
                        ' currency code is numeric. An empty code disables it.
                        If IsNumeric(frm_Orcamentos.txt_Moeda.Text) = True Then
                            txt_VlUnitario_Moeda.Enabled = True
                            lab_VlUnitario_Moeda.Enabled = True
                        Else
                            txt_VlUnitario_Moeda.Enabled = False
                            lab_VlUnitario_Moeda.Enabled = False
                        End If

                        ' Grid currency columns follow the enabled state just set, so they hide
                        ' whenever no currency is chosen.
                        If txt_VlUnitario_Moeda.Enabled = False Then
                            Me.dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = False
                            Me.dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = False
                        Else
                            Me.dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = True
                            Me.dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = True
                        End If

                        Call Formata_Campos()
                        Call Carrega_Dados_Cabecalho()

                        ' Clears validation marks left by the previous entry.
                        frm_Principal.ErrorProvider.Clear()

                    Case 3
                        ' Without X_ALTERAR, mode 3 changes nothing, and the buttons keep their
                        ' earlier states.
                        If TbPermissoes!X_ALTERAR.Value = True Then
                            Habilita_Campo(1, Me)

                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False

                            If TbPermissoes!X_EXCLUIR.Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If

                            btn_Cancelar.Enabled = True

                            If IsNumeric(frm_Orcamentos.txt_Moeda.Text) = True Then
                                txt_VlUnitario_Moeda.Enabled = True
                                lab_VlUnitario_Moeda.Enabled = True
                            Else
                                txt_VlUnitario_Moeda.Enabled = False
                                lab_VlUnitario_Moeda.Enabled = False
                            End If

                            If txt_VlUnitario_Moeda.Enabled = False Then
                                Me.dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = False
                                Me.dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = False
                            Else
                                Me.dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = True
                                Me.dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = True
                            End If
                        End If

                    Case 4
                        ' Mode 4 calls Habilita_Campo with 2 whatever the permissions. Novo and
                        ' Editar are enabled only where X_INCLUIR or X_ALTERAR allow.
                        Habilita_Campo(2, Me)

                        If TbPermissoes!X_INCLUIR.Value = True Then
                            btn_Novo.Enabled = True
                        Else
                            btn_Novo.Enabled = False
                        End If

                        btn_Salvar.Enabled = False

                        If TbPermissoes!X_ALTERAR.Value = True Then
                            btn_Editar.Enabled = True
                        Else
                            btn_Editar.Enabled = False
                        End If

                        btn_Excluir.Enabled = False
                        btn_Cancelar.Enabled = False

                        frm_Principal.ErrorProvider.Clear()

                        ' Takes a snapshot of the screen. A change log is written only when the
                        ' previous snapshot holds more than one element, which rules out the
                        ' placeholder left by mode 1.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Grava_Vetor_Dados_Tela(Me, "TBL_ORCAMENTOS_SERVICOS", lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If
                        ' The current snapshot becomes the baseline for the next mode 4 call.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select
            End If

            st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills txt_VlUnitario from the client's price table. It returns silently unless the service,
    ''' client and payment-form codes are all numeric.
    ''' </summary>
    Private Sub Get_Tabela_Preco()
        Try
            Dim Numero_Tabela As Long

            If IsNumeric(txt_Servico.Text) = False Then
                Exit Sub
            End If

            If IsNumeric(frm_Orcamentos.txt_Cliente.Text) = False Then
                Exit Sub
            End If

            If IsNumeric(frm_Orcamentos.txt_FrPagto.Text) = False Then
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Cliente."
            Application.DoEvents()

            Dim Tb1 As New ADODB.Recordset
            Dim Sql As String = ""
            With Tb1
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Takes the price table from the client's own entity row first.
                Sql = "SELECT CD_TABELA_PRECO FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & frm_Orcamentos.txt_Cliente.Text
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb1, Sql)
                Sql = String.Empty

                ' If the client row has no numeric table code (for example, NULL), it tries the
                ' branch and company view instead. If the first query found no row, that fallback
                ' is skipped and the test below also sees zero rows.
                If .RecordCount > 0 Then
                    If IsNumeric(Tb1!CD_TABELA_PRECO.Value) = False Then
                        .Close()

                        Sql = "SELECT CD_TABELA_PRECO FROM DBO.SEL_ENTIDADES_TABELA_PRECOS WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " AND CD_ENTIDADE = " & frm_Orcamentos.txt_Cliente.Text
                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb1, Sql)
                        Sql = String.Empty
                    End If
                End If

                ' RecordCount here refers to whichever query ran last: the entity row or the
                ' fallback view.
                If .RecordCount > 0 Then
                    If IsNumeric(Tb1!CD_TABELA_PRECO.Value) = True Then
                        Numero_Tabela = Tb1!CD_TABELA_PRECO.Value

                        lbl_Tabela_Preco.Text = Tb1!CD_TABELA_PRECO.Value

                        st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Forma Pagamento."
                        Application.DoEvents()

                        ' The recordset is closed before it is reopened with the next query.
                        .Close()

                        ' Looks for a price tied to the payment form or the carteira. Val turns an
                        ' empty carteira into 0, so that clause then reads CD_CARTEIRA = 0.
                        Sql = "SELECT VL_UNITARIO, PR_COMISSAO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = " & Numero_Tabela & " AND CD_MATERIAL = " & txt_Servico.Text & " AND (CD_FORMA_PAGAMENTO = " & frm_Orcamentos.txt_FrPagto.Text & " OR CD_CARTEIRA = " & Val(frm_Orcamentos.txt_Carteira.Text) & ")"
                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb1, Sql)
                        Sql = String.Empty

                        If .RecordCount > 0 Then
                            ' Only a positive price replaces the text, so a stored zero keeps
                            ' whatever the user typed.
                            If CDbl(Tb1!VL_UNITARIO.Value) > 0 Then
                                txt_VlUnitario.Text = Tb1!VL_UNITARIO.Value
                            End If
                        Else
                            ' Falls back to the generic price row, which has neither a payment
                            ' form nor a carteira.
                            st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Produto."
                            Application.DoEvents()

                            .Close()

                            Sql = "SELECT VL_UNITARIO, PR_COMISSAO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = " & Numero_Tabela & " AND CD_MATERIAL = " & txt_Servico.Text & " AND CD_FORMA_PAGAMENTO IS NULL AND CD_CARTEIRA IS NULL"
                            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb1, Sql)
                            Sql = String.Empty

                            If .RecordCount > 0 Then
                                If CDbl(Tb1!VL_UNITARIO.Value) > 0 Then
                                    txt_VlUnitario.Text = Tb1!VL_UNITARIO.Value
                                End If
                            End If
                        End If
                    End If
                End If

                .Close()
            End With
            Tb1 = Nothing

            st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure a saved record exists before printing. If lbl_ID is not numeric, it saves with
    ''' Gravar(0) and gives up if there is still no ID.
    ''' </summary>
    Private Sub Relatorio()
        Try
            If IsNumeric(lbl_ID.Text) = False Then
                Call Gravar(0)

                If IsNumeric(lbl_ID.Text) = False Then Exit Sub
            Else
                If TbPermissoes!X_ALTERAR.Value = True Then
                    ' btn_Editar is disabled while a record is open for change (modes 1 and 3), so
                    ' the user is offered a save only then.
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If

            st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            ' Opens the print-settings form, then sets the report filter. For example, budget 57
            ' gives "{SEL_ORCAMENTOS.CD_ORCAMENTO} = 57".
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            Ds_Formula_Relatorio = "{SEL_ORCAMENTOS.CD_ORCAMENTO} = " & ed_Orcamento.Text
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs a chain of guards, each of which shows a message or simply returns. Only when all pass
    ''' does it switch to mode 3 and focus the service field.
    ''' </summary>
    Private Sub Alterar()
        Try
            If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & ed_Orcamento.Text, "", "", False)) = True Then
                Call MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            ' ed_Status text is compared with the number through VB conversion. The text "2" or
            ' "4" blocks editing.
            If frm_Orcamentos.ed_Status.Text = 2 Then
                Call MsgBox("Atenção... Lançamento Nr. " & ed_Orcamento.Text & " FINALIZADO OU FATURADO." & vbCr & "IMPOSSÍVEL FAZER ALTERAÇÕES.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            If frm_Orcamentos.ed_Status.Text = 4 Then
                Call MsgBox("Atenção... O Lançamento Nr. " & frm_Orcamentos.lbl_Cod.Text & " CANCELADO." & vbCr & "IMPOSSÍVEL FAZER ALTERAÇÕES.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            ' The non-fiscal DAV check applies only when X_PDV is set.
            If X_PDV = True Then
                If CBool(Busca_Campo_Tabela("", "", "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & frm_Orcamentos.lbl_Cod.Text, "", "", False)) = True Then
                    Call MsgBox("DAV Atual já foi Emitido! Impossível Alterar.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            ' This button test comes after the database lookups, so the DAV checks run even in
            ' modes where editing is off.
            If btn_Editar.Enabled = False Then Exit Sub

            ' A due date judged past, or an entry older than the permitted number of days, also
            ' stops the edit.
            If Get_Lancamento_Vencido(frm_Orcamentos.txt_DtVencimento.Text, Me, True, False) = True Then Exit Sub

            If Verifica_Dias_Alterar_Dados(Me, ed_DtCadastro.Text) = False Then Exit Sub

            Call Controla_Botoes(3)

            If txt_Servico.Enabled = True Then
                txt_Servico.Focus()
            End If

            st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' For a saved record, it undoes edits by reloading the same item through Codigo_Pesquisado and
    ''' Localizar. For an unsaved one, it runs Type_Cast and resets to mode 1.
    ''' </summary>
    Private Sub Cancelar()
        Try
            If IsNumeric(lbl_ID.Text) = True Then
                Codigo_Pesquisado = ed_Item.Text

                Call Localizar()
            Else
                Call Type_Cast(Me)
                Call Controla_Botoes(1)
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels an item by setting X_CANCELADO rather than deleting the row. The DAV and due-date
    ''' guards match the ones in Alterar.
    ''' </summary>
    Private Sub Excluir()
        Try
            If btn_Excluir.Enabled = False Then Exit Sub

            If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & ed_Orcamento.Text, "", "", False)) = True Then
                Call MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            If Get_Lancamento_Vencido(frm_Orcamentos.txt_DtVencimento.Text, Me, True, False) = True Then Exit Sub

            st_Status.Text = "Aguarde... Cancelando Dados."
            Application.DoEvents()

            If IsNumeric(lbl_ID.Text) = True Then
                ' If the grid row already shows "Sim", the item is reloaded and nothing is
                ' written.
                If dgv_Detalhamento.CurrentRow.Cells("Cancelado").Value = "Sim" Then
                    MsgBox("Item já está cancelado!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                    Codigo_Pesquisado = ed_Item.Text

                    Call Localizar()

                    Exit Sub
                Else
                    ' DefaultButton2 makes No the default answer, so pressing Enter does not
                    ' cancel.
                    If MsgBox("Confirma Cancelamento do Item : " & lbl_Servico.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

                    Loading_Inicia()

                    ' The item is keyed by budget and item number. CLng converts both texts before
                    ' they go into the statement.
                    CnBanco.Execute("UPDATE TBL_ORCAMENTOS_SERVICOS SET X_CANCELADO = 1 WHERE (CD_ORCAMENTO = " & CLng(ed_Orcamento.Text) & ") AND (CD_ITEM = " & CLng(ed_Item.Text) & ")")

                    Call Atualiza_Registro_D4(ed_Orcamento.Text, ed_Item.Text, "ORCAMENTO_SERVICO", True, 2)

                    ' Moves the shared row index back by one before Atualiza_Item runs.
                    Linha_Atual = Linha_Atual - 1

                    Call Atualiza_Item()
                End If
            Else
                ' For an unsaved entry, it only asks for confirmation. Totals, Novo(2) and the MD5
                ' step below still run.
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
            End If

            Call Carrega_Totais_Itens()

            Call Novo(2)

            If txt_Servico.Enabled = True Then
                txt_Servico.Focus()
            End If

            ' Recomputes the MD5 over every service row of the budget, for example with the filter
            ' "CD_ORCAMENTO = 57". It runs on both the saved and the unsaved path.
            Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", ed_Orcamento.Text), "TBL_ORCAMENTOS_SERVICOS", "")

            st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class

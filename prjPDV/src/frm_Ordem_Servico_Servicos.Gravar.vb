' Saves one service line of a service order from this form into TBL_ORDEM_SERVICO_SERVICOS through
' the shared ADO recordset TbOrdem_ServicoItens. Guard checks and field validation come first,
' then the morning and afternoon hours are recalculated. The row is then inserted or updated and
' the form reloads it through Localizar. After the save come an optional observation-rule update,
' the totals refresh, the MD5 records for the item and header tables, and the D4 register update.
' Any exception cancels a pending recordset edit and goes to Trata_Erros.
Imports ADODB

Partial Public Class frm_Ordem_Servico_Servicos
    Inherits System.Windows.Forms.Form

    Private Sub Gravar(ByVal Comando As Byte)

        Try

            ' Runs before any other check. Once the order's X_IMPRIMIU_DAV flag is true, no item
            ' can be saved, even when the save button is enabled.
            If CBool(Busca_Campo_Tabela(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False)) = True Then
                MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Returns with no message when saving is disabled.
            If Not btn_Salvar.Enabled Then Exit Sub

            ' The TAB is only queued here. The DoEvents below processes it, so focus leaves the
            ' current control before the fields are formatted and read.
            SendKeys.Send("{TAB}")
            Formata_Campos()

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()
            If Not IsNumeric(txt_Tecnico.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Tecnico, "Código do Técnico é Obrigatório.")
            End If
            If Not IsNumeric(txt_Servico.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Servico, "Código do Produto é Obrigatório.")
            End If
            If CDbl(txt_VlUnitario.Text) <= 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "O Valor Unitário deve ser Maior que Zero.")
            End If
            If CDbl(txt_NrQuantidade.Text) <= 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "A Quantidade deve ser Maior que Zero.")
            End If
            If IsDate(frm_Ordem_Servico.txt_DtEmissao.Text) Then
                ' Exits with no message of its own when Verifica_Dias_Alterar_Dados returns False.
                ' The check is skipped when the parent form's emission date is not a valid date.
                If Not Verifica_Dias_Alterar_Dados(Me, frm_Ordem_Servico.txt_DtEmissao.Text) Then
                    Exit Sub
                End If
            End If
            ' The reason field is required only while it is visible.
            If txt_Motivo_VlUnitario.Visible Then
                If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Motivo do Valor Unitário Abaixo do Valor Mínimo é Obrigatório.")
                End If
            End If

            ' Clears any error on the currency unit-price field so that it cannot block the check
            ' below.
            Provider_Erro(frm_Principal.ErrorProvider, txt_Vl_Unitario_Moeda, "")

            Verifica_Permite_Item_Duplicado(lbl_ID.Text, txt_Servico, "CD_SERVICO", dgv_Detalhamento)

            ' One pass over every mark set above. If any remains, the user is warned, focus moves
            ' to the marked control, and nothing is written.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' The minimum-price check runs only while the reason field is hidden. When the field
            ' is visible, a filled-in reason takes the place of the check.
            If Not txt_Motivo_VlUnitario.Visible Then
                If Not Get_Valor_Minimo_Venda(True) Then
                    Exit Sub
                End If
            End If

            ' Hours are recalculated here, before the hour fields are copied into the record
            ' further down.
            Calcula_Horas_Periodo_Manha()
            Calcula_Horas_Periodo_Tarde()

            Call ReCalcula_Horas_Manha_Tarde()

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            Dim X_SQL As String = ""

            Loading_Inicia()

            With TbOrdem_ServicoItens
                ' The recordset is reopened on the empty filter CD_ORDEM = 0 only when it is
                ' closed or the line is new. For an existing line the open recordset is edited as
                ' it stands, so it must already be on that item's row.
                If .State = ObjectStateEnum.adStateClosed Then
                    X_SQL = "SELECT * FROM DBO.TBL_ORDEM_SERVICO_SERVICOS WHERE (CD_ORDEM = 0)"
                    .Open(X_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    X_SQL = String.Empty
                ElseIf Not IsNumeric(lbl_ID.Text) Then
                    .Close()
                    X_SQL = "SELECT * FROM DBO.TBL_ORDEM_SERVICO_SERVICOS WHERE (CD_ORDEM = 0)"
                    .Open(X_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    X_SQL = String.Empty
                End If

                ' A non-numeric lbl_ID means a new line. CD_USUARIO is set only on insert, while
                ' CD_USUARIOAT is set on every save. The item number comes from Busca_MaxItem,
                ' scoped to this order.
                If Not IsNumeric(lbl_ID.Text) Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                    ed_Item.Text = Busca_MaxItem("CD_ITEM", "TBL_ORDEM_SERVICO_SERVICOS", "CD_ORDEM = " & ed_Pedido.Text)
                End If

                ' Key and text fields are assigned as text and converted by ADO. The numeric
                ' fields go through CDbl, which follows the system's decimal separator.
                .Fields("CD_ORDEM").Value = ed_Pedido.Text
                .Fields("CD_ITEM").Value = ed_Item.Text
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_TECNICO").Value = txt_Tecnico.Text
                .Fields("CD_SERVICO").Value = txt_Servico.Text
                .Fields("DS_SERVICO").Value = lbl_Servico.Text
                .Fields("NR_QUANTIDADE").Value = CDbl(txt_NrQuantidade.Text)
                .Fields("VL_UNITARIO").Value = CDbl(txt_VlUnitario.Text)
                .Fields("PR_COMISSAO").Value = CDbl(txt_PrComissao.Text)
                .Fields("VL_DESCONTO").Value = CDbl(txt_VlDesconto.Text)
                .Fields("PR_DESCONTO").Value = CDbl(txt_PrDesconto.Text)
                .Fields("NR_HORIMETRO_INICIAL").Value = CDbl(txt_Horimetro_Inicial.Text)
                .Fields("NR_HORIMETRO_FINAL").Value = CDbl(txt_Horimetro_Final.Text)

                ' Each optional field below is written as DBNull when its box is not numeric, not
                ' a date, or blank. This clears a value that was stored earlier.
                If IsNumeric(lbl_Tabela_Preco.Text) Then
                    .Fields("CD_TABELA_PRECO").Value = lbl_Tabela_Preco.Text
                Else
                    .Fields("CD_TABELA_PRECO").Value = DBNull.Value
                End If

                If IsNumeric(txt_Departamento.Text) Then
                    .Fields("CD_DEPARTAMENTO").Value = txt_Departamento.Text
                Else
                    .Fields("CD_DEPARTAMENTO").Value = DBNull.Value
                End If

                If IsNumeric(txt_SubDepartamento.Text) Then
                    .Fields("CD_SUBDEPARTAMENTO").Value = txt_SubDepartamento.Text
                Else
                    .Fields("CD_SUBDEPARTAMENTO").Value = DBNull.Value
                End If

                If Trim(txt_OBS.Text) <> "" Then
                    .Fields("DS_OBS").Value = txt_OBS.Text
                Else
                    .Fields("DS_OBS").Value = DBNull.Value
                End If

                If IsDate(txt_HrFim.Text) Then
                    .Fields("HR_FIM").Value = txt_HrFim.Text
                Else
                    .Fields("HR_FIM").Value = DBNull.Value
                End If

                If IsDate(txt_Hora_Inicio.Text) Then
                    .Fields("HR_INICIO").Value = txt_Hora_Inicio.Text
                Else
                    .Fields("HR_INICIO").Value = DBNull.Value
                End If

                If IsDate(txt_Dt_Servico.Text) Then
                    .Fields("DT_SERVICO").Value = txt_Dt_Servico.Text
                Else
                    .Fields("DT_SERVICO").Value = DBNull.Value
                End If

                If IsDate(txt_Hora_Fim_Manha.Text) Then
                    .Fields("HR_FIM_MANHA").Value = txt_Hora_Fim_Manha.Text
                Else
                    .Fields("HR_FIM_MANHA").Value = DBNull.Value
                End If

                If IsDate(txt_Hora_Inicio_Manha.Text) Then
                    .Fields("HR_INICIO_MANHA").Value = txt_Hora_Inicio_Manha.Text
                Else
                    .Fields("HR_INICIO_MANHA").Value = DBNull.Value
                End If

                If IsDate(txt_Hora_Fim_Tarde.Text) Then
                    .Fields("HR_FIM_TARDE").Value = txt_Hora_Fim_Tarde.Text
                Else
                    .Fields("HR_FIM_TARDE").Value = DBNull.Value
                End If

                If IsDate(txt_Hora_Inicio_Tarde.Text) Then
                    .Fields("HR_INICIO_TARDE").Value = txt_Hora_Inicio_Tarde.Text
                Else
                    .Fields("HR_INICIO_TARDE").Value = DBNull.Value
                End If

                If Trim(txt_Motivo_VlUnitario.Text) <> "" Then
                    .Fields("DS_MOTIVO_VL_UNITARIO").Value = txt_Motivo_VlUnitario.Text
                Else
                    .Fields("DS_MOTIVO_VL_UNITARIO").Value = DBNull.Value
                End If

                ' Unlike the fields above, a non-numeric currency value leaves the field's current
                ' value untouched instead of setting it to DBNull.
                If IsNumeric(txt_Vl_Unitario_Moeda.Text) Then
                    .Fields("VL_UNITARIO_MOEDA").Value = CDbl(txt_Vl_Unitario_Moeda.Text)
                End If

                If IsNumeric(ed_Vl_Total_Item_Moeda.Text) Then
                    .Fields("VL_TOTAL_MOEDA").Value = CDbl(ed_Vl_Total_Item_Moeda.Text)
                End If

                If IsNumeric(txt_Vl_Unitario_Moeda.Text) Then .Fields("VL_UNITARIO_MOEDA").Value = CDbl(txt_Vl_Unitario_Moeda.Text)
                If IsNumeric(ed_Vl_Total_Item_Moeda.Text) Then .Fields("VL_TOTAL_MOEDA").Value = CDbl(ed_Vl_Total_Item_Moeda.Text)
                .Fields("VL_TOTAL").Value = CDbl(ed_VlTotal.Text)
                ' The timestamp comes from the database server, not from the local clock.
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                ' Commits the AddNew or the edit. If it fails, the Catch block cancels the pending
                ' change.
                .Update()
            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            Dim b_Novo_Registro As Boolean = False

            ' After an insert, CD_ID is read back from the recordset and Localizar reloads the
            ' item. b_Novo_Registro stays False for an insert and becomes True for an edit, and it
            ' passes to Atualiza_Registro_D4 as 0 or 1.
            If Not IsNumeric(lbl_ID.Text) Then
                lbl_ID.Text = TbOrdem_ServicoItens.Fields("CD_ID").Value
                Codigo_Pesquisado = ed_Item.Text
                Localizar()
            Else
                b_Novo_Registro = True
                Codigo_Pesquisado = ed_Item.Text
                Localizar()
            End If

            ' With additional data enabled, stops here if lbl_ID is still not numeric after the
            ' reload.
            If X_Usa_Dados_Adicionais Then
                If Not IsNumeric(lbl_ID.Text) Then
                    Exit Sub
                End If
            End If

            'Alterar as Observações de acordo com a Regra pré definida.
            If Trim(Ds_Regra_OS) <> "" Then
                ' Builds the rule text from the order, the item, the current observations and
                ' Ds_Regra_OS. Nothing happens if the result is blank.
                Dim Ds_Regra As String = Get_Regra_OBS_Ordem_Servico(ed_Pedido.Text, ed_Item.Text, txt_OBS.Text, Ds_Regra_OS)
                If Trim(Ds_Regra) <> "" Then
                    ' The user is asked only when the rule text is not already inside the
                    ' observations. The default button is No.
                    If txt_OBS.Text.IndexOf(Ds_Regra) < 0 Then
                        If MsgBox("Atualizar Observações de Acordo com a Regra?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                            Application.DoEvents()
                            Dim Cmd_Regra As New ADODB.Command
                            Cmd_Regra.ActiveConnection = ConexaoBd.CnBanco
                            ' A parameterized UPDATE keyed by order and item replaces DS_OBS with
                            ' the rule text. Localizar then reloads the item so the form shows the
                            ' new value.
                            Cmd_Regra.CommandText = "UPDATE DBO.TBL_ORDEM_SERVICO_SERVICOS SET DS_OBS = ? WHERE CD_ORDEM = ? AND CD_ITEM = ?"
                            Cmd_Regra.Parameters.Append(Cmd_Regra.CreateParameter("DS_OBS", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(Ds_Regra), Ds_Regra))
                            Cmd_Regra.Parameters.Append(Cmd_Regra.CreateParameter("CD_ORDEM", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , CDbl(ed_Pedido.Text)))
                            Cmd_Regra.Parameters.Append(Cmd_Regra.CreateParameter("CD_ITEM", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , CDbl(ed_Item.Text)))
                            Cmd_Regra.Execute()
                            Codigo_Pesquisado = ed_Item.Text
                            Localizar()
                        End If
                    End If
                End If
            End If

            st_Status.Text = "Aguarde... Gerando Contabilização do Lançamento."
            Application.DoEvents()
            ' Refreshes the item totals after any change to the observations.
            Carrega_Totais_Itens()

            ' MD5 records are rewritten for both the item table and the order header, each
            ' filtered by the order number.
            Call GravarMD5(String.Format("CD_ORDEM = {0}", ed_Pedido.Text), "TBL_ORDEM_SERVICO_SERVICOS", "")
            Call GravarMD5(String.Format("CD_ORDEM = {0}", ed_Pedido.Text), "TBL_ORDEM_SERVICO", "")

            Atualiza_Registro_D4(ed_Pedido.Text, ed_Item.Text, "ORDEM_SERVICO_SERVICOS", b_Novo_Registro, IIf(b_Novo_Registro = True, 1, 0))

            ' When set, sends the key for the new-record action so that another item can be
            ' entered right away.
            If X_Novo_Registro_Item Then
                SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
            End If

            ' This is a string comparison, not a numeric one. For example, "5,00" > "0,00" is
            ' True, so the default commission is written back into the box.
            If Pr_Comissao_Vendedor > "0,00" Then
                txt_PrComissao.Text = Pr_Comissao_Vendedor
            End If

            ' Resets the shared hour totals so the next item's calculation starts from zero.
            Hora_Total_Manha = "0"
            Hora_Total_Tarde = "0"

            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' State 1 is adStateOpen. A pending AddNew or edit is cancelled so that the recordset
            ' is not left in edit mode for the next save.
            If TbOrdem_ServicoItens.State = 1 AndAlso TbOrdem_ServicoItens.EditMode <> EditModeEnum.adEditNone Then TbOrdem_ServicoItens.CancelUpdate()
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

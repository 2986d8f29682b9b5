' Runs the service-item screen of a service order. It switches toolbar buttons and field groups
' between new, edit and browse modes. It looks up a price for the chosen service and client, and
' it handles the report, edit, cancel and item-cancellation actions. Controla_Botoes is the hub:
' Alterar calls it with 3 and Cancelar calls it with 1 when no record is loaded, and mode 4 keeps
' a screen snapshot so a later browse pass can hand the old and new snapshots to
' Grava_Vetor_Dados_Tela. When frm_Chamou_Item names frm_Ordem_Servico, several methods read that
' form's controls, so it must be loaded.
Partial Public Class frm_Ordem_Servico_Servicos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 1 - Novo
    ''' 3 - Editar
    ''' 4 - Localizar/Relatorio
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        ' A Comando value other than 1, 3 or 4 matches no Case, so only the permission check and
        ' the status text run; on error Trata_Erros gets the message and st_Status keeps its
        ' "Aguarde" text.
        Try

            st_Status.Text = "Aguarde... Configurando Menu."
            ' DoEvents lets the status text repaint before the rest of the work runs on the UI
            ' thread.
            Application.DoEvents()


            ' A user with none of the three permissions is held in grid mode with the four edit
            ' buttons off, whatever Comando asks for; btn_Cancelar is left as it was.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And _
                TbPermissoes.Fields("X_EXCLUIR").Value = False And _
                TbPermissoes.Fields("X_ALTERAR").Value = False Then

                Habilita_Campo(TpCampo.TabGrid, Me)

                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
                GoTo L_Sair

            End If

            Select Case Comando

                Case 1 'Novo

                    ' New mode clears all four calculation flags, edit mode sets all but the
                    ' afternoon flag, and browse mode sets all four.
                    X_Calculou_Horas = False
                    X_Calculou_Horimetro = False

                    X_Calculou_Horas_Periodo_Manha = False
                    X_Calculou_Horas_Periodo_Tarde = False

                    ' Without insert permission, Novo still resets the fields and snapshots but
                    ' leaves the form in grid mode with Salvar and Excluir off.
                    If TbPermissoes.Fields("X_INCLUIR").Value = True Then

                        Habilita_Campo(TpCampo.Cabecalho, Me)

                        btn_Salvar.Enabled = True
                        btn_Excluir.Enabled = True

                    Else

                        Habilita_Campo(TpCampo.TabGrid, Me)

                        btn_Salvar.Enabled = False
                        btn_Excluir.Enabled = False

                    End If

                    Configura_Campos(Me)

                    ' Both snapshots shrink to one element, so the next browse pass sees Length =
                    ' 1 and writes no change log for a freshly reset form.
                    ReDim Vetor_Dados_Atual(0)
                    ReDim Vetor_Dados_Anterior(0)

                    btn_Novo.Enabled = False

                    btn_Editar.Enabled = False

                    btn_Cancelar.Enabled = True

                    lbl_Tabela_Preco.Text = ""
                    lbl_Tabela_Preco_Nome.Text = ""

                    If txt_Servico.Enabled = True Then txt_Servico.Focus()

                    ' The currency unit price field and its label are turned off here, and the two
                    ' currency grid columns follow that state just below.
                    txt_Vl_Unitario_Moeda.Enabled = False
                    Label_Vl_Unitario_Moeda.Enabled = False

                    If txt_Vl_Unitario_Moeda.Enabled = False Then
                        dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = False
                        dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = False
                    Else
                        dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = True
                        dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = True
                    End If

                    Formata_Campos()

                    Carrega_Dados_Cabecalho()

                    frm_Principal.ErrorProvider.Clear()

                    txt_Motivo_VlUnitario.Visible = False
                    lab_Motivo_VlUnitario.Visible = False

                Case 3 'Editar

                    ' Mode 3 sets these flags before the permission check, so they change even
                    ' when the user may not edit.
                    X_Calculou_Horas = True
                    X_Calculou_Horimetro = True

                    X_Calculou_Horas_Periodo_Manha = True
                    X_Calculou_Horas_Periodo_Tarde = False

                    ' Without change permission, edit mode jumps to L_Sair after setting only the
                    ' flags, so every button keeps its previous state.
                    If Not TbPermissoes.Fields("X_ALTERAR").Value = True Then
                        GoTo L_Sair
                    End If

                    Habilita_Campo(TpCampo.Cabecalho, Me)

                    btn_Salvar.Enabled = True

                    btn_Editar.Enabled = False

                    Configura_Campos(Me)

                    ' Delete permission alone decides whether Excluir is offered while editing;
                    ' insert permission plays that role in new mode.
                    If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                        btn_Excluir.Enabled = True
                    Else
                        btn_Excluir.Enabled = False
                    End If
                    btn_Cancelar.Enabled = True

                    txt_Vl_Unitario_Moeda.Enabled = False
                    Label_Vl_Unitario_Moeda.Enabled = False

                    If txt_Vl_Unitario_Moeda.Enabled = False Then
                        dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = False
                        dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = False
                    Else
                        dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = True
                        dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = True
                    End If

                Case 4 'Localizar

                    X_Calculou_Horas = True
                    X_Calculou_Horimetro = True

                    X_Calculou_Horas_Periodo_Manha = True
                    X_Calculou_Horas_Periodo_Tarde = True

                    ' Browse mode: Editar is enabled only here and only with change permission,
                    ' and Alterar relies on that to know whether editing may start.
                    Habilita_Campo(TpCampo.TabGrid, Me)

                    If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                        btn_Novo.Enabled = True
                    Else
                        btn_Novo.Enabled = False
                    End If

                    btn_Salvar.Enabled = False

                    If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                        btn_Editar.Enabled = True
                    Else
                        btn_Editar.Enabled = False
                    End If
                    btn_Excluir.Enabled = False
                    btn_Cancelar.Enabled = False

                    frm_Principal.ErrorProvider.Clear()

                    'Carrega Vetor Novo com Dados Iniciais
                    Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                    ' grava modificações se houveram
                    If Vetor_Dados_Anterior.Length > 1 Then
                        ' The change log is written only when an earlier browse pass left a real
                        ' snapshot. After it, the current snapshot becomes the baseline, so two
                        ' browse passes in a row with no edits compare equal data.
                        Grava_Vetor_Dados_Tela(Me, "TBL_ORDEM_SERVICO_SERVICOS", lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                    End If

                    'Preeche Vetor Novo com Dados Iniciais
                    Vetor_Dados_Anterior = Vetor_Dados_Atual

            End Select

' Reached both by the GoTo jumps and by falling out of the Select.
L_Sair:

            st_Status.Text = "Pronto."

        Catch ex As Exception

            ' Every method here reports errors this way, adding the failing method's name from
            ' reflection to the message.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Fills txt_VlUnitario and txt_PrComissao from the client's price table. It exits silently
    ''' unless the service, ed_Fornecedor, the portfolio code and the payment-form code are all
    ''' numeric; when called from the simplified form, those two codes stay empty and the method
    ''' stops at their check.
    ''' </summary>
    Private Sub Get_Tabela_Preco()

        Try

            If IsNumeric(txt_Servico.Text) = False Then Exit Sub
            If IsNumeric(ed_Fornecedor.Text) = False Then Exit Sub

            Dim X_CD_CARTEIRA As String = ""
            Dim X_CD_FORMA_PAGAMENTO As String = ""

            If frm_Chamou_Item = "frm_Ordem_Servico" Then

                X_CD_CARTEIRA = frm_Ordem_Servico.txt_Carteira.Text
                X_CD_FORMA_PAGAMENTO = frm_Ordem_Servico.txt_FrPagto.Text

            ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then


            End If

            If IsNumeric(X_CD_CARTEIRA) = False Then Exit Sub
            If IsNumeric(X_CD_FORMA_PAGAMENTO) = False Then Exit Sub

            Dim sFiltroMoeda As String = String.Empty

            Variaveis.frm_Chamou = Me.Name

            st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Cliente."

            Application.DoEvents()

            Dim TbTemp As New ADODB.Recordset
            Dim sTemp As String = ""

            With TbTemp

                .ActiveConnection = ConexaoBd.CnBanco
                ' 3 is adUseClient in ADO; a client-side cursor makes RecordCount give a real
                ' count for the checks below.
                .CursorLocation = 3

                ' The entity row gives the price table and the currency.
                sTemp = "SELECT CD_TABELA_PRECO, CD_MOEDA FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & ed_Fornecedor.Text

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbTemp, sTemp)
                sTemp = String.Empty
                If .RecordCount > 0 Then
                    If IsDBNull(.Fields("CD_MOEDA").Value) = False Then
                        ' The currency filter applies only to the payment/portfolio query below,
                        ' not to the generic fallback query.
                        sFiltroMoeda = " AND (CD_MOEDA = " & .Fields("CD_MOEDA").Value & ") "
                    End If
                    ' If the entity has no numeric table code, the same recordset is reopened on
                    ' the branch/company view. The RecordCount test after this block then reads
                    ' whichever query is open, and a missing entity leaves zero rows, so nothing
                    ' is changed.
                    If IsNumeric(.Fields("CD_TABELA_PRECO").Value) = False Then

                        .Close()

                        sTemp = "SELECT CD_TABELA_PRECO FROM DBO.SEL_ENTIDADES_TABELA_PRECOS WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " AND CD_ENTIDADE = " & ed_Fornecedor.Text
                        Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbTemp, sTemp)
                        sTemp = String.Empty

                    End If

                End If
                If .RecordCount > 0 Then

                    If IsNumeric(.Fields("CD_TABELA_PRECO").Value) = True Then

                        ' The code is copied into a Long before .Close, because the field can no
                        ' longer be read once the recordset is closed.
                        Dim X_Tabela_Preco As Long =
                            .Fields("CD_TABELA_PRECO").Value
                        lbl_Tabela_Preco.Text = .Fields("CD_TABELA_PRECO").Value

                        st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Forma Pagamento."

                        Application.DoEvents()

                        .Close()
                        ' Most specific match first: rows for this table and service whose payment
                        ' form or portfolio matches, limited to the entity's currency when known.
                        ' The generic row below is tried only if this returns nothing.
                        sTemp = "SELECT CD_MOEDA, VL_UNITARIO, PR_COMISSAO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = " & X_Tabela_Preco & " AND CD_MATERIAL = " & txt_Servico.Text & " AND (CD_FORMA_PAGAMENTO = " & X_CD_FORMA_PAGAMENTO & " OR CD_CARTEIRA = " & X_CD_CARTEIRA & ")" & sFiltroMoeda
                        Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbTemp, sTemp)
                        sTemp = String.Empty
                        If .RecordCount > 0 Then

                            ' Price and commission are only overwritten by positive values, so an
                            ' existing entry survives a zero price. Commission is only taken when
                            ' the price is taken too. A NULL price or commission is skipped like a
                            ' zero one.
                            If IsNumeric(.Fields("VL_UNITARIO").Value) AndAlso CDbl(.Fields("VL_UNITARIO").Value) > 0 Then
                                ' On this path the price is written as stored, with no currency
                                ' quotation applied.
                                txt_VlUnitario.Text = .Fields("VL_UNITARIO").Value

                                If IsNumeric(.Fields("PR_COMISSAO").Value) AndAlso CDbl(.Fields("PR_COMISSAO").Value) > 0 Then
                                    txt_PrComissao.Text = .Fields("PR_COMISSAO").Value
                                End If
                            End If

                        Else

                            ' Fallback: the table's generic row for the service, with neither
                            ' payment form nor portfolio set.
                            st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Produto."
                            Application.DoEvents()

                            .Close()
                            sTemp = "SELECT CD_MOEDA, VL_UNITARIO, PR_COMISSAO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = " & X_Tabela_Preco & " AND CD_MATERIAL = " & txt_Servico.Text & " AND CD_FORMA_PAGAMENTO IS NULL AND CD_CARTEIRA IS NULL"
                            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbTemp, sTemp)
                            sTemp = String.Empty

                            If .RecordCount > 0 Then

                                If IsNumeric(.Fields("VL_UNITARIO").Value) AndAlso CDbl(.Fields("VL_UNITARIO").Value) > 0 Then

                                    txt_VlUnitario.Text = .Fields("VL_UNITARIO").Value

                                    If Me.frm_Chamou_Item = "frm_Ordem_Servico" Then

                                        If IsNumeric(.Fields("CD_MOEDA").Value) = True Then
                                            ' The quotation routine gets the row's currency, the
                                            ' order's issue date and the price just written, and
                                            ' only when called from frm_Ordem_Servico.
                                            Get_Cotacao_Moeda_Tabela_Preco(.Fields("CD_MOEDA").Value, frm_Ordem_Servico.txt_DtEmissao.Text, txt_VlUnitario.Text)
                                        End If

                                    ElseIf Me.frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then

                                    End If

                                    ' Here too, commission is taken only when a positive price was
                                    ' taken.
                                    If IsNumeric(.Fields("PR_COMISSAO").Value) AndAlso CDbl(.Fields("PR_COMISSAO").Value) > 0 Then
                                        txt_PrComissao.Text = .Fields("PR_COMISSAO").Value
                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

                .Close()
                TbTemp = Nothing

            End With

L_Sair:

            st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' The report needs a saved record. With no numeric ID it saves first and gives up if there is
    ''' still no ID; with an existing ID it offers to save only when the user may change and Editar
    ''' is off, which is the state of new or edit mode.
    ''' </summary>
    Private Sub Relatorio()

        Try

            If IsNumeric(lbl_ID.Text) = False Then
                Gravar(Of_TipoGravacao.Inclusao)
                If IsNumeric(lbl_ID.Text) = False Then
                    Exit Sub
                End If
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(Of_TipoGravacao.Inclusao)
                        End If
                    End If
                End If
            End If

            st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            ' The print settings form opens before the order number is checked, so it appears even
            ' when no report follows.
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            If IsNumeric(ed_Pedido.Text) = False Then GoTo L_Sair

            ' The formula limits the report to the current order, e.g. ed_Pedido 125 gives
            ' {SEL_ORDEM_SERVICO.CD_ORDEM} = 125.
            Variaveis.Ds_Formula_Relatorio = "{SEL_ORDEM_SERVICO.CD_ORDEM} = " & ed_Pedido.Text

            Centra_Relatorio("rel_Ordem_Servico.lay", "DADOS DA ORDEM DE SERVIÇO.", "Relatório da Ordem de Serviço", False, 0)

L_Sair:

            st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Guards run in order, each exiting silently or with a message: numeric order, the
    ''' X_IMPRIMIU_DAV flag of the order, parent status "2", Editar enabled, then the day limit
    ''' against ed_DtCadastro. Only then does the form switch to edit mode.
    ''' </summary>
    Private Sub Alterar()

        Try

            If IsNumeric(ed_Pedido.Text) = False Then Exit Sub

            ' The value returned by Busca_Campo_Tabela is used directly as a Boolean, so a set
            ' flag blocks the change.
            If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) Then
                MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If frm_Chamou_Item = "frm_Ordem_Servico" Then
                If frm_Ordem_Servico.ed_Status.Text = "2" Then
                    MsgBox("Não é Possível Alterar uma Ordem de Serviço Concluída/Finalizada.", MsgBoxStyle.Information, My.Application.Info.Title)
                    Exit Sub
                End If
            ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then

            End If

            ' Editar is off in new and edit modes and for users without change permission, so this
            ' stops a second edit or one the user may not make.
            If btn_Editar.Enabled = False Then
                Exit Sub
            End If

            If Verifica_Dias_Alterar_Dados(Me, ed_DtCadastro.Text) = False Then Exit Sub

            Controla_Botoes(3)

            If txt_Servico.Enabled = True Then txt_Servico.Focus()

L_Sair:

            st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' With a saved item, the item code goes to Localizar through Codigo_Pesquisado; with none,
    ''' Type_Cast runs on the form and it returns to new mode. Unlike the other actions, the status
    ''' text is not reset here.
    ''' </summary>
    Private Sub Cancelar()

        Try

            If IsNumeric(lbl_ID.Text) = True Then
                Codigo_Pesquisado = ed_Item.Text
                Localizar()
            Else
                Type_Cast(Me)
                Call Controla_Botoes(1)
            End If

L_Sair:

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' A saved item is not deleted: its X_CANCELADO flag is set. An unsaved entry only asks for
    ''' confirmation. Both paths then recompute totals, reset through Novo with Exclusao and refresh
    ''' the MD5 of the order's items.
    ''' </summary>
    Private Sub Excluir()

        Try

            If IsNumeric(ed_Pedido.Text) = False Then Exit Sub

            If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) Then
                MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Excluir is enabled only in new mode with insert permission or in edit mode with
            ' delete permission.
            If btn_Excluir.Enabled = False Then
                Exit Sub
            End If

            ' If the due date on frm_Orcamentos is past, per Get_Lancamento_Vencido, nothing is
            ' cancelled.
            If Get_Lancamento_Vencido(frm_Orcamentos.txt_DtVencimento.Text, Me, True, False) = True Then Exit Sub

            st_Status.Text = "Aguarde... Cancelando Dados."
            Application.DoEvents()

            If IsNumeric(lbl_ID.Text) = True Then
                ' The check reads the grid's current row, not ed_Item; an item already marked
                ' "Sim" is reloaded and the method exits.
                If dgv_Detalhamento.CurrentRow.Cells("Cancelado").Value = "Sim" Then
                    MsgBox("Item já está cancelado!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Codigo_Pesquisado = ed_Item.Text
                    Localizar()
                    Exit Sub
                End If
                ' DefaultButton2 makes No the default, so pressing Enter does not cancel the item.
                If MsgBox("Confirma Cancelamento do Item : " & Me.lbl_Servico.Text & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If

                Loading_Inicia()
                Dim CmdCancela As New ADODB.Command
                CmdCancela.ActiveConnection = ConexaoBd.CnBanco
                CmdCancela.CommandText = "UPDATE TBL_ORDEM_SERVICO_SERVICOS SET X_CANCELADO = 1 WHERE (CD_ORDEM = ?) AND (CD_ITEM = ?)"
                ' Both keys go in as 50-character varchar parameters that match the ? placeholders
                ' in order.
                CmdCancela.Parameters.Append(CmdCancela.CreateParameter("CD_ORDEM", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, ed_Pedido.Text))
                CmdCancela.Parameters.Append(CmdCancela.CreateParameter("CD_ITEM", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, ed_Item.Text))
                CmdCancela.Execute()
                Call Atualiza_Registro_D4(ed_Pedido.Text, ed_Item.Text, "ORDEM_SERVICO_SERVICOS", True, Of_TipoGravacao.Exclusao)
                ' Linha_Atual is stepped back by one before Atualiza_Item runs, after the update
                ' and Atualiza_Registro_D4.
                Linha_Atual = Linha_Atual - 1
                Atualiza_Item()
            Else
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            Carrega_Totais_Itens()
            Call Novo(Of_TipoGravacao.Exclusao)

            ' The filter covers every item of the order, e.g. ed_Pedido 125 gives "CD_ORDEM =
            ' 125".
            Call GravarMD5(String.Format("CD_ORDEM = {0}", ed_Pedido.Text), "TBL_ORDEM_SERVICO_SERVICOS", "")

            If txt_Servico.Enabled = True Then txt_Servico.Focus()

L_Sair:

            st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

End Class

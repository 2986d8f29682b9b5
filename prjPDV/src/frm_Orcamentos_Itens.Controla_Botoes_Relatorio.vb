' Drives the order-item form's toolbar and field states from the current user's permission row
' held in TbPermissoes, so that row must be open before Controla_Botoes, Relatorio or Cancelar
' read its X_INCLUIR, X_ALTERAR and X_EXCLUIR flags. Controla_Botoes is the central switch: code 1
' prepares a new item, code 3 unlocks the loaded item for editing, and code 4 returns to read mode
' and records a before/after snapshot of the screen. Alterar runs a chain of status and date
' checks before calling Controla_Botoes(3). Cancelar either reloads the saved item or restarts
' new-item mode. Relatorio saves pending data and sets the report filter for the current order.
Imports Mivorio.Empresarial.Bibliotecas.Enumeradores.Padrao
Imports Mivorio.Empresarial.Design.ViewModels.Tabela_De_Preço
Imports Mivorio.Empresarial.Entities.Ficha_De_Estoque.Saida
Imports Mivorio.Empresarial.Entities.Orcamentos
Imports Mivorio.Empresarial.Negocios.Tabela_De_Preço.Card__TBL_PRODUTOS

Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Opens TbPermissoes with the permission row matching this form's name and the logged-in
    ''' user's code, then marks the window title as read-only when the include, delete and change
    ''' flags are all false.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte
        Try
            st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' Lets the status message repaint before the database query blocks the UI thread.
            Application.DoEvents()
            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Dim Sql As String
                Sql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, TbPermissoes, Sql)
                Sql = String.Empty
                If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                    Me.Text = Me.Text & " - SOMENTE LEITURA"
                End If
            End With

        Catch Exc As Exception
            ' Errors are only reported through Trata_Erros with the method name appended; nothing
            ' is rethrown, so the caller carries on as if the call had returned.
            Procedures.Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try

    End Function
    ''' <summary>
    ''' Takes the toolbar icons from the main form's shared image list by fixed position, so each
    ''' index must match that list's order; an out-of-range index throws and every button after it
    ''' is left without an image.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            bar_Menu.ImageList = frm_Principal.img_Menus
            btn_Novo.Image = frm_Principal.img_Menus.Images(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images(6)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images(22)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Detalhamento.Image = frm_Principal.img_Menus.Images(10)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Comando selects the mode: 1 starts a new item, 3 edits the loaded one, and 4 cancels back to
    ''' read mode; any other value changes nothing but the Tag and the status text.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()
            Me.Tag = ""
            ' A user with none of the three rights is locked to read mode whatever command is
            ' passed.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Habilita_Campo(ModoCampos.Leitura, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else

                Select Case Comando
                    Case 1  'Incluir

                        ' Without include rights the fields stay read-only, but the rest of the
                        ' new-item reset below still runs.
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Habilita_Campo(ModoCampos.Incluir, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Habilita_Campo(ModoCampos.Leitura, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If

                        Procedures.Configura_Campos(Me)
                        ' One-element arrays mark "no previous snapshot"; Case 4 only writes the
                        ' change history when Vetor_Dados_Anterior has more than one element, so a
                        ' brand-new item never logs a comparison against empty data.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)
                        X_Produto_Condicao_Especial = False
                        X_Produto_Promocao = False
                        Promocao = Nothing
                        Ds_Mensagem_Promocao = ""
                        lbl_Tabela_Preco.Text = ""
                        lbl_Tabela_Preco_Nome.Text = ""
                        Cod_Tabela_Preco_Validar = ""
                        ed_VlTotal_Liquido_Item.Text = 0
                        Cod_CME = ""
                        Ds_CME = ""
                        Pr_Comissao_Item = ""
                        Vl_Unitario_Condicao_Especial = 0
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True
                        If txt_Produto.Enabled = True Then txt_Produto.Focus()
                        ' The next item number comes from the highest CD_ITEM already stored for
                        ' the order whose code is shown on the parent form.
                        ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "TBL_ORCAMENTOS_ITENS", "CD_ORCAMENTO = " & frm_Orcamentos.lbl_Cod.Text)

                        'deixa invisivel o campo do motivo de alteração de valor
                        txt_Motivo_VlUnitario.Text = ""
                        txt_Motivo_VlUnitario.Visible = False
                        lab_Motivo_VlUnitario.Visible = False

                        ' The unit price is typed by hand only when X_Altera_Valor_Orcamento
                        ' allows it; otherwise it stays locked and is filled by other code.
                        If X_Altera_Valor_Orcamento = False Then
                            txt_VlUnitario.Enabled = False
                        Else
                            txt_VlUnitario.Enabled = True
                        End If

                        ' Foreign-currency pricing is offered only when the order header's
                        ' currency box holds a number; an empty box disables it.
                        If IsNumeric(frm_Orcamentos.txt_Moeda.Text) Then
                            txt_VlUnitario_Moeda.Enabled = True
                            lab_VlUnitario_Moeda.Enabled = True
                        Else
                            txt_VlUnitario_Moeda.Enabled = False
                            lab_VlUnitario_Moeda.Enabled = False
                        End If

                        ' Reads the Enabled state set just above, so the grid's currency columns
                        ' must be toggled after that decision and always match it.
                        If txt_VlUnitario_Moeda.Enabled = False Then
                            dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = False
                            dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = False
                        Else
                            dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = True
                            dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = True
                        End If

                        Formata_Campos()

                        ' Lot fields are usable only when Usa_Controle_por_Lote equals 1; any
                        ' other value disables all four lot controls.
                        If Usa_Controle_por_Lote = 1 Then
                            txt_Lote.Enabled = True
                            lbl_Lote.Enabled = True
                            btn_Lote.Enabled = True
                            lkb_Lote.Enabled = True
                        Else
                            txt_Lote.Enabled = False
                            lbl_Lote.Enabled = False
                            btn_Lote.Enabled = False
                            lkb_Lote.Enabled = False
                        End If

                        ' The warehouse can be chosen only when the company uses warehouse control
                        ' and this user is also allowed to pick one; failing either condition
                        ' disables the warehouse controls.
                        If Usa_Controle_por_Almoxarifado = 1 Then
                            If X_Permitir_Usuario_Almoxarifado = True Then
                                txt_Almoxarifado.Enabled = True
                                lbl_Almoxarifado.Enabled = True
                                btn_Almoxarifado.Enabled = True
                                lab_Almoxarifado.Enabled = True
                            Else
                                txt_Almoxarifado.Enabled = False
                                lbl_Almoxarifado.Enabled = False
                                btn_Almoxarifado.Enabled = False
                                lab_Almoxarifado.Enabled = False
                            End If


                        Else
                            txt_Almoxarifado.Enabled = False
                            lbl_Almoxarifado.Enabled = False
                            btn_Almoxarifado.Enabled = False
                            lab_Almoxarifado.Enabled = False
                        End If

                        ' The typed-cost panel is shown or hidden rather than enabled, so without
                        ' X_Utiliza_Custo_Digitado the cost field is not visible at all.
                        If X_Utiliza_Custo_Digitado = True Then
                            Panel18.Visible = True
                            txt_VlCusto.Visible = True
                            lab_VlCusto.Visible = True
                        Else
                            Panel18.Visible = False
                            txt_VlCusto.Visible = False
                            lab_VlCusto.Visible = False
                        End If

                        ' The default warehouse is filled in even when the warehouse controls were
                        ' disabled above, so a locked field can still carry the default code.
                        If IsNumeric(Cod_Almoxarifado_Padrao) Then
                            txt_Almoxarifado.Text = Cod_Almoxarifado_Padrao
                            lbl_Almoxarifado.Text = Ds_Almoxarifado_Padrao
                        End If

                        Carrega_Dados_Cabecalho()

                        ' Runs after the header data is loaded, so the payment-linked discount
                        ' uses the current order header.
                        If X_Usa_Desconto_Valor = True Then
                            Usar_Desconto_Vinculado_Forma_Pagamento()
                        End If

                        txt_DescCampo = ""

                        frm_Principal.ErrorProvider.Clear()

                    ' Edit mode needs X_ALTERAR; without it nothing in this branch runs and the
                    ' fields keep their current state. Unlike Case 1, the promotion values and
                    ' snapshot arrays are kept, so the next Case 4 can compare against the loaded
                    ' data.
                    Case 3
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Habilita_Campo(ModoCampos.Incluir, Me)
                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False
                            Procedures.Configura_Campos(Me)
                            ' Delete is granted separately from change rights, so an editor may
                            ' still be refused deletion.
                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If

                            btn_Cancelar.Enabled = True

                            If X_Altera_Valor_Orcamento = False Then
                                txt_VlUnitario.Enabled = False
                            Else
                                txt_VlUnitario.Enabled = True
                            End If

                            If IsNumeric(frm_Orcamentos.txt_Moeda.Text) Then
                                txt_VlUnitario_Moeda.Enabled = True
                                lab_VlUnitario_Moeda.Enabled = True
                            Else
                                txt_VlUnitario_Moeda.Enabled = False
                                lab_VlUnitario_Moeda.Enabled = False
                            End If

                            If txt_VlUnitario_Moeda.Enabled = False Then
                                dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = False
                                dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = False
                            Else
                                dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = True
                                dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = True
                            End If


                            If Usa_Controle_por_Lote = 1 Then
                                txt_Lote.Enabled = True
                                lbl_Lote.Enabled = True
                                btn_Lote.Enabled = True
                                lkb_Lote.Enabled = True
                            Else
                                txt_Lote.Enabled = False
                                lbl_Lote.Enabled = False
                                btn_Lote.Enabled = False
                                lkb_Lote.Enabled = False
                            End If

                            If Usa_Controle_por_Almoxarifado = 1 Then
                                If X_Permitir_Usuario_Almoxarifado = True Then
                                    txt_Almoxarifado.Enabled = True
                                    lbl_Almoxarifado.Enabled = True
                                    btn_Almoxarifado.Enabled = True
                                    lab_Almoxarifado.Enabled = True
                                Else
                                    txt_Almoxarifado.Enabled = False
                                    lbl_Almoxarifado.Enabled = False
                                    btn_Almoxarifado.Enabled = False
                                    lab_Almoxarifado.Enabled = False
                                End If
                            Else
                                txt_Almoxarifado.Enabled = False
                                lbl_Almoxarifado.Enabled = False
                                btn_Almoxarifado.Enabled = False
                                lab_Almoxarifado.Enabled = False
                            End If

                            If X_Utiliza_Custo_Digitado = True Then
                                Panel18.Visible = True
                                txt_VlCusto.Visible = True
                                lab_VlCusto.Visible = True
                            Else
                                Panel18.Visible = False
                                txt_VlCusto.Visible = False
                                lab_VlCusto.Visible = False
                            End If

                            If X_Usa_Desconto_Valor = True Then
                                Usar_Desconto_Vinculado_Forma_Pagamento()
                            End If

                        End If
                    ' Returns to read mode, with New and Edit re-enabled only when the matching
                    ' rights are set.
                    Case 4 'cancelar
                        Habilita_Campo(ModoCampos.Leitura, Me)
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

                        ' Re-checks the promotion for the current product against the header's
                        ' payment form and issue date, passing the unit price box and the
                        ' promotion variables to the call.
                        Funcoes.Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Orcamentos.txt_FrPagto.Text, frm_Orcamentos.txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, False, Promocao)


                        ' Takes a snapshot of the screen. When the previous snapshot holds more
                        ' than one element, both are written to the history for this item's ID.
                        ' The current one then becomes the baseline. For example, after Case 1 the
                        ' baseline has length 1, so the first Case 4 writes nothing and only
                        ' stores the screen; a later Case 4 compares against it.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Procedures.Grava_Vetor_Dados_Tela(Me, "TBL_ORCAMENTOS_ITENS", lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If
                        Vetor_Dados_Anterior = Vetor_Dados_Atual


                End Select
            End If

            ' Reached whenever no exception occurs, including unknown command codes and refused
            ' edits.
            st_Status.Text = "Pronto."

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Makes sure the item is stored before printing, then opens the print settings and sets the
    ''' report filter to the current order.
    ''' </summary>
    Private Sub Relatorio()
        Try
            If Not IsNumeric(lbl_ID.Text) Then
                ' An item with no numeric ID has never been saved, so it is saved first; if it
                ' still has no ID the save failed and printing is abandoned.
                Gravar(0)
                If Not IsNumeric(lbl_ID.Text) Then Exit Sub
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                ' A disabled Edit button means the form is already in insert or edit mode, since
                ' Controla_Botoes turns it off in both cases, so unsaved changes may exist.
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                        Gravar(0)
                    End If
                End If
            End If

            st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
            ' The report filter selects only rows of SEL_ORCAMENTOS whose order code equals the
            ' one shown on this form.
            Ds_Formula_Relatorio = "{SEL_ORCAMENTOS.CD_ORCAMENTO} = " & ed_Orcamento.Text

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Checks run in order and each one exits early: fiscal printout, order status, non-fiscal
    ''' printout when X_PDV is set, Edit availability, overdue date and the allowed days since the
    ''' record was registered. Only when all of them pass does the form enter edit mode.
    ''' </summary>
    Private Sub Alterar()
        Try
            '*********** necessário para verificar se o orçamento foi impresso por ecf, se sim não será possível alterar o item em questão (por causa do pafecf)
            If CBool(Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & ed_Orcamento.Text, "", "", False)) Then
                MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            End If


            ' Status codes block editing: 6 is a merged order, 2 is finished or invoiced, and 4 is
            ' cancelled. A non-numeric status makes CDbl throw, and the Catch then reports the
            ' error.
            If CDbl(frm_Orcamentos.ed_Status.Text) = 6 Then
                MsgBox("Orçamento Mesclado. IMPOSSÍVEL FAZER ALTERAÇÕES.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            ElseIf CDbl(frm_Orcamentos.ed_Status.Text) = 2 Then
                MsgBox("Atenção... O Lançamento Nr. " & frm_Orcamentos.lbl_Cod.Text & " FINALIZADO OU FATURADO." & vbCr & "IMPOSSÍVEL FAZER ALTERAÇÕES.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            ElseIf CDbl(frm_Orcamentos.ed_Status.Text) = 4 Then
                MsgBox("Atenção... O Lançamento Nr. " & frm_Orcamentos.lbl_Cod.Text & " CANCELADO." & vbCr & "IMPOSSÍVEL FAZER ALTERAÇÕES.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            End If

            If X_PDV = True Then
                If CBool(Funcoes.Busca_Campo_Tabela("", "", "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & frm_Orcamentos.lbl_Cod.Text, "", "", False)) Then
                    MsgBox("DAV Atual já foi Emitido! Impossível Alterar.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            ' Exits without a message when Edit is off, either because of missing rights or
            ' because an edit is already in progress.
            If btn_Editar.Enabled = False Then
                Exit Sub
            End If

            ' Overdue orders are refused; the message, if any, comes from Get_Lancamento_Vencido.
            If Get_Lancamento_Vencido(frm_Orcamentos.txt_DtVencimento.Text, Me, True, False) Then
                Exit Sub
            End If

            If Verifica_Dias_Alterar_Dados(Me, ed_DtCadastro.Text) = False Then
                Exit Sub
            End If

            Controla_Botoes(3)
            If txt_Produto.Enabled = True Then txt_Produto.Focus()
            st_Status.Text = "Pronto."

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' A saved item (numeric ID) is reloaded from the database by its item number, which discards
    ''' the changes on screen. An unsaved one is cleared and the form restarts in new-item mode.
    ''' </summary>
    Private Sub Cancelar()
        Try
            If IsNumeric(lbl_ID.Text) Then
                Codigo_Pesquisado = ed_Item.Text
                Localizar()
            Else
                ' Controls are cleared before the last-sale grid is reloaded with 0 and the
                ' new-item setup runs, so that setup fills an empty screen.
                Procedures.Type_Cast(Me)
                Carrega_Grid_Ultima_Venda(0)
                Controla_Botoes(1)
            End If
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub


End Class

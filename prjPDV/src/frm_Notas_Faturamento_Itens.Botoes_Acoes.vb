' Drives the toolbar of the invoice-item form. It assigns button icons, switches the form between
' include, alter and view modes under the user's permission flags, and runs the alter, cancel,
' delete and report actions. Each action ends up in Controla_Botoes, which reads TbPermissoes and
' module-level switches such as Usa_Controle_por_Lote, X_Altera_CME and X_Altera_Valor_Faturamento
' to decide which fields and buttons are live. The item form reads the parent
' frm_Notas_Faturamento directly for its status, currency, payment and date fields, and writes
' zeroed freight, insurance, other and discount values back into it. Every routine catches its own
' exceptions and passes the message, with its method name, to Trata_Erros.
Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variáveis"

#End Region

#Region "Rotinas Diversas"
    'Carrega_Imagens : 16/11/2006
    Private Sub Carrega_Imagens()
        ' Icons come by index from the image list shared on frm_Principal. If any index is out of
        ' range, the exception skips every assignment after it, because one Catch wraps the whole
        ' block.
        Try
            bar_Menu.ImageList = frm_Principal.img_Menus
            btn_Novo.Image = frm_Principal.img_Menus.Images.Item(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images.Item(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images.Item(2)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images.Item(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images.Item(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images.Item(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            btn_Detalhamento.Image = frm_Principal.img_Menus.Images.Item(10)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images.Item(96)
            btn_VerificarEstoque_Itens_NF.Image = frm_Principal.img_Menus.Images.Item(102)
        Catch Exceção As Exception
            Call Trata_Erros(Exceção.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    'Controla_Botoes : 22/05/2007
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            ' Setting the status text and then calling DoEvents lets the label repaint before the
            ' mode switch runs. The text only returns to "Pronto." if nothing throws.
            st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()
            Me.Tag = ""
            ' When the user may neither include, delete nor alter, all fields are disabled and the
            ' four editing buttons are turned off whatever Comando holds, so the requested mode is
            ' ignored. Comando values other than 1, 3 and 4 match no Case and change nothing.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                'HABILITA OU DESABILITA CAMPOS
                Call Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else
                Select Case Comando
                    Case 1 'SITUAÇÃO -> INCLUIR
                        'HABILITA OU DESABILITA CAMPOS
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Call Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Call Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If
                        Call Configura_Campos(Me)
                        ' Both change-log snapshots are reset to one-element arrays. Case 4 only
                        ' logs when the previous snapshot has more than one element, so the first
                        ' view after a new item records no differences.
                        Vetor_Dados_Atual = New String(0) {}
                        Vetor_Dados_Anterior = New String(0) {}

                        ' Promotion state left from the previous item is cleared, so a new item
                        ' starts with no promotion until Get_Produto_Promocao runs again in view
                        ' mode.
                        X_Produto_Promocao = False

                        Promocao = Nothing

                        Ds_Mensagem_Promocao = ""

                        lbl_Tabela_Preco.Text = ""
                        lbl_Desconto_especial.Text = ""
                        lbl_Tabela_Preco_Nome.Text = ""
                        Cod_Tabela_Preco_Validar = ""

                        'ZERO A ALIQUOTA DE ST DO ITEM
                        txt_AliquotaICMS_ST.Text = 0
                        txt_PrMargem_ST.Text = 0

                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False

                        btn_Cancelar.Enabled = True

                        ' Focus is only moved to the product field when it is enabled, since a
                        ' disabled control cannot take focus.
                        If txt_Produto.Enabled = True Then
                            txt_Produto.Focus()
                        End If

                        ' The foreign-currency unit price is editable only when the parent note's
                        ' currency field holds a number. Empty or text values disable it.
                        If IsNumeric(frm_Notas_Faturamento.txt_Moeda.Text) = True Then
                            txt_VlUnitario_Moeda.Enabled = True
                            lab_VlUnitario_Moeda.Enabled = True
                        Else
                            txt_VlUnitario_Moeda.Enabled = False
                            lab_VlUnitario_Moeda.Enabled = False
                        End If

                        ' A new item starts with a delivered quantity of 1.
                        txt_NrQuantidade_Entregue.Text = 1

                        If X_Comissao_NF = True Then
                            txt_PrComissao.Enabled = True
                        Else
                            txt_PrComissao.Enabled = False
                        End If

                        ' The ICMS rate field is enabled first. When Codigo_Usuario is nonzero,
                        ' the X_Altera_ICMS checks below may turn it back off. When Codigo_Usuario
                        ' is zero, the rate and the CME controls keep the state set here and by
                        ' Configura_Campos.
                        txt_Aliquota_ICMS.Enabled = True
                        lab_Aliquota_ICMS.Enabled = True

                        If Codigo_Usuario <> 0 Then
                            If X_Altera_CME = True Then
                                lkb_CME.Enabled = True
                            Else
                                lkb_CME.Enabled = False
                            End If
                            If X_Altera_CME = True Then
                                txt_CME.Enabled = True
                            Else
                                txt_CME.Enabled = False
                            End If
                            If X_Altera_CME = True Then
                                btn_CME.Enabled = True
                            Else
                                btn_CME.Enabled = False
                            End If
                            If X_Altera_ICMS = True Then
                                txt_Aliquota_ICMS.Enabled = True
                            Else
                                txt_Aliquota_ICMS.Enabled = False
                            End If
                            If X_Altera_ICMS = True Then
                                lab_Aliquota_ICMS.Enabled = True
                            Else
                                lab_Aliquota_ICMS.Enabled = False
                            End If
                        End If

                        txt_Motivo_VlUnitario.Visible = False
                        lab_Motivo_VlUnitario.Visible = False

                        Call Formata_Campos()
                        Call Get_Venda_Ordem()


                        Call Carrega_Dados_Cabecalho()

                        ' The lot fields follow Usa_Controle_por_Lote, and only the value 1
                        ' enables them.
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

                        ' The warehouse fields need both Usa_Controle_por_Almoxarifado = 1 and the
                        ' user flag X_Permitir_Usuario_Almoxarifado; if either is missing, all
                        ' four controls are disabled.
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

                        ' The default warehouse is filled in whenever its code is numeric, even if
                        ' the warehouse fields were just disabled. A user without warehouse rights
                        ' therefore still gets the default value.
                        If IsNumeric(Cod_Almoxarifado_Padrao) = True Then
                            txt_Almoxarifado.Text = Cod_Almoxarifado_Padrao
                            lbl_Almoxarifado.Text = Ds_Almoxarifado_Padrao
                        End If


                        ' A locked unit-price field is also painted ButtonFace so it looks
                        ' read-only. Window restores the normal look when
                        ' X_Altera_Valor_Faturamento allows editing.
                        If X_Altera_Valor_Faturamento = False Then
                            txt_VlUnitario.Enabled = False
                            txt_VlUnitario.BackColor = SystemColors.ButtonFace
                        Else
                            txt_VlUnitario.Enabled = True
                            txt_VlUnitario.BackColor = SystemColors.Window
                        End If

                        Call Get_Vendedor_Cliente()

                        txt_DescCampo = ""

                        ' Validation marks left from earlier input are cleared for the fresh
                        ' entry.
                        frm_Principal.ErrorProvider.Clear()
                    Case 3 'SITUAÇÃO -> ALTERAR
                        ' Without alter permission this case does nothing, so the buttons and
                        ' fields keep their previous state.
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            'HABILITA OU DESABILITA CAMPOS
                            Call Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False
                            Call Configura_Campos(Me)

                            ' Unlike include mode, delete here follows the X_EXCLUIR permission.
                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If

                            btn_Cancelar.Enabled = True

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

                            If IsNumeric(frm_Notas_Faturamento.txt_Moeda.Text) = True Then
                                txt_VlUnitario_Moeda.Enabled = True
                                lab_VlUnitario_Moeda.Enabled = True
                            Else
                                txt_VlUnitario_Moeda.Enabled = False
                                lab_VlUnitario_Moeda.Enabled = False
                            End If

                            ' Bloqueia_Aliquota_ICMS runs before the X_Altera_ICMS checks below.
                            ' When Codigo_Usuario is nonzero, those checks can still override the
                            ' rate field's enabled state.
                            Call Bloqueia_Aliquota_ICMS()

                            Call Get_Venda_Ordem()

                            If X_Altera_Valor_Faturamento = False Then
                                txt_VlUnitario.Enabled = False
                                txt_VlUnitario.BackColor = SystemColors.ButtonFace
                            Else
                                txt_VlUnitario.Enabled = True
                                txt_VlUnitario.BackColor = SystemColors.Window
                            End If

                            If X_Comissao_NF = True Then
                                txt_PrComissao.Enabled = True
                            Else
                                txt_PrComissao.Enabled = False
                            End If

                            If Codigo_Usuario <> 0 Then
                                If X_Altera_CME = True Then
                                    lkb_CME.Enabled = True
                                Else
                                    lkb_CME.Enabled = False
                                End If
                                If X_Altera_CME = True Then
                                    txt_CME.Enabled = True
                                Else
                                    txt_CME.Enabled = False
                                End If
                                If X_Altera_CME = True Then
                                    btn_CME.Enabled = True
                                Else
                                    btn_CME.Enabled = False
                                End If
                                If X_Altera_ICMS = True Then
                                    txt_Aliquota_ICMS.Enabled = True
                                Else
                                    txt_Aliquota_ICMS.Enabled = False
                                End If
                                If X_Altera_ICMS = True Then
                                    lab_Aliquota_ICMS.Enabled = True
                                Else
                                    lab_Aliquota_ICMS.Enabled = False
                                End If
                            End If
                        End If
                    Case 4 'SITUAÇÃO -> VISUALIZAR
                        'HABILITA OU DESABILITA CAMPOS
                        Call Habilita_Campo(2, Me)

                        ' In view mode, New and Edit follow their permissions, while Save, Delete
                        ' and Cancel are always off.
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

                        ' Promotion data is looked up again for the displayed product, using the
                        ' parent note's payment and issue-date fields together with the unit-price
                        ' box.
                        Call Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Notas_Faturamento.txt_FrPagto.Text, frm_Notas_Faturamento.txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, False, Promocao)

                        ' Change-log trace: after an include, Anterior has length 1, so the first
                        ' view only stores Atual. After a later edit and save, the form returns
                        ' here with Anterior holding that earlier snapshot. Grava_Vetor_Dados_Tela
                        ' then receives both arrays, keyed by lbl_ID, for
                        ' TBL_NOTAS_FATURAMENTO_ITENS.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        If Vetor_Dados_Anterior.Length > 1 Then
                            Call Grava_Vetor_Dados_Tela(Me, "TBL_NOTAS_FATURAMENTO_ITENS", lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If

                        ' The current snapshot becomes the baseline that the next view compares
                        ' against.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select
            End If
            st_Status.Text = "Pronto."
        Catch Exceção As Exception
            Call Trata_Erros(Exceção.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    'Relatório : 22/05/2007
    Private Sub Relatorio()
        Try
            ' A report needs a saved item. An unsaved one is saved with Gravar(0), and if lbl_ID
            ' is still not numeric afterwards, the report is dropped.
            If IsNumeric(lbl_ID.Text) = False Then
                Call Gravar(0)
                If IsNumeric(lbl_ID.Text) = False Then
                    Exit Sub
                End If
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    ' While editing with alter permission, the user is asked whether to save.
                    ' Answering No still goes on to the report, built from the data already
                    ' stored.
                    If btn_Editar.Enabled = False Then 'botão  desabilitado, significa que esta alterando
                        If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = vbYes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If

            st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' The report formula filters on the launch code exactly as typed in ed_Lancamento,
            ' concatenated without numeric conversion.
            Ds_Formula_Relatorio = "{SRE_NOTAS_FATURAMENTO.CD_LANCAMENTO} = " & ed_Lancamento.Text

        Catch Exceção As Exception
            Call Trata_Erros(Exceção.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Rotinas de Tratamento de Botões"
    'Alterar : 22/05/2007
    Private Sub Alterar()
        Try
            ' Alteration is refused when the parent note's status is 2 or 99, which the message
            ' shows as finalized or invoiced.
            If frm_Notas_Faturamento.ed_Status.Text = 2 Or frm_Notas_Faturamento.ed_Status.Text = 99 Then
                MsgBox("Atenção... Nota Fiscal Nr. " & ed_Documento.Text & " FINALIZADA OU FATURADA." & Chr(13) & _
                       "IMPOSSÍVEL FAZER ALTERAÇÕES.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Only the first three characters of the NF-e status are compared. The messages treat
            ' 101 as cancelled and 301 or 302 as denied.
            If Mid(frm_Notas_Faturamento.ed_Status_NFE.Text, 1, 3) = "101" Then
                MsgBox("Atenção... NF-e Nr. " & ed_Documento.Text & " CANCELADA." & Chr(13) & _
                       "IMPOSSÍVEL FAZER ALTERAÇÕES.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If Mid(frm_Notas_Faturamento.ed_Status_NFE.Text, 1, 3) = "301" Or Mid(frm_Notas_Faturamento.ed_Status_NFE.Text, 1, 3) = "302" Then
                MsgBox("Atenção... NF-e Nr. " & ed_Documento.Text & " DENEGADA." & Chr(13) & _
                       "IMPOSSÍVEL FAZER ALTERAÇÕES.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' The edit-button check comes after the status checks, so those warnings appear even
            ' when the user has no edit rights.
            If btn_Editar.Enabled = False Then Exit Sub

            ' A False result from Verifica_Dias_Alterar_Dados, given the registration date, stops
            ' the edit before any mode change.
            If Verifica_Dias_Alterar_Dados(Me, ed_DtCadastro.Text) = False Then
                Exit Sub
            End If

            ' Only after every guard passes does the form switch to alter mode; Controla_Botoes(3)
            ' still re-checks X_ALTERAR itself.
            Call Controla_Botoes(3)

            If txt_Produto.Enabled = True Then
                txt_Produto.Focus()
            End If
            st_Status.Text = "Pronto."
        Catch Exceção As Exception
            Call Trata_Erros(Exceção.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    'Cancelar : 22/05/2007
    Private Sub Cancelar()
        Try
            ' For a saved item, cancel reloads the stored record through Codigo_Pesquisado and
            ' Localizar, which throws away the unsaved edits. For an unsaved item, Type_Cast runs
            ' and the form resets to include mode.
            If IsNumeric(lbl_ID.Text) = True Then
                Codigo_Pesquisado = ed_Item.Text
                Call Localizar()
            Else
                Call Type_Cast(Me)
                Call Controla_Botoes(1)
            End If
        Catch Exceção As Exception
            Call Trata_Erros(Exceção.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    'Excluir : 22/05/2007
    Private Sub Excluir()
        Try
            ' Exits when the delete button is disabled, so the permission and mode rules that
            ' Controla_Botoes applies also hold for any other path that calls this routine.
            If btn_Excluir.Enabled = False Then Exit Sub

            st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()

            If IsNumeric(lbl_ID.Text) = True Then
                ' DefaultButton2 makes No the default answer, so pressing Enter does not delete.
                If MsgBox("Confirma Exclusão do Item de Saída : " & lbl_Produto.Text & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If

                Call Loading_Inicia()
                ' Dependent rows for the same launch and item are removed before the item row
                ' itself; the commissions table keys the item as CD_ITEM_VENDA. CLng(Val(...))
                ' turns "15" into 15, while text that does not start with digits becomes 0, giving
                ' a filter on code 0.
                Call Deleta_Dados("TBL_NOTAS_FATURAMENTO_ITENS_NUMEROS_SERIE", "CD_LANCAMENTO = " & CLng(Val(ed_Lancamento.Text)) & " AND CD_ITEM_NF = " & CLng(Val(ed_Item.Text)))
                Call Deleta_Dados("TBL_NOTAS_FATURAMENTO_ITENS_COMISSOES", "CD_LANCAMENTO = " & CLng(Val(ed_Lancamento.Text)) & " AND CD_ITEM_VENDA = " & CLng(Val(ed_Item.Text)))
                Call Deleta_Dados("TBL_NOTAS_FATURAMENTO_ITENS_EXPORTACAO", "CD_LANCAMENTO = " & CLng(Val(ed_Lancamento.Text)) & " AND CD_ITEM_NF = " & CLng(Val(ed_Item.Text)))
                Call Deleta_Dados("TBL_NOTAS_FATURAMENTO_ITENS", "(CD_LANCAMENTO = " & CLng(Val(ed_Lancamento.Text)) & ") AND (CD_ITEM = " & CLng(Val(ed_Item.Text)) & ")")

                'cONTROLA O FRETE DEPOIS DE EXCLUIR A MERCADORIA
                Call Zerar_Valores_Rateio(False)

                ' After the rows are gone, the header's freight values are cleared without a
                ' prompt (argument False). Linha_Atual then drops by one before Atualiza_Item
                ' runs.
                Linha_Atual = Linha_Atual - 1
                Atualiza_Item()
            Else
                ' For an unsaved entry, delete only confirms discarding it, and nothing in the
                ' database is touched.
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            ' Both branches refresh the item totals and then start a new item with Novo(2).
            Call Carrega_Totais_Itens()
            Call Novo(2)

            If txt_Produto.Enabled = True Then
                txt_Produto.Focus()
            End If
            st_Status.Text = "Pronto."
        Catch Exceção As Exception
            Call Trata_Erros(Exceção.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Rotinas de Controle de Valores"
    ''' <summary>
    ''' Returns False only when the user declines the prompt. It returns True when Verifica_Frete is
    ''' false and nothing is changed, or when the values are zeroed. Because True is assigned before
    ''' the Try, an exception also leaves it True, and a call with X_Mensagem False never asks.
    ''' </summary>
    Private Function Zerar_Valores_Rateio(ByVal X_Mensagem As Boolean) As Boolean
        Zerar_Valores_Rateio = True
        Try
            If Verifica_Frete() = True Then
                If X_Mensagem = True Then
                    If MsgBox("Os Valores de Frete, Valor de Outras e Seguro serão Apagados devido o Calculo do Rateio?" & Chr(13) & _
                              "Confirma Operação?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbNo Then
                        Zerar_Valores_Rateio = False
                    End If
                End If
                If Zerar_Valores_Rateio = True Then
                    ' The header row's freight, insurance, other and discount values are zeroed in
                    ' the database first. GravarMD5 then runs for the same CD_LANCAMENTO filter,
                    ' and finally the parent form's boxes are set to "0,00" so the screen matches
                    ' the stored row.
                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET VL_FRETE = 0, VL_SEGURO = 0, VL_OUTRAS = 0, VL_DESCONTO = 0 WHERE CD_LANCAMENTO = " & CLng(Val(ed_Lancamento.Text)))

                    Call GravarMD5(String.Format("CD_LANCAMENTO = {0}", CLng(Val(ed_Lancamento.Text))), "TBL_NOTAS_FATURAMENTO", "")

                    frm_Notas_Faturamento.txt_VlFrete_NF.Text = "0,00"
                    frm_Notas_Faturamento.txt_VlOutras.Text = "0,00"
                    frm_Notas_Faturamento.txt_VlSeguro.Text = "0,00"

                    frm_Notas_Faturamento.txt_VlDesconto.Text = "0,00"
                End If
            End If
        Catch Exceção As Exception
            Call Trata_Erros(Exceção.Message & vbNewLine & _
                             "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Function
#End Region
End Class

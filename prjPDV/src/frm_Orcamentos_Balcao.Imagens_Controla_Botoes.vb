' Loads the toolbar images for this form and switches its controls between new, edit, cancel and
' read-only states according to the current user's permission row. Get_Permissao_User_OLD passes a
' query for this form and user to Abrir_RecordSet with TbPermissoes, and adds a read-only suffix
' to the caption. Controla_Botoes reads X_INCLUIR, X_EXCLUIR and X_ALTERAR from that same
' recordset on every call, so TbPermissoes must already be open on a row before it runs.
' Controla_Botoes also shares the Vetor_Dados_Atual and Vetor_Dados_Anterior arrays across calls:
' case 1 resets them and case 4 captures the screen and compares it with the previous capture.
' Every method sends its exceptions to Trata_Erros with the method and form names.
Imports System.ComponentModel
Partial Public Class frm_Orcamentos_Balcao
    ''' <summary>
    ''' Configures TbPermissoes and fills it through Abrir_RecordSet, then marks the caption
    ''' read-only when the user has none of the three editing flags.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte
        Try
            ' The status text is set and DoEvents is called so the status bar repaints before the
            ' blocking database query runs.
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            Application.DoEvents()
            Dim vl_Where As String = ""
            ' The connection and client-side cursor are set on the recordset before
            ' Abrir_RecordSet uses it.
            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            ' Rows are matched on this form's Name and Codigo_Usuario, so DS_NOMEFORM must hold
            ' exactly the runtime form name for any permission row to be found.
            vl_Where = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPermissoes, vl_Where)
            vl_Where = String.Empty
            ' The suffix is added only when all three flags are False; if any one is True the
            ' caption is unchanged. With no matching row, the field reads fail and control goes to
            ' the Catch block.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Me.Text &= " - SOMENTE LEITURA"
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Takes every toolbar image by fixed index from the shared frm_Principal.img_Menus list. An
    ''' index beyond the list raises, and the buttons after it keep no image because the Catch ends
    ''' the method.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            ' The menu bar uses the same image list, so indexes set elsewhere on bar_Menu refer to
            ' the same images.
            bar_Menu.ImageList = frm_Principal.img_Menus
            btn_Novo.Image = frm_Principal.img_Menus.Images(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images(22)
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            btn_Detalhamento.Image = frm_Principal.img_Menus.Images(10)
            btn_Nota.Image = frm_Principal.img_Menus.Images(21)
            btn_Copiar.Image = frm_Principal.img_Menus.Images(31)
            btn_Importar_Doc.Image = frm_Principal.img_Menus.Images(60)
            btn_Pedidos.Image = frm_Principal.img_Menus.Images(116)
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)
            btn_Atualiza_Status.Image = frm_Principal.img_Menus.Images(25)
            btn_Finalizar.Image = frm_Principal.img_Menus.Images(11)
            btn_CancelaNF.Image = frm_Principal.img_Menus.Images(22)
            btn_Voltar_Status.Image = frm_Principal.img_Menus.Images(101)
            btn_Historico.Image = frm_Principal.img_Menus.Images(15)
            btn_Gerar_Ordem_Servico.Image = frm_Principal.img_Menus.Images(115)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Comando 1 prepares a new record, 3 starts editing and 4 cancels. Any other value skips the
    ''' Select body and only runs the common code after it.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()
            ' Me.Tag is cleared on every call, whichever branch runs.
            Me.Tag = ""
            '==========================================
            If (TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False) Then
                ' A user without include, delete and alter rights gets Habilita_Campo mode 2 and
                ' four disabled editing buttons whatever Comando is. That path also skips the lock
                ' and screen-capture steps in the cases below.
                Call Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else
                Select Case Comando
                    Case 1
                        ' Inside case 1 the include flag alone decides both Salvar and Excluir,
                        ' unlike case 3, where Excluir follows X_EXCLUIR.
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
                        ' Here the lock call's return value is ignored, while case 3 leaves the
                        ' method when the same call with mode 1 returns True.
                        Call Set_Registro_Bloqueado(True, 0, TbCabecalho, Me)
                        '========================================================================
                        ReDim Vetor_Dados_Atual(0) : ReDim Vetor_Dados_Anterior(0)
                        '========================================================================
                        If IsNumeric(Vl_Frete) = False Then Vl_Frete = "0"
                        ' Vl_Frete was forced to "0" on the line above when it is not numeric, so
                        ' the freight box always receives numeric text.
                        txt_VlFrete.Text = Vl_Frete
                        ' The default type is copied only when its code is numeric; otherwise the
                        ' box keeps whatever text it already had.
                        If IsNumeric(Cod_Tipo_Orcamento_Padrao) = True Then
                            txt_Tipo_Orcamento.Text = Cod_Tipo_Orcamento_Padrao
                            lbl_Tipo_Orcamento.Text = Ds_Tipo_Orcamento_Padrao
                        End If
                        If X_Permitir_Desconto_Item = True Then
                            txt_VlDesconto_Item.Enabled = True
                            lab_VlDesconto_Item.Enabled = True
                            txt_PrDesconto_Item.Enabled = True
                            lab_PrDesconto_Item.Enabled = True
                        Else
                            txt_VlDesconto_Item.Enabled = False
                            lab_VlDesconto_Item.Enabled = False
                            txt_PrDesconto_Item.Enabled = False
                            lab_PrDesconto_Item.Enabled = False
                        End If
                        ' This flag controls only visibility. Editability of the commission box is
                        ' set separately by X_Comissao_Orcamento further down, so it needs both
                        ' flags to be usable.
                        If X_Utiliza_Custo_Digitado = True Then
                            txt_VlCusto.Visible = True
                            lab_VlCusto.Visible = True
                        Else
                            txt_VlCusto.Visible = False
                            lab_VlCusto.Visible = False
                        End If
                        If X_Habilitar_Comissao = True Then
                            txt_PrComissao.Visible = True
                            lab_PrComissao.Visible = True
                        Else
                            txt_PrComissao.Visible = False
                            lab_PrComissao.Visible = False
                        End If
                        ' Only the value 1 enables the packaging controls; any other value
                        ' disables them.
                        If Usa_Tipo_Embalagem = 1 Then
                            txt_Tipo_Embalagem.Enabled = True
                            lbl_Tipo_Embalagem.Enabled = True
                            btn_Tipo_Embalagem.Enabled = True
                            lab_Tipo_Embalagem.Enabled = True
                        Else
                            txt_Tipo_Embalagem.Enabled = False
                            lbl_Tipo_Embalagem.Enabled = False
                            btn_Tipo_Embalagem.Enabled = False
                            lab_Tipo_Embalagem.Enabled = False
                        End If
                        ' The logic is inverted here: when X_Fluxograma_Situacoes is True the
                        ' situation controls are disabled, so the situation cannot be typed by
                        ' hand.
                        If X_Fluxograma_Situacoes = True Then
                            txt_Status_Situacao.Enabled = False
                            lbl_Status_Situacao.Enabled = False
                            btn_Status_Situacao.Enabled = False
                            lab_Status_Situacao.Enabled = False
                        Else
                            txt_Status_Situacao.Enabled = True
                            lbl_Status_Situacao.Enabled = True
                            btn_Status_Situacao.Enabled = True
                            lab_Status_Situacao.Enabled = True
                        End If
                        If IsNumeric(Cd_Situacao) = True Then
                            txt_Status_Situacao.Text = Cd_Situacao
                            lbl_Status_Situacao.Text = Ds_Situacao
                        End If
                        btn_Abrir_Ordem_Servico.Enabled = False
                        ' Promotion, item discount and payment-index state left over from the
                        ' previous record is cleared so it cannot leak into the new one.
                        X_Produto_Condicao_Especial = False

                        X_Produto_Promocao = False
                        Promocao = Nothing
                        Ds_Mensagem_Promocao = ""
                        Vl_Desconto_Itens = ""
                        Pr_Indice_Forma_Pagamento = 0
                        lbl_Estoque.Text = ""
                        '#################################################
                        txt_Produto.Text = "" : lbl_Produto.Text = "" : lbl_Unidade.Text = ""
                        ' Blank or all-space defaults fall back to fixed texts; for example,
                        ' Ds_Validade_Padrao of "   " leaves "30 DIAS" in the box.
                        If Trim(Ds_Impostos_Padrao) <> "" Then txt_Impostos.Text = Ds_Impostos_Padrao Else txt_Impostos.Text = "A COMBINAR"

                        If Trim(Ds_Validade_Padrao) <> "" Then txt_Validade.Text = Ds_Validade_Padrao Else txt_Validade.Text = "30 DIAS"
                        btn_Novo.Enabled = False : btn_Editar.Enabled = False : btn_Cancelar.Enabled = True
                        ' All summary totals are zeroed because no items exist yet for the new
                        ' record.
                        ed_VlTotal_Media_Lucro.Text = 0 : ed_VlTotal_Media_Margem.Text = 0 : ed_PrTotal_Media_Margem.Text = 0 : ed_VlTotal_Qtde.Text = 0 : ed_VlTotalNF.Text = 0 : ed_VlProdutos.Text = 0 : ed_AcrescimoTotalItens.Text = 0
                        ed_VlTotal_Desconto.Text = 0 : ed_VlICMS_Subst.Text = 0 : ed_VlServicos.Text = 0 : ed_NrItens.Text = 0 : ed_VlIPI.Text = 0
                        txt_Motivo_VlUnitario.Text = ""
                        txt_VlCusto.Text = ""
                        txt_PrComissao.Text = ""
                        ' Both dates come from Busca_DataHora_Servidor rather than the local
                        ' clock.
                        txt_DtEmissao.Text = Busca_DataHora_Servidor(1)
                        txt_DtEntrega.Text = Busca_DataHora_Servidor(1)
                        If X_Validar_Vencimento = True Then
                            ' This must run after txt_DtEmissao is filled, because it parses that
                            ' text. For example, an emission of 10/03 with
                            ' Nr_Dias_Validar_Vencimento of 15 gives a due date of 25/03.
                            txt_DtVencimento.Text = CDate(txt_DtEmissao.Text).AddDays(Nr_Dias_Validar_Vencimento)
                        End If
                        If X_Altera_Orcamento_Vencido = False Then
                            txt_DtVencimento.Enabled = False
                        Else
                            txt_DtVencimento.Enabled = True
                        End If
                        ' The CancelEventArgs only satisfies the handler's signature; its Cancel
                        ' value is not read afterwards.
                        Dim e As New CancelEventArgs
                        If IsNumeric(Cod_Status_Padrao) = True Then
                            ed_Status.Text = Cod_Status_Padrao
                            lbl_Status.Text = Ds_Status_Padrao
                        Else
                            ' Without a numeric default the status falls back to 1, and the
                            ' validating handler is called directly so its lookup runs without
                            ' focus leaving the box.
                            ed_Status.Text = 1
                            Call ed_Status_Validating(Me, e)
                        End If
                        txt_DescCampo = ""
                        If X_Altera_Valor_Orcamento = False Then
                            txt_VlUnitario.Enabled = False
                            txt_VlUnitario.BackColor = SystemColors.ButtonFace
                        Else
                            txt_VlUnitario.Enabled = True
                            txt_VlUnitario.BackColor = SystemColors.Window
                        End If
                        Dim Cancela_FrPagto As New CancelEventArgs
                        Dim Cancela_Carteira As New CancelEventArgs
                        If IsNumeric(Cd_FrPagamento) = True Then
                            txt_FrPagto.Text = Cd_FrPagamento
                            ' The handler is called directly with the form name as sender, and its
                            ' Cancel result is ignored.
                            txt_FrPagto_Validating(Me.Name, Cancela_FrPagto)
                            Dim vl_Cd_FrPagto As Long
                            ' The code is read back from the box after validation. TryParse stops
                            ' a non-numeric value from reaching the count, and any discount row
                            ' for it (for example, 2 rows for code 12) sets the flag. Both
                            ' branches then call Usar_Desconto_Vinculado_Forma_Pagamento, which
                            ' runs after the flag is set.
                            If Long.TryParse(Trim(txt_FrPagto.Text), vl_Cd_FrPagto) AndAlso Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS", "CD_FORMA_PAGAMENTO = " & vl_Cd_FrPagto) > 0 Then
                                X_Usa_Desconto_Valor = True
                                Call Usar_Desconto_Vinculado_Forma_Pagamento()
                            Else
                                X_Usa_Desconto_Valor = False
                                Call Usar_Desconto_Vinculado_Forma_Pagamento()
                            End If


                        End If
                        If IsNumeric(Cd_Carteira) = True Then
                            txt_Carteira.Text = Cd_Carteira
                            txt_Carteira_Validating(Me.Name, Cancela_Carteira)
                        End If
                        If X_Comissao_Orcamento = True Then
                            txt_PrComissao.Enabled = True
                            lab_PrComissao.Enabled = True
                        Else
                            txt_PrComissao.Enabled = False
                            lab_PrComissao.Enabled = False
                        End If
                        ' Formatting runs after all defaults have been written into the controls.
                        Call Formata_Campos()
                        lbl_PrDesconto_Cascata.Text = ""
                        frm_Principal.ErrorProvider.Clear()
                    Case 3 ' Alterar
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            ' When the lock call returns True the method exits before any button
                            ' changes. That also skips the final panel update and leaves the
                            ' status text at its waiting message.
                            If Set_Registro_Bloqueado(True, 1, TbCabecalho, Me) = True Then Exit Sub
                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False
                            ' In this case Configura_Campos runs before Habilita_Campo, the
                            ' reverse of the order in case 1.
                            Call Configura_Campos(Me)
                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If


                            Call Habilita_Campo(1, Me)
                            btn_Cancelar.Enabled = True

                            ' The changed-values flag restarts at False for each edit session.
                            X_Alterou_Valores = False
                            ' These flag-driven blocks repeat those in case 1, so a change to one
                            ' of them must be made in both places to keep the new and edit screens
                            ' alike.
                            If X_Permitir_Desconto_Item = True Then
                                txt_VlDesconto_Item.Enabled = True
                                lab_VlDesconto_Item.Enabled = True
                                txt_PrDesconto_Item.Enabled = True
                                lab_PrDesconto_Item.Enabled = True
                            Else
                                txt_VlDesconto_Item.Enabled = False
                                lab_VlDesconto_Item.Enabled = False
                                txt_PrDesconto_Item.Enabled = False
                                lab_PrDesconto_Item.Enabled = False
                            End If
                            If X_Utiliza_Custo_Digitado = True Then
                                txt_VlCusto.Visible = True
                                lab_VlCusto.Visible = True
                            Else
                                txt_VlCusto.Visible = False
                                lab_VlCusto.Visible = False
                            End If
                            If X_Habilitar_Comissao = True Then
                                txt_PrComissao.Visible = True
                                lab_PrComissao.Visible = True
                            Else
                                txt_PrComissao.Visible = False
                                lab_PrComissao.Visible = False
                            End If
                            If Usa_Tipo_Embalagem = 1 Then
                                txt_Tipo_Embalagem.Enabled = True
                                lbl_Tipo_Embalagem.Enabled = True
                                btn_Tipo_Embalagem.Enabled = True
                                lab_Tipo_Embalagem.Enabled = True
                            Else
                                txt_Tipo_Embalagem.Enabled = False
                                lbl_Tipo_Embalagem.Enabled = False
                                btn_Tipo_Embalagem.Enabled = False
                                lab_Tipo_Embalagem.Enabled = False
                            End If
                            If X_Fluxograma_Situacoes = True Then
                                txt_Status_Situacao.Enabled = False
                                lbl_Status_Situacao.Enabled = False
                                btn_Status_Situacao.Enabled = False
                                lab_Status_Situacao.Enabled = False
                            Else
                                txt_Status_Situacao.Enabled = True
                                lbl_Status_Situacao.Enabled = True
                                btn_Status_Situacao.Enabled = True
                                lab_Status_Situacao.Enabled = True
                            End If
                            If X_Altera_Valor_Orcamento = False Then
                                txt_VlUnitario.Enabled = False
                                txt_VlUnitario.BackColor = SystemColors.ButtonFace
                            Else
                                txt_VlUnitario.Enabled = True
                                txt_VlUnitario.BackColor = SystemColors.Window
                            End If
                            If X_Comissao_Orcamento = True Then
                                txt_PrComissao.Enabled = True
                                lab_PrComissao.Enabled = True
                            Else
                                txt_PrComissao.Enabled = False
                                lab_PrComissao.Enabled = False
                            End If

                            Dim vl_Cd_FrPagto As Long
                            ' Unlike case 1, the discount flag is recomputed from the loaded
                            ' payment code without running its validating handler first.
                            If Long.TryParse(Trim(txt_FrPagto.Text), vl_Cd_FrPagto) AndAlso Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS", "CD_FORMA_PAGAMENTO = " & vl_Cd_FrPagto) > 0 Then
                                X_Usa_Desconto_Valor = True
                                Call Usar_Desconto_Vinculado_Forma_Pagamento()
                            Else
                                X_Usa_Desconto_Valor = False
                                Call Usar_Desconto_Vinculado_Forma_Pagamento()
                            End If
                            If X_Altera_Orcamento_Vencido = False Then
                                txt_DtVencimento.Enabled = False
                            Else
                                txt_DtVencimento.Enabled = True
                            End If
                        End If

                    Case 4 ' Cancela
                        Call Habilita_Campo(2, Me)
                        ' Mode 2 is passed to the lock routine on cancel, alongside 0 for new and
                        ' 1 for edit.
                        Call Set_Registro_Bloqueado(True, 2, TbCabecalho, Me)
                        ' Novo and Editar return according to the permission flags, while Salvar,
                        ' Excluir and Cancelar are always switched off.
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then btn_Novo.Enabled = True Else btn_Novo.Enabled = False
                        btn_Salvar.Enabled = False
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then btn_Editar.Enabled = True Else btn_Editar.Enabled = False

                        btn_Excluir.Enabled = False
                        btn_Cancelar.Enabled = False
                        frm_Principal.ErrorProvider.Clear()
                        ' This check comes after the permission settings, so any non-blank text in
                        ' lbl_Dav_Impresso_PDV overrides them and blocks edit and delete.
                        If Trim(lbl_Dav_Impresso_PDV.Text) <> "" Then
                            btn_Editar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If
                        '' Guarda Vetor ANTERIOR
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)
                        ' The history is written only when the previous capture has more than one
                        ' element. After case 1's ReDim(0) it has Length 1, so the first cancel
                        ' after a new record writes nothing and only stores the capture for the
                        ' next comparison.
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Call Grava_Vetor_Dados_Tela(Me, "TBL_ORCAMENTOS", Me.lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select
            End If
            '==========================================
            Call ControlaPainelComLabel()
            ' The emission date is disabled at the end of every path that reaches here, even after
            ' case 1 or 3 enabled the fields.
            txt_DtEmissao.Enabled = False
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' Any exception in the branches above ends up here, so the status text keeps its
            ' waiting message.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

' Sets up the note form's toolbar icons and decides which fields and buttons are usable, based on
' the current user's permission row and on the mode the form is entering. Get_Permissao_User_OLD
' opens that row into the shared TbPermissoes recordset. Controla_Botoes reads its X_INCLUIR,
' X_EXCLUIR and X_ALTERAR fields on every call, so TbPermissoes must already hold the row.
' Controla_Botoes takes a command byte: 1 prepares a blank note with defaults, 3 opens the loaded
' note for editing, and 4 returns to browse mode and logs changes by comparing screen snapshots.
' Progress is shown in the main form's status bar.
Imports MRG.Controls.UI

Imports ADODB


Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

#Region "Procedimentos Usados Para Exibição das Informações nos Controles"

    ''' <summary>
    ''' Loads this form's permission row for the current user into TbPermissoes and marks the window
    ''' as read-only when the user can neither include, delete nor alter. The function never assigns
    ''' its return value, so callers rely only on its side effects. Failures are passed to
    ''' Trata_Erros together with the method name.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' Lets the status bar repaint before the query runs.
            Application.DoEvents()

            Dim cmd As String

            With TbPermissoes
                ' A client-side cursor keeps the fetched row in the recordset after the query
                ' returns, so Controla_Botoes can read its fields later.
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Filters the permission view by the form's Name and the logged-in user's code. Only
            ' the current row's fields are read afterwards.
            cmd = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS " + _
                  "WHERE (DS_NOMEFORM = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbPermissoes, cmd)

            cmd = String.Empty

            ' The suffix is appended to the existing title, so each call adds it again.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then Me.Text = Me.Text & " - SOMENTE LEITURA"

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Function

    ''' <summary>
    ''' Assigns toolbar icons by fixed positions in the main form's shared image list. The indices
    ''' are not contiguous, and reordering that list changes which icon each button shows. An index
    ''' beyond the list's count throws, which skips every assignment after it and reports the error
    ''' through Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()

        Try

            ' Gives the menu bar the same image list the buttons draw from.
            bar_Menu.ImageList = frm_Principal.img_Menus

            btn_Novo.Image = frm_Principal.img_Menus.Images.Item(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images.Item(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images.Item(2)
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images.Item(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images.Item(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images.Item(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
            btn_Detalhamento.Image = frm_Principal.img_Menus.Images.Item(10)
            btn_Nota.Image = frm_Principal.img_Menus.Images.Item(21)
            btn_CancelaNF.Image = frm_Principal.img_Menus.Images.Item(22)
            btn_NFE.Image = frm_Principal.img_Menus.Images.Item(24)
            btn_ConsultaNFE.Image = frm_Principal.img_Menus.Images.Item(27)
            btn_Nfe_Detalhes.Image = frm_Principal.img_Menus.Images.Item(30)
            btn_Importar_Doc.Image = frm_Principal.img_Menus.Images.Item(60)
            btn_Visualiza.Image = frm_Principal.img_Menus.Images.Item(61)
            btn_Receituario.Image = frm_Principal.img_Menus.Images.Item(59)
            btn_Ajustar.Image = frm_Principal.img_Menus.Images.Item(70)
            btn_Importar_Dados.Image = frm_Principal.img_Menus.Images.Item(71)

            btn_Copiar.Image = frm_Principal.img_Menus.Images.Item(31)
            btn_Mivorio.Image = frm_Principal.img_Menus.Images.Item(85)
            btn_Custos.Image = frm_Principal.img_Menus.Images.Item(69)
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images.Item(96)
            btn_Markup.Image = frm_Principal.img_Menus.Images.Item(20)

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the mode in Comando (1 new, 3 edit, 4 browse) to fields and buttons, limited by the
    ''' permission row. Any other value changes nothing beyond the status messages.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()

            ' With every permission false, the form is locked whatever Comando asks for. The whole
            ' Select is skipped, so case 4's snapshot and change log never run for a read-only
            ' user.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else

            Select Case Comando

                Case 1

                    ' Without include permission the fields stay locked, but the rest of the
                    ' blank-note reset below still runs.
                    If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                        Habilita_Campo(1, Me)
                        btn_Salvar.Enabled = True
                        btn_Excluir.Enabled = True
                    Else
                        Habilita_Campo(2, Me)
                        btn_Salvar.Enabled = False
                        btn_Excluir.Enabled = False
                    End If

                    Configura_Campos(Me)

                    ' Clears the per-note flags so a previously loaded note's import, future-stock
                    ' or IPI-credit state does not carry over into the new one.
                    X_Nota_Importacao = False
                    X_Estoque_Futuro = False
                    X_Credito_IPI = False

                    ' ReDim (0) leaves one-element arrays. Case 4 only logs when the previous
                    ' snapshot has more than one element, so the first return to browse mode after
                    ' a new note writes no change log: the length is 1 and the test fails.
                    ReDim Vetor_Dados_Atual(0)
                    ReDim Vetor_Dados_Anterior(0)

                    ' Species and brand defaults are applied only when they are non-empty.
                    If Desc_Especie <> "" Then txt_Especie.Text = Desc_Especie
                    If Desc_Marca <> "" Then txt_Marca.Text = Desc_Marca

                    ' Resets the note-level tax and addition accumulators to zero before any items
                    ' are entered.
                    Vl_Pre_Emprego = 0
                    Vl_ICMS_Total_NF = 0
                    Vl_Pis_Total_NF = 0
                    Vl_Cofins_Total_NF = 0
                    Vl_II_Total_NF = 0
                    Vl_Outras_Adicoes = 0

                    btn_Novo.Enabled = False
                    btn_Editar.Enabled = False
                    btn_Cancelar.Enabled = True

                    txt_Local_Embarque.Enabled = True
                    txt_UF_Embarque.Enabled = True
                    lab_Local_Embarque.Enabled = True
                    lab_UF_Embarque.Enabled = True

                    txt_UF_Embarque.BackColor = SystemColors.Window
                    txt_Local_Embarque.BackColor = SystemColors.Window

                    lbl_Solicitacao.Text = ""

                    ' The zero is converted to the text "0" on assignment.
                    ed_VlBase_ICMS.Text = 0
                    ed_VlBase_ICMS_Subst.Text = 0
                    ed_VlFunrural.Text = 0
                    ed_VlRoyaltie.Text = 0

                    ed_VlICMS.Text = 0
                    ed_VlICMS_Subst.Text = 0
                    ed_VlIPI.Text = 0

                    ed_VlProdutos.Text = 0
                    ed_VlTotalNF.Text = 0

                    ed_NrItens.Text = 0
                    ed_NrPeso_Destino.Text = 0
                    ed_VlTotal_Descontos.Text = 0

                    ed_Documento.Text = ""
                    ed_NFE.Text = ""
                    ed_NrProtocoloNFE.Text = ""
                    ed_Status_NFE.Text = ""
                    ed_Status.Text = ""

                    X_Digitacao_Retroativa = False

                    Pr_Cota_Capital = ""

                    ' The same event args object is passed to each Validating handler called
                    ' below. The handlers are invoked directly to fill in related data, and this
                    ' sequence continues whatever they set on it.
                    Dim e As New System.ComponentModel.CancelEventArgs

                    frm_Principal.st_Status.Text = "Buscando dados da Filial."
                    ' The branch is filled before the series lookup because that lookup's filter
                    ' reads ed_Filial.Text.
                    ed_Filial.Text = Codigo_Filial
                    ed_Filial_Validating(Me, e)
                    ' txt_DescCampo is cleared after each validation so the next lookup starts
                    ' empty.
                    txt_DescCampo = ""

                    frm_Principal.st_Status.Text = "Buscando Série NF da Filial."
                    Application.DoEvents()

                    If X_Utiliza_Destino_Operacao = True Then
                        cmb_Nr_Destino_Operacao.Enabled = True
                        Pnl_Destino_Operacao.Visible = True
                    Else
                        cmb_Nr_Destino_Operacao.Enabled = False
                        Pnl_Destino_Operacao.Visible = False
                    End If

                    ' A numeric default series is used as is. Otherwise the active series for this
                    ' branch and company is fetched and written back into Nr_Serie_Padrao_NF. For
                    ' example, an empty value is not numeric and triggers the query, and a numeric
                    ' result takes the first branch on later calls.
                    If IsNumeric(Nr_Serie_Padrao_NF) Then
                        frm_Principal.st_Status.Text = "Buscando dados da Série."
                        Application.DoEvents()
                        txt_SerieNF.Text = Nr_Serie_Padrao_NF
                        txt_SerieNF_Validating(Me, e)
                        txt_DescCampo = ""
                    ElseIf IsNumeric(Nr_Serie_Padrao_NF) = False Then
                        frm_Principal.st_Status.Text = "Buscando dados da Série."
                        Application.DoEvents()
                        Nr_Serie_Padrao_NF = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name,
                                                                "CD_SERIE",
                                                                "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS",
                                                                "CD_FILIAL = " & ed_Filial.Text & " AND CD_EMPRESA = " & Codigo_Empresa & " AND X_ATIVO = 1",
                                                                "",
                                                                "", False)
                        txt_SerieNF.Text = Nr_Serie_Padrao_NF
                        txt_SerieNF_Validating(Me, e)
                        txt_DescCampo = ""
                    End If

                    frm_Principal.st_Status.Text = "Definindo Tipo de Frete."
                    ' Freight type defaults to 1 and is validated like a typed value.
                    txt_Frete.Text = 1
                    txt_Frete_Validating(Me, e)
                    txt_DescCampo = ""

                    frm_Principal.st_Status.Text = "Validando Status."
                    ' New notes start with status "1".
                    ed_Status.Text = "1"
                    ed_Status_Validating(Me, e)

                    ' Emission and entry dates come from the server rather than the local clock.
                    ' Argument 1 is used for the date fields and 3 for the exit hour.
                    txt_DtEmissao.Text = Busca_DataHora_Servidor(1)
                    txt_DtLancamento.Text = Busca_DataHora_Servidor(1)

                    ed_Lancamento_Faturamento.Text = ""

                    ' The exit date and time are filled only when the X_Data_Hora_Saida_NF flag is
                    ' set.
                    If X_Data_Hora_Saida_NF Then
                        txt_DtSaida.Text = Busca_DataHora_Servidor(1)
                        txt_Hora_Saida.Text = Busca_DataHora_Servidor(3)
                    End If

                    ' Purpose and type start at 1, and their labels are filled by the matching
                    ' Get_ helpers.
                    txt_Finalidade_NFe.Text = 1
                    txt_Tipo_NFe.Text = 1

                    lbl_Finalidade_NFe.Text = Get_Finalidade_NFe(txt_Finalidade_NFe.Text)
                    lbl_Tipo_NFe.Text = Get_Tipo_NFe(txt_Tipo_NFe.Text)

                    ' Preselects the combo entry matching the stored Nr_Ind_Pres value.
                    cmb_Nr_Ind_Pres.SelectedIndex = Get_Index_Colecao_Nr_Ind_Pres(Nr_Ind_Pres)

                    If Cod_Tipo_Empresa = 5 Then
                        btn_Mensagem_ICMS_TRR.Visible = True
                    Else
                        btn_Mensagem_ICMS_TRR.Visible = False
                    End If

                    ' Clears validation marks that the default-filling steps above may have
                    ' raised.
                    frm_Principal.ErrorProvider.Clear()

                    ' Formatting runs last, after every default value is in place.
                    Formata_Campos()

                Case 3

                    ' Editing needs alter permission. Without it, case 3 leaves the form exactly
                    ' as it was.
                    If TbPermissoes.Fields("X_ALTERAR").Value = True Then

                        Habilita_Campo(1, Me)
                        btn_Salvar.Enabled = True
                        btn_Editar.Enabled = False
                        Configura_Campos(Me)

                        If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                            btn_Excluir.Enabled = True
                        Else
                            btn_Excluir.Enabled = False
                        End If

                        ' The document and NFe numbers are editable only for retroactive entry.
                        ' Case 1 resets that flag to False.
                        If X_Digitacao_Retroativa = True Then
                            ed_Documento.Enabled = True
                            ed_NFE.Enabled = True
                        Else
                            ed_Documento.Enabled = False
                            ed_NFE.Enabled = False
                        End If

                        btn_Cancelar.Enabled = True

                        ' Future-stock notes enable the arrival buttons and lock the exit date and
                        ' time, greying them out. Other notes get the reverse.
                        If X_Estoque_Futuro = True Then
                            btn_Informar_Chegada_Mercadoria.Enabled = True
                            btn_Estornar_Chegada_Mercadoria.Enabled = True

                            txt_DtSaida.Enabled = False
                            txt_Hora_Saida.Enabled = False

                            lab_DtSaida.Enabled = False
                            lab_Hora_Saida.Enabled = False

                            txt_DtSaida.BackColor = SystemColors.ButtonFace
                            txt_Hora_Saida.BackColor = SystemColors.ButtonFace
                        Else
                            btn_Informar_Chegada_Mercadoria.Enabled = False
                            btn_Estornar_Chegada_Mercadoria.Enabled = False

                            txt_DtSaida.Enabled = True
                            txt_Hora_Saida.Enabled = True

                            lab_DtSaida.Enabled = True
                            lab_Hora_Saida.Enabled = True

                            txt_DtSaida.BackColor = SystemColors.Window
                            txt_Hora_Saida.BackColor = SystemColors.Window
                        End If

                        ' Referencing a rural producer note is offered only when X_Contra_Nota is
                        ' set.
                        If X_Contra_Nota = True Then
                            btn_ReferenciarNF_Produtor_Rural.Enabled = True
                        Else
                            btn_ReferenciarNF_Produtor_Rural.Enabled = False
                        End If

                        If X_Utiliza_Destino_Operacao = True Then
                            cmb_Nr_Destino_Operacao.Enabled = True
                            Pnl_Destino_Operacao.Visible = True
                        Else
                            cmb_Nr_Destino_Operacao.Enabled = False
                            Pnl_Destino_Operacao.Visible = False
                        End If

                    End If

                Case 4

                    'Configura Botões

                    Habilita_Campo(2, Me)

                    ' In browse mode the fields are locked, and New and Edit each follow their own
                    ' permission. Save, Delete and Cancel are always off here.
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

                    ' Exit date and time are locked in browse mode whatever the future-stock flag
                    ' is.
                    txt_DtSaida.Enabled = False
                    txt_Hora_Saida.Enabled = False
                    lab_DtSaida.Enabled = False
                    lab_Hora_Saida.Enabled = False

                    If X_Utiliza_Destino_Operacao = True Then
                        Pnl_Destino_Operacao.Visible = True
                    Else
                        Pnl_Destino_Operacao.Visible = False
                    End If

                    If Cod_Tipo_Empresa = 5 Then
                        btn_Mensagem_ICMS_TRR.Visible = True
                    Else
                        btn_Mensagem_ICMS_TRR.Visible = False
                    End If

                    ' Takes a snapshot of the on-screen values to compare against the previous
                    ' one.
                    Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                    '------------------------------
                    'CONTROLE DE ALTERAÇÕES
                    'Desc.........: Gravando Log de alteração
                    '------------------------------
                    If Vetor_Dados_Anterior.Length > 1 Then
                        ' Writes the change log for the note in lbl_Cod against
                        ' TBL_NOTAS_EMITIDAS. After this, the current snapshot becomes the
                        ' baseline for the next return to browse mode; both variables then refer
                        ' to the same array.
                        Grava_Vetor_Dados_Tela(Me, "TBL_NOTAS_EMITIDAS", Me.lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                    End If

                    'Controle de Alterações
                    Vetor_Dados_Anterior = Vetor_Dados_Atual

                ' Unlisted commands fall through without changing any control.
                Case Else


            End Select

            End If

            ' Reached on every path that does not throw, including the read-only one.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' On an error the status bar keeps its last progress message instead of showing
            ' "Pronto.".
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

#End Region

End Class

' Maintains the electronic correction-letter (CC-e) items of the note open in frm_Outras_Notas:
' one row per CD_NOTA and sequential CD_ITEM in TBL_NOTAS_EMITIDAS_CARTA_CORRECAO. It also signs,
' schema-validates, transmits, prints and e-mails those items. Toolbar buttons re-send their
' shortcut key, so every action flows through the form's KeyDown dispatcher into Novo, Gravar,
' Alterar, Excluir, Cancelar, Relatorio or Localizar. Controla_Botoes moves the screen between a
' new (1), edit (3) and view (4) state under the TbPermissoes flags, and a disabled Edit button is
' what the other methods read as "record on screen not yet saved". Localizar opens
' TbPre_VendaItens on one item and Gravar writes through it, while Carrega_Grid_Itens refills
' Ds_Pesquisa with every item of the note. Printing and e-mailing require a status code starting
' with "135", which Localizar reads back after the web-service call, and that same status blocks a
' second transmission.
Imports ADODB
Imports BemaFiscal

Public Class frm_Outras_Notas_Carta_Correcao

    ''' <summary>
    ''' Holds the single correction item on screen; Localizar reopens it on the chosen item and
    ''' Gravar either edits that row or, after Novo(2) has closed it, reopens it empty to add a new
    ''' row.
    ''' </summary>
    Dim TbPre_VendaItens As New Recordset
    Dim TbPre_Venda_Total As New Recordset
    ''' <summary>
    ''' Permission row for this form and the logged user, filled at Load; its X_INCLUIR, X_ALTERAR
    ''' and X_EXCLUIR flags drive Controla_Botoes, Relatorio, FormClosing and the transmit button,
    ''' so it must be open before any of them runs.
    ''' </summary>
    Dim TbPermissoes As New Recordset

    ''' <summary>
    ''' Grid row index remembered on double-click so Carrega_Grid_Itens can reselect the same row
    ''' after a reload; Excluir moves it back one row after a delete.
    ''' </summary>
    Dim Linha_Atual As Integer
    Dim Numero_Casas_Decimais_Quantidade As Integer
    Dim Numero_Casas_Decimais_Vl_Unitario As Integer

    Dim X_Unidade_Inteira As Boolean
    Dim X_Altera_Valor_Pre_Venda As Boolean
    Dim X_Preco_Venda_Custo_Medio As Boolean
    Dim X_Produto_Promocao As Boolean
    Dim Ds_Mensagem_Promocao As String

    ''' <summary>
    ''' Grid data source, rebuilt from scratch on every Carrega_Grid_Itens call; Relatorio reads its
    ''' SEL_NOTAS_EMITIDAS_CARTA_CORRECAO table to find the highest item number, so the grid must
    ''' have been loaded first.
    ''' </summary>
    Dim Ds_Pesquisa As New DataSet
    Dim Bs_Pesquisa As New BindingSource

    ''' <summary>
    ''' Snapshots of the screen fields taken in view mode; a ReDim to (0) leaves length 1, which
    ''' Controla_Botoes treats as "no previous snapshot" and so skips writing a change history.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String

#Region " Controles do Menu "

    ''' <summary>
    ''' Queries the permissions view for this form name and the current user into TbPermissoes and
    ''' appends a read-only marker to the window title when insert, delete and update are all
    ''' denied.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte

        Try

            st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            Application.DoEvents()

            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Dim Consulta As String
            Consulta = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
            Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbPermissoes, Consulta)
            Consulta = String.Empty
            ' Reads the first returned row directly; a user with no row in the view makes the
            ' field access throw, which ends up in Trata_Erros.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And _
               TbPermissoes.Fields("X_EXCLUIR").Value = False And _
               TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Me.Text = Me.Text & " - SOMENTE LEITURA"
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Function
    ''' <summary>
    ''' Points the menu bar at the main form's shared image list and picks each button icon by its
    ''' position in that list, so the indexes must exist there or the assignment throws and the
    ''' handler reports it.
    ''' </summary>
    Private Sub Carrega_Imagens()

        Try

            bar_Menu.ImageList = frm_Principal.img_Menus

            btn_Novo.Image = frm_Principal.img_Menus.Images(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images(2)

            btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)

            btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)

            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)

            btn_Sair.Image = frm_Principal.img_Menus.Images(9)

            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)

            btn_Transmitir.Image = frm_Principal.img_Menus.Images(24)

            btn_Email.Image = frm_Principal.img_Menus.Images(153)

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Sets field editability and button states for Comando 1 (new), 3 (edit) or 4 (view); a user
    ''' holding none of the three permissions always gets locked fields and disabled
    ''' Novo/Salvar/Editar/Excluir whatever the command.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)

        Try

            st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()

            If TbPermissoes.Fields("X_INCLUIR").Value = False And
               TbPermissoes.Fields("X_EXCLUIR").Value = False And
               TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Call Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else

                Select Case Comando

                    ' New-record state: fields unlock only with insert permission, the previous
                    ' snapshot and promotion flags are reset, status and protocol boxes are
                    ' cleared, and the header is recopied from the parent note.
                    Case 1 'NOVO

                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Call Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Call Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If

                        ' Resetting both arrays to one element makes the next view-mode pass skip
                        ' the history write, since there is nothing saved to compare against yet.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)

                        X_Produto_Promocao = False
                        Ds_Mensagem_Promocao = ""

                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False

                        btn_Cancelar.Enabled = True

                        ed_Status_CCE.Text = ""
                        ed_NrProtocoloCCE.Text = ""

                        If txt_DtEmissao.Enabled = True Then
                            txt_DtEmissao.Focus()
                        End If

                        ' Fills the emission time from the server clock so a new item starts with
                        ' a valid time even if the user never edits it.
                        txt_Hora_Emissao.Text = Busca_DataHora_Servidor(3)

                        Call Formata_Campos()
                        Call Carrega_Dados_Cabecalho()

                        frm_Principal.ErrorProvider.Clear()

                    ' Edit state only changes anything when update permission is set; otherwise
                    ' the buttons stay as the previous view state left them.
                    Case 3 'ALTERAR

                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Call Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False
                            ' Delete is offered during editing only when the user also holds
                            ' delete permission, independent of update permission.
                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If
                            btn_Cancelar.Enabled = True
                        End If

                    ' View state locks the fields and re-enables Editar when update is allowed;
                    ' Editar enabled is the flag other methods use to know nothing is pending
                    ' save.
                    Case 4 'CONSULTAR

                        Call Habilita_Campo(2, Me)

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

                        ' Compares the freshly loaded screen with the previous snapshot and
                        ' records the differences against the record ID; example: after Novo the
                        ' previous array has length 1, so the first Localizar only stores a
                        ' snapshot, and the next Localizar after a save writes the changes.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Call Grava_Vetor_Dados_Tela(Me, "TBL_NOTAS_EMITIDAS_CARTA_CORRECAO", lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If
                        ' The current snapshot becomes the baseline for the next comparison.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual

                End Select

            End If

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Prints the latest correction item of the note: saves first if needed, reloads the highest
    ''' CD_ITEM, and only opens the print setup when that item carries an accepted status.
    ''' </summary>
    Private Sub Relatorio()

        Try

            ' An empty grid means the note has no correction items, so there is nothing to print.
            If dgv_Detalhamento.RowCount <= 0 Then Exit Sub

            ' An unsaved record is saved first; if saving fails validation lbl_ID stays
            ' non-numeric and printing stops.
            If Not IsNumeric(lbl_ID.Text) Then
                Call Gravar(0)
                If Not IsNumeric(lbl_ID.Text) Then
                    Exit Sub
                End If
            Else
                ' For a saved record still in edit mode (Editar disabled) the user is asked
                ' whether to save before printing.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If

            st_Status.Text = "Aguarde... Buscando Último Item Carta Correção."
            Application.DoEvents()

            ' Picks the largest item number from the grid data, so the report always targets the
            ' last item of the note, not necessarily the one on screen; example: items 1, 2 and 3
            ' loaded means item 3 is located.
            Codigo_Pesquisado = Ds_Pesquisa.Tables("SEL_NOTAS_EMITIDAS_CARTA_CORRECAO").Compute("MAX(CD_ITEM)", "")
            Call Localizar()

            ' Only a status whose first three characters are "135" may be printed; any other or
            ' empty status stops here.
            If Mid(ed_Status_CCE.Text, 1, 3) <> "135" Then
                MsgBox("Status da Carta de Correção não Permite Impressão!", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' Record-selection formula read by the report form, limiting it to this note and the
            ' item just located.
            Ds_Formula_Relatorio = "{SEL_NOTAS_EMITIDAS_CARTA_CORRECAO.CD_NOTA} = " & ed_Lancamento.Text &
                                   " AND {SEL_NOTAS_EMITIDAS_CARTA_CORRECAO.CD_ITEM} = " & ed_Item.Text

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Switches a saved item into edit mode, refusing once the item has a transmission protocol
    ''' because it has already been sent.
    ''' </summary>
    Private Sub Alterar()

        Try

            If ed_NrProtocoloCCE.Text <> "" Then
                MsgBox("Carta de Correção Eletrônica já possui Protocolo de Envio!" & vbNewLine &
                       "Impossível Alterar CC-e.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Editar disabled means the record is already being edited or is new, so there is
            ' nothing to switch.
            If btn_Editar.Enabled = False Then Exit Sub
            Call Controla_Botoes(3)
            If txt_DtEmissao.Enabled = True Then
                txt_DtEmissao.Focus()
            End If

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Discards on-screen changes: a saved item is reloaded from the database by its item number,
    ''' while an unsaved one is cleared and restarted as a new entry.
    ''' </summary>
    Private Sub Cancelar()

        Try

            If IsNumeric(lbl_ID.Text) Then
                Codigo_Pesquisado = ed_Item.Text
                Call Localizar()
            Else
                Call Type_Cast(Me)
                Call Controla_Botoes(1)
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Deletes the saved item (or abandons an unsaved one), renumbers the remaining items and
    ''' returns the screen to a new entry.
    ''' </summary>
    Private Sub Excluir()

        Try

            ' Delete is allowed only while the button is enabled, which Controla_Botoes ties to
            ' the new or edit state and to permissions.
            If btn_Excluir.Enabled = False Then Exit Sub

            st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()

            If IsNumeric(lbl_ID.Text) Then
                If MsgBox("Confirma Exclusão do Item de Entrada : " & txt_Motivo_VlUnitario.Text & "?",
                          vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub
                Call Loading_Inicia()
                ' Deletes by note and item number, the same composite key Localizar and Gravar
                ' use; CLng throws on a non-numeric note or item and the handler reports it.
                Call Deleta_Dados("TBL_NOTAS_EMITIDAS_CARTA_CORRECAO", "(CD_NOTA = " & CLng(ed_Lancamento.Text) & ") AND " &
                                                                       "(CD_ITEM = " & CLng(ed_Item.Text) & ")")
                ' Steps the remembered grid row back one so the next reload selects the row that
                ' now takes the deleted row's place.
                Linha_Atual = Linha_Atual - 1
                ' Closes the gap left in the item sequence so items stay numbered 1..n.
                Call Atualiza_Item()
            Else
                ' For a record never saved nothing is deleted; the user only confirms discarding
                ' the entry.
                If MsgBox("Cancelar Cadastro?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub
            End If

            ' Comando 2 closes the item recordset so the next Gravar starts from an empty one
            ' instead of editing the deleted row.
            Call Novo(2)

            If txt_DtEmissao.Enabled = True Then
                txt_DtEmissao.Focus()
            End If
            st_Status.Text = "Pronto."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Validates the required fields, then inserts a new correction item or updates the one open in
    ''' TbPre_VendaItens, and reloads it from the view so the screen shows server-side fields such
    ''' as ID and status.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)

        Try

            ' Saving is possible only in the new or edit state where Controla_Botoes enabled the
            ' button.
            If btn_Salvar.Enabled = False Then Exit Sub

            ' The Tab keystroke moves focus off the field being typed in so its focus and
            ' validation handlers run before the required-field checks below.
            SendKeys.Send("{TAB}")
            Call Formata_Campos()

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            ' Missing date and description only flag the ErrorProvider here; the save is stopped
            ' as a whole by the Verifica_ErrorProvider check further down.
            If Not IsDate(txt_DtEmissao.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "Data de Emissão da Correção é Obrigatório.")
            End If

            If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Descrição da Correção é Obrigatório.")
            End If

            ' An invalid or empty time is replaced by the server time rather than blocking the
            ' save.
            If Not IsDate(txt_Hora_Emissao.Text) Then
                txt_Hora_Emissao.Text = Busca_DataHora_Servidor(3)
            End If

            ' Any error still set on the provider (from these checks or earlier Validating
            ' handlers) aborts the save and moves focus to the first faulty field.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!",
                       vbExclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            Else
                frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
                Application.DoEvents()
            End If

            'INICIA PROCESSO DE GRAVAÇÃO
            Call Loading_Inicia()

            Dim Consulta As String

            With TbPre_VendaItens
                ' When closed (new entry after Novo(2), or first save) the recordset is opened on
                ' the CD_NOTA = 0 filter so it serves as the target for AddNew; when open it still
                ' points at the item Localizar loaded, which is then edited in place.
                If .State = ObjectStateEnum.adStateClosed Then
                    Consulta = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS_CARTA_CORRECAO WHERE (CD_NOTA = " & 0 & ")"
                    .Open(Consulta, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                    Consulta = String.Empty
                End If

                ' Only a new record gets the creating user and a fresh item number; an existing
                ' one keeps both.
                If Not IsNumeric(lbl_ID.Text) Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                    ' Next item number for this note; example: a note with items 1 and 2 gets item
                    ' 3.
                    ed_Item.Text = Busca_MaxItem("CD_ITEM", "TBL_NOTAS_EMITIDAS_CARTA_CORRECAO", "CD_NOTA = " & CLng(ed_Lancamento.Text))

                End If

                .Fields("CD_NOTA").Value = ed_Lancamento.Text
                .Fields("CD_ITEM").Value = ed_Item.Text

                .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                .Fields("DS_CORRECAO").Value = txt_Motivo_VlUnitario.Text

                .Fields("DT_CORRECAO").Value = txt_DtEmissao.Text
                .Fields("HR_CORRECAO").Value = txt_Hora_Emissao.Text

                ' Last-update stamp comes from the server clock, not the local machine.
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                .Update()

            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' For a new row the identity generated by the insert is read back into lbl_ID; both
            ' branches then reload the item so the screen reflects the stored values.
            If IsNumeric(lbl_ID.Text) = False Then
                lbl_ID.Text = Busca_Identity("TBL_NOTAS_EMITIDAS_CARTA_CORRECAO")
                Codigo_Pesquisado = ed_Item.Text
                Call Localizar()
            Else
                Codigo_Pesquisado = ed_Item.Text
                Call Localizar()
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Contabilização do Lançamento."
            Application.DoEvents()

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            ' On any failure a pending AddNew or edit is cancelled so the recordset is not left
            ' holding a half-written row for the next save.
            If TbPre_VendaItens.State = ObjectStateEnum.adStateOpen AndAlso TbPre_VendaItens.EditMode <> EditModeEnum.adEditNone Then
                TbPre_VendaItens.CancelUpdate()
            End If
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Loads one correction item of the current note, identified by the shared Codigo_Pesquisado,
    ''' into the screen fields, then reloads the header and grid and switches to view mode.
    ''' </summary>
    Private Sub Localizar()

        Try

            ' Zero means no item was requested; callers must set Codigo_Pesquisado before every
            ' call.
            If Codigo_Pesquisado = 0 Then Exit Sub

            ' Fields are cleared first so values from a previously shown item never survive into
            ' one whose columns are null.
            Call Type_Cast(Me)
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            Call Loading_Inicia()

            Dim Consulta As String
            With TbPre_VendaItens
                ' The item recordset is always reopened, so Gravar afterwards edits exactly the
                ' row shown here.
                If .State = ObjectStateEnum.adStateOpen Then .Close()
                Consulta = "SELECT * FROM DBO.SEL_NOTAS_EMITIDAS_CARTA_CORRECAO WHERE (CD_NOTA = " & CLng(ed_Lancamento.Text) & ") AND (CD_ITEM = " & Codigo_Pesquisado & ")"
                .Open(Consulta, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                ' Consumed immediately so a later call without a new value exits at the zero
                ' check.
                Codigo_Pesquisado = 0
                Consulta = String.Empty
                ' No matching item leaves the cleared screen in view mode.
                If .RecordCount <= 0 Then
                    Call Controla_Botoes(4)
                    Call Loading_Fim()
                    Exit Sub
                End If

                If IsNumeric(.Fields("CD_ID").Value) Then
                    lbl_ID.Text = .Fields("CD_ID").Value
                End If

                If IsNumeric(.Fields("CD_ITEM").Value) Then
                    ed_Item.Text = .Fields("CD_ITEM").Value
                End If

                ' Status is shown as "code : description"; when the description is null the box
                ' ends up empty even if a code was read, which makes every later "135" check fail.
                If IsNumeric(.Fields("CD_STATUS_RETORNO_CCE").Value) Then
                    ed_Status_CCE.Text = .Fields("CD_STATUS_RETORNO_CCE").Value
                Else
                    ed_Status_CCE.Text = ""
                End If
                If Not IsDBNull(.Fields("DS_STATUS_RETORNO_CCE").Value) Then
                    ed_Status_CCE.Text = ed_Status_CCE.Text & " : " & .Fields("DS_STATUS_RETORNO_CCE").Value
                Else
                    ed_Status_CCE.Text = ""
                End If

                If Not IsDBNull(.Fields("DS_CORRECAO").Value) Then
                    txt_Motivo_VlUnitario.Text = .Fields("DS_CORRECAO").Value
                End If

                If Not IsDBNull(.Fields("NR_PROTOCOLO_CCE").Value) Then
                    ed_NrProtocoloCCE.Text = .Fields("NR_PROTOCOLO_CCE").Value
                End If

                ' Date and time columns are copied only when they hold valid dates; the time is
                ' reformatted to 24-hour HH:mm:ss.
                If IsDate(.Fields("DT_CORRECAO").Value) Then
                    txt_DtEmissao.Text = .Fields("DT_CORRECAO").Value
                End If

                If IsDate(.Fields("HR_CORRECAO").Value) Then
                    txt_Hora_Emissao.Text = Format(.Fields("HR_CORRECAO").Value, "HH:mm:ss")
                End If

                If IsDate(.Fields("DT_CADASTRO").Value) Then
                    lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                End If

                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then
                    lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value
                End If

                st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()

                If Not IsDBNull(.Fields("DS_LOGIN").Value) Then
                    lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                End If

                If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then
                    lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                End If

            End With

            ' Remembers the active control's text so that control's Validating handler can
            ' recognise an unchanged value and skip its checks.
            If Me.ActiveControl IsNot Nothing Then txt_DescCampo = Me.ActiveControl.Text

            Call Carrega_Dados_Cabecalho()
            Call Carrega_Grid_Itens()

            Call Controla_Botoes(4)
            frm_Principal.st_Status.Text = "Pronto."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Starts a new entry; Comando 0 is the user command (offers to save pending work first) and
    ''' Comando 2 is the internal call after a delete that also closes the item recordset.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)

        Try

            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            ' The save prompt appears only when Editar is disabled, which is how the form marks a
            ' record in the new or edit state.
            If Comando = 0 Then
                If btn_Novo.Enabled = False Then Exit Sub
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                        Call Gravar(0)
                    End If
                End If
            End If

            ' State 1 is an open recordset; closing it makes Gravar reopen an empty one for
            ' AddNew.
            If Comando = 2 Then
                If TbPre_VendaItens.State = 1 Then TbPre_VendaItens.Close()
            End If

            Call Type_Cast(Me)
            Call Formata_Campos()
            Call Controla_Botoes(1)

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region " Rotinas do Sistema "

    ''' <summary>
    ''' Copies the note key and header data from the open frm_Outras_Notas, so that form must be
    ''' loaded and positioned on the note being corrected.
    ''' </summary>
    Private Sub Carrega_Dados_Cabecalho()

        Try

            st_Status.Text = "Aguarde... Carregando dados Padrão."
            Application.DoEvents()

            ' This note code is the CD_NOTA used by every query, delete and renumbering on this
            ' screen.
            ed_Lancamento.Text = frm_Outras_Notas.lbl_Cod.Text

            ed_Entidade.Text = frm_Outras_Notas.txt_Entidade.Text
            lbl_Entidade.Text = frm_Outras_Notas.lbl_Entidade.Text
            ed_Usuario.Text = frm_Outras_Notas.lbl_Usuario.Text

            ed_Documento.Text = frm_Outras_Notas.ed_Documento.Text
            ed_DtEmissao.Text = frm_Outras_Notas.txt_DtEmissao.Text

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Only updates the status bar; it currently formats no field, though Novo, Gravar and the
    ''' new-state setup still call it.
    ''' </summary>
    Private Sub Formata_Campos()

        Try

            st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Reloads every correction item of the note, ordered by item number, into a fresh DataSet
    ''' bound to the grid, then reselects the remembered row.
    ''' </summary>
    Private Sub Carrega_Grid_Itens()

        Try

            Ds_Pesquisa = New DataSet
            Bs_Pesquisa = New BindingSource

            Dim Consulta As String
            Consulta = "SELECT * FROM DBO.SEL_NOTAS_EMITIDAS_CARTA_CORRECAO WHERE (CD_NOTA = " & CLng(ed_Lancamento.Text) & ") ORDER BY CD_ITEM"
            st_Status.Text = "Aguarde... Pesquisando Itens."
            Application.DoEvents()

            Call Loading_Inicia()

            ' The grid is filled through OLE DB with the same connection string the ADODB
            ' connection uses, independently of the recordsets.
            Dim Da_Pesquisa As New OleDb.OleDbDataAdapter(Consulta, CnBanco.ConnectionString)
            Da_Pesquisa.Fill(Ds_Pesquisa, "SEL_NOTAS_EMITIDAS_CARTA_CORRECAO")
            Bs_Pesquisa.DataSource = Ds_Pesquisa
            Bs_Pesquisa.DataMember = Ds_Pesquisa.Tables("SEL_NOTAS_EMITIDAS_CARTA_CORRECAO").TableName

            dgv_Detalhamento.DataSource = Bs_Pesquisa
            If dgv_Detalhamento.RowCount = 0 Then
                st_Status.Text = "Nenhum Registro Localizado."
            Else
                ' Row 0 is selected by default after binding, so it is deselected before the
                ' remembered row is selected; example: Linha_Atual 2 highlights the third row, and
                ' 0 keeps the default.
                If Linha_Atual > 0 Then
                    dgv_Detalhamento.Rows(0).Selected = False
                    dgv_Detalhamento.Rows(Linha_Atual).Selected = True
                End If
            End If
            Call Loading_Fim()
            Consulta = String.Empty
            st_Status.Text = "Pronto."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Renumbers the note's items to 1..n in their current order, keeping the sequence gap-free
    ''' after a delete.
    ''' </summary>
    Private Sub Atualiza_Item()

        Try

            Dim TbPre_Venda_Cab As New Recordset

            Dim Consulta As String
            With TbPre_Venda_Cab
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Rows are read in ascending CD_ITEM order, so each new number is never higher
                ' than the old one; example: items 1, 3, 4 become 1, 2, 3, and each UPDATE targets
                ' a number no earlier row has taken.
                Consulta = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS_CARTA_CORRECAO WHERE " &
                           "(CD_NOTA = " & CLng(ed_Lancamento.Text) & ") ORDER BY CD_ITEM"
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbPre_Venda_Cab, Consulta)
                Consulta = String.Empty
                If .RecordCount > 0 Then

                    Dim Contador As Integer = 1
                    .MoveFirst()

                    Do While .EOF <> True
                        ' Each UPDATE is executed directly on the connection, matching the row by
                        ' note and its old item number read from the snapshot recordset.
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_CARTA_CORRECAO SET CD_ITEM = " & Contador & " WHERE " &
                                        "(CD_NOTA = " & CLng(ed_Lancamento.Text) & ") AND (CD_ITEM = " & .Fields("CD_ITEM").Value & ")")
                        Contador = Contador + 1
                        .MoveNext()
                    Loop

                End If

                .Close()
                TbPre_Venda_Cab = Nothing

            End With

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region " Tratamento dos Form "

    ''' <summary>
    ''' Centres the item and date column headers; the grid must already contain columns with these
    ''' names because Shown calls this before the first data load.
    ''' </summary>
    Private Sub Alinha_Header()

        Try
            dgv_Detalhamento.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DT_CORRECAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.AutoGenerateColumns = False
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Closes whichever recordsets are open (state 1) and releases them before the shared
    ''' Libera_Form cleanup.
    ''' </summary>
    Private Sub frm_Outras_Notas_Carta_Correcao_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try

            If TbPre_VendaItens.State = 1 Then TbPre_VendaItens.Close()
            TbPre_VendaItens = Nothing

            If TbPre_Venda_Total.State = 1 Then TbPre_Venda_Total.Close()
            TbPre_Venda_Total = Nothing

            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            Call Libera_Form(Me)

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Maps the configured shortcut keys to the screen actions; only presses without Shift are
    ''' handled, and the toolbar buttons reach these same branches by sending the key.
    ''' </summary>
    Private Sub frm_Outras_Notas_Carta_Correcao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Try

            If e.KeyCode = Cd_Novo And e.Shift = 0 Then
                e.Handled = False
                Call Novo(0)
                If txt_DtEmissao.Enabled = True Then
                    txt_DtEmissao.Focus()
                End If
            ElseIf e.KeyCode = Cd_Salvar And e.Shift = 0 Then
                e.Handled = False
                Call Gravar(0)
            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = 0 Then
                e.Handled = False
                Call Relatorio()
            ElseIf e.KeyCode = Cd_Editar And e.Shift = 0 Then
                e.Handled = False
                Call Alterar()
            ElseIf e.KeyCode = Cd_Excluir And e.Shift = 0 Then
                e.Handled = False
                Call Excluir()
            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = 0 Then
                e.Handled = False
                If txt_DtEmissao.Enabled = True Then
                    txt_DtEmissao.Focus()
                End If
                Call Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                Call Informacao_Tabelas(Me, "TBL_NOTAS_EMITIDAS_CARTA_CORRECAO", "SEL_NOTAS_EMITIDAS_CARTA_CORRECAO")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Delegates Enter handling on every key press to Enter_Tab.
    ''' </summary>
    Private Sub frm_Outras_Notas_Carta_Correcao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        Try

            Call Enter_Tab(Me, e)

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' When opened by another screen with frm_Nome "CHAMOU_CADASTRO" and an item already chosen,
    ''' loads that item directly and skips the header alignment, initial grid load and maximising.
    ''' </summary>
    Private Sub frm_Outras_Notas_Carta_Correcao_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Try

            Select Case frm_Nome
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then
                        Localizar()
                        Exit Sub
                    End If
            End Select

            ' Normal path: align headers, load the note's items and copy the note header.
            Call Alinha_Header()
            Call Carrega_Grid_Itens()
            Call Carrega_Dados_Cabecalho()

            Me.WindowState = FormWindowState.Maximized

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Loads permissions first because Controla_Botoes, reached through Novo(0) at the end, reads
    ''' TbPermissoes.
    ''' </summary>
    Private Sub frm_Outras_Notas_Carta_Correcao_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Call Get_Permissao_Usuario(TbPermissoes, Me)
            Call Dicas_BarraMenu(Me, Me.bar_Menu)

            Call Carrega_Imagens()

            Call Carrega_Configuracoes_Formulario(Me)

            Call Cria_TxtFoco(Me)

            ' Both recordsets get the shared connection and a client batch cursor before any Open
            ' call uses them.
            TbPre_VendaItens.ActiveConnection = ConexaoBd.CnBanco
            TbPre_VendaItens.CursorLocation = CursorLocationEnum.adUseClientBatch

            TbPre_Venda_Total.ActiveConnection = ConexaoBd.CnBanco
            TbPre_Venda_Total.CursorLocation = CursorLocationEnum.adUseClientBatch

            ' Starts the screen in the new-entry state.
            Call Novo(0)

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try


    End Sub
    ''' <summary>
    ''' Before closing, a user with update permission who has unsaved work is asked to save, discard
    ''' or stay.
    ''' </summary>
    Private Sub frm_Outras_Notas_Carta_Correcao_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try

            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If btn_Editar.Enabled = False Then
                    ' Cancel keeps the form open; Yes runs a normal save; No clears pending field
                    ' errors and disposes the form when the whole MDI parent is closing.
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", vbQuestion + vbYesNoCancel + vbDefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                        Case MsgBoxResult.Yes
                            Call Gravar(0)
                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                Me.Dispose()
                            End If
                    End Select
                End If
                ' Closing is refused while any field error remains, so a save that failed
                ' validation keeps the form open.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Sends the New shortcut so the click runs through the KeyDown dispatcher like the keyboard
    ''' shortcut.
    ''' </summary>
    Private Sub btn_Novo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Novo.Click

        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    Private Sub btn_Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Editar.Click

        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    Private Sub btn_Excluir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Excluir.Click

        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    Private Sub btn_Imprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Imprimir.Click

        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    Private Sub btn_Salvar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click

        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click

        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click

        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click

        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click

        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Double-clicking a row loads that item and remembers the row so the grid reselects it after
    ''' reloading.
    ''' </summary>
    Private Sub dgv_Detalhamento_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Detalhamento.DoubleClick

        Try

            If dgv_Detalhamento.RowCount <= 0 Then Exit Sub

            ' The item number comes from the row's CD_ITEM cell; Localizar combines it with the
            ' note code from ed_Lancamento.
            Codigo_Pesquisado = dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value
            Linha_Atual = dgv_Detalhamento.CurrentRow.Index
            Call Localizar()

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    Private Sub txt_Motivo_VlUnitario_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Motivo_VlUnitario.GotFocus
        Call ComFocus(txt_Motivo_VlUnitario, "Descrição da Correção", 0)
    End Sub
    Private Sub txt_Motivo_VlUnitario_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Motivo_VlUnitario.LostFocus
        Call SemFocus(txt_Motivo_VlUnitario, 1)
    End Sub
    ''' <summary>
    ''' Enter (without Ctrl held) in the description offers to save the item straight away;
    ''' declining leaves the text as typed.
    ''' </summary>
    Private Sub txt_Motivo_VlUnitario_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Motivo_VlUnitario.KeyDown

        If e.Modifiers <> Keys.Control Then
            If e.KeyCode = Keys.Enter Then
                If MsgBox("Confirma Gravar o Item?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbYes Then
                    Gravar(0)
                    Exit Sub
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Marks the description as required on leaving the field, unless its text equals the snapshot
    ''' stored in txt_DescCampo, meaning the value was not changed.
    ''' </summary>
    Private Sub txt_Motivo_VlUnitario_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Motivo_VlUnitario.Validating

        If txt_Motivo_VlUnitario.Text = txt_DescCampo Then Exit Sub
        If Trim(txt_Motivo_VlUnitario.Text) = "" Then
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Descrição da Correção.")
        Else
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
        End If

    End Sub
    Private Sub btn_Historico_Alteracoes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Historico_Alteracoes.Click
    End Sub
    Private Sub txt_DtEmissao_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtEmissao.GotFocus
        Call ComFocus(txt_DtEmissao, "Data de Emissão da Correção.", 0)
    End Sub
    Private Sub txt_DtEmissao_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtEmissao.LostFocus
        Call SemFocus(txt_DtEmissao, 1)
    End Sub
    ''' <summary>
    ''' Each typed character is replaced by what Numeros returns for its character code.
    ''' </summary>
    Private Sub txt_DtEmissao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtEmissao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' A non-empty date that Format_Data rejects keeps focus in the field; an empty date passes
    ''' here and is caught only by Gravar's required check.
    ''' </summary>
    Private Sub txt_DtEmissao_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtEmissao.Validating

        Try

            If Trim(txt_DtEmissao.Text) <> "" Then
                If Not CBool(Format_Data(txt_DtEmissao, txt_DtEmissao.Text)) Then
                    e.Cancel = True
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "")
                End If
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Saves if needed, then builds the CC-e XML for the current item, signs and schema-validates
    ''' it, and after confirmation signs again, stores the XML with the record and sends it to the
    ''' event web service, finally reloading the returned status.
    ''' </summary>
    Private Sub btn_Transmitir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Transmitir.Click

        Try
            Dim Chave_XML As String

            ' A record in edit mode is saved first; if that save fails, lbl_ID stays non-numeric
            ' and transmission stops.
            If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                If btn_Editar.Enabled = False Then
                    Call Gravar(0)
                    If Not IsNumeric(lbl_ID.Text) Then Exit Sub
                End If
            End If

            ' Transmission needs a saved record, an item number and a note code, all numeric.
            If Not IsNumeric(lbl_ID.Text) Then Exit Sub
            If Not IsNumeric(ed_Item.Text) Then Exit Sub
            If Not IsNumeric(ed_Lancamento.Text) Then Exit Sub

            ' A status starting with "135" means the item was already accepted, so it is not sent
            ' again.
            If Mid(ed_Status_CCE.Text, 1, 3) = "135" Then
                MsgBox("CC-e já Encontra-se Autorizada!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            Dim OBJ_NFE As New nfe

            ' Without the central certificate service, a certificate name must be known; it is
            ' asked for through Busca_Nome_X509 once and kept in Ds_Nome_Certificado for later
            ' calls, and an empty answer aborts.
            If Not CentralCertificadosServico.ObterUsoCentralCertificados() Then

                If Trim(Ds_Nome_Certificado) = "" Then
                    Ds_Nome_Certificado = OBJ_NFE.Busca_Nome_X509()
                    If Trim(Ds_Nome_Certificado) = "" Then Exit Sub
                End If
            End If

            ' Key of the event files: the note's NFE field plus the item as two digits; example:
            ' item 3 gives NFE text followed by "03", and files are named "ID110110" plus that
            ' key.
            Chave_XML = frm_Outras_Notas.ed_NFE.Text & Format(CDbl(ed_Item.Text), "00")

            ' First pass: the XML is generated and signed into the Validacao folder only to check
            ' it before asking the user.
            Call OBJ_NFE.XML_Carta_Correcao_Outras_Notas(ed_Lancamento.Text, Chave_XML, ed_Item.Text)

            'Assinando o Arquivo
            If OBJ_NFE.Assinar(Chave_XML, "4", Ds_Nome_Certificado, "Validacao") <> "" Then
                ' Validation uses the schema file whose version is read from SEL_NFE_LAYOUT for
                ' the CCe layout; a failing XML is stored with the record and the process ends
                ' without offering transmission. If signing returns an empty string this check is
                ' skipped and the confirmation follows.
                If OBJ_NFE.ValidaXml(My.Application.Info.DirectoryPath & "\CCe\Validacao\" &
                                    "ID110110" & Chave_XML & ".xml",
                                    My.Application.Info.DirectoryPath & "\CCe\Schemas\" &
                                    "CCe_v" & Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_VERSAO", "SEL_NFE_LAYOUT", "DS_LAYOUT = 'CCe'", "", "", False) & ".xsd") = False Then

                    Call OBJ_NFE.Grava_XML_DataBase(lbl_ID.Text, frm_Outras_Notas.ed_NFE.Text, My.Application.Info.DirectoryPath & "\CCe\Validacao\" & "ID110110" & Chave_XML & ".xml", 5)

                    Call Loading_Fim()
                    Exit Sub
                End If
            End If

            ' Nothing is sent unless the user confirms.
            If MsgBox("Deseja Transmitir a Carta de Correção Eletrônica CC-e?",
                      vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then Exit Sub

            Cursor = Cursors.WaitCursor
            Call Loading_Inicia()

            ' Second pass regenerates the XML and signs it into the Assinadas folder, which is the
            ' file actually stored and transmitted.
            Call OBJ_NFE.XML_Carta_Correcao_Outras_Notas(ed_Lancamento.Text, Chave_XML, ed_Item.Text)

            If OBJ_NFE.Assinar(Chave_XML, "4", Ds_Nome_Certificado, "Assinadas") <> "" Then
                If OBJ_NFE.ValidaXml(My.Application.Info.DirectoryPath & "\CCe\Assinadas\ID110110" & Chave_XML & ".xml",
                                     My.Application.Info.DirectoryPath & "\CCe\Schemas\" &
                                     "CCe_v" & Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_VERSAO", "SEL_NFE_LAYOUT", "DS_LAYOUT = 'CCe'", "", "", False) & ".xsd") = False Then
                    Cursor = Cursors.Default
                    Call Loading_Fim()
                    Exit Sub
                End If
                ' The signed XML is stored with the record before sending, and the send uses the
                ' address configured for the "RecepcaoEvento" service.
                Call OBJ_NFE.Grava_XML_DataBase(lbl_ID.Text, frm_Outras_Notas.ed_NFE.Text, My.Application.Info.DirectoryPath & "\CCe\Assinadas\ID110110" & Chave_XML & ".xml", 5)

                Call OBJ_NFE.WS_EnviarCCE(Ds_Nome_Certificado, OBJ_NFE.WS_Endereco("RecepcaoEvento"), Chave_XML, 0)
            End If

            ' Reloading the item picks up the protocol and status written back after the send.
            Codigo_Pesquisado = ed_Item.Text
            Call Localizar()

            Cursor = Cursors.Default
            Call Loading_Fim()
            ' An accepted status moves straight on to the e-mail step.
            If Mid(ed_Status_CCE.Text, 1, 3) = "135" Then
                btn_Email_Click(Me, New System.EventArgs)
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    Private Sub txt_Hora_Emissao_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Hora_Emissao.GotFocus
        Call ComFocus(txt_Hora_Emissao, "Hora de Emissão.", 0)
    End Sub
    Private Sub txt_Hora_Emissao_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Hora_Emissao.LostFocus
        Call SemFocus(txt_Hora_Emissao, 1)
    End Sub
    ''' <summary>
    ''' Same character filter as the date field, applied through Numeros.
    ''' </summary>
    Private Sub txt_Hora_Emissao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Hora_Emissao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' A non-empty time that Format_Hora rejects keeps focus; an empty time is filled from the
    ''' server clock when saving.
    ''' </summary>
    Private Sub txt_Hora_Emissao_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Hora_Emissao.Validating

        Try

            If Trim(txt_Hora_Emissao.Text) <> "" Then
                If Format_Hora(txt_Hora_Emissao, txt_Hora_Emissao.Text) = False Then
                    e.Cancel = True
                End If
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' For an accepted item, rebuilds the distribution XML (the signed event wrapped in
    ''' procEventoNFe with the authority's reply fields) in the Assinadas folder and opens the
    ''' e-mail form.
    ''' </summary>
    Private Sub btn_Email_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Email.Click

        Try

            ' E-mailing needs a saved record with numeric item and note codes.
            If Not IsNumeric(lbl_ID.Text) Then Exit Sub
            If Not IsNumeric(ed_Item.Text) Then Exit Sub
            If Not IsNumeric(ed_Lancamento.Text) Then Exit Sub

            ' Only an item whose status starts with "135" is offered for e-mailing.
            If Mid(ed_Status_CCE.Text, 1, 3) = "135" Then
                If MsgBox("Enviar Informações Carta Correção para o Destinatário/Cliente?",
                          MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then

                    Dim Consulta As String = String.Empty

                    frm_Principal.st_Status.Text = "Aguarde... Buscando XML do Lançamento."
                    Application.DoEvents()

                    Dim WS_Resposta_XML_Notas_Emitidas As String = String.Empty
                    Dim Ob_Nfe As New nfe

                    Dim TbPre_Venda_Cab As New Recordset

                    With TbPre_Venda_Cab
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient

                        ' Joins the correction view with the issued notes table to fetch the
                        ' stored XML, protocol data and the note's access key for this record ID.
                        Consulta = "SELECT " &
                                   "CCE.IM_XML AS IM_XML, " &
                                   "CCE.NR_PROTOCOLO_CCE AS NR_PROTOCOLO_CCE, " &
                                   "CCE.NR_AMBIENTE_CCE AS NR_AMBIENTE_CCE, " &
                                   "CCE.DS_VERSAO_CCE AS DS_VERSAO_CCE, " &
                                   "CCE.DS_STATUS_RETORNO_CCE AS DS_STATUS_RETORNO, " &
                                   "CCE.DT_PROTOCOLO_CCE AS DT_PROTOCOLO_CCE, " &
                                   "CCE.HR_CORRECAO AS HR_CORRECAO , " &
                                   "CCE.CD_STATUS_RETORNO_CCE AS CD_STATUS_RETORNO_CCE, " &
                                   "NFAT.NR_CHAVE_NFE AS NR_CHAVE_NFE, " &
                                   "CCE.DS_UF_FILIAL, " &
                                   "CCE.NR_CPFCNPJ_ENTIDADE  " &
                                   "FROM dbo.SEL_NOTAS_EMITIDAS_CARTA_CORRECAO CCE " &
                                   "INNER JOIN dbo.TBL_NOTAS_EMITIDAS NFAT  " &
                                   "ON CCE.CD_NOTA = NFAT.CD_NOTA  " &
                                   "WHERE (CD_ID = " & CLng(lbl_ID.Text) & ")"

                        .Open(Consulta, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                        ' Cleared so a later Localizar call does not reuse a stale item number.
                        Codigo_Pesquisado = 0

                        Consulta = String.Empty

                        If .RecordCount > 0 Then

                            ' These columns are read straight into strings; the stored XML itself
                            ' is checked for null below.
                            Dim WS_Nr_Protocolo_CCE As String = .Fields("NR_PROTOCOLO_CCE").Value
                            Dim WS_Nr_Ambiente_CCE As String = .Fields("NR_AMBIENTE_CCE").Value
                            Dim WS_Versao_CCE As String = .Fields("DS_VERSAO_CCE").Value

                            ' Builds the registration timestamp from the protocol date and the
                            ' correction time with a fixed offset; example: time 14:05:09 gives
                            ' "yyyy-MM-dd" + "T14:05:09-03:00". The Mid calls keep 10 characters
                            ' and do not shorten these formats.
                            Dim WS_Dt_Protocolo_CCE As String = Mid(Replace(Format(CDate(.Fields("DT_PROTOCOLO_CCE").Value), "yyyy-MM-dd"), "/", "-"), 1, 10) & "T" &
                                                                Mid(Format(CDate(.Fields("HR_CORRECAO").Value), "HH:mm:ss"), 1, 10) & "-03:00"

                            Dim WS_Cod_Status_CCE As String = .Fields("CD_STATUS_RETORNO_CCE").Value
                            Dim WS_Ds_Status_CCE As String = .Fields("DS_STATUS_RETORNO").Value
                            Dim WS_Chave_Acesso As String = .Fields("NR_CHAVE_NFE").Value

                            ' The branch state is converted through Ob_Nfe.UF_N for the cOrgao
                            ' element.
                            Dim WS_Orgao_CCE As String = Ob_Nfe.UF_N(.Fields("DS_UF_FILIAL").Value)
                            ' Punctuation is stripped from the recipient document; example:
                            ' "11.222.333/0001-44" becomes "11222333000144".
                            Dim WS_CpfCnpj_Dest_CCE As String = Replace(Replace(Replace(.Fields("NR_CPFCNPJ_ENTIDADE").Value, "/", ""), "-", ""), ".", "")

                            ' Without stored XML no file is written, but the e-mail form still
                            ' opens below.
                            If Not IsDBNull(.Fields("IM_XML").Value) Then

                                Dim Bytes As Byte() = DirectCast(.Fields("IM_XML").Value, Byte())
                                Dim Temp As New System.IO.MemoryStream(Bytes)

                                ' Any earlier file for this key is removed so the stored bytes are
                                ' written to a fresh file.
                                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\CCe\Assinadas\" & "ID110110" &
                                                         frm_Outras_Notas.ed_NFE.Text & Format(CDbl(ed_Item.Text), "00") & ".xml") Then
                                    System.IO.File.Delete(My.Application.Info.DirectoryPath & "\CCe\Assinadas\" & "ID110110" &
                                                          frm_Outras_Notas.ed_NFE.Text & Format(CDbl(ed_Item.Text), "00") & ".xml")
                                End If

                                Dim Grava As New System.IO.FileStream(My.Application.Info.DirectoryPath & "\CCe\Assinadas\" & "ID110110" &
                                                                      frm_Outras_Notas.ed_NFE.Text & Format(CDbl(ed_Item.Text), "00") & ".xml",
                                                                      IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)

                                ' Temp wraps the same byte array, so its length is the full XML
                                ' size and the whole stored document is written.
                                Grava.Write(Bytes, 0, Temp.Length)

                                Grava.Close()
                                Temp = Nothing
                                Bytes = Nothing

                                Dim Ler As System.IO.StreamReader = System.IO.File.OpenText(My.Application.Info.DirectoryPath & "\CCe\Assinadas\" & "ID110110" &
                                                                                                frm_Outras_Notas.ed_NFE.Text & Format(CDbl(ed_Item.Text), "00") & ".xml")

                                WS_Resposta_XML_Notas_Emitidas = Ler.ReadToEnd()
                                Ler.Close()

                                ' Both lowercase and uppercase encoding forms of the XML
                                ' declaration are removed so the event can be embedded inside the
                                ' wrapper without a second declaration.
                                WS_Resposta_XML_Notas_Emitidas = Replace(WS_Resposta_XML_Notas_Emitidas, "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-8" & Chr(34) & "?>", "")
                                WS_Resposta_XML_Notas_Emitidas = Replace(WS_Resposta_XML_Notas_Emitidas, "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>", "")

                                Dim Ev As System.IO.StreamWriter

                                ' CreateText overwrites the same file, replacing the raw event
                                ' with the wrapped distribution document.
                                Ev = System.IO.File.CreateText(My.Application.Info.DirectoryPath & "\CCe\Assinadas\" & "ID110110" &
                                                               frm_Outras_Notas.ed_NFE.Text & Format(CDbl(ed_Item.Text), "00") & ".xml")
                                Ev.Write("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & " ?>")

                                frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - CC-e."
                                Application.DoEvents()
                                ' Wrapper layout: declaration, procEventoNFe, the original signed
                                ' event, then retEvento built from the stored reply columns.
                                Ev.Write("<procEventoNFe versao=" & Chr(34) & "1.00" & Chr(34) & " xmlns=" & Chr(34) & "http://www.portalfiscal.inf.br/nfe" & Chr(34) & ">")

                                frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - Dados."
                                Application.DoEvents()
                                Ev.Write(WS_Resposta_XML_Notas_Emitidas)

                                frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - Versão."
                                Application.DoEvents()
                                Ev.Write("<retEvento versao=" & Chr(34) & "1.00" & Chr(34) & ">")

                                frm_Principal.st_Status.Text = "Aguarde... Gerando XML Distribuição - Protocolo."
                                Application.DoEvents()
                                ' The reply's Id is "ID" followed by the protocol number, which
                                ' also fills nProt below.
                                Ev.Write("<infEvento Id=" & Chr(34) & "ID" & WS_Nr_Protocolo_CCE & Chr(34) & ">")

                                Ev.Write("<tpAmb>" & WS_Nr_Ambiente_CCE & "</tpAmb>")
                                Ev.Write("<verAplic>" & WS_Versao_CCE & "</verAplic>")
                                Ev.Write("<cOrgao>" & WS_Orgao_CCE & "</cOrgao>")
                                Ev.Write("<cStat>" & WS_Cod_Status_CCE & "</cStat>")
                                Ev.Write("<xMotivo>" & WS_Ds_Status_CCE & "</xMotivo>")
                                Ev.Write("<chNFe>" & WS_Chave_Acesso & "</chNFe>")
                                Ev.Write("<tpEvento>110110</tpEvento>")
                                ' The event sequence number is the item number of this correction.
                                Ev.Write("<nSeqEvento>" & ed_Item.Text & "</nSeqEvento >")
                                Ev.Write("<CNPJDest>" & WS_CpfCnpj_Dest_CCE & "</CNPJDest>")
                                Ev.Write("<dhRegEvento>" & WS_Dt_Protocolo_CCE & "</dhRegEvento>")
                                Ev.Write("<nProt>" & WS_Nr_Protocolo_CCE & "</nProt>")

                                Ev.Write("</infEvento>")
                                Ev.Write("</retEvento>")
                                Ev.Write("</procEventoNFe>")

                                ' Closing flushes the document to disk before the e-mail form
                                ' reads it.
                                Ev.Close()

                            End If

                        End If

                        .Close()

                    End With

                    TbPre_Venda_Cab = Nothing
                    frm_Principal.st_Status.Text = "Pronto."

                    ' Tells the e-mail form which screen opened it.
                    frm_Chamou = Me.Name
                    Call Centra_Pesquisa_Sem_Maximizar(frm_Email)

                End If
            End If


        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class

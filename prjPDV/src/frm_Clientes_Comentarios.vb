' Manages the free-text comments attached to one client entity. It reads the client code from the
' form that opened it, lists that client's comments in a grid, and lets the user add, edit, delete
' or print them. Every action runs through the form's KeyDown dispatcher, and the toolbar buttons
' only send the matching shortcut key, so a button and its key behave the same.
' TbClientes_Comentarios holds the record on screen and is reopened by Localizar and Gravar, while
' TbPermissoes, filled on Load, gates the buttons. A numeric lbl_ID marks a saved record, and a
' disabled btn_Editar marks unsaved insert or edit mode.
Imports System.Data.OleDb

Public Class frm_Clientes_Comentarios

    ''' <summary>
    ''' Single ADO recordset for the comment on screen. Load gives it the shared connection and a
    ''' client-side cursor, Gravar and Localizar close and reopen it, Novo(2) closes it, and
    ''' FormClosed releases it.
    ''' </summary>
    Dim TbClientes_Comentarios As New ADODB.Recordset
    ''' <summary>
    ''' Holds the user's X_INCLUIR, X_ALTERAR and X_EXCLUIR flags for this form, filled in Load.
    ''' Controla_Botoes, Relatorio, FormClosing and the comment box's Enter handler read these
    ''' fields, so they need Load to have run first.
    ''' </summary>
    Dim TbPermissoes As New ADODB.Recordset
    ''' <summary>
    ''' Zero-based index of the grid row last opened by double-click; Excluir lowers it by one after
    ''' a delete.
    ''' </summary>
    Dim Linha_Atual As Integer

    ' VETOR DE DADOS SENDO VALIDADO ATUALMENTE PELO SISTEMA
    '----------------------------------------------------------------------------------------------------------------------------------
    Dim Vetor_Dados_Atual(0) As String
    ''' <summary>
    ''' Previous snapshot, compared with the current one to log changes. The log write runs only
    ''' when this array has more than one element, so a single-element array suppresses logging.
    ''' </summary>
    Dim Vetor_Dados_Anterior(0) As String
    '----------------------------------------------------------------------------------------------------------------------------------

    Private Sub Carrega_Imagens()
        Try

            Me.bar_Menu.ImageList = frm_Principal.img_Menus

            Me.btn_Novo.Image = frm_Principal.img_Menus.Images(0)
            Me.btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            Me.btn_Excluir.Image = frm_Principal.img_Menus.Images(2)
            Me.btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)
            Me.btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            Me.btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            Me.btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            Me.btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets field and button state for a mode: 1 insert, 3 edit, 4 view after a load or save. Other
    ''' values change only the status text. A user with none of the three permissions gets fields
    ''' passed mode 2 and every editing button disabled whatever the Comando, and the snapshot step
    ''' of mode 4 is skipped.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            Me.st_Status.Text = "Aguarde... Configurando Menu."
            System.Windows.Forms.Application.DoEvents()

            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Call Habilita_Campo(2, Me)
                Me.btn_Novo.Enabled = False
                Me.btn_Salvar.Enabled = False
                Me.btn_Editar.Enabled = False
                Me.btn_Excluir.Enabled = False

            Else
                Select Case Comando

                    Case 1 ' INCLUSÃO DE NOVO REGISTRO...
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Call Habilita_Campo(1, Me)
                            Me.btn_Salvar.Enabled = True
                            ' Excluir stays enabled in insert mode so an unsaved entry can be
                            ' discarded through its "Cancelar Cadastro?" branch.
                            Me.btn_Excluir.Enabled = True
                        Else
                            Call Habilita_Campo(2, Me)
                            Me.btn_Salvar.Enabled = False
                            Me.btn_Excluir.Enabled = False
                        End If

                        ' Both snapshots shrink to one element so the first view after saving a
                        ' new record logs nothing. A new record is saved, Localizar calls mode 4,
                        ' Anterior has length 1 and no write happens, and then Anterior takes that
                        ' first snapshot as its baseline.
                        ReDim Vetor_Dados_Atual(0)

                        ReDim Vetor_Dados_Anterior(0)

                        Me.btn_Novo.Enabled = False
                        Me.btn_Editar.Enabled = False
                        Me.btn_Cancelar.Enabled = True
                        If Me.txt_Comentarios.Enabled = True Then
                            Me.txt_Comentarios.Focus()
                        End If

                        frm_Principal.ErrorProvider.Clear()

                    ' Without X_ALTERAR nothing changes here, and the form stays in view mode with
                    ' Editar still enabled.
                    Case 3 ' ALTERAÇÃO DE REGISTRO...
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Call Habilita_Campo(1, Me)
                            Me.btn_Salvar.Enabled = True
                            Me.btn_Editar.Enabled = False

                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                Me.btn_Excluir.Enabled = True
                            Else
                                Me.btn_Excluir.Enabled = False
                            End If

                            Me.btn_Cancelar.Enabled = True
                        End If

                    Case 4 ' OUTRAS OPÇÕES...
                        Call Habilita_Campo(2, Me)

                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Me.btn_Novo.Enabled = True
                        Else
                            Me.btn_Novo.Enabled = False
                        End If

                        Me.btn_Salvar.Enabled = False

                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Me.btn_Editar.Enabled = True
                        Else
                            Me.btn_Editar.Enabled = False
                        End If

                        Me.btn_Excluir.Enabled = False
                        Me.btn_Cancelar.Enabled = False

                        frm_Principal.ErrorProvider.Clear()

                        ' Taken after Localizar has filled the fields, so it reflects the record
                        ' just loaded or saved.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        ' After an edit and save, Localizar calls this again: the new snapshot is
                        ' compared with the one kept from the previous view and passed with lbl_ID
                        ' for the record's change log.
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Call Grava_Vetor_Dados_Tela(Me, "TBL_ENTIDADES_COMENTARIOS", Me.lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If

                        ' Arrays are reference types, so this shares the array instead of copying
                        ' it.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual

                End Select
            End If

            Me.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure the record is saved before printing. An unsaved new record is saved first, and
    ''' printing is abandoned if lbl_ID is still not numeric because validation failed. A saved
    ''' record in edit mode (Editar disabled) triggers a save prompt.
    ''' </summary>
    Private Sub Relatorio()
        Try
            If IsNumeric(Me.lbl_ID.Text) = False Then
                Call Gravar(0)
                If IsNumeric(Me.lbl_ID.Text) = False Then
                    Exit Sub
                End If

            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If Me.btn_Editar.Enabled = False Then

                        If MsgBox("Salvar Registro?", (vbQuestion + vbYesNo + vbDefaultButton1), My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If

            Me.st_Status.Text = "Aguarde... Configurando Relatório."
            System.Windows.Forms.Application.DoEvents()
            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' Filters the report by client rather than by item, so every comment of the client is
            ' printed. With client 57 the formula reads "{SEL_ENTIDADES_COMENTARIOS.CD_ENTIDADE} =
            ' 57". A non-numeric ed_Cliente makes CLng throw, which Trata_Erros reports.
            Ds_Formula_Relatorio = "{SEL_ENTIDADES_COMENTARIOS.CD_ENTIDADE} = " & CLng(Me.ed_Cliente.Text)
            Call Centra_Relatorio("rel_Materiais_Entidades_Especificas.lay", "ENTIDADES ESPECIFICAS.", "Relatório de Entidades Específicas de Produtos", False, 0)

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The shortcut key reaches this method even when the button is disabled, so the button's
    ''' Enabled state serves as the guard for view mode with edit permission.
    ''' </summary>
    Private Sub Alterar()
        Try

            If Me.btn_Editar.Enabled = False Then
                Exit Sub
            End If

            Call Controla_Botoes(3)

            If Me.txt_Comentarios.Enabled = True Then
                Me.txt_Comentarios.Focus()
            End If

            Me.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A saved record is reloaded from the database by its item number, which discards unsaved
    ''' edits. A new record is cleared and the form returns to insert mode.
    ''' </summary>
    Private Sub Cancelar()
        Try

            If IsNumeric(Me.lbl_ID.Text) = True Then
                ' Localizar reads the shared Codigo_Pesquisado as an item number within the client
                ' in ed_Cliente.
                Codigo_Pesquisado = CLng(Me.ed_Item.Text)
                Call Localizar()
            Else
                Call Type_Cast(Me)
                Call Controla_Botoes(1)
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The Excluir button's Enabled state guards the shortcut path. A saved record is deleted and
    ''' the client's items renumbered, while an unsaved one is abandoned after confirmation.
    ''' </summary>
    Private Sub Excluir()

        Try

            If Me.btn_Excluir.Enabled = False Then
                Exit Sub
            End If

            Me.st_Status.Text = "Aguarde... Excluíndo Dados."
            System.Windows.Forms.Application.DoEvents()

            If IsNumeric(Me.lbl_ID.Text) Then

                If MsgBox("Confirma Exclusão do Item : " + Me.txt_Comentarios.Text + "?", (vbQuestion + vbYesNo + vbDefaultButton2), My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If

                Call Loading_Inicia()
                ' Deletes by client and item number, not by CD_ID, so the item numbers must be
                ' unique within the client.
                Call Deleta_Dados("TBL_ENTIDADES_COMENTARIOS", "(CD_ENTIDADE = " & CLng(Me.ed_Cliente.Text) & ") AND (CD_ITEM = " & CLng(ed_Item.Text) & ")")
                Linha_Atual = Linha_Atual - 1
                ' Closes the gap left by the delete: with items 1, 2, 3, deleting 2 leaves 1 and
                ' 3, which Atualiza_Item rewrites to 1 and 2.
                Call Atualiza_Item()
            Else
                If MsgBox("Cancelar Cadastro?", (vbQuestion + vbYesNo + vbDefaultButton2), My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If
            End If

            ' Both paths refresh the grid, and Novo(2) closes the recordset so the next Gravar
            ' reopens an empty one for AddNew.
            Call Carrega_Grid_Itens()
            Call Novo(2)

            If Me.txt_Comentarios.Enabled = True Then
                Me.txt_Comentarios.Focus()
            End If

            Me.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the comment, rejects a new comment whose text already exists for the client,
    ''' writes the row through the recordset, and reloads it with Localizar. This resets the buttons
    ''' to view mode and records the change snapshot.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)

        Dim Cont As Long
        Dim Str_Sql As String

        Try

            If Me.btn_Salvar.Enabled = False Then
                Exit Sub
            End If

            ' Moves focus out of the comment box so its LostFocus handler runs. The DoEvents call
            ' that follows lets the queued key be processed before the checks.
            Call System.Windows.Forms.SendKeys.Send("{TAB}")

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            System.Windows.Forms.Application.DoEvents()

            ' Text made only of spaces counts as empty.
            If Trim(Me.txt_Comentarios.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Comentarios, "Comentário é Obrigatório.")
            End If

            ' Checks every error set on the form's ErrorProvider, not only the one set just above.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' The duplicate check runs only for new records and matches the exact text within the
            ' same client. Single quotes are doubled for SQL, so O'Brien becomes 'O''Brien'.
            If IsNumeric(Me.lbl_ID.Text) = False Then
                Cont = Busca_Count("TBL_ENTIDADES_COMENTARIOS", "CD_ENTIDADE = " & CLng(Me.ed_Cliente.Text) & " AND " & "DS_COMENTARIO = '" & Replace(Me.txt_Comentarios.Text, "'", "''") & "'")
                If Cont > 0 Then
                    MsgBox("Já Existe um Vendedor Cadastrado com os Dados Atuais.", vbCritical + vbOKOnly, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            System.Windows.Forms.Application.DoEvents()
            Call Loading_Inicia()

            Str_Sql = ""
            With TbClientes_Comentarios

                ' A closed recordset is opened on a filter for client 0, whose only purpose is a
                ' writable cursor for AddNew. When it is already open on a saved record, it is
                ' kept so Update writes to that loaded row.
                If .State = 0 Then
                    Str_Sql = "SELECT * FROM DBO.TBL_ENTIDADES_COMENTARIOS WHERE (CD_ENTIDADE = 0)"
                    .Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    Str_Sql = String.Empty
                ElseIf IsNumeric(Me.lbl_ID.Text) = False Then
                    .Close()
                    Str_Sql = "SELECT * FROM DBO.TBL_ENTIDADES_COMENTARIOS WHERE (CD_ENTIDADE = 0)"
                    .Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    Str_Sql = String.Empty
                End If

                If IsNumeric(Me.lbl_ID.Text) = False Then

                    ' CD_USUARIO is set only on insert, and the new item number comes from
                    ' Busca_MaxItem for this client.
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                    Me.ed_Item.Text = Busca_MaxItem("CD_ITEM", "SEL_ENTIDADES_COMENTARIOS", "CD_ENTIDADE = " & CLng(Me.ed_Cliente.Text))
                End If

                ' Written on both insert and update. CD_USUARIOAT and DT_ATUALIZACAO take the
                ' current user and the time from Busca_DataHora_Servidor, so each save overwrites
                ' the last-edit stamp.
                .Fields("CD_ENTIDADE").Value = Me.ed_Cliente.Text
                .Fields("CD_ITEM").Value = Me.ed_Item.Text
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("DS_COMENTARIO").Value = Me.txt_Comentarios.Text
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                .Update()
            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' For an insert, CD_ID is read back from the recordset after Update, which makes
            ' lbl_ID numeric. Callers such as Relatorio use that to tell whether the save
            ' succeeded.
            If IsNumeric(Me.lbl_ID.Text) = False Then
                Me.lbl_ID.Text = TbClientes_Comentarios.Fields("CD_ID").Value
                Codigo_Pesquisado = CLng(Me.ed_Item.Text)
                Call Localizar()
            Else
                Codigo_Pesquisado = CLng(Me.ed_Item.Text)
                Call Localizar()
            End If

            Me.st_Status.Text = "Pronto."
        Catch Ex As Exception
            ' Drops any pending AddNew or field changes on an open recordset so a later Gravar
            ' does not carry them.
            If TbClientes_Comentarios.State = 1 Then
                TbClientes_Comentarios.CancelUpdate()
            End If
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads one comment by client and the item number in the shared Codigo_Pesquisado, fills the
    ''' fields and audit labels, refreshes the grid and switches to view mode.
    ''' </summary>
    Private Sub Localizar()
        Dim Str_Sql As String

        Try
            ' CASO NÃO EXISTA CODIGO...
            If Codigo_Pesquisado = 0 Then
                Exit Sub
            End If

            Call Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            System.Windows.Forms.Application.DoEvents()

            Call Loading_Inicia()

            With TbClientes_Comentarios

                If .State = 1 Then
                    .Close()
                End If

                Str_Sql = "SELECT * FROM DBO.SEL_ENTIDADES_COMENTARIOS " & _
                        "WHERE (CD_ENTIDADE = " & CLng(Me.ed_Cliente.Text) & ") AND (CD_ITEM = " & CLng(Codigo_Pesquisado) & ")"

                .Open(Str_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                ' Clears the shared search code so a later caller, such as Shown, does not reuse
                ' it.
                Codigo_Pesquisado = Nothing
                Str_Sql = String.Empty

                ' No matching row: switches to view mode without filling fields or refreshing the
                ' grid.
                If .RecordCount <= 0 Then
                    Controla_Botoes(4)
                    Exit Sub
                End If

                If IsNumeric(TbClientes_Comentarios.Fields("CD_ID").Value) Then
                    Me.lbl_ID.Text = TbClientes_Comentarios.Fields("CD_ID").Value
                End If

                If IsNumeric(TbClientes_Comentarios.Fields("CD_ITEM").Value) Then
                    Me.ed_Item.Text = TbClientes_Comentarios.Fields("CD_ITEM").Value
                End If

                ' Each column is copied only when it holds a usable value, so a null column leaves
                ' the control's previous content.
                If Not IsDBNull(TbClientes_Comentarios.Fields("DS_COMENTARIO").Value) Then
                    Me.txt_Comentarios.Text = TbClientes_Comentarios.Fields("DS_COMENTARIO").Value
                End If

                If IsDate(TbClientes_Comentarios.Fields("DT_CADASTRO").Value) Then
                    Me.lbl_DtCadastro.Text = TbClientes_Comentarios.Fields("DT_CADASTRO").Value
                End If

                If IsDate(TbClientes_Comentarios.Fields("DT_ATUALIZACAO").Value) Then
                    Me.lbl_DtAtualizacao.Text = TbClientes_Comentarios.Fields("DT_ATUALIZACAO").Value
                End If

                Me.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                System.Windows.Forms.Application.DoEvents()

                If Not IsDBNull(TbClientes_Comentarios.Fields("DS_LOGIN").Value) Then
                    Me.lbl_Usuario.Text = TbClientes_Comentarios.Fields("DS_LOGIN").Value
                End If

                If Not IsDBNull(TbClientes_Comentarios.Fields("DS_LOGINAT").Value) Then
                    Me.lbl_UsuarioAt.Text = TbClientes_Comentarios.Fields("DS_LOGINAT").Value
                End If

            End With

            ' The grid is refreshed before mode 4 so the row selection follows the loaded item,
            ' and the snapshot sees the filled fields.
            Call Carrega_Grid_Itens()
            Call Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Comando 0 is a user request: it honours the Novo button and offers to save when in insert or
    ''' edit mode. Comando 2 comes from Excluir and closes the recordset. Every call ends by
    ''' entering insert mode.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        Try
            Me.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            System.Windows.Forms.Application.DoEvents()

            If Comando = 0 Then
                If Me.btn_Novo.Enabled = False Then
                    Me.st_Status.Text = "Pronto."
                    Exit Sub
                End If

                ' A disabled Editar button marks insert or edit mode, where the screen may hold
                ' unsaved input.
                If Me.btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", (vbQuestion + vbYesNo + vbDefaultButton1), My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar(0)
                    End If
                End If
            End If

            If Comando = 2 Then
                If TbClientes_Comentarios.State = 1 Then
                    TbClientes_Comentarios.Close()
                End If
            End If

            Call Type_Cast(Me)
            Call Controla_Botoes(1)

            Me.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The global frm_Nome names the form that opened this one, and the client code and name are
    ''' copied from it. Any other caller leaves ed_Cliente unchanged, and later
    ''' CLng(ed_Cliente.Text) calls then raise if it is not numeric.
    ''' </summary>
    Private Sub Carrega_Dados_Cabecalho()
        Try
            Me.st_Status.Text = "Aguarde... Carregando dados Padrão."
            System.Windows.Forms.Application.DoEvents()

            Select Case frm_Nome
                Case "frm_Clientes"
                    Me.ed_Cliente.Text = frm_Clientes.lbl_Cod.Text
                    Me.lbl_Cliente.Text = frm_Clientes.txt_Entidade.Text

                Case "frm_Clientes_Simplificado"
                    Me.ed_Cliente.Text = frm_Clientes_Simplificado.lbl_Cod.Text
                    Me.lbl_Cliente.Text = frm_Clientes_Simplificado.txt_Entidade.Text

            End Select

            Me.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grid through a separate OleDb adapter built from the shared connection string,
    ''' independent of the ADO recordset. The row whose position matches ed_Item is then selected.
    ''' </summary>
    Private Sub Carrega_Grid_Itens()
        Dim Str_Sql As String
        Dim Ds_Pesquisa = New System.Data.DataSet
        Dim Bs_Pesquisa = New BindingSource
        Dim Sa_Pesquisa As OleDbDataAdapter

        Try
            Str_Sql = "SELECT * FROM DBO.SEL_ENTIDADES_COMENTARIOS WHERE (CD_ENTIDADE = " & CLng(Me.ed_Cliente.Text) & ") ORDER BY CD_ITEM"

            Me.st_Status.Text = "Aguarde... Pesquisando Itens."
            System.Windows.Forms.Application.DoEvents()
            Call Loading_Inicia()

            Sa_Pesquisa = New OleDbDataAdapter(Str_Sql, ConexaoBd.CnBanco.ConnectionString)
            Sa_Pesquisa.Fill(Ds_Pesquisa, "SEL_ENTIDADES_COMENTARIOS")
            Bs_Pesquisa.DataSource = Ds_Pesquisa

            Bs_Pesquisa.DataMember = Ds_Pesquisa.Tables("SEL_ENTIDADES_COMENTARIOS").TableName
            Me.dgv_Detalhamento.DataSource = Bs_Pesquisa

            If Me.dgv_Detalhamento.RowCount = 0 Then
                Me.st_Status.Text = "Nenhum Registro Localizado."
            ElseIf Me.dgv_Detalhamento.RowCount > 0 Then

                Me.dgv_Detalhamento.ClearSelection()

                ' Relies on item numbers running 1, 2, 3… in CD_ITEM order, which Atualiza_Item
                ' keeps after deletes. With three rows, ed_Item 2 selects row index 1, and ed_Item
                ' 5 is capped to the last row, index 2.
                If IsNumeric(ed_Item.Text) Then
                    If CDbl(Me.ed_Item.Text) > CDbl(Me.dgv_Detalhamento.RowCount) Then
                        Me.dgv_Detalhamento.Rows(CDbl(Me.dgv_Detalhamento.RowCount - 1)).Selected = True
                    Else
                        Me.dgv_Detalhamento.Rows(CDbl(Me.ed_Item.Text - 1)).Selected = True
                    End If
                End If
            End If

            Call Loading_Fim()
            Str_Sql = String.Empty
            Me.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Renumbers the client's comments consecutively from 1 in their current CD_ITEM order. It
    ''' reads them into a client-side recordset and issues one UPDATE per row on the shared
    ''' connection.
    ''' </summary>
    Private Sub Atualiza_Item()
        Dim Str_Sql As String
        Dim RsAux = New ADODB.Recordset

        Try
            With RsAux

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Str_Sql = "SELECT * FROM DBO.SEL_ENTIDADES_COMENTARIOS WHERE (CD_ENTIDADE = " & CLng(Me.ed_Cliente.Text) & ") ORDER BY CD_ITEM"
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, RsAux, Str_Sql)
                Str_Sql = String.Empty

                If .RecordCount > 0 Then

                    ' Ascending order prevents collisions. Remaining items 1, 3, 4 become 1, 2, 3,
                    ' and each new number is never above the old one, so any row already holding
                    ' it has been renumbered earlier in the loop. Reading from the client-side
                    ' copy keeps the UPDATEs from disturbing the iteration.
                    Dim Item As Integer = 1
                    .MoveFirst()
                    While .EOF = False
                        ConexaoBd.CnBanco.Execute("UPDATE DBO.SEL_ENTIDADES_COMENTARIOS SET CD_ITEM = " & Item & _
                                         " WHERE (CD_ENTIDADE = " & CLng(Me.ed_Cliente.Text) & ") AND (CD_ITEM = " & CLng(.Fields("CD_ITEM").Value) & ")")
                        Item = Item + 1
                        .MoveNext()
                    End While
                End If

                .Close()

            End With
            RsAux = Nothing
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Needs the designed columns CD_ITEM and DS_COMENTARIO to exist. Turning off
    ''' AutoGenerateColumns before the first fill keeps later bindings to the designed columns.
    ''' </summary>
    Private Sub Alinha_Header()
        Try

            Me.dgv_Detalhamento.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Detalhamento.Columns("DS_COMENTARIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            Me.dgv_Detalhamento.AutoGenerateColumns = False

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closes only recordsets that are open (State 1) before releasing them, then hands the form to
    ''' Libera_Form.
    ''' </summary>
    Private Sub frm_Clientes_Comentarios_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If TbClientes_Comentarios.State = 1 Then TbClientes_Comentarios.Close()
            TbClientes_Comentarios = Nothing

            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            Call Libera_Form(Me)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Central dispatcher for all actions; each key is compared with the shared Cd_* codes and acts
    ''' only without Shift. The toolbar buttons send these same keys, so mouse and keyboard take one
    ''' path.
    ''' </summary>
    Private Sub frm_Clientes_Comentarios_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then
                e.Handled = False
                If Me.txt_Comentarios.Enabled = True Then
                    Me.txt_Comentarios.Focus()
                End If
                Call Novo(0)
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
                If Me.txt_Comentarios.Enabled = True Then
                    Me.txt_Comentarios.Focus()
                End If
                Call Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                Call Informacao_Tabelas(Me, "TBL_ENTIDADES_COMENTARIOS", "SEL_ENTIDADES_COMENTARIOS")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Passes every key press to Enter_Tab.
    ''' </summary>
    Private Sub frm_Clientes_Comentarios_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opened with frm_Nome "CHAMOU_CADASTRO" and a positive Codigo_Pesquisado, it loads that
    ''' record directly and skips header, grid and column setup. On that path ed_Cliente must
    ''' already hold the client code.
    ''' </summary>
    Private Sub frm_Clientes_Comentarios_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try

            Select Case frm_Nome
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then
                        Call Localizar()
                        Exit Sub
                    End If
            End Select

            ' Columns are aligned before the first grid fill, and the client header is loaded
            ' before the grid because the grid query filters on ed_Cliente.
            Call Alinha_Header()
            Call Carrega_Dados_Cabecalho()
            Call Carrega_Grid_Itens()
            Me.WindowState = FormWindowState.Maximized
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Permissions load first because Novo(0) at the end reaches Controla_Botoes, which reads them.
    ''' </summary>
    Private Sub frm_Clientes_Comentarios_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Call Get_Permissao_Usuario(TbPermissoes, Me)
            Call Dicas_BarraMenu(Me, Me.bar_Menu)

            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            Call Cria_TxtFoco(Me)

            ' The connection and client-side cursor are set once here, and each later Open in
            ' Gravar and Localizar reuses them.
            With TbClientes_Comentarios
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' The form starts in insert mode for a new comment.
            Call Novo(0)

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' With edit permission and unsaved input, asks Yes/No/Cancel. Yes saves, No clears the error
    ''' marks, and Cancel keeps the form open.
    ''' </summary>
    Private Sub frm_Clientes_Comentarios_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If Me.btn_Editar.Enabled = False Then
                    Select Case MsgBox(Me.Text & " não salvo." + Chr(13) + "Salvar Registro?", (vbQuestion + vbYesNoCancel + vbDefaultButton3), My.Application.Info.Title)

                        Case MsgBoxResult.Ignore
                            Exit Select

                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()
                            ' When the MDI parent is closing, No also disposes the form.
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                MyBase.Dispose()
                            End If
                            Exit Select

                        Case MsgBoxResult.Yes
                            Call Gravar(0)
                            Exit Select

                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub

                    End Select
                End If

                ' A save that failed validation leaves errors set, so the close is cancelled and
                ' the user stays on the form.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the shortcut key named by Busca_Descricao_Tecla for Cd_Novo, so the click is handled
    ''' by the form's KeyDown. The buttons below follow the same pattern with their own codes.
    ''' </summary>
    Private Sub btn_Novo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Novo.Click
        Try
            Call System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Editar.Click
        Try
            Call System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Excluir.Click
        Try
            Call System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Imprimir.Click
        Try
            Call System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click
        Try
            Call System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Try
            Call System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        Try
            Call System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            Call System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            Call System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the double-clicked row by its CD_ITEM value and keeps its index in Linha_Atual.
    ''' </summary>
    Private Sub dgv_Detalhamento_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try
            If Me.dgv_Detalhamento.RowCount <= 0 Then
                Exit Sub
            End If

            Codigo_Pesquisado = CType(Me.dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value, Long)

            Linha_Atual = Me.dgv_Detalhamento.CurrentRow.Index
            Call Localizar()
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' ComFocus receives the box and a help text; SemFocus undoes it when focus leaves.
    ''' </summary>
    Private Sub txt_Comentarios_GotFocus(sender As Object, e As EventArgs) Handles txt_Comentarios.GotFocus
        Call ComFocus(txt_Comentarios, "Comentário sobre o Cliente.", 0)
    End Sub

    Private Sub txt_Comentarios_LostFocus(sender As Object, e As EventArgs) Handles txt_Comentarios.LostFocus
        Call SemFocus(txt_Comentarios, 1)
    End Sub

    ''' <summary>
    ''' Enter saves instead of moving focus. SuppressKeyPress keeps the key from reaching the form's
    ''' KeyPress and Enter_Tab. A new record is saved at once; a saved record in edit mode is saved
    ''' only after a prompt.
    ''' </summary>
    Private Sub txt_Comentarios_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Comentarios.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True

                If IsNumeric(Me.lbl_ID.Text) = False Then
                    Call Gravar(0)
                    If IsNumeric(Me.lbl_ID.Text) = False Then
                        Exit Sub
                    End If

                Else
                    If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                        If Me.btn_Editar.Enabled = False Then

                            ' This prompt defaults to No, while the one in Relatorio defaults to
                            ' Yes.
                            If MsgBox("Salvar Registro?", (vbQuestion + vbYesNo + vbDefaultButton2), My.Application.Info.Title) = MsgBoxResult.Yes Then
                                Call Gravar(0)
                            End If
                        End If
                    End If
                End If
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

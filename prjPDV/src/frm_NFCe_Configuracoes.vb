' Provides the NFC-e configuration screen: it loads, edits, saves, deletes and prints one
' configuration record per branch (CD_FILIAL), gated by the current user's insert, change and
' delete permissions. Toolbar buttons send the matching shortcut key, so every action runs through
' the KeyDown handler, which calls Novo, Gravar, Localizar, Alterar, Excluir, Cancelar or
' Relatorio. Controla_Botoes is the single place that switches the screen between its new, editing
' and loaded states. The two recordsets are shared by all methods. The permissions recordset must
' be open before any button logic runs, which is why Load reads it first.
Imports System.ComponentModel
Imports ADODB

Public Class frm_NFCe_Configuracoes
    ''' <summary>
    ''' TbNFCeConfiguracoes holds the configuration row being viewed or written; once Localizar
    ''' opens it, it stays open so Gravar can update the loaded row in place. TbPermissoes holds the
    ''' user's permission row for this form and is read by the button, key and closing logic.
    ''' </summary>
    Dim TbNFCeConfiguracoes, TbPermissoes As New ADODB.Recordset
    ''' <summary>
    ''' Snapshots of the screen's values used for the change log: Anterior is the state when a
    ''' record was last loaded or saved, and Atual is the state now. A length of 1 means no snapshot
    ''' has been taken yet.
    ''' </summary>
    Dim Vetor_Dados_Atual(0), Vetor_Dados_Anterior(0) As String

    ''' <summary>
    ''' Opens the permission row for this form and user. When insert, delete and change are all
    ''' false, it marks the window title as read-only. Callers ignore the return value.
    ''' </summary>
    Private Function Get_Permissao_User() As Byte
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            System.Windows.Forms.Application.DoEvents()

            Dim Sql As String
            Sql = ""
            With TbPermissoes
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Sql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, TbPermissoes, Sql)
            Sql = ""
            ' The later checks in Controla_Botoes, KeyDown and FormClosing read these fields
            ' directly, so they rely on this query having returned a row.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Text = Text & " - SOMENTE LEITURA"
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Takes the toolbar icons by position from the main form's shared image list; index 96 is used
    ''' for the change-history button.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            bar_Menu.ImageList = frm_Principal.img_Menus
            btn_Novo.Image = frm_Principal.img_Menus.Images(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images(2)
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets field and button state for one of three screen states. Comando 1 is a blank new record,
    ''' 3 is editing a loaded record, and 4 is a record just loaded or saved. Users with no insert,
    ''' change or delete right always get Habilita_Campo(2) and no write buttons, whatever Comando
    ''' is.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            System.Windows.Forms.Application.DoEvents()

            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else
                Select Case Comando
                    ' New-record state: fields are only made editable when the user may insert.
                    ' Otherwise the screen stays in the same mode as read-only.
                    Case 1
                        'Quando clica em Novo
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If

                        ' Dropping both snapshots means the first state-4 call after a new record
                        ' only takes a snapshot and logs nothing, because there is no earlier
                        ' state to compare against.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)

                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True

                        ' Index 1 is the default environment for a new record; Gravar stores it as
                        ' SelectedIndex + 1, so a new record is saved with NR_AMBIENTE = 2 unless
                        ' the user changes it.
                        cmb_Ambiente.SelectedIndex = 1

                        'Limpa Todas as Cautelas de Aviso na Tela
                        frm_Principal.ErrorProvider.Clear()

                    ' Editing state: without change permission, nothing changes and the screen
                    ' keeps its loaded layout. Delete is enabled only if X_EXCLUIR is also true.
                    Case 3
                        'Quando tem um resgistro carregado
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False
                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If
                            btn_Cancelar.Enabled = True
                        End If

                    ' Loaded or saved state: fields are set with Habilita_Campo(2), Save and
                    ' Cancel are disabled, and New and Edit follow the insert and change rights.
                    Case 4
                        Habilita_Campo(2, Me)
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

                        'Limpa Todas as Cautelas de Aviso na Tela
                        frm_Principal.ErrorProvider.Clear()

                        'Carrega Dados Digitados Atuais
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        'Grava Log Alterações
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Grava_Vetor_Dados_Tela(Me, "TBL_NFCE_CONFIGURACOES", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If
                        Vetor_Dados_Anterior = Vetor_Dados_Atual

                End Select
            End If

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the current configuration. A record that has never been saved is saved first, and
    ''' printing stops if that save did not produce a code, for example when validation failed. A
    ''' record being edited by a user with change rights prompts to save before printing.
    ''' </summary>
    Private Sub Relatorio()
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                Call Gravar(0)
                If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Call Gravar(0)
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            System.Windows.Forms.Application.DoEvents()

            ' The report is filtered to the single configuration shown, through the shared formula
            ' variable read by the report routine.
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
            Ds_Formula_Relatorio = "{SEL_NFCE_CONFIGURACOES.CD_CONFIGURACAO} = " & lbl_Cod.Text
            Centra_Relatorio("rel_ConfiguracaoNFCe.lay", "RELAÇÃO DE CONFIGURAÇÕES DE NFC-e.", "Relatório de Configurações NFC-e", False, 0)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enters edit mode only when Edit is enabled, so keyboard shortcuts respect the same
    ''' permission and state as the button.
    ''' </summary>
    Private Sub Alterar()
        Try
            If btn_Editar.Enabled = False Then Exit Sub

            Controla_Botoes(3)
            If txt_Filial.Enabled = True Then txt_Filial.Focus()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Discards edits. A saved record is reloaded from the database by its code; an unsaved one is
    ''' cleared back to a blank new record.
    ''' </summary>
    Private Sub Cancelar()
        Try
            If IsNumeric(lbl_Cod.Text) Then
                Codigo_Pesquisado = lbl_Cod.Text
                Localizar()
            Else
                Type_Cast(Me)
                Controla_Botoes(1)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' For a saved record, it confirms (defaulting to No) and deletes the row by CD_CONFIGURACAO.
    ''' For an unsaved one, it only confirms abandoning the entry. Both paths end on a blank new
    ''' record.
    ''' </summary>
    Private Sub Excluir()
        Try
            If btn_Excluir.Enabled = False Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            System.Windows.Forms.Application.DoEvents()

            If IsNumeric(lbl_Cod.Text) Then
                If MsgBox("Confirma Exclusão da Configuração : " & txt_Filial.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub

                Loading_Inicia()

                Deleta_Dados("TBL_NFCE_CONFIGURACOES", "(CD_CONFIGURACAO = " & lbl_Cod.Text & ")")
            Else
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
            End If

            ' Comando 2 makes Novo close the configuration recordset. The next save then reopens
            ' an empty one instead of working on the deleted row.
            Novo(2)
            If txt_Filial.Enabled = True Then txt_Filial.Focus()

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Validates and writes the screen to TBL_NFCE_CONFIGURACOES, inserting when lbl_Cod holds no
    ''' code and updating the open row otherwise, then reloads the record through Localizar. Comando
    ''' 0 also sets the loaded button state before the reload; any other value skips that step here.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)
        Try
            If btn_Salvar.Enabled = False Then Exit Sub

            ' Queues a Tab so the focused field loses focus and runs its Validating handler; the
            ' DoEvents below lets that happen before the ErrorProvider is checked.
            System.Windows.Forms.SendKeys.Send("{TAB}")

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            System.Windows.Forms.Application.DoEvents()

            If IsNumeric(txt_Filial.Text) = False Then Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            If Trim(txt_Token_NFCe.Text) = "" Then Provider_Erro(frm_Principal.ErrorProvider, txt_Token_NFCe, "Código do Token NFC-e é Obrigatório.")

            ' Any error flagged by these checks or by the field Validating handlers blocks the
            ' save and moves focus to a field with an error.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' Only one configuration per branch: a new record is refused when a row with the same
            ' CD_FILIAL already exists. Updates skip this check.
            If IsNumeric(lbl_Cod.Text) = False Then
                If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, "CD_FILIAL", "TBL_NFCE_CONFIGURACOES", "CD_FILIAL = " & txt_Filial.Text, "", "", False) <> "" Then
                    MsgBox("Já Existe uma Configuração para NFC-e relacionada com a Filial Atual.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            System.Windows.Forms.Application.DoEvents()

            Loading_Inicia()

            Dim pToken = ""
            With TbNFCeConfiguracoes
                Dim Sql As String = ""
                ' With no open recordset, as on a new record after Load or after a delete, an
                ' always-empty query (code 0) gives a writable recordset for AddNew. When
                ' Localizar has opened one, it is positioned on the loaded row, and the
                ' assignments below update that row.
                If .State = 0 Then
                    Sql = "SELECT * FROM DBO.TBL_NFCE_CONFIGURACOES WHERE (CD_CONFIGURACAO = 0)"
                    .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    Sql = ""
                End If

                If IsNumeric(lbl_Cod.Text) = False Then
                    ' Only inserts record the creating user; CD_USUARIOAT is written on every
                    ' save.
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                End If
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                .Fields("CD_FILIAL").Value = txt_Filial.Text
                ' Stored value is one above the combo index, for example index 0 becomes 1 and
                ' index 1 becomes 2; Localizar subtracts 1 when reading it back.
                .Fields("NR_AMBIENTE").Value = cmb_Ambiente.SelectedIndex + 1
                .Fields("DS_VERSAO_SCHEMA").Value = cmb_Versao.Text
                .Fields("NR_TOKEN_CSC").Value = txt_Token_CSC_NFCe.Text
                If Trim(txt_Token_NFCe.Text) <> "" Then
                    pToken = txt_Token_NFCe.Text
                    ' Left-pads the token with zeros to six characters, for example "123" is
                    ' stored as "000123"; longer input is stored unchanged.
                    .Fields("NR_TOKEN").Value = pToken.PadLeft(6, "0"c)
                Else
                    .Fields("NR_TOKEN").Value = DBNull.Value
                End If
                ' The update timestamp comes from the server through Busca_DataHora_Servidor
                ' rather than the local clock.
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                .Update()
            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            If Comando = 0 Then Controla_Botoes(4)
            ' A new row's code is read back from the table's identity, so Localizar can reload the
            ' row that was just inserted.
            If IsNumeric(lbl_Cod.Text) = False Then lbl_Cod.Text = Busca_Identity("DBO.TBL_NFCE_CONFIGURACOES")

            Codigo_Pesquisado = lbl_Cod.Text
            Localizar()

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As System.Exception
            ' On failure, any pending AddNew or field edits on the open recordset are dropped so
            ' the next save starts from a consistent row.
            If TbNFCeConfiguracoes.State = 1 Then TbNFCeConfiguracoes.CancelUpdate()

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the configuration whose code is in the shared Codigo_Pesquisado into the screen, then
    ''' switches to the loaded state. Callers must set Codigo_Pesquisado first; a value of 0 makes
    ''' this a no-op.
    ''' </summary>
    Private Sub Localizar()
        Try
            If Codigo_Pesquisado = 0 Then Exit Sub

            Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            System.Windows.Forms.Application.DoEvents()

            Loading_Inicia()

            With TbNFCeConfiguracoes
                Dim Sql As String = ""
                ' Always reopens, so the recordset holds exactly the requested row and Gravar's
                ' later Update targets it.
                If .State = 1 Then .Close()
                Sql = "SELECT * FROM DBO.SEL_NFCE_CONFIGURACOES WHERE (CD_CONFIGURACAO = " & Codigo_Pesquisado & ")"
                .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                ' Resets the request right after use, so a repeated call without a new search or
                ' save does nothing.
                Codigo_Pesquisado = 0
                Sql = ""

                ' When no row matches, the screen is left as Type_Cast left it and the button
                ' state is not changed.
                If .RecordCount <= 0 Then
                    Loading_Fim()
                    Exit Sub
                Else
                    If IsNumeric(.Fields("CD_CONFIGURACAO").Value) Then lbl_Cod.Text = .Fields("CD_CONFIGURACAO").Value
                    If IsNumeric(.Fields("CD_FILIAL").Value) Then txt_Filial.Text = .Fields("CD_FILIAL").Value
                    ' Reverses Gravar's +1: for example NR_AMBIENTE 2 selects index 1.
                    cmb_Ambiente.SelectedIndex = Convert.ToInt32(.Fields("NR_AMBIENTE").Value) - 1
                    If IsDBNull(.Fields("NR_TOKEN").Value) = False Then txt_Token_NFCe.Text = .Fields("NR_TOKEN").Value
                    If IsDBNull(.Fields("NR_TOKEN_CSC").Value) = False Then txt_Token_CSC_NFCe.Text = .Fields("NR_TOKEN_CSC").Value
                    cmb_Versao.Text = .Fields("DS_VERSAO_SCHEMA").Value
                    If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                    If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value

                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                    System.Windows.Forms.Application.DoEvents()
                    If IsDBNull(.Fields("DS_LOGIN").Value) = False Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                    If IsDBNull(.Fields("DS_LOGINAT").Value) = False Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                    If IsDBNull(.Fields("DS_FILIAL").Value) = False Then lbl_Filial.Text = .Fields("DS_FILIAL").Value

                End If
            End With

            ' Remembers the focused control's text; txt_Filial_Validating compares against it to
            ' skip a lookup when the branch code was not changed.
            If Me.ActiveControl IsNot Nothing Then txt_DescCampo = Me.ActiveControl.Text

            ' Takes the change-log snapshot of the freshly loaded values.
            Controla_Botoes(4)

            Loading_Fim()

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the screen to a blank new record. Comando 0 is a user request: it needs New enabled
    ''' and offers to save a record still in edit mode. Comando 2 comes from Excluir and also closes
    ''' the configuration recordset.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            System.Windows.Forms.Application.DoEvents()

            If Comando = 0 Then
                If btn_Novo.Enabled = False Then Exit Sub
                ' Edit being disabled while New is enabled means the screen is in the editing
                ' state, so there may be unsaved changes.
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Call Gravar(0)
                End If
            End If

            If Comando = 2 Then If TbNFCeConfiguracoes.State = 1 Then TbNFCeConfiguracoes.Close()

            Type_Cast(Me)
            Controla_Botoes(1)

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closes both recordsets if open and releases them before handing the form to Libera_Form.
    ''' </summary>
    Private Sub frm_NFCe_Configuracoes_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If TbNFCeConfiguracoes.State = 1 Then TbNFCeConfiguracoes.Close()
            TbNFCeConfiguracoes = Nothing
            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            Libera_Form(Me)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches the configured shortcut keys to the form's actions; a key pressed with Shift held
    ''' does nothing. The toolbar buttons send these same keys, so each action's checks and prompts
    ''' sit in one place.
    ''' </summary>
    Private Sub frm_NFCe_Configuracoes_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Novo And e.Shift = False Then
                e.Handled = False
                Call Novo(0)
                If txt_Filial.Enabled = True Then txt_Filial.Focus()
            ElseIf e.KeyCode = Cd_Salvar And e.Shift = False Then
                e.Handled = False
                Call Gravar(0)
            ElseIf e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
                ' Before opening the search, a user with change rights who is editing a record
                ' that passes Verifica_Localizar is offered a save (default No). Declining clears
                ' the error marks so they do not block the search.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If Verifica_Localizar(lbl_Cod.Text, "TBL_NFCE_CONFIGURACOES", "CD_CONFIGURACAO", 0) = True Then
                            If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                                Call Gravar(0)
                            Else
                                frm_Principal.ErrorProvider.Clear()
                            End If
                        End If
                    End If
                End If
                ' Errors left from a failed save keep the search from opening, so the screen is
                ' not replaced while it holds invalid data.
                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then Exit Sub

                frm_Nome = Me.Name
                ' frm_Nome tells the search form which screen called it; Localizar then loads
                ' whatever code the search left in Codigo_Pesquisado, or returns at once if none
                ' was chosen.
                Centra_Pesquisa(frm_PesqPadrao_Tres_Colunas, Me.Name)
                Localizar()
            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = False Then
                e.Handled = False
                Call Relatorio()
            ElseIf e.KeyCode = Cd_Editar And e.Shift = False Then
                e.Handled = False
                Call Alterar()
            ElseIf e.KeyCode = Cd_Excluir And e.Shift = False Then
                e.Handled = False
                Call Excluir()
            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = False Then
                e.Handled = False
                ' Focus moves before Cancelar so the reload or clear happens with the branch field
                ' focused.
                If txt_Filial.Enabled = True Then txt_Filial.Focus()
                Call Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                Informacao_Tabelas(Me, "TBL_NFCE_CONFIGURACOES", "SEL_NFCE_CONFIGURACOES")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each key pressed on the form goes through Enter_Tab.
    ''' </summary>
    Private Sub frm_NFCe_Configuracoes_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the New shortcut, so the click takes the same path as the keyboard.
    ''' </summary>
    Private Sub btn_Novo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Novo.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Editar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Excluir.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Also records this form in frm_Chamou before sending the search shortcut.
    ''' </summary>
    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            frm_Chamou = Me.Name
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Imprimir.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: permissions are read first because Controla_Botoes and the key handlers read
    ''' TbPermissoes. The configuration recordset gets its connection before Novo(0) puts the screen
    ''' into the new-record state.
    ''' </summary>
    Private Sub frm_NFCe_Configuracoes_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            Call Get_Permissao_User()
            Call Dicas_BarraMenu(Me, bar_Menu)
            Call Carrega_Imagens()
            Carrega_Configuracoes_Formulario(Me)
            Cria_TxtFoco(Me)

            With TbNFCeConfiguracoes
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Call Novo(0)

            ' Notas em Modo PAFNFCe
            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
                Me.Text = String.Format("{0} ({1})", Me.Text, frm_Principal.mensagemPadraoPafNFCe)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' For users with change rights, closing while in edit mode asks Yes/No/Cancel, with Cancel as
    ''' the default. Cancel keeps the form open and Yes saves. No discards the changes and, when the
    ''' MDI parent is closing, disposes the form.
    ''' </summary>
    Private Sub frm_NFCe_Configuracoes_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If btn_Editar.Enabled = False Then
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Cancel : e.Cancel = True : Exit Sub
                        Case MsgBoxResult.Yes : Call Gravar(0)
                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then MyBase.Dispose()
                    End Select
                End If
                ' The close is cancelled whenever errors remain marked, for example after a Yes
                ' whose save failed validation, so unsaved data is not lost silently.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Filial_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Filial.GotFocus
        Call ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub txt_Filial_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Filial.LostFocus
        Call SemFocus(txt_Filial, 1)
    End Sub

    ''' <summary>
    ''' Replaces each typed character with the result of Numeros for its code.
    ''' </summary>
    Private Sub txt_Filial_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Filial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Filial.KeyDown
        ' The field-search key opens the branch lookup, the same as clicking the button beside the
        ' field.
        Try
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Filial_Click(sender, e)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the branch code as the user leaves the field. An empty code is flagged as required. A
    ''' code equal to the value stored by Localizar is accepted without a query. A numeric code is
    ''' looked up among the current company's branches. Any other text is flagged as required.
    ''' </summary>
    Private Sub txt_Filial_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_Filial.Validating
        Try
            If txt_Filial.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                lbl_Filial.Text = ""
            ElseIf txt_Filial.Text = txt_DescCampo Then
                'Não Faz Nada
            Else
                If IsNumeric(txt_Filial.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                    System.Windows.Forms.Application.DoEvents()

                    Dim TbFilial As New ADODB.Recordset
                    Dim Sql As String
                    With TbFilial
                        .ActiveConnection = CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    End With
                    Sql = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & Codigo_Empresa
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, TbFilial, Sql)
                    Sql = ""
                    ' An unknown code is flagged and e.Cancel keeps focus in the field; a known
                    ' one shows the branch name and clears the error by passing an empty message.
                    If TbFilial.RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "Nenhuma Filial com este Código")
                        e.Cancel = True
                    Else
                        lbl_Filial.Text = TbFilial.Fields("DS_FILIAL").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "")
                    End If
                    TbFilial.Close()
                    TbFilial = Nothing
                Else
                    lbl_Filial.Text = ""
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                End If
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' frm_Nome identifies this screen to the branch search form it opens.
    ''' </summary>
    Private Sub btn_Filial_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Filial.Click
        Try
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqFilial, "frm_Filial")
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Token_NFCe_GotFocus(sender As Object, e As EventArgs) Handles txt_Token_NFCe.GotFocus
        Call ComFocus(txt_Token_NFCe, "Código Token NFC-e.", 0)
    End Sub

    Private Sub txt_Token_NFCe_LostFocus(sender As Object, e As EventArgs) Handles txt_Token_NFCe.LostFocus
        Call SemFocus(txt_Token_NFCe, 1)
    End Sub

    ''' <summary>
    ''' Marks the token as required when empty and clears the mark otherwise; Gravar also checks it,
    ''' using the trimmed text.
    ''' </summary>
    Private Sub txt_Token_NFCe_Validating(sender As Object, e As CancelEventArgs) Handles txt_Token_NFCe.Validating
        Try
            If txt_Token_NFCe.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Token_NFCe, "Código do Token NFC-e é Obrigatório.")
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Token_NFCe, "")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Token_CSC_NFCe_GotFocus(sender As Object, e As EventArgs) Handles txt_Token_CSC_NFCe.GotFocus
        Call ComFocus(txt_Token_CSC_NFCe, "Código Token CSC NFC-e.", 0)
    End Sub

    Private Sub txt_Token_CSC_NFCe_LostFocus(sender As Object, e As EventArgs) Handles txt_Token_CSC_NFCe.LostFocus
        Call SemFocus(txt_Token_CSC_NFCe, 1)
    End Sub

    ''' <summary>
    ''' Marks the CSC token as required when empty. Gravar does not check this field again, so this
    ''' mark is what blocks a save when the field is left blank after being focused.
    ''' </summary>
    Private Sub txt_Token_CSC_NFCe_Validating(sender As Object, e As CancelEventArgs) Handles txt_Token_CSC_NFCe.Validating
        Try
            If txt_Token_CSC_NFCe.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Token_CSC_NFCe, "Código do Token CSC NFC-e é Obrigatório.")
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Token_CSC_NFCe, "")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
End Class

' Shows and edits one configuration record of TBL_CONFIGURACOES_PAF_ECF, reading it through the
' SEL_CONFIGURACOES_PAF_ECF view and writing it back through the ADODB recordset
' TbConfiguracao_PAFECF. Load reads the user's permissions, looks up an existing CD_ID greater
' than zero, and hands it to Localizar through the shared Codigo_Pesquisado. Toolbar clicks only
' send their shortcut key, so every command reaches Gravar, Alterar or Cancelar through the
' KeyDown handler. Controla_Botoes switches the form between edit and display mode based on those
' permissions. Each save ends in Localizar, which reloads the row, returns to display mode and
' logs changed screen values.
Imports ADODB
Imports System.Data.OleDb
Imports System.Data.SqlClient
Public Class frm_Configuracao_PAFECF

#Region "Variaveis"

    ''' <summary>
    ''' Holds either the view row opened by Localizar or, if closed when Gravar runs, an empty table
    ''' result opened only to allow AddNew. Load sets its connection and client-side cursor before
    ''' the first Open.
    ''' </summary>
    Dim TbConfiguracao_PAFECF As New ADODB.Recordset
    ''' <summary>
    ''' Filled by Get_Permissao_Usuario in Load with the X_INCLUIR, X_EXCLUIR and X_ALTERAR flags.
    ''' Controla_Botoes and FormClosing read it, so Load must fill it before either runs.
    ''' </summary>
    Dim TbPermissoes As New ADODB.Recordset

    Dim Ds_Pesquisa As New DataSet
    Dim Bs_Pesquisa As New BindingSource
    Dim Dt_Adapter As OleDbDataAdapter

    Dim myDA As SqlDataAdapter
    Dim myDataSet As DataSet

    ''' <summary>
    ''' Keeps the form name found in Variaveis.frm_Nome at load time.
    ''' </summary>
    Dim frm_Chamou_Local As String

    ''' <summary>
    ''' Screen snapshots used by Controla_Botoes: Atual is the state just shown and Anterior the
    ''' state shown before it. A length of 1, from the declaration or ReDim (0), means there is no
    ''' baseline yet, so nothing is logged.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String

#End Region

#Region "Sub Rotinas"

    ''' <summary>
    ''' Takes each toolbar icon by fixed index from frm_Principal.img_Menus. If an index is out of
    ''' range, the exception stops the remaining assignments and Trata_Erros reports it.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try

            bar_Menu.ImageList = frm_Principal.img_Menus
            btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Sets control state for a mode: 1 new, 3 edit, 4 display. Any other value only updates the
    ''' status text. A user with none of the three permissions gets locked fields and disabled
    ''' action buttons whatever the mode, and that path takes no snapshot.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()

            ' All three flags must be False to lock the form. One True flag is enough to go on to
            ' the per-mode rules below.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False

            Else
                Select Case Comando
                    Case 1 ' Usuário clicou no botão Novo
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If
                        ' Clearing both snapshots means the next display pass only records a new
                        ' baseline. Field values typed into a new record are therefore not
                        ' compared against the values shown before it.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True
                        frm_Principal.ErrorProvider.Clear()
                    Case 3 ' Usuário clicou no botão Editar
                        ' Without X_ALTERAR this branch changes nothing, so the form stays in
                        ' display mode. Alterar already refuses to run when btn_Editar is
                        ' disabled.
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
                    Case 4 ' mostra os dados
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
                        frm_Principal.ErrorProvider.Clear()

                        ' Reads the values now on screen. In mode 4 this runs after every
                        ' Localizar, so it captures the record exactly as stored.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        ' Logs only when a real earlier snapshot exists. After load, Anterior
                        ' still has length 1, so the first display only sets the baseline. After
                        ' edit and save, Localizar calls this again and Grava_Vetor_Dados_Tela
                        ' receives the before and after arrays keyed by lbl_Cod.
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Call Grava_Vetor_Dados_Tela(Me, "TBL_CONFIGURACOES_PAF_ECF", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If

                        ' The current snapshot becomes the baseline for the next save's
                        ' comparison.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select
            End If

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Reached through the edit shortcut key. Checking btn_Editar.Enabled stops the key from
    ''' entering edit mode when permissions or the current mode have disabled the button.
    ''' </summary>
    Private Sub Alterar()
        Try
            If btn_Editar.Enabled = False Then
                Exit Sub
            End If

            Call Controla_Botoes(3)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the whole cancel action to Type_Cast, the same call Localizar makes before it reloads.
    ''' </summary>
    Private Sub Cancelar()
        Try
            Call Type_Cast(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the five required fields, writes them to the recordset, then calls Localizar.
    ''' Localizar reloads the stored row, returns the form to display mode and triggers the change
    ''' log.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)

        Dim SQL As String

        Try

            ' Same guard as Alterar: the save shortcut does nothing unless the Save button is
            ' enabled.
            If btn_Salvar.Enabled = False Then
                Exit Sub
            End If

            ' Sends Tab so that focus leaves the field being typed in and its Validating handler
            ' updates the ErrorProvider. The DoEvents call below lets the form process the
            ' keystroke before the checks run.
            SendKeys.Send("{TAB}")

            ' Aguarde... Validando Campos Obrigatórios
            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            ' Every empty field is flagged before any check stops the save, so the user sees all
            ' missing fields at once and not only the first.
            If Trim(txt_Nro_Laudo.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Nro_Laudo, "Número do Laudo é Obrigatório.")
            End If

            If Trim(txt_Nro_Arquivos.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Nro_Arquivos, "Número de Arquivos é Obrigatório.")
            End If

            If Trim(txt_VersaoER.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_VersaoER, "Versão da ER é Obrigatório.")
            End If

            If Trim(txt_Cod_MD5_Executavel.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cod_MD5_Executavel, "Código MD5 do Executável é Obrigatório.")
            End If

            If Trim(txt_Cod_MD5_Executaveis_PAF_ECF.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cod_MD5_Executaveis_PAF_ECF, "Código MD5 dos Executáveis do PAF-ECF é Obrigatório.")
            End If

            ' Stops the save if Verifica_ErrorProvider reports outstanding errors, whether they
            ' were set above or by the Validating handlers.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            Call Loading_Inicia()

            With TbConfiguracao_PAFECF

                SQL = ""
                ' State 0 is adStateClosed. The WHERE CD_ID = 0 filter opens an updatable table
                ' cursor with no rows, which is enough for AddNew. If the recordset is already
                ' open, it still holds the view row from Localizar, and the update goes through
                ' it.
                If .State = 0 Then
                    SQL = "SELECT * FROM DBO.TBL_CONFIGURACOES_PAF_ECF WHERE (CD_ID = 0)"
                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    SQL = String.Empty
                End If

                ' A non-numeric lbl_Cod, such as an empty label, marks a new record. The creating
                ' user is written only on insert, while CD_USUARIOAT below is written on every
                ' save.
                If Not IsNumeric(lbl_Cod.Text) Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                End If

                .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                .Fields("DS_MD5").Value = txt_Cod_MD5_Executavel.Text
                .Fields("DS_LAUDO").Value = txt_Nro_Laudo.Text
                .Fields("DS_MD5_RETARGUARDA").Value = txt_Cod_MD5_Executaveis_PAF_ECF.Text
                .Fields("NR_ARQUIVOS").Value = txt_Nro_Arquivos.Text
                .Fields("DS_VERSAO_ER_PAF").Value = txt_VersaoER.Text
                ' The update time comes from Busca_DataHora_Servidor and not from the local clock.
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                .Update()
            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' After an insert the label gets the new key from Busca_Identity, so Localizar can
            ' reload the row just created.
            If Not IsNumeric(lbl_Cod.Text) Then
                lbl_Cod.Text = Busca_Identity("TBL_CONFIGURACOES_PAF_ECF")
            End If

            ' Localizar reads this shared value and resets it to 0 after use.
            Codigo_Pesquisado = lbl_Cod.Text

            Call Localizar()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' State 1 is adStateOpen. CancelUpdate drops the pending field changes so a later save
            ' does not carry half-written values.
            If TbConfiguracao_PAFECF.State = 1 Then
                TbConfiguracao_PAFECF.CancelUpdate()
            End If
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the row whose CD_ID equals Codigo_Pesquisado from the view into the form, then
    ''' switches to display mode. If no row matches, reading CD_ID at end of file raises an error,
    ''' Trata_Erros reports it, and Controla_Botoes(4) is not reached.
    ''' </summary>
    Private Sub Localizar()

        Dim SQL As String

        Try

            Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            Loading_Inicia()

            With TbConfiguracao_PAFECF

                SQL = ""
                ' The recordset has to be closed before it is reopened with a new query.
                If .State = 1 Then
                    .Close()
                End If

                ' The key is joined directly into the SQL text. Load sets it from
                ' Busca_Campo_Tabela, and Gravar sets it from lbl_Cod.
                SQL = "SELECT * FROM DBO.SEL_CONFIGURACOES_PAF_ECF WHERE CD_ID = " & Codigo_Pesquisado
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                ' Reset so a later call cannot reload a stale key by mistake.
                Codigo_Pesquisado = 0
                SQL = String.Empty

                ' lbl_Cod becomes numeric here, which later saves read as "existing record, update
                ' only".
                lbl_Cod.Text = .Fields.Item("CD_ID").Value

                ' Null columns leave the text box as it was after the Type_Cast call at the start
                ' of this method.
                If Not IsDBNull(.Fields.Item("DS_MD5").Value) Then
                    txt_Cod_MD5_Executavel.Text = .Fields.Item("DS_MD5").Value
                End If

                If Not IsDBNull(.Fields.Item("DS_LAUDO").Value) Then
                    txt_Nro_Laudo.Text = .Fields.Item("DS_LAUDO").Value
                End If

                If Not IsDBNull(.Fields.Item("DS_MD5_RETARGUARDA").Value) Then
                    txt_Cod_MD5_Executaveis_PAF_ECF.Text = .Fields.Item("DS_MD5_RETARGUARDA").Value
                End If

                If Not IsDBNull(.Fields.Item("NR_ARQUIVOS").Value) Then
                    txt_Nro_Arquivos.Text = .Fields.Item("NR_ARQUIVOS").Value
                End If

                If Not IsDBNull(.Fields.Item("DS_VERSAO_ER_PAF").Value) Then
                    txt_VersaoER.Text = .Fields.Item("DS_VERSAO_ER_PAF").Value
                End If

                ' Dates are shown only when IsDate accepts the value, so a Null or non-date value
                ' leaves the label as it was.
                If IsDate(.Fields.Item("DT_CADASTRO").Value) Then
                    lbl_DtCadastro.Text = .Fields.Item("DT_CADASTRO").Value
                End If

                If IsDate(.Fields.Item("DT_ATUALIZACAO").Value) Then
                    lbl_DtAtualizacao.Text = .Fields.Item("DT_ATUALIZACAO").Value
                End If

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()

                ' Login names come from the view, which supplies DS_LOGIN and DS_LOGINAT next to
                ' the table columns.
                If Not IsDBNull(.Fields.Item("DS_LOGIN").Value) Then
                    lbl_Usuario.Text = .Fields.Item("DS_LOGIN").Value
                End If

                If Not IsDBNull(.Fields.Item("DS_LOGINAT").Value) Then
                    lbl_UsuarioAt.Text = .Fields.Item("DS_LOGINAT").Value
                End If

            End With

            ' Copies the focused control's text into txt_DescCampo, if any control has focus.
            If ActiveControl IsNot Nothing Then
                txt_DescCampo = ActiveControl.Text
            End If

            ' Display mode also takes the snapshot and, after a save, logs the differences.
            Call Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

#End Region

#Region "Eventos"

#Region "Eventos do Formulário"

    ''' <summary>
    ''' Closes each recordset only if it is open, since closing a closed ADODB recordset raises an
    ''' error. It then drops both references and lets Libera_Form finish the release.
    ''' </summary>
    Private Sub frm_Configuracao_PAFECF_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If TbConfiguracao_PAFECF.State = 1 Then
                TbConfiguracao_PAFECF.Close()
            End If
            TbConfiguracao_PAFECF = Nothing

            If TbPermissoes.State = 1 Then
                TbPermissoes.Close()
            End If
            TbPermissoes = Nothing

            Call Libera_Form(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Central command dispatcher. Toolbar clicks arrive here as synthetic key presses. Each branch
    ''' fires only when Shift is not held. The Cd_Novo, Cd_Excluir and Cd_Pesquisar keys match and
    ''' return without doing anything.
    ''' </summary>
    Private Sub frm_Configuracao_PAFECF_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then
                e.Handled = False
                Exit Sub
            End If
            If e.KeyCode = Cd_Salvar And e.Shift = 0 Then
                e.Handled = False
                Call Gravar(0)
                Exit Sub
            End If
            If e.KeyCode = Cd_Editar And e.Shift = 0 Then
                e.Handled = False
                Call Alterar()
                Exit Sub
            End If
            If e.KeyCode = Cd_Excluir And e.Shift = 0 Then
                e.Handled = False
                Exit Sub
            End If
            If e.KeyCode = Cd_Cancelar And e.Shift = 0 Then
                e.Handled = False
                Call Cancelar()
                Exit Sub
            End If
            If e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then
                e.Handled = False
                Exit Sub
            End If
            If e.KeyCode = Cd_Excluir And e.Shift = 0 Then
                e.Handled = False
                Exit Sub
            End If
            If e.KeyCode = Cd_Cancelar And e.Shift = 0 Then
                e.Handled = False
                Call Cancelar()
                Exit Sub
            End If
            If e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                Call Informacao_Tabelas(Me, "TBL_CONFIGURACOES_PAF_ECF", "SEL_CONFIGURACOES_PAF_ECF")
                Exit Sub
            End If
            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Passes every key press on the form to Enter_Tab.
    ''' </summary>
    Private Sub frm_Configuracao_PAFECF_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Eventos ToolStrip"

    ''' <summary>
    ''' Every toolbar handler sends its shortcut key as a named key in braces, built by
    ''' Busca_Descricao_Tecla. The action then runs through frm_Configuracao_PAFECF_KeyDown with the
    ''' same Enabled guards as a real key press.
    ''' </summary>
    Private Sub btn_Novo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Novo.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Editar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Eventos do Formulário Tela Principal"

    ''' <summary>
    ''' Order matters here. Permissions must load before Localizar, which calls Controla_Botoes. The
    ''' connection and client-side cursor must be set before Localizar opens the recordset.
    ''' </summary>
    Private Sub frm_Configuracao_PAFECF_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try

            Get_Permissao_Usuario(TbPermissoes, Me)

            Call Dicas_BarraMenu(Me, bar_Menu)

            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)

            Call Cria_TxtFoco(Me)

            TbConfiguracao_PAFECF.ActiveConnection = ConexaoBd.CnBanco
            TbConfiguracao_PAFECF.CursorLocation = CursorLocationEnum.adUseClient

            Codigo_Pesquisado = 0
            ' Looks up a CD_ID greater than zero in the table. The result becomes the key
            ' Localizar loads, so an existing configuration opens at once.
            Codigo_Pesquisado = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ID", "TBL_CONFIGURACOES_PAF_ECF", "CD_ID > 0", "", "", False)

            frm_Chamou_Local = Variaveis.frm_Nome

            Call Localizar()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Prompts only users with X_Alterar. For them, a disabled Edit button means the form is in
    ''' edit or new mode, so there may be unsaved work.
    ''' </summary>
    Private Sub frm_Configuracao_PAFECF_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try

            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If btn_Editar.Enabled = False Then
                    Select Case MsgBox(Me.Text + " não salvo." + vbCr + "Salvar Registro?", MsgBoxStyle.Question Or _
                                       MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case vbCancel
                            e.Cancel = True
                            Exit Sub
                        ' Gravar can return early on validation errors. In that case the
                        ' ErrorProvider check below cancels the close and keeps the form open.
                        Case vbYes
                            Call Gravar(0)
                        ' Errors are cleared first, so the check below lets the close go ahead.
                        ' When the MDI parent is closing, the form is disposed here.
                        Case vbNo
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                Dispose()
                            End If
                    End Select
                End If

                ' Blocks closing while any field error is set. For example, choosing Yes with an
                ' empty Número do Laudo leaves the error in place and the form stays open.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
                If Not e.Cancel Then
                    frm_Principal.ErrorProvider.Clear()
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Componentes"

    ''' <summary>
    ''' Each field shows its hint through ComFocus on focus and calls SemFocus on blur.
    ''' </summary>
    Private Sub txt_Nro_Laudo_GotFocus(sender As Object, e As EventArgs) Handles txt_Nro_Laudo.GotFocus
        Call ComFocus(txt_Nro_Laudo, "Número do Laudo.", 0)
    End Sub

    ''' <summary>
    ''' Letras filters or replaces each typed character before the text box accepts it.
    ''' </summary>
    Private Sub txt_Nro_Laudo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Nro_Laudo.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Nro_Laudo_LostFocus(sender As Object, e As EventArgs) Handles txt_Nro_Laudo.LostFocus
        Call SemFocus(txt_Nro_Laudo, 1)
    End Sub

    ''' <summary>
    ''' Sets or clears the same message Gravar uses, so an error shown while typing matches the one
    ''' shown on save.
    ''' </summary>
    Private Sub txt_Nro_Laudo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Nro_Laudo.Validating
        Try
            If Trim(txt_Nro_Laudo.Text) <> "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Nro_Laudo, "")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Nro_Laudo, "Número do Laudo é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_VersaoER_GotFocus(sender As Object, e As EventArgs) Handles txt_VersaoER.GotFocus
        Call ComFocus(txt_VersaoER, "Número da Versão da ER.", 0)
    End Sub

    Private Sub txt_VersaoER_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VersaoER.KeyPress
        ' The key is turned into its character code, passed through Numeros, and turned back into
        ' a character. The field accepts whatever character Numeros returns.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_VersaoER_LostFocus(sender As Object, e As EventArgs) Handles txt_VersaoER.LostFocus
        Call SemFocus(txt_VersaoER, 1)
    End Sub

    Private Sub txt_VersaoER_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VersaoER.Validating
        Try
            If Trim(txt_VersaoER.Text) <> "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_VersaoER, "")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_VersaoER, "Versão da ER é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Nro_Arquivos_GotFocus(sender As Object, e As EventArgs) Handles txt_Nro_Arquivos.GotFocus
        Call ComFocus(txt_Nro_Arquivos, "Número de Arquivos.", 0)
    End Sub

    Private Sub txt_Nro_Arquivos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Nro_Arquivos.KeyPress
        ' Same numeric filter as the ER version field.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Nro_Arquivos_LostFocus(sender As Object, e As EventArgs) Handles txt_Nro_Arquivos.LostFocus
        Call SemFocus(txt_Nro_Arquivos, 1)
    End Sub

    Private Sub txt_Nro_Arquivos_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Nro_Arquivos.Validating
        Try
            If Trim(txt_Nro_Arquivos.Text) <> "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Nro_Arquivos, "")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Nro_Arquivos, "Número de Arquivos é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Cod_MD5_Executavel_GotFocus(sender As Object, e As EventArgs) Handles txt_Cod_MD5_Executavel.GotFocus
        Call ComFocus(txt_Cod_MD5_Executavel, "Código MD5 do Principal Arquivo Executável.", 0)
    End Sub

    Private Sub txt_Cod_MD5_Executavel_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Cod_MD5_Executavel.KeyPress
        ' Both MD5 fields use the same Letras filter as the report number.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Cod_MD5_Executavel_LostFocus(sender As Object, e As EventArgs) Handles txt_Cod_MD5_Executavel.LostFocus
        Call SemFocus(txt_Cod_MD5_Executavel, 1)
    End Sub

    ''' <summary>
    ''' Clearing the message as soon as the field is filled lets Verifica_ErrorProvider stop
    ''' reporting it in Gravar and FormClosing.
    ''' </summary>
    Private Sub txt_Cod_MD5_Executavel_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Cod_MD5_Executavel.Validating
        Try
            If Trim(txt_Cod_MD5_Executavel.Text) <> "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cod_MD5_Executavel, "")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cod_MD5_Executavel, "Código MD5 do Executável é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Cod_MD5_Executaveis_PAF_ECF_GotFocus(sender As Object, e As EventArgs) Handles txt_Cod_MD5_Executaveis_PAF_ECF.GotFocus
        Call ComFocus(txt_Cod_MD5_Executaveis_PAF_ECF, "Código MD5 da Lista dos Arquivos.", 0)
    End Sub

    Private Sub txt_Cod_MD5_Executaveis_PAF_ECF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Cod_MD5_Executaveis_PAF_ECF.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Cod_MD5_Executaveis_PAF_ECF_LostFocus(sender As Object, e As EventArgs) Handles txt_Cod_MD5_Executaveis_PAF_ECF.LostFocus
        Call SemFocus(txt_Cod_MD5_Executaveis_PAF_ECF, 1)
    End Sub

    Private Sub txt_Cod_MD5_Executaveis_PAF_ECF_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Cod_MD5_Executaveis_PAF_ECF.Validating
        Try
            If Trim(txt_Cod_MD5_Executaveis_PAF_ECF.Text) <> "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cod_MD5_Executaveis_PAF_ECF, "")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cod_MD5_Executaveis_PAF_ECF, "Código MD5 dos Executáveis do PAF-ECF é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub


#End Region

#End Region

End Class

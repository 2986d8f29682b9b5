' Lets a user create, look up, edit, delete and print folder records kept in
' TBL_BIBLIOTECA_DOCUMENTOS_PASTAS, one record at a time. Each toolbar button sends its keyboard
' shortcut, and the form's KeyDown handler sends each shortcut to Novo, Gravar, Localizar,
' Relatorio, Alterar, Excluir, Cancelar or Close. Gravar writes through the TbPasta recordset and
' then reloads the row from the SEL_BIBLIOTECA_DOCUMENTOS_PASTAS view through Localizar. Localizar
' ends by calling Controla_Botoes(4), which restores the browse state and passes before and after
' snapshots of the screen to the history routine. The state the methods share is TbPermissoes, a
' numeric lbl_Cod (a saved record is on screen) and a disabled Edit button (an unsaved new or
' edited record when the user may alter). Load must fill TbPermissoes before anything else,
' because almost every method reads it.
Imports System.ComponentModel
Public Class frm_Biblioteca_Documentos_Pastas
    '  *****************************************************************
    '  * DESCRIÇÃO: CADASTRO DE PASTAS PARA BIBLIOTECA NO FORMATO DE    *
    '  *                   DOCUMENTOS                                   *
    '  *****************************************************************
    ' *****************************************************************
    ' *                         DECLARAÇÃO DE VARIÁVEIS               *
    ' *****************************************************************
    Dim TbPasta As New ADODB.Recordset
    ''' <summary>
    ''' Holds the current user's rights for this form, filled by Get_Permissao_Usuario in Load. Its
    ''' X_INCLUIR, X_EXCLUIR and X_ALTERAR fields are read as booleans by most methods, so it must
    ''' stay open until FormClosed.
    ''' </summary>
    Dim TbPermissoes As New ADODB.Recordset
    ''' <summary>
    ''' Screen snapshots for the change history. Anterior is the baseline from the previous load and
    ''' Atual is taken after each load. A single-element array is the "no baseline" state, which
    ''' makes Controla_Botoes skip the history write.
    ''' </summary>
    Dim Vetor_Dados_Atual(0), Vetor_Dados_Anterior(0) As String

    ''' <summary>
    ''' Images come from the main form's shared list by fixed index. If one index is missing, the
    ''' exception skips every assignment after it and goes to Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        '   *******************************************************
        '   * CARREGA IMAGENS PARA CONTROLES OBJETOS DO FORMULÁRIO*
        '   *******************************************************
        Try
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
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images.Item(96)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Sets field and button availability for the mode in Comando. Any other value only updates the
    ''' status text.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        '   *********************************************************************************
        '   *                        CONFIGURA DISPONIBILIDADE DO MENU                      *
        '   *    1 PARA NOVO / 3 PARA EDITAR / 4 PARA SALVAR                                 *
        '   *********************************************************************************
        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            ' DoEvents lets the status label repaint before the permission checks and field
            ' changes run.
            Application.DoEvents()
            ' With none of the three rights, the fields are locked and the editing buttons are
            ' turned off whatever Comando is. Cancel is left in its current state.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Call Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else
                Select Case Comando
                    ' New-record mode. Habilita_Campo gets 1 when Save is enabled and 2 when it is
                    ' not. Delete is enabled here because Excluir, for a record without a numeric
                    ' lbl_Cod, asks to abandon the unsaved entry.
                    Case 1
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Call Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Call Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If
                        ' Resetting both snapshots to one element means the first Case 4 after a
                        ' new record has no baseline, so inserting a record writes no history
                        ' entry.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True
                        ' Only suggests the next code for display. The form decides between new
                        ' and saved by lbl_Cod, and txt_Codigo is used for lookups.
                        txt_Codigo.Text = Busca_MaxItem("CD_PASTA", "TBL_BIBLIOTECA_DOCUMENTOS_PASTAS", "")
                        frm_Principal.ErrorProvider.Clear()
                    ' Edit mode. Without X_ALTERAR nothing changes, so the form stays in its
                    ' browse state.
                    Case 3
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Call Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False
                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If
                            btn_Cancelar.Enabled = True
                        End If
                    ' Browse state after a record has been loaded or saved. Save, Delete and
                    ' Cancel are off, and New and Edit follow the user's rights.
                    Case 4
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
                        ' Example: a new folder is saved, so Localizar takes Anterior (length 1)
                        ' to Case 4 and no history is written. The user then edits and saves
                        ' again, and Anterior now holds the first load, so the old and new values
                        ' go to Grava_Vetor_Dados_Tela under lbl_Cod.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Call Grava_Vetor_Dados_Tela(Me, "TBL_BIBLIOTECA_DOCUMENTOS_PASTAS", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If
                        ' The current screen becomes the baseline for the next save or reload of
                        ' this record.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select
            End If
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Makes sure the record on screen is stored before printing, because the report filters on
    ''' lbl_Cod.
    ''' </summary>
    Private Sub Relatorio()
        '   **************************************************************
        '   * CHAMAR A TELA DE CONFIGURAÇÕES PARA O USUÁRIO IMPRIMIR     *
        '   * APÓS CLICAR NO BOTÃO DE IMPRIMIR                           *
        '   * IMPRIMI O QUE O USUÁRIO ESTIVER VISUALIZANDO NA TELA NO    *
        '   * MOMENTO DA CONFIGURAÇÃO !                                  *
        '   **************************************************************
        Try
            ' An unsaved new record is saved first. If lbl_Cod is still not numeric afterwards
            ' (validation failed or Save was off), printing stops, since the filter needs a
            ' numeric code.
            If IsNumeric(lbl_Cod.Text) = False Then
                Call Gravar(0)
                If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
            Else
                ' A saved record with an edit in progress gets a save prompt. Answering No prints
                ' the stored values, not the unsaved ones on screen.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If
            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()
            ' The print settings form is shown first, and then the shared Ds_Formula_Relatorio is
            ' set before Centra_Relatorio runs.
            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
            ' Example: with lbl_Cod = 7 the formula becomes
            ' {SEL_BIBLIOTECA_DOCUMENTOS_PASTAS.CD_PASTA} = 7, which limits the report to the
            ' folder on screen.
            Ds_Formula_Relatorio = "{SEL_BIBLIOTECA_DOCUMENTOS_PASTAS.CD_PASTA} = " & lbl_Cod.Text
            Call Centra_Relatorio("rel_Pastas.lay", "RELAÇÃO DE PASTAS CADASTRADAS.", "Relatório de Pastas Cadastradas", False, 0)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Switches the loaded record into edit mode.
    ''' </summary>
    Private Sub Alterar()
        '   **************************************************************
        '   *                   ALTERAR REGISTRO DO CADASTRO             *
        '   **************************************************************
        Try
            ' A disabled Edit button means the user lacks X_ALTERAR or an edit or new entry is
            ' already open, so the shortcut does nothing.
            If btn_Editar.Enabled = False Then Exit Sub

            Call Controla_Botoes(3)
            ' Focus is tried only when Controla_Botoes actually enabled the field.
            If txt_Pasta.Enabled = True Then txt_Pasta.Focus()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Discards unsaved changes. A saved record is reloaded from the database, and an unsaved entry
    ''' is cleared and restarted as a new record.
    ''' </summary>
    Private Sub Cancelar()
        '   **************************************************************
        '   * CANCELAR OPERAÇÃO EM ANDAMENTO                             *
        '   **************************************************************
        Try
            If IsNumeric(lbl_Cod.Text) = True Then
                ' Localizar reads Codigo_Pesquisado and then clears it, so it must be set right
                ' before each call.
                Codigo_Pesquisado = lbl_Cod.Text
                Call Localizar()
            Else
                Call Type_Cast(Me)
                Call Controla_Botoes(1)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the saved record, or asks to abandon an unsaved one. Both confirmations default to
    ''' No.
    ''' </summary>
    Private Sub Excluir()
        '   **************************************************************
        '   * EXCLUIR REGISTRO DA TABELA                                 *
        '   **************************************************************
        Try
            ' The Delete button state doubles as the permission and mode check when this runs from
            ' the keyboard.
            If btn_Excluir.Enabled = False Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()
            If IsNumeric(lbl_Cod.Text) = True Then
                If MsgBox("Confirma Exclusão da Pasta : " & txt_Pasta.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub
                ' lbl_Cod was checked as numeric above, so the condition takes the form (CD_PASTA
                ' = n).
                Call Deleta_Dados("TBL_BIBLIOTECA_DOCUMENTOS_PASTAS", "(CD_PASTA = " & lbl_Cod.Text & ")")
            Else
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub
            End If

            ' Comando 2 skips the save prompt and closes TbPasta, so the next Gravar opens a fresh
            ' empty set instead of reusing the row that was just deleted.
            Call Novo(2)
            If txt_Pasta.Enabled = True Then txt_Pasta.Focus()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Validates and then inserts or updates the folder, depending on whether lbl_Cod holds a
    ''' numeric code.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)
        '   *********************************************************
        '   * CONMANDO PARA O REGISTRO NOVO OU ALTERAR O REGISTRO ATUAL*
        '   *********************************************************
        Try
            ' Save is off in browse state or without rights. This guard makes the calls from
            ' Relatorio, Novo, KeyDown and FormClosing do nothing in those cases.
            If btn_Salvar.Enabled = False Then Exit Sub
            ' TAB followed by DoEvents moves focus off the current control so its Validating
            ' handler runs and updates the ErrorProvider before the check below.
            SendKeys.Send("{TAB}")
            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()
            ' This is checked here again because txt_Pasta_Validating returns early when the text
            ' matches txt_DescCampo, so an empty name could get through it.
            If Trim(txt_Pasta.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Pasta, "Nome da Pasta é Obrigatório.")
            End If
            ' An error still flagged on any control stops the save before TbPasta is touched.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()
            Call Loading_Inicia()
            With TbPasta
                Dim Sql As String = ""
                ' With no open recordset, a set filtered on CD_PASTA = 0 is opened only to give an
                ' updatable structure for AddNew.
                If (.State = ADODB.ObjectStateEnum.adStateClosed) Then
                    Sql = "SELECT * FROM DBO.TBL_BIBLIOTECA_DOCUMENTOS_PASTAS WHERE (CD_PASTA = 0)"
                    .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty
                ElseIf Not IsNumeric(lbl_Cod.Text) Then
                    .Close()
                    Sql = "SELECT * FROM DBO.TBL_BIBLIOTECA_DOCUMENTOS_PASTAS WHERE (CD_PASTA = 0)"
                    .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty
                End If
                ' The creating user is set only on insert. CD_USUARIOAT and the server timestamp
                ' below are set on every save.
                If Not IsNumeric(lbl_Cod.Text) Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                End If
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("DS_PASTA").Value = txt_Pasta.Text
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                ' Commits the pending insert or edit to the database.
                .Update()
            End With
            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."
            ' After an insert, the code the database assigned is read back from the updated row so
            ' the reload below can find it.
            If Not IsNumeric(lbl_Cod.Text) Then lbl_Cod.Text = TbPasta.Fields("CD_PASTA").Value
            Codigo_Pesquisado = lbl_Cod.Text
            ' Reloading through the view fills the login and date labels and runs
            ' Controla_Botoes(4), which returns the form to browse state and writes history.
            Call Localizar()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' Drops any pending AddNew or field edits so a failed save does not leave TbPasta in
            ' edit mode for the next attempt.
            TbPasta.CancelUpdate()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the record whose code is in the shared Codigo_Pesquisado into the screen and switches
    ''' to browse state.
    ''' </summary>
    Private Sub Localizar()
        '   ****************************************************************
        '   * PESQUISAR O REGISTRO DO CADASTRO ATRAVÉS DO CÓDIGO PARA EDITAR*
        '   ****************************************************************
        Try
            ' With no code pending (for example, the search was closed without a choice), nothing
            ' is changed.
            If Codigo_Pesquisado = Nothing Then Exit Sub

            ' The screen is cleared first, so fields that are NULL in the row stay empty instead
            ' of keeping the previous record's values.
            Call Type_Cast(Me)
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()
            Call Loading_Inicia()
            With TbPasta
                ' State 1 is ADO's open state, and the recordset is closed so it can be reopened
                ' with the new query.
                If .State = 1 Then
                    .Close()
                End If

                ' The view is read instead of the table because it also supplies DS_LOGIN and
                ' DS_LOGINAT for the user labels.
                Dim Sql As String = "SELECT * FROM DBO.SEL_BIBLIOTECA_DOCUMENTOS_PASTAS WHERE (CD_PASTA = " & Codigo_Pesquisado & ")"
                .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                ' Cleared at once so a later call from Shown or the search shortcut cannot reload
                ' a stale code.
                Codigo_Pesquisado = Nothing
                Sql = String.Empty
                ' Each value is copied only when it has the expected type. If the query returns no
                ' row, reading a field at EOF raises an ADO error, the handler reports it and
                ' Controla_Botoes(4) is not reached.
                If IsNumeric(.Fields("CD_PASTA").Value) = True Then lbl_Cod.Text = .Fields("CD_PASTA").Value
                If IsNumeric(.Fields("CD_PASTA").Value) = True Then txt_Codigo.Text = .Fields("CD_PASTA").Value
                If IsDBNull(.Fields("DS_PASTA").Value) = False Then txt_Pasta.Text = .Fields("DS_PASTA").Value
                If IsDate(.Fields("DT_CADASTRO").Value) = True Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) = True Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value
                'LABEL DE RELACIONAMENTOS ENTRE TABELAS
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()
                If IsDBNull(.Fields("DS_LOGIN").Value) = False Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                If IsDBNull(.Fields("DS_LOGINAT").Value) = False Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
            End With

            ' The focused control's text is kept so the Validating handlers can skip validation
            ' when the value was not changed.
            If Me.ActiveControl IsNot Nothing Then txt_DescCampo = Me.ActiveControl.Text
            Call Controla_Botoes(4)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the screen for a new entry. Comando 0 is the user action (guarded by the New button,
    ''' with a save prompt), and Comando 2 comes from Excluir.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        '   *****************************************************
        '   * PREPARA OS CONTROLES PARA IMPUTAR UM NOVO REGISTRO*
        '   *****************************************************
        Try
            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()
            If Comando = 0 Then
                If btn_Novo.Enabled = False Then Exit Sub
                ' A disabled Edit button here means an unsaved entry or edit is open. If the user
                ' lacks rights, Gravar's own Save guard turns a Yes into no action.
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar(0)
                    End If
                End If
            End If
            ' Closing TbPasta makes Gravar open a fresh empty recordset on the next save.
            If Comando = 2 Then If TbPasta.State = 1 Then TbPasta.Close()
            Call Type_Cast(Me)
            Call Controla_Botoes(1)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closes each recordset only if it is open (State 1), because Close on a closed ADO recordset
    ''' raises an error. Then the references and the form are released.
    ''' </summary>
    Private Sub frm_Biblioteca_Documentos_Pastas_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        '   *****************************************************************
        '   * DESTRUIR O FORMULÁRIO                                         *
        '   *****************************************************************
        Try
            If TbPasta.State = 1 Then
                TbPasta.Close()
            End If
            TbPasta = Nothing
            If TbPermissoes.State = 1 Then
                TbPermissoes.Close()
            End If
            TbPermissoes = Nothing
            Call Libera_Form(Me)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Only users with X_Alterar get the unsaved-changes check and the validation block. For others
    ''' the form closes without prompts.
    ''' </summary>
    Private Sub frm_Biblioteca_Documentos_Pastas_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '   *****************************************************************
        '   * ANTES DE FECHAR O FORMULÁRIO VERIFICAR SE TODAS AS INFORMAÇÕES*
        '   * IMPUTADAS PELO USUÁRIO ESTÃO VÁLIDAS                         *
        '   *****************************************************************
        Try
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If btn_Editar.Enabled = False Then
                    ' The default answer is Cancel, so pressing Enter keeps the form open.
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case vbCancel
                            e.Cancel = True
                            Exit Sub
                        Case vbYes
                            ' If Gravar fails validation, its errors stay set, and the check at
                            ' the end of this block cancels the close.
                            Call Gravar(0)
                        Case vbNo
                            ' Clearing the errors first keeps the final check from blocking a
                            ' close the user chose without saving.
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                Me.Dispose()
                            End If
                    End Select
                End If

                ' Closing is refused while any control still has an error.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Maps the shared shortcut codes to actions. Each branch matches only when Shift is not held,
    ''' and each leaves Handled False.
    ''' </summary>
    Private Sub frm_Biblioteca_Documentos_Pastas_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        '   **************************************************************
        '   * EXECUTAR COMANDO AO PRESSIONAR A TECLA DE ATALHO           *
        '   **************************************************************
        Try
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then
                e.Handled = False
                Call Novo(0)
                If txt_Pasta.Enabled = True Then txt_Pasta.Focus()
            ElseIf e.KeyCode = Cd_Salvar And e.Shift = 0 Then
                e.Handled = False
                Call Gravar(0)
            ElseIf e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then
                e.Handled = False
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If Verifica_Localizar(lbl_Cod.Text, "TBL_BIBLIOTECA_DOCUMENTOS_PASTAS", "CD_PASTA", 0) = True Then
                            If MsgBox("Salvar Registro?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                                Call Gravar(0)
                            Else
                                frm_Principal.ErrorProvider.Clear()
                            End If
                        End If
                    End If
                End If
                ' Any error left over, such as from a failed save, stops the search from opening.
                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then Exit Sub
                ' The form name is recorded before the search form opens. When Centra_Pesquisa
                ' returns, Localizar loads Codigo_Pesquisado if it was set, and does nothing
                ' otherwise.
                frm_Nome = Me.Name
                Call Centra_Pesquisa(frm_PesqBiblioteca_Documentos_Pastas, "frm_Biblioteca_Documentos_Pastas")
                Call Localizar()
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
                ' Focus moves to the name field before the screen is reloaded or cleared.
                If txt_Pasta.Enabled = True Then txt_Pasta.Focus()
                Call Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                Call Informacao_Tabelas(Me, "TBL_BIBLIOTECA_DOCUMENTOS_PASTAS", "SEL_BIBLIOTECA_DOCUMENTOS_PASTAS")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                ' Close raises FormClosing, so the unsaved-changes prompt also applies to the exit
                ' shortcut.
                Me.Close()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_Biblioteca_Documentos_Pastas_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        '   ***************************************************************************************************************
        '   * USAR A TECLA ENTER COMO TAB                                                                                 *
        '   ***************************************************************************************************************
        Try
            ' Enter_Tab receives every key press on the form. txt_Pasta_KeyDown suppresses Enter
            ' so that it saves instead.
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The order matters: permissions must be loaded before Novo(0) calls Controla_Botoes, and
    ''' TbPasta's connection and client cursor must be set before any Open.
    ''' </summary>
    Private Sub frm_Biblioteca_Documentos_Pastas_Load(sender As Object, e As EventArgs) Handles Me.Load
        '  ***************************************************
        '  * FORMULÁRIO - ROTINA DE CARREGAMENTO INICIAL      *
        '  ***************************************************
        Try
            Call Get_Permissao_Usuario(TbPermissoes, Me)
            Call Dicas_BarraMenu(Me, bar_Menu)
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            Call Cria_TxtFoco(Me)
            TbPasta.ActiveConnection = CnBanco
            ' A client-side cursor keeps the row available after Update, which Gravar needs to
            ' read back CD_PASTA.
            TbPasta.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Call Novo(0)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Pasta_GotFocus(sender As Object, e As EventArgs) Handles txt_Pasta.GotFocus
        '   *****************************************************************
        '   * QUANDO RECEBER O FOCO EXIBIR NA STATUS BAR                    *
        '   *****************************************************************
        Call ComFocus(txt_Pasta, "Nome da Pasta.", 0)
    End Sub
    Private Sub txt_Pasta_LostFocus(sender As Object, e As EventArgs) Handles txt_Pasta.LostFocus
        '   *****************************************************************
        '   * QUANDO SAIR O FOCO LIMPAR STATUS BAR                          *
        '   *****************************************************************
        Call SemFocus(txt_Pasta, 1)
    End Sub
    ''' <summary>
    ''' Each typed character is replaced by what Letras returns for it.
    ''' </summary>
    Private Sub txt_Pasta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Pasta.KeyPress
        '   *****************************************************************************
        '   * RECEBER ENTRADA DE VALOR NO CONTROLE                                      *
        '   *****************************************************************************
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    ''' <summary>
    ''' Enter in the name field saves, following the same flow Relatorio uses before printing,
    ''' without printing anything.
    ''' </summary>
    Private Sub txt_Pasta_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Pasta.KeyDown
        '   *****************************************************************************
        '   * AO PRESSIONAR ENTER GRAVAR O REGISTRO                                      *
        '   *****************************************************************************
        If e.KeyCode = 13 Then
            ' Suppressing the key stops the Enter from reaching the form's Enter_Tab handler.
            e.SuppressKeyPress = True
            If IsNumeric(lbl_Cod.Text) = False Then
                Call Gravar(0)
                ' When the insert did not happen, nothing more is done. Example: an empty name
                ' gets flagged and lbl_Cod stays non-numeric.
                If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        ' Unlike the save prompt in Relatorio, this one defaults to No.
                        If MsgBox("Salvar Registro?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub txt_Pasta_Validating(sender As Object, e As CancelEventArgs) Handles txt_Pasta.Validating
        '  *****************************************************************
        '  * VERIFICA OS CAMPOS REQUERIDOS E COERÊNCIA DOS DADOS           *
        '  *****************************************************************
        Try
            ' Validation is skipped when the text equals txt_DescCampo, the value noted when the
            ' record loaded. An unchanged field is not flagged again.
            If txt_Pasta.Text = txt_DescCampo Then Exit Sub
            If Trim(txt_Pasta.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Pasta, "O Nome da Pasta é Obrigatório.")
            Else
                ' An empty message removes any error previously shown on the field.
                Provider_Erro(frm_Principal.ErrorProvider, txt_Pasta, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Each toolbar button sends its shortcut key instead of calling the action, so clicks and keys
    ''' share the KeyDown path and the same guards.
    ''' </summary>
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        '   **************************************************************
        '   * CONTROLE DE CLIQUE DO BOTÃO                                *
        '   **************************************************************
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        '   **************************************************************
        '   * CONTROLE DE CLIQUE DO BOTÃO                                *
        '   **************************************************************
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click
        '   **************************************************************
        '   * CONTROLE DE CLIQUE DO BOTÃO                                *
        '   **************************************************************
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        '   **************************************************************
        '   * CONTROLE DE CLIQUE DO BOTÃO                                *
        '   **************************************************************
        Try
            ' frm_Chamou is recorded before the search shortcut is sent. The keyboard path does
            ' not set it.
            frm_Chamou = Me.Name
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Imprimir_Click(sender As Object, e As EventArgs) Handles btn_Imprimir.Click
        '   **************************************************************
        '   * CONTROLE DE CLIQUE DO BOTÃO                                *
        '   **************************************************************
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        '   **************************************************************
        '   * CONTROLE DE CLIQUE DO BOTÃO                                *
        '   **************************************************************
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        '   **************************************************************
        '   * CONTROLE DE CLIQUE DO BOTÃO                                *
        '   **************************************************************
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        '   **************************************************************
        '   * CONTROLE DE CLIQUE DO BOTÃO                                *
        '   **************************************************************
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        '   **************************************************************
        '   * CONTROLE DE CLIQUE DO BOTÃO                                *
        '   **************************************************************
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        '   **************************************************************
        '   * CONTROLE DE CLIQUE DO BOTÃO                                *
        '   **************************************************************
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Pasta_TextChanged(sender As Object, e As EventArgs) Handles txt_Pasta.TextChanged

    End Sub

    ''' <summary>
    ''' When another screen opened this form with frm_Nome set to "CHAMOU_CADASTRO", the code it
    ''' left in Codigo_Pesquisado is loaded. A code at its default value is ignored.
    ''' </summary>
    Private Sub frm_Biblioteca_Documentos_Pastas_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        '  *****************************************************************
        '  * VERIFICA SE HÁ UMA PESQUISA A SER FEITA AO SHOWN DO FORM       *
        '  *****************************************************************
        Try
            Select Case frm_Nome
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > Nothing Then
                        Call Localizar()
                    End If
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Codigo_GotFocus(sender As Object, e As EventArgs) Handles txt_Codigo.GotFocus
        '   *****************************************************************
        '   * QUANDO RECEBER O FOCO EXIBIR NA STATUS BAR                    *
        '   *****************************************************************
        Call ComFocus(txt_Codigo, "Código para Pesquisar.", 0)
    End Sub
    Private Sub txt_Codigo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Codigo.KeyPress
        '   *****************************************************************************
        '   * RECEBER ENTRADA DE VALOR NO CONTROLE - SOMENTE CARACTERES NUMÉRICOS       *
        '   *****************************************************************************
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Codigo_LostFocus(sender As Object, e As EventArgs) Handles txt_Codigo.LostFocus
        '   *****************************************************************
        '   * QUANDO SAIR FOCO LIMPAR STATUS BAR                            *
        '   *****************************************************************
        Call SemFocus(txt_Codigo, 1)
    End Sub
    ''' <summary>
    ''' Lets the user jump to a record by typing its code. Non-numeric text only updates the status
    ''' line.
    ''' </summary>
    Private Sub txt_Codigo_Validating(sender As Object, e As CancelEventArgs) Handles txt_Codigo.Validating
        '  *****************************************************************
        '  * VERIFICA OS CAMPOS REQUERIDOS E COERÊNCIA DOS DADOS           *
        '  *****************************************************************
        Try
            ' This skips the lookup when the text equals txt_DescCampo, which avoids reloading the
            ' record that is already shown.
            If txt_Codigo.Text = txt_DescCampo Then Exit Sub
            'verifica se o controle é numérico
            If IsNumeric(txt_Codigo.Text) = True Then
                'verifca se o registro existe
                Dim TbPesquisa As New ADODB.Recordset
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
                Application.DoEvents()
                Dim Sql As String
                With TbPesquisa
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    Sql = "SELECT CD_PASTA FROM DBO.TBL_BIBLIOTECA_DOCUMENTOS_PASTAS WHERE (CD_PASTA = " & txt_Codigo.Text & ")"
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbPesquisa, Sql)
                    Sql = String.Empty
                    ' Comparing with Nothing works as RecordCount > 0 here, and the client cursor
                    ' makes RecordCount an actual count. Example: typing 12 when folder 12 exists
                    ' loads it through Localizar.
                    If .RecordCount > Nothing Then
                        Codigo_Pesquisado = .Fields("CD_PASTA").Value
                        Call Localizar()
                    Else
                        ' Example: typing 999 with no such folder shows this message, clears the
                        ' code and starts a new entry.
                        MsgBox("Nenhum Registro Localizado!" & vbNewLine & _
                               "O Código Digitado é Utilizado Apenas para Pesquisa.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If txt_Pasta.Enabled = True Then txt_Pasta.Focus()
                        txt_Codigo.Text = ""
                        ' Novo(0) may ask to save an open edit before clearing the screen.
                        Call Novo(0)
                    End If
                    ' The lookup recordset is closed on both branches before its reference is
                    ' released.
                    .Close()
                    TbPesquisa = Nothing
                End With
            End If
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

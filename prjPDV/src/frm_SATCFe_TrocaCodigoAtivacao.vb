' Form for replacing the SAT activation code: the user types the current code and a new one, the
' record is saved, and the change is sent to the equipment. On load the user's permissions go into
' TbPermissoes, the screen is set up, and Localizar fills the fields from the shared SAT object
' before Controla_Botoes(4) puts the form in view mode. The edit key runs Alterar, which unlocks
' the fields. Each box's Validating handler copies its text into SAT. The save key runs Gravar,
' which validates, persists, calls the device, reloads and then disposes the form. Most toolbar
' buttons do not act directly; they send their shortcut key so every action goes through the
' KeyDown handler.
Imports ADODB
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Utilitarios.parametros
Imports System.ComponentModel
Imports Mivorio.Empresarial.Rede
Imports System.Windows.Forms

''' <summary>
''' Only edit, save, cancel, table info and exit do anything here. The new, delete and search keys
''' are accepted but trigger no action in KeyDown.
''' </summary>
Public Class frm_SATCFe_TrocaCodigoAtivacao

#Region "Declarações"

    ''' <summary>
    ''' Load binds this recordset to ConexaoBd.CnBanco with a client-side cursor. Only its State is
    ''' used here: an open recordset has a pending update cancelled when Gravar fails and is closed
    ''' when the form closes.
    ''' </summary>
    Dim TbConfiguracao As New ADODB.Recordset

    ''' <summary>
    ''' Get_Permissao_Usuario fills this in Load. Its X_INCLUIR, X_EXCLUIR and X_ALTERAR fields
    ''' drive Controla_Botoes and the unsaved-changes prompt on closing. It must be loaded before
    ''' Localizar runs, because Localizar ends in Controla_Botoes(4), which reads these fields.
    ''' </summary>
    Dim TbPermissoes As New ADODB.Recordset

    Private Ds_Pesquisa As New DataSet

    Private Bs_Pesquisa As New BindingSource

    Private Dt_Adapter As OleDb.OleDbDataAdapter

    Private myDA As SqlClient.SqlDataAdapter

    Private myDataSet As DataSet

    Dim frm_Chamou_Local As String

    ''' <summary>
    ''' Single carrier of the record between the text boxes, field validation, persistence and the
    ''' device call. Localizar replaces it with the instance returned by AtivacaoSAT.Localizar. It
    ''' is public, so a caller can set it before the form is shown.
    ''' </summary>
    Public SAT As New prj_PDV.SATCFe.AtivacaoSAT(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial)

    Public Equipamentos As New nMivorio.SATCFe.EquipamentosSAT

    ' Vetores que receberão os dados dos Objetos a serem gravados no Log
    Dim Vetor_Dados_Atual(0) As String

    ''' <summary>
    ''' Screen snapshot from the previous view-mode pass, kept for the change log. It starts with
    ''' one element, so the first pass only stores a baseline and writes no log entry. Case 1 of
    ''' Controla_Botoes resets both vectors to one element.
    ''' </summary>
    Dim Vetor_Dados_Anterior(0) As String

    Dim Crypto As New Cryptografia

#End Region


#Region "UDF's"

    ''' <summary>
    ''' Assigns toolbar icons from the main form's shared image list by fixed index. If an index is
    ''' out of range, the exception is reported and the buttons after it keep no image.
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
            btn_Ativar_SAT.Image = frm_Principal.img_Menus.Images(60)

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Comando 1 is new-record mode, 3 is edit mode and 4 is view mode; any other value only
    ''' updates the status and ends the loading indicator. Habilita_Campo is called with 1 where
    ''' editing is allowed and 2 where it is not.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."

            Application.DoEvents()

            ' A user with none of the three rights gets locked fields and disabled action buttons,
            ' whatever Comando asks for.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And
               TbPermissoes.Fields("X_EXCLUIR").Value = False And
               TbPermissoes.Fields("X_ALTERAR").Value = False Then

                Habilita_Campo(2, Me)

                btn_Novo.Enabled = False

                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False


            Else

                Select Case Comando

                    Case 1

                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then

                            Habilita_Campo(1, Me)

                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True

                        Else

                            Habilita_Campo(2, Me)

                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False


                        End If

                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)

                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True

                        frm_Principal.ErrorProvider.Clear()

                    ' Without X_ALTERAR this case changes nothing, so the form stays in view mode.
                    Case 3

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

                    ' View mode: fields are locked, save and delete are off, and new and edit
                    ' follow the user's rights. A disabled edit button is what the closing prompt
                    ' reads as "editing in progress".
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

                        frm_Principal.ErrorProvider.Clear()

                        ' Example: the first pass after Load sees a one-element
                        ' Vetor_Dados_Anterior, so nothing is logged and the snapshot becomes the
                        ' baseline. After a save reloads the record, the previous snapshot exists,
                        ' and Grava_Vetor_Dados_Tela records the before and after values under
                        ' TBL_SAT_ATIVACAO keyed by lbl_Cod.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        If Vetor_Dados_Anterior.Length > 1 Then
                            Grava_Vetor_Dados_Tela(Me, "TBL_SAT_ATIVACAO", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If

                        Vetor_Dados_Anterior = Vetor_Dados_Atual

                End Select

            End If

            ' Ends the loading indicator that Localizar or Gravar started, so both paths close it
            ' here.
            Loading_Fim()

            frm_Principal.st_Status.Text = "Pronto."

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' The guard makes the shortcut key obey the same permission as the edit button, because a key
    ''' press reaches this method even when the button is disabled.
    ''' </summary>
    Private Sub Alterar()
        Try

            If Me.btn_Editar.Enabled = False Then Return

            Controla_Botoes(3)

            frm_Principal.st_Status.Text = "Pronto."

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Discards unsaved edits by reloading the stored record, which also returns the form to view
    ''' mode.
    ''' </summary>
    Private Sub Cancelar()

        Try

            Type_Cast(Me)

            Localizar()

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Runs in this order: check blank required boxes, check the whole object, save, send the
    ''' change to the device, fetch the new identity if needed, reload, and dispose the form.
    ''' Validation failure leaves the form open and unsaved.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)

        Try

            If Me.btn_Salvar.Enabled = False Then Return

            ' Moving focus on fires Validating on the focused box, which copies its text into SAT
            ' before ValidarDados runs.
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."

            Application.DoEvents()

            'Valida Campos Obrigatórios
            If Trim(txt_Codigo_Ativacao.Text) = "" Then Provider_Erro(frm_Principal.ErrorProvider, txt_Codigo_Ativacao, SAT.ValidarCampo(SAT, "Cd_Ativacao"))

            ' A blank box never has its text copied into SAT by its Validating handler, so these
            ' checks flag the blank box explicitly before the object-level check.
            If Trim(txt_Codigo_Ativacao_novo.Text) = "" Then Provider_Erro(frm_Principal.ErrorProvider, txt_Codigo_Ativacao_novo, SAT.ValidarCampo(SAT, "Cd_Ativacao_Novo"))


            ' When ValidarDados fails, focus moves to a control flagged by the error provider and
            ' nothing is written.
            If SAT.ValidarDados(SAT) = False Then
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."

            Application.DoEvents()

            Loading_Inicia()

            ' The record is written before the device is contacted, so the stored code changes
            ' even if the device call below fails.
            SATCFe.AtivacaoSAT.Gravar(SAT, False)

            ' A device failure is reported here, with the line number from the exception's first
            ' stack frame, and is not rethrown. Execution then goes on to the success status,
            ' reload and dispose.
            Try
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Código de Ativação no Equipamento."

                Application.DoEvents()

                MsgBox(SAT.TrocarCodigoDeAtivacao(), MsgBoxStyle.Information, My.Application.Info.Title)

            Catch Excecao As Exception
                Dim st As StackTrace = New StackTrace(True)
                st = New StackTrace(Excecao, True)
                Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(), Me.Name, Nothing)
            End Try
            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' A new record has no numeric code in lbl_Cod yet, so its id is read back as the
            ' identity of TBL_SAT_ATIVACAO.
            If Not IsNumeric(lbl_Cod.Text) Then SAT.Cd_Id = Busca_Identity("TBL_SAT_ATIVACAO")

            ' Codigo_Pesquisado is assigned before Localizar, in the same order Load uses.
            Codigo_Pesquisado = SAT.Cd_Id

            lbl_Cod.Text = SAT.Cd_Id

            Localizar()

            frm_Principal.st_Status.Text = "Pronto."

            ' The form is disposed as soon as the save and reload finish, which ends the session.
            Me.Dispose()

        Catch Excecao As Exception

            ' State 1 is ADODB's open state; cancelling drops any half-made edit on the recordset
            ' before the error is reported.
            If TbConfiguracao.State = 1 Then TbConfiguracao.CancelUpdate()

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Fetches the record through the business layer using the current SAT. It fills the audit
    ''' labels, the id and the old-code box; the new-code box is not refilled. It then switches to
    ''' view mode.
    ''' </summary>
    Private Sub Localizar()

        Try

            Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."

            Application.DoEvents()

            Loading_Inicia()

            SAT = SATCFe.AtivacaoSAT.Localizar(SAT)

            lbl_DtCadastro.Text = SAT.Dt_Cadastro
            lbl_Usuario.Text = SAT.Ds_Login

            lbl_UsuarioAt.Text = SAT.Ds_LoginAt
            lbl_DtAtualizacao.Text = SAT.Dt_Atualizacao

            lbl_Cod.Text = SAT.Cd_Id

            txt_Codigo_Ativacao.Text = SAT.Cd_Ativacao

            ' Guarded because no control may have focus yet, for example during Load.
            If Me.ActiveControl IsNot Nothing Then txt_DescCampo = Me.ActiveControl.Text

            Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Closes each recordset only while it is open, then releases them and the form.
    ''' </summary>
    Private Sub frm_Cadastro_SAT_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Try

            If TbConfiguracao.State = 1 Then TbConfiguracao.Close()
            TbConfiguracao = Nothing

            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            Libera_Form(Me)

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Each shortcut acts only when Shift is not held. Handled is left False so the key still
    ''' reaches other handlers. Save and edit go through the same guards as their buttons.
    ''' </summary>
    Private Sub frm_Cadastro_SAT_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try

            If e.KeyCode = Cd_Novo And e.Shift = False Then
                e.Handled = False
                Exit Sub
            End If

            If e.KeyCode = Cd_Salvar And e.Shift = False Then
                e.Handled = False
                Gravar(0)
                Exit Sub
            End If

            If e.KeyCode = Cd_Editar And e.Shift = False Then
                e.Handled = False
                Alterar()
                Exit Sub
            End If

            If e.KeyCode = Cd_Excluir And e.Shift = False Then
                e.Handled = False
                Exit Sub
            End If

            If e.KeyCode = Cd_Cancelar And e.Shift = False Then
                e.Handled = False
                Cancelar()
                Exit Sub
            End If

            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
                Exit Sub
            End If

            If e.KeyCode = Cd_Excluir And e.Shift = False Then
                e.Handled = False
                Exit Sub
            End If

            If e.KeyCode = Cd_Cancelar And e.Shift = False Then
                e.Handled = False
                Cancelar()
                Exit Sub
            End If

            If e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                Informacao_Tabelas(Me, "TBL_SAT_ATIVACAO", "SEL_SAT_ATIVACAO")
                Exit Sub
            End If

            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If


        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Enter_Tab receives every key press on the form, so Enter can be used to move between fields.
    ''' </summary>
    Private Sub frm_Cadastro_SAT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        Try

            Enter_Tab(Me, e)

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Like the other toolbar handlers, this sends the configured shortcut instead of calling a
    ''' method, so the click takes the KeyDown path. If the lookup returns a key name such as F5,
    ''' the string sent is {F5}.
    ''' </summary>
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub CarregarDados()
    End Sub

    ''' <summary>
    ''' Order matters: permissions are loaded before Localizar, whose last step reads them. The tab
    ''' order is fixed before any data is shown.
    ''' </summary>
    Private Sub frm_Cadastro_SAT_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim tb As nMivorio.TabOrder.TabOrderManager

        tb = New nMivorio.TabOrder.TabOrderManager(Me)

        Try

            tb.SetTabOrder(nMivorio.TabOrder.TabOrderManager.TabScheme.AcrossFirst)

            CarregarDados()

            Get_Permissao_Usuario(TbPermissoes, Me)

            Dicas_BarraMenu(Me, bar_Menu)

            Carrega_Imagens()

            Carrega_Configuracoes_Formulario(Me)

            Cria_TxtFoco(Me)

            TbConfiguracao.ActiveConnection = ConexaoBd.CnBanco
            TbConfiguracao.CursorLocation = CursorLocationEnum.adUseClient

            ' Uses whatever id SAT holds at this point: the value set by a caller before showing,
            ' or the one from the constructor.
            Codigo_Pesquisado = SAT.Cd_Id

            frm_Chamou_Local = frm_Nome

            Localizar()


        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Applies only to users with the right to alter. A disabled edit button then means edit mode.
    ''' Yes saves, Cancel keeps the form open, and No drops the error marks and disposes the form
    ''' when the MDI parent is closing. Outstanding error marks can still cancel the close.
    ''' </summary>
    Private Sub frm_Cadastro_SAT_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Try

            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If Me.btn_Editar.Enabled = False Then
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Cancel : e.Cancel = True : Exit Sub
                        Case MsgBoxResult.Yes : Gravar(0)
                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then Me.Dispose()
                    End Select
                End If

                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)

                If Not e.Cancel Then frm_Principal.ErrorProvider.Clear()

            End If

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' ComFocus shows the field caption while the box has focus, and SemFocus runs when focus
    ''' leaves.
    ''' </summary>
    Private Sub txt_Codigo_Ativacao_GotFocus(sender As Object, e As EventArgs) Handles txt_Codigo_Ativacao.GotFocus
        ComFocus(txt_Codigo_Ativacao, "Código de Ativação Anterior", 0)
    End Sub

    ''' <summary>
    ''' Each typed character passes through Letras before it enters the box.
    ''' </summary>
    Private Sub txt_Codigo_Ativacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Codigo_Ativacao.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Codigo_Ativacao_LostFocus(sender As Object, e As EventArgs) Handles txt_Codigo_Ativacao.LostFocus
        SemFocus(txt_Codigo_Ativacao, 1)
    End Sub

    ''' <summary>
    ''' Both branches run ValidarCampo, but only non-blank text is copied. Clearing the box
    ''' therefore leaves the earlier SAT.Cd_Ativacao in place. e.Cancel is never set, so focus is
    ''' never held here.
    ''' </summary>
    Private Sub txt_Codigo_Ativacao_Validating(sender As Object, e As CancelEventArgs) Handles txt_Codigo_Ativacao.Validating
        Try

            If Trim(Me.txt_Codigo_Ativacao.Text) <> "" Then
                SAT.Cd_Ativacao = txt_Codigo_Ativacao.Text
                Provider_Erro(frm_Principal.ErrorProvider, txt_Codigo_Ativacao, SAT.ValidarCampo(SAT, "Cd_Ativacao"))
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Codigo_Ativacao, SAT.ValidarCampo(SAT, "Cd_Ativacao"))
            End If

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Sends the change to the device straight away, without the validation and save steps of
    ''' Gravar, using whatever codes SAT currently holds from the Validating handlers.
    ''' </summary>
    Private Sub btn_Ativar_SAT_Click(sender As Object, e As EventArgs) Handles btn_Ativar_SAT.Click
        Try

            MsgBox(SAT.TrocarCodigoDeAtivacao(), MsgBoxStyle.Information, My.Application.Info.Title)

        Catch Excecao As Exception
            Dim st As StackTrace = New StackTrace(True)
            st = New StackTrace(Excecao, True)
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(), Me.Name, Nothing)

        End Try
    End Sub

    Private Sub txt_Codigo_Ativacao_novo_GotFocus(sender As Object, e As EventArgs) Handles txt_Codigo_Ativacao_novo.GotFocus
        ComFocus(txt_Codigo_Ativacao_novo, "Código de Ativação Novo", 0)
    End Sub

    Private Sub txt_Codigo_Ativacao_novo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Codigo_Ativacao_novo.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Codigo_Ativacao_novo_LostFocus(sender As Object, e As EventArgs) Handles txt_Codigo_Ativacao_novo.LostFocus
        SemFocus(txt_Codigo_Ativacao_novo, 1)
    End Sub

    ''' <summary>
    ''' Same rule as the old-code box: blank text is validated but not copied into
    ''' SAT.Cd_Ativacao_Novo.
    ''' </summary>
    Private Sub txt_Codigo_Ativacao_novo_Validating(sender As Object, e As CancelEventArgs) Handles txt_Codigo_Ativacao_novo.Validating
        Try

            If Trim(Me.txt_Codigo_Ativacao_novo.Text) <> "" Then
                SAT.Cd_Ativacao_Novo = txt_Codigo_Ativacao_novo.Text
                Provider_Erro(frm_Principal.ErrorProvider, txt_Codigo_Ativacao_novo, SAT.ValidarCampo(SAT, "Cd_Ativacao_Novo"))
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Codigo_Ativacao_novo, SAT.ValidarCampo(SAT, "Cd_Ativacao_Novo"))
            End If

        Catch Excecao As Exception

            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' SelectedIndex is stored as is, zero-based: the third item gives Cd_Motivo 2, and no
    ''' selection gives -1.
    ''' </summary>
    Private Sub cmb_opcaoAtivacao_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_opcaoAtivacao.SelectedIndexChanged
        Try

            SAT.Cd_Motivo = cmb_opcaoAtivacao.SelectedIndex

        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region


End Class

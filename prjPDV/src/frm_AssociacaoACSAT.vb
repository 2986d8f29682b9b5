' Shows, edits and saves the signature record in TBL_SAT_ASSINATURA for the current company and
' branch, and for SAT printers also sends that signature to the selected equipment. On load the
' form fills SAT from the session company and branch, reads the user's permissions into
' TbPermissoes and calls Localizar, which shows the stored record and puts the form into read-only
' mode through Controla_Botoes(4). The toolbar buttons only send their shortcut keys, so the
' buttons and the shortcuts reach Alterar, Gravar and Cancelar through the same KeyDown handler.
' Gravar validates, saves, reloads through Localizar and, except for MFe, then calls
' AssociarAssinatura. The activation code and the chosen equipment are read from
' frm_Cadastro_SATCFe, so that form must already hold them.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports prj_PDV.Procedures
Imports prj_PDV.Funcoes
Imports prj_PDV.ConexaoBd
Imports prj_PDV.Variaveis
Imports prj_PDV.frm_Principal
Imports prj_PDV.SATCFe.AssociacaoACSAT

Public Class frm_AssociacaoACSAT

    Dim TbConfiguracao As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset
    Dim Ds_Pesquisa As New Data.DataSet
    Dim Bs_Pesquisa As New BindingSource
    Dim Dt_Adapter As OleDb.OleDbDataAdapter
    Private myDA As System.Data.SqlClient.SqlDataAdapter
    Private myDataSet As System.Data.DataSet
    Dim frm_Chamou_Local As String
    ''' <summary>
    ''' Built from the session company and branch when the form is created, then replaced by
    ''' CarregarDados on load and by each Localizar, so it always holds the record shown on screen.
    ''' </summary>
    Public SAT As New SATCFe.AssociacaoACSAT(Codigo_Empresa, Codigo_Filial)
    Public Equipamentos As New nMivorio.SATCFe.EquipamentosSAT
    ''' <summary>
    ''' Screen snapshots for the change history: Atual is the state just loaded or saved, and
    ''' Anterior is the previous state. A one-element array means there is no baseline yet.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String
    Dim Crypto As New Cryptografia

    ''' <summary>
    ''' Each index points into the shared menu image list on frm_Principal, so the images depend on
    ''' the order of that list.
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
            btnAssociar.Image = frm_Principal.img_Menus.Images(60)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Comando 1 prepares a new record, 3 unlocks the loaded record for editing, and 4 returns to
    ''' read-only view after a load or save. Any other value changes no buttons, but the closing
    ''' steps after the Select still run.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()

            'Inicialização
            If TbPermissoes!X_INCLUIR = False And TbPermissoes!X_EXCLUIR = False And TbPermissoes!X_ALTERAR = False Then
                Call Habilita_Campo(2, Me)
                btn_Novo.Enabled = False : btn_Salvar.Enabled = False : btn_Editar.Enabled = False : btn_Excluir.Enabled = False
            Else
                Select Case Comando
                    Case 1 'Novo
                        If TbPermissoes!X_INCLUIR = True Then
                            Call Habilita_Campo(1, Me)     ' Lib.Campos
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Call Habilita_Campo(2, Me)     'Des.Campos
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If
                        ' ReDim to (0) leaves one element in each array, so the Length > 1 test in
                        ' the view branch treats the next load as having no baseline.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)
                        btn_Novo.Enabled = False : btn_Editar.Enabled = False : btn_Cancelar.Enabled = True
                        frm_Principal.ErrorProvider.Clear() 'Inicializa ErrorProvider
                        Exit Select
                    Case 3 'Editar
                        If TbPermissoes!X_ALTERAR = True Then
                            Call Habilita_Campo(1, Me)     ' Lib.Campos
                            btn_Salvar.Enabled = True : btn_Editar.Enabled = False
                            ' Delete is offered during an edit only when the user also holds the
                            ' delete right.
                            If TbPermissoes!X_EXCLUIR = True Then btn_Excluir.Enabled = True Else btn_Excluir.Enabled = False
                            btn_Cancelar.Enabled = True
                        End If
                        Exit Select
                    Case 4 'Localizar
                        Call Habilita_Campo(2, Me)     'Des.Campos
                        If TbPermissoes!X_INCLUIR = True Then btn_Novo.Enabled = True Else btn_Novo.Enabled = False
                        btn_Salvar.Enabled = False
                        If TbPermissoes!X_ALTERAR = True Then btn_Editar.Enabled = True Else btn_Editar.Enabled = False
                        btn_Excluir.Enabled = False
                        btn_Cancelar.Enabled = False
                        frm_Principal.ErrorProvider.Clear() 'Inicializa ErrorProvider
                        ' The fresh snapshot is compared with the previous one only when a real
                        ' baseline exists. For example, right after the form opens, Anterior has
                        ' Length 1, so nothing is written and the loaded data becomes the
                        ' baseline. After a later save, both snapshots go to the history routine
                        ' under the record code in lbl_Cod.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Call Grava_Vetor_Dados_Tela(Me, "TBL_SAT_ASSINATURA", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If
                        ' The current snapshot becomes the baseline for the next save.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select
            End If
            ' Company, branch and activation code come from the session or from
            ' frm_Cadastro_SATCFe, so they stay read-only in every mode, including edit mode.
            txt_Empresa.Enabled = False
            txt_Filial.Enabled = False
            txt_Codigo_Ativacao_Certificado.Enabled = False
            ' Ends the loading indicator that Localizar starts.
            Loading_Fim()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Alterar()
        Try
            ' The enabled state of the button acts as the permission and mode check, so the
            ' shortcut key cannot open editing when the button would not allow it.
            If btn_Editar.Enabled = False Then Exit Sub
            Call Controla_Botoes(3)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Discards unsaved edits by reloading the stored record, which also puts the form back into
    ''' read-only mode.
    ''' </summary>
    Private Sub Cancelar()
        Try
            Call Type_Cast(Me)
            Call Localizar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Gravar(ByVal Comando As Byte)
        Try
            ' Same guard as in Alterar: saving is possible only while Controla_Botoes has Salvar
            ' enabled, so a shortcut pressed in view mode does nothing.
            If btn_Salvar.Enabled = False Then Exit Sub
            ' Moves focus off the current field, so the signature's Validating handler copies the
            ' text into SAT.Ds_Assinatura before anything is saved.
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            ' On the SAT path an empty signature only marks the field here; the method does not
            ' stop, and ValidarDados decides whether saving goes on.
            If Trim(txt_Assinatura.Text) = "" Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Assinatura, SAT.ValidarCampo(SAT, "Ds_Assinatura"))

            ' MFe needs only a signature and is saved with the True flag. The SAT path runs the
            ' full required-field check and is saved with the False flag.
            If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                ' No caso do MFe, não é necessário associar com o Equipamento de forma fixa
                If Trim(txt_Assinatura.Text) = "" Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Assinatura, "Assinatura é obrigatória") : Exit Sub
                SATCFe.AssociacaoACSAT.Gravar(SAT, True)
            Else
                If SAT.ValidarDados(SAT) = False Then  'Validação de Campos Obrigatórios.
                    Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                    Exit Sub
                Else
                    SATCFe.AssociacaoACSAT.Gravar(SAT, False)
                End If
            End If

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' A code of 0 means the record was new, so its id is taken as the largest CD_ID after
            ' the insert. For example, lbl_Cod "0" with a table maximum of 7 gives Cd_Id 7. This
            ' relies on the new row holding the highest id.
            If IsNumeric(lbl_Cod.Text) Then
                If CDbl(lbl_Cod.Text) = 0 Then
                    SAT.Cd_Id = retornarValorConsulta(Of Integer)("SELECT MAX(CD_ID) FROM TBL_SAT_ASSINATURA", 0, False)
                End If
            End If
            ' Codigo_Pesquisado and lbl_Cod must hold the saved id before Localizar runs, so the
            ' reload shows the record just written.
            Codigo_Pesquisado = SAT.Cd_Id
            lbl_Cod.Text = SAT.Cd_Id

            ' The reload sets the form to view mode and, through Controla_Botoes(4), records the
            ' change history against the previous snapshot.
            Localizar()

            ' Only the SAT path sends the saved signature to the equipment. MFe stops after
            ' saving.
            If Codigo_Modelo_Impressora <> ModeloImpressora.MfeCfe Then
                AssociarAssinatura()
            End If

            Loading_Fim()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            If TbConfiguracao.State = 1 Then TbConfiguracao.CancelUpdate()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            Call Loading_Fim()
        End Try
    End Sub

    ''' <summary>
    ''' Type_Cast runs first, then the record is loaded through SATCFe.AssociacaoACSAT.Localizar and
    ''' the labels and fields are filled from the result.
    ''' </summary>
    Private Sub Localizar()
        Try
            Call Type_Cast(Me)
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()
            Call Loading_Inicia()

            'Carrega cabeçalho
            SAT = SATCFe.AssociacaoACSAT.Localizar(SAT)
            lbl_DtCadastro.Text = SAT.Dt_Cadastro
            lbl_Usuario.Text = SAT.Ds_Login
            lbl_UsuarioAt.Text = SAT.Ds_LoginAt
            lbl_DtAtualizacao.Text = SAT.Dt_Atualizacao
            lbl_Cod.Text = SAT.Cd_Id
            ' The activation code is not part of the stored record. It is copied from the
            ' activation field on frm_Cadastro_SATCFe into SAT, where AssociarAssinatura later
            ' reads it.
            txt_Codigo_Ativacao_Certificado.Text = frm_Cadastro_SATCFe.txt_Codigo_Ativacao.Text
            SAT.Cd_Ativacao = txt_Codigo_Ativacao_Certificado.Text
            txt_Assinatura.Text = SAT.Ds_Assinatura

            txt_Empresa.Text = SAT.Cd_Empresa
            txt_Filial.Text = SAT.Cd_Filial
            lb_Empresa.Text = SAT.Ds_Empresa
            lb_Filial.Text = SAT.Ds_Filial

            ' Cd_Id 0 means no record was found, so the session company and branch are used and
            ' their names are read from the company and branch views. The labels are cleared
            ' first, so a failed lookup does not leave old names behind.
            If SAT.Cd_Id = 0 Then
                SAT.Cd_Empresa = Codigo_Empresa
                SAT.Cd_Filial = Codigo_Filial
                txt_Empresa.Text = SAT.Cd_Empresa
                txt_Filial.Text = SAT.Cd_Filial
                lb_Empresa.Text = ""
                lb_Filial.Text = ""
                lb_Empresa.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_EMPRESA", "SEL_EMPRESAS", "CD_EMPRESA = " & Codigo_Empresa, "", "", False)
                lb_Filial.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_FILIAL", "SEL_EMPRESAS_FILIAIS", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

            End If

            ' Keeps txt_DescCampo in step with the control that has focus after the fields are
            ' reloaded.
            If Me.ActiveControl IsNot Nothing Then txt_DescCampo = Me.ActiveControl.Text
            Call Controla_Botoes(4)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_AssociacaoACSAT_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' In ADO, State 1 is adStateOpen, so only open recordsets are closed before the
            ' references are dropped.
            If TbConfiguracao.State = 1 Then TbConfiguracao.Close()
            TbConfiguracao = Nothing
            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing
            Call Libera_Form(Me)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_AssociacaoACSAT_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Each action key is checked only without Shift. Insert, Delete and Pesquisar are
            ' accepted here but start no action on this form.
            If e.KeyCode = Cd_Novo And e.Shift = False Then 'Novo - Insert
                e.Handled = False
                Exit Sub
            End If
            ' This branch also runs when btn_Salvar sends its key through SendKeys. Gravar itself
            ' returns at once if saving is not enabled.
            If e.KeyCode = Cd_Salvar And e.Shift = False Then 'Salvar - Ctrl+B
                e.Handled = False
                Gravar(0)
                Exit Sub
            End If
            If e.KeyCode = Cd_Editar And e.Shift = False Then ' Editar - Ctrl+E
                e.Handled = False
                Call Alterar()
                Exit Sub
            End If
            If e.KeyCode = Cd_Excluir And e.Shift = False Then ' Excluir - Ctrl+Delete
                e.Handled = False
                Exit Sub
            End If
            If e.KeyCode = Cd_Cancelar And e.Shift = False Then ' Cancelar / Sair - Ctrl+BackSpace
                e.Handled = False
                Call Cancelar()
                Exit Sub
            End If
            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then ' Pesquisar - Ctrl+P
                e.Handled = False
                Exit Sub
            End If
            If e.KeyCode = Cd_Excluir And e.Shift = False Then ' Excluir - Ctrl+Delete
                e.Handled = False
                Exit Sub
            End If
            If e.KeyCode = Cd_Cancelar And e.Shift = False Then ' Cancelar / Sair - Ctrl+BackSpace
                e.Handled = False
                Call Cancelar()
                Exit Sub
            End If
            ' Opens the table information for TBL_SAT_ASSINATURA and its view SEL_SAT_ASSINATURA.
            If e.KeyCode = Cd_InfoTab And e.Shift = False Then ' Informações da tabela - F1
                e.Handled = False
                Call Informacao_Tabelas(Me, "TBL_SAT_ASSINATURA", "SEL_SAT_ASSINATURA")
                Exit Sub
            End If
            If e.KeyCode = Cd_Sair And e.Shift = False Then ' Sair - Alt+S
                e.Handled = False : Me.Close() : Exit Sub
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_AssociacaoACSAT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Novo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Novo.Click
        Try
            ' Each button sends the key that belongs to its action, so the form's KeyDown handler
            ' does the work and the permission guards apply the same way as for keyboard use.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Historico_Alteracoes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Historico_Alteracoes.Click
    End Sub

    ''' <summary>
    ''' Replaces SAT with the signature data for the session company and branch. Load calls this
    ''' before Localizar, so Cd_Id is set before Codigo_Pesquisado is copied from it.
    ''' </summary>
    Private Sub CarregarEquipamentos()
        Try
            SAT = SAT.CarregarDadosAssinatura(Codigo_Empresa, Codigo_Filial)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub CarregarDados()
        Try
            CarregarEquipamentos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_AssociacaoACSAT_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        'chamar a rotina que inicializa a alteração de ordem
        Dim tm As New nMivorio.TabOrder.TabOrderManager(Me)
        Dim ts As nMivorio.TabOrder.TabOrderManager.TabScheme
        Try
            ts = 1
            tm.SetTabOrder(ts)

            ' Comparing an integer to Nothing in VB tests it against 0, so a session number is
            ' drawn only once per run. Next(0, 1000000) gives a value from 0 to 999999.
            If SessaoSAT = Nothing Then SessaoSAT = New Random().Next(0, 1000000)

            If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                Me.Text = "Cadastro da Assinatura MFe"
            Else
                Me.Text = "Cadastro da Assinatura AC/SAT"
            End If
            CarregarDados()
            ' Permissions must be loaded before Localizar, because Controla_Botoes reads the X_
            ' fields of TbPermissoes.
            Get_Permissao_Usuario(TbPermissoes, Me)
            Call Dicas_BarraMenu(Me, bar_Menu)
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            Call Cria_TxtFoco(Me)
            ' TbConfiguracao gets its connection and client-side cursor here, but it is opened by
            ' none of the code in this file.
            TbConfiguracao.ActiveConnection = CnBanco
            TbConfiguracao.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Gives Localizar the id of the record loaded by CarregarDados, and remembers which
            ' form opened this one.
            Codigo_Pesquisado = SAT.Cd_Id
            frm_Chamou_Local = frm_Nome
            Call Localizar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_AssociacaoACSAT_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The check applies only to users with the alter right. For them btn_Editar is
            ' disabled only in edit or new mode, which means there may be unsaved changes.
            If TbPermissoes!X_Alterar = True Then
                If btn_Editar.Enabled = False Then
                    ' OK/Cancel (1) plus Abort/Retry/Ignore (2) add up to the Yes/No/Cancel style
                    ' value (3), which is why the cases test Yes, No and Cancel. DefaultButton3
                    ' makes Cancel the default button.
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.Question + vbOKCancel + vbAbortRetryIgnore + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Yes
                            Call Gravar(0)
                        Case MsgBoxResult.Cancel
                            e.Cancel = True : Exit Sub
                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear() 'Inicializa ErrorProvider
                            ' When the MDI parent is closing, the form is disposed at once after
                            ' the user declines to save.
                            If e.CloseReason = CloseReason.MdiFormClosing Then Dispose()
                        Case Else
                    End Select
                End If
                ' Closing is cancelled while the ErrorProvider still reports field errors, for
                ' example after a Yes whose save failed validation. The errors are cleared only
                ' when the form may close.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
                If Not e.Cancel Then frm_Principal.ErrorProvider.Clear() 'Inicializa ErrorProvider
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Assinatura_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Assinatura.GotFocus
        'Com Foco
        Call ComFocus(txt_Assinatura, "Assinatura Digital", 0)

    End Sub
    Private Sub txt_Assinatura_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Assinatura.KeyPress
        ' Each typed character is replaced by the character Letras returns, so the box receives
        ' the filtered character and not the key that was pressed.
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_Assinatura_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Assinatura.LostFocus
        'Sem Foco
        Call SemFocus(txt_Assinatura, 1)
    End Sub
    ''' <summary>
    ''' Runs when focus leaves the box and also when Gravar moves focus. This is the only place
    ''' where the typed signature reaches SAT.Ds_Assinatura.
    ''' </summary>
    Private Sub txt_Assinatura_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_Assinatura.Validating
        Try
            'Validação

            If Trim(txt_Assinatura.Text) <> "" Then
                ' Non-empty text is copied. When the box is cleared, the signature in SAT is
                ' cleared too, and the validation message is still shown.
                SAT.Ds_Assinatura = txt_Assinatura.Text


                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Assinatura, SAT.ValidarCampo(SAT, "Ds_Assinatura"))

            Else
                SAT.Ds_Assinatura = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Assinatura, SAT.ValidarCampo(SAT, "Ds_Assinatura"))

            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Sends the saved signature to the equipment and shows the message returned by
    ''' SAT.AssociarAssinatura. It runs after each SAT save, or when btnAssociar is pressed.
    ''' </summary>
    Private Sub AssociarAssinatura()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Ativando Equipamento SAT."
            Application.DoEvents()

            ' The equipment is identified by the position of the selected item in the combo on
            ' frm_Cadastro_SATCFe, passed as text: the first item gives "0", and no selection
            ' gives "-1". The CNPJ/CPF and activation code come from SAT as loaded by Localizar.
            MsgBox(SAT.AssociarAssinatura(CStr(frm_Cadastro_SATCFe.cmb_Equipamentos.SelectedIndex), SAT.Cd_Ativacao, SAT.Nr_CnpjCpf, SAT.Ds_Assinatura), MsgBoxStyle.Information, My.Application.Info.Title)

            Loading_Fim()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace(True) 'obtém os dados da pilha
            ' The trace is built from the exception, so frame 0 is where the error was thrown. Its
            ' line number is 0 when no debug symbols are available.
            st = New Diagnostics.StackTrace(ex, True)
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(), Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user repeat the association with the record already loaded, without saving again.
    ''' </summary>
    Private Sub btnAssociar_Click(sender As Object, e As EventArgs) Handles btnAssociar.Click
        Try
            AssociarAssinatura()
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace(True) 'obtém os dados da pilha
            st = New Diagnostics.StackTrace(ex, True)
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(), Me.Name, Nothing)
        End Try
    End Sub
End Class

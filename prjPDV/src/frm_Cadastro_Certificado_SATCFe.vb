' Windows form that edits the SAT certificate record of the current company and branch: the
' activation code and the certificate text, which can be read from a PEM or CRT file and then sent
' on. A CertificadosSAT object holds the record. Load fills it for the company and branch, and
' Localizar copies it onto the screen. The Validating handler and the file picker copy values back
' into it, and Gravar checks, saves and reloads it. Toolbar buttons send their shortcut key
' through SendKeys, so every command runs through the KeyDown dispatcher. Controla_Botoes reads
' the user's permissions to set the edit state of fields and buttons after each step, so
' permissions must be loaded before the first Localizar.
Imports ADODB
Imports System.Xml.Serialization
Imports System.IO

Public Class frm_Cadastro_Certificado_SATCFe

    Dim TbConfiguracao As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset
    Dim Ds_Pesquisa As New DataSet
    Dim Bs_Pesquisa As New BindingSource
    Dim Dt_Adapter As OleDb.OleDbDataAdapter
    Dim myDA As SqlClient.SqlDataAdapter
    Dim myDataSet As DataSet
    ''' <summary>
    ''' Name of the form that was current when this one loaded, taken from Variaveis.frm_Nome.
    ''' </summary>
    Dim frm_Chamou_Local As String
    ''' <summary>
    ''' The record being edited, shared by every method here; Load replaces it with the stored
    ''' record for the company and branch, and Localizar replaces it again with the reloaded copy.
    ''' </summary>
    Public CertificadoSAT As New prj_PDV.SATCFe.CertificadosSAT(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial)
    Public Equipamentos As New nMivorio.SATCFe.EquipamentosSAT()
    ''' <summary>
    ''' Snapshots of the screen values taken by Controla_Botoes(4); comparing the current snapshot
    ''' with the previous one lets changes be written to TBL_SAT_CERTIFICADOS history. A size-0
    ''' declaration gives length 1, which marks "no snapshot yet".
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String   'Vetor para verificar alterações nos dados
    Dim Vetor_Dados_Anterior(0) As String   'Vetor para verificar alterações nos dados
    Dim Crypto As New Cryptografia

    Private Sub Carrega_Imagens()
        Try

            ' Every icon comes from the main form's shared list by fixed index, so that list must
            ' hold at least 97 images or the exception below is raised and reported.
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
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Sets field and button state for a mode: 1 for a new record, 3 for editing, 4 for browsing
    ''' after a load or cancel. Habilita_Campo is called with 1 wherever saving is turned on and
    ''' with 2 wherever it is turned off.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try

            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()

            'Desativando Botões

            If TbPermissoes!X_INCLUIR = False And TbPermissoes!X_EXCLUIR = False And TbPermissoes!X_ALTERAR = False Then
                Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
                GoTo Final_Procedimento
            End If

            Select Case Comando
                Case 1
                    If TbPermissoes!X_INCLUIR = True Then
                        Habilita_Campo(1, Me)
                        btn_Salvar.Enabled = True
                        btn_Excluir.Enabled = True
                    Else

                        Habilita_Campo(2, Me)
                        btn_Salvar.Enabled = False
                        btn_Excluir.Enabled = False

                    End If

                    ' Resetting both snapshots to length 1 means the next browse state records a
                    ' fresh baseline instead of comparing against the record shown before.
                    ReDim Vetor_Dados_Atual(0)
                    ReDim Vetor_Dados_Anterior(0)

                    btn_Novo.Enabled = False
                    btn_Editar.Enabled = False
                    btn_Cancelar.Enabled = True
                    frm_Principal.ErrorProvider.Clear()

                Case 3
                    'Alteração
                    If TbPermissoes!X_ALTERAR = True Then
                        Habilita_Campo(1, Me)
                        btn_Salvar.Enabled = True
                        btn_Editar.Enabled = False
                        If TbPermissoes!X_EXCLUIR = True Then
                            btn_Excluir.Enabled = True
                        Else
                            btn_Excluir.Enabled = False
                        End If
                        btn_Cancelar.Enabled = True
                    End If

                Case 4
                    'Cancelamento
                    Habilita_Campo(2, Me)

                    If TbPermissoes!X_INCLUIR = True Then
                        btn_Novo.Enabled = True
                    Else
                        btn_Novo.Enabled = False
                    End If

                    btn_Salvar.Enabled = False

                    If TbPermissoes!X_ALTERAR = True Then
                        btn_Editar.Enabled = True
                    Else
                        btn_Editar.Enabled = False
                    End If

                    btn_Excluir.Enabled = False
                    btn_Cancelar.Enabled = False
                    frm_Principal.ErrorProvider.Clear()

                    ' In browse state the screen is snapshotted. The first load after opening
                    ' finds a previous snapshot of length 1 and only stores a baseline. After a
                    ' save and reload, the previous snapshot is longer, so Grava_Vetor_Dados_Tela
                    ' receives both arrays keyed by the shown code.
                    Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                    If Vetor_Dados_Anterior.Length > 1 Then
                        Grava_Vetor_Dados_Tela(Me, "TBL_SAT_CERTIFICADOS", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                    End If
                    Vetor_Dados_Anterior = Vetor_Dados_Atual

            End Select

Final_Procedimento:
            ' Both the normal path and the read-only jump end here, so the loading indicator is
            ' closed and the status reset in every case.
            Loading_Fim()
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try


    End Sub
    Private Sub Alterar()
        Try

            ' Reached from the edit shortcut key as well as the button, so the button's enabled
            ' state is what enforces the alter permission for the key too.
            If btn_Editar.Enabled = False Then Exit Sub

            Controla_Botoes(3)
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Edits are discarded by reloading the record from the database, which also returns the
    ''' buttons to browse state through Localizar.
    ''' </summary>
    Private Sub Cancelar()
        Try

            Type_Cast(Me)

            Call Localizar()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Saving runs in a fixed order: validate the required fields, save the object, find the new
    ''' identity if the record is new, then reload it so the screen and change history match the
    ''' database. The Comando argument is not read.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)
        Try

            If btn_Salvar.Enabled = False Then Exit Sub


            'Move o foco para o próximo campo apertando tab com o foco na obrigatoriedade de preenchimento

            SendKeys.Send("{TAB}")

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()
            'Valida Descrição


            If Trim(txt_Codigo_Ativacao_Certificado.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Codigo_Ativacao_Certificado, CertificadoSAT.ValidarCampo(CertificadoSAT, "Cd_Ativacao"))
            End If 'Codigo_Ativacao

            If Trim(txt_Ds_Certificado.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Ds_Certificado, CertificadoSAT.ValidarCampo(CertificadoSAT, "Ds_Certificado"))
            End If


            ' The check runs on the object, not the text boxes; the object gets Cd_Ativacao from
            ' the Validating handler and Ds_Certificado from the file picker. On failure, focus
            ' moves to a control carrying an error and nothing is saved.
            If CertificadoSAT.ValidarDados(CertificadoSAT) = False Then
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            Loading_Inicia()

            'RF001 - PDVU-21
            prj_PDV.SATCFe.CertificadosSAT.Gravar(Me.CertificadoSAT)

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            If String.IsNullOrWhiteSpace(lbl_Cod.Text) OrElse Val(lbl_Cod.Text) = 0 Then
                ' After a new record is saved the object takes the identity generated for TBL_SAT_CERTIFICADOS.
                ' That value becomes the searched code and the shown code before the record is
                ' reloaded.
                CertificadoSAT.Cd_Id = CInt(Busca_Identity("TBL_SAT_CERTIFICADOS"))
            End If
            ' Setting the searched code before Localizar makes the reload fetch the record just
            ' saved; lbl_Cod shows the same value straight away.
            Variaveis.Codigo_Pesquisado = CertificadoSAT.Cd_Id
            lbl_Cod.Text = CertificadoSAT.Cd_Id

            Localizar()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' A failed save leaves any pending edit on the configuration recordset cancelled
            ' before the error is reported.
            If TbConfiguracao.State = ObjectStateEnum.adStateOpen Then TbConfiguracao.CancelUpdate()
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Reloads CertificadoSAT through the shared Localizar, writes its audit fields, code,
    ''' activation code and certificate text onto the screen, and then calls Controla_Botoes(4),
    ''' which takes the change-history snapshot. Gravar, Cancelar and Load all end here.
    ''' </summary>
    Private Sub Localizar()
        Try

            Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()
            Loading_Inicia()


            CertificadoSAT = prj_PDV.SATCFe.CertificadosSAT.Localizar(CertificadoSAT)

            lbl_DtCadastro.Text = CertificadoSAT.Dt_Cadastro
            lbl_Usuario.Text = CertificadoSAT.Ds_Login
            lbl_UsuarioAt.Text = CertificadoSAT.Ds_LoginAt
            lbl_DtAtualizacao.Text = CertificadoSAT.Dt_Atualizacao
            lbl_Cod.Text = CertificadoSAT.Cd_Id
            txt_Codigo_Ativacao_Certificado.Text = CertificadoSAT.Cd_Ativacao
            txt_Ds_Certificado.Text = CertificadoSAT.Ds_Certificado

            If Not ActiveControl Is Nothing Then
                ' The text of the focused control is stored in Variaveis.txt_DescCampo right after
                ' the fields are refilled, so that shared value matches the reloaded screen.
                Variaveis.txt_DescCampo = ActiveControl.Text
            End If
            Controla_Botoes(4)
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Closes the two recordsets only when open, since Close on a closed ADODB recordset raises an
    ''' error, before the form is released.
    ''' </summary>
    Private Sub frm_Cadastro_Certificado_SATCFe_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            'Excluindo objetos da memória
            If TbConfiguracao.State = ObjectStateEnum.adStateOpen Then TbConfiguracao.Close()
            TbConfiguracao = Nothing

            If TbPermissoes.State = ObjectStateEnum.adStateOpen Then TbPermissoes.Close()
            TbPermissoes = Nothing

            Libera_Form(Me)

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Shared dispatcher for shortcut keys and, through SendKeys, for the toolbar buttons. Shift
    ''' combinations do nothing. Save, edit, cancel, table information and exit have actions here;
    ''' the new, delete and search keys only leave the event unhandled.
    ''' </summary>
    Private Sub frm_Cadastro_Certificado_SATCFe_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            Select Case e.KeyCode

                Case Variaveis.Cd_Novo
                    If e.Shift = True Then
                        e.Handled = False

                    Else
                        e.Handled = False
                    End If

                Case Variaveis.Cd_Salvar
                    If e.Shift = True Then
                        e.Handled = False

                    Else
                        e.Handled = False
                        Call Gravar(0)
                    End If

                Case Variaveis.Cd_Editar
                    If e.Shift = True Then
                        e.Handled = False

                    Else
                        e.Handled = False
                        Alterar()
                    End If

                Case Variaveis.Cd_Excluir
                    If e.Shift = True Then
                        e.Handled = False

                    Else
                        e.Handled = False
                    End If


                Case Variaveis.Cd_Cancelar
                    If e.Shift = True Then
                        e.Handled = False

                    Else
                        e.Handled = False
                        Cancelar()
                    End If

                Case Variaveis.Cd_Pesquisar
                    If e.Shift = True Then
                        e.Handled = False

                    Else
                        e.Handled = False
                    End If

                Case Variaveis.Cd_Excluir
                    If e.Shift = True Then
                        e.Handled = False

                    Else
                        e.Handled = False

                    End If

                Case Variaveis.Cd_Cancelar
                    If e.Shift = True Then
                        e.Handled = False

                    Else
                        e.Handled = False
                        Cancelar()
                    End If


                Case Variaveis.Cd_InfoTab
                    If e.Shift = True Then
                        e.Handled = False

                    Else
                        e.Handled = False
                        ' Shows information for the certificate table and its select view, passed
                        ' by name.
                        Call Informacao_Tabelas(Me, "TBL_SAT_CERTIFICADOS", "SEL_SAT_CERTIFICADOS")
                    End If

                Case Variaveis.Cd_Sair
                    If e.Shift = True Then
                        e.Handled = False

                    Else
                        e.Handled = False
                        ' Closing goes through FormClosing, which may ask to save or may cancel
                        ' the close.
                        Me.Close()
                    End If

            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_Cadastro_Certificado_SATCFe_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try

            ' Every key press on the form goes to Enter_Tab, which receives the form and the
            ' event.
            Enter_Tab(Me, e)

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Novo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Novo.Click
        Try

            ' Busca_Descricao_Tecla gives the key's name; the braces turn it into SendKeys syntax,
            ' so the click arrives in KeyDown as that key.
            SendKeys.Send("{" + Busca_Descricao_Tecla(Variaveis.Cd_Novo) + "}")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Editar.Click
        Try

            SendKeys.Send("{" + Busca_Descricao_Tecla(Variaveis.Cd_Editar) + "}")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Salvar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click
        Try

            SendKeys.Send("{" + Busca_Descricao_Tecla(Variaveis.Cd_Salvar) + "}")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Try

            SendKeys.Send("{" + Busca_Descricao_Tecla(Variaveis.Cd_Cancelar) + "}")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        Try

            SendKeys.Send("{" + Busca_Descricao_Tecla(Variaveis.Cd_Ajuda) + "}")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try

            SendKeys.Send("{" + Busca_Descricao_Tecla(Variaveis.Cd_InfoTab) + "}")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try

            SendKeys.Send("{" + Busca_Descricao_Tecla(Variaveis.Cd_Sair) + "}")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Historico_Alteracoes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Historico_Alteracoes.Click

    End Sub
    ''' <summary>
    ''' Replaces the shared object with the certificate data for the current company and branch. If
    ''' this fails, the error is reported here and the object stays as it was created in the field
    ''' initialiser.
    ''' </summary>
    Private Sub CarregarEquipamentos()
        Try
            CertificadoSAT = CertificadoSAT.CarregarDadosCertificado(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    'FR001 - Configuração do Certificado do SAT - PDVV-21
    Private Sub CarregarCertificados()
        Dim TodosCertificados As New List(Of prj_PDV.SATCFe.CertificadosSAT)
        Try
            ' Errors are caught here, not in CarregarDados, so a failure does not stop the rest of
            ' the load.
            prj_PDV.SATCFe.CertificadosSAT.CarregarCertificados()

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub CarregarDados()
        Try
            CarregarEquipamentos()
            CarregarCertificados()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The order matters: the record must be loaded before its Cd_Id becomes the searched code, and
    ''' permissions must be read before Localizar, because Controla_Botoes reads TbPermissoes.
    ''' </summary>
    Private Sub frm_Cadastro_Certificado_SATCFe_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tab As New nMivorio.TabOrder.TabOrderManager(Me)
        Try

            Dim order As nMivorio.TabOrder.TabOrderManager.TabScheme = nMivorio.TabOrder.TabOrderManager.TabScheme.LeftRightTopBottom
            tab.SetTabOrder(order)

            ' A SAT session number is created only while the shared value is unset; it is random,
            ' from 0 to 999999, and later loads keep it.
            If Variaveis.SessaoSAT = Nothing Then
                Variaveis.SessaoSAT = New Random().Next(0, 1000000)
            End If

            CarregarDados()

            Get_Permissao_Usuario(TbPermissoes, Me)

            Call Dicas_BarraMenu(Me, bar_Menu)
            Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            Cria_TxtFoco(Me)


            ' The configuration recordset is bound to the main connection with a client-side
            ' cursor.
            TbConfiguracao.ActiveConnection = ConexaoBd.CnBanco
            TbConfiguracao.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            'Carrega Dados
            Variaveis.Codigo_Pesquisado = CertificadoSAT.Cd_Id
            frm_Chamou_Local = Variaveis.frm_Nome
            Call Localizar()

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Runs only for users with alter rights. A disabled edit button means the form is in new or
    ''' edit mode, so the user is asked whether to save first.
    ''' </summary>
    Private Sub frm_Cadastro_Certificado_SATCFe_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            Dim retorno As Byte

            If TbPermissoes!X_Alterar = True Then

                If btn_Editar.Enabled = False Then
                    ' The third button, Cancel, is the default, so pressing Enter keeps the form
                    ' open without saving.
                    retorno = MsgBox(Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                    Select Case retorno
                        Case MsgBoxResult.Cancel
                            ' Cancel stops the close and leaves the edits on screen.
                            e.Cancel = True
                            Exit Sub
                        Case MsgBoxResult.Yes
                            ' Yes runs the normal save; if validation fails there, the error marks
                            ' stay on the provider.
                            Call Gravar(0)
                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()
                            ' When the MDI parent is closing, this form is disposed directly after
                            ' No is chosen.
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                MyBase.Dispose()
                            End If
                    End Select
                End If
                ' The result of Verifica_ErrorProvider decides whether the close is cancelled; the
                ' shared error icons are cleared only when the form really closes.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
                If Not e.Cancel Then frm_Principal.ErrorProvider.Clear()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Codigo_Ativacao_Certificado_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Codigo_Ativacao_Certificado.GotFocus
        Call ComFocus(Me.txt_Codigo_Ativacao_Certificado, "Código de Ativação", 0)
    End Sub
    Private Sub txt_Codigo_Ativacao_Certificado_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Codigo_Ativacao_Certificado.KeyPress
        ' Each typed character is replaced by the result of Letras before the box accepts it.
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_Codigo_Ativacao_Certificado_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Codigo_Ativacao_Certificado.LostFocus
        Call SemFocus(Me.txt_Codigo_Ativacao_Certificado, 1)
    End Sub
    Private Sub txt_Codigo_Ativacao_Certificado_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Codigo_Ativacao_Certificado.Validating
        Try

            ' Non-empty text is copied into the object before its validation message is shown.
            ' Empty text leaves the object's earlier value in place, but the message is still
            ' shown.
            If Trim(txt_Codigo_Ativacao_Certificado.Text) <> "" Then
                CertificadoSAT.Cd_Ativacao = txt_Codigo_Ativacao_Certificado.Text
                Provider_Erro(frm_Principal.ErrorProvider, txt_Codigo_Ativacao_Certificado, CertificadoSAT.ValidarCampo(CertificadoSAT, "Cd_Ativacao"))
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Codigo_Ativacao_Certificado, CertificadoSAT.ValidarCampo(CertificadoSAT, "Cd_Ativacao"))
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The local object hides the form's field, so the send uses an object built only from company
    ''' and branch. The value returned by the call is shown in a message box.
    ''' </summary>
    Private Sub btn_Enviar_Certificado_SAT_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            Dim CertificadoSAT As New prj_PDV.SATCFe.CertificadosSAT(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial)

            CertificadoSAT.EnviarCertificadoSAT()

            'RF001 - PDVU-21
            MsgBox(CertificadoSAT.EnviarCertificadoSAT, MsgBoxStyle.Information, My.Application.Info.Title)

        Catch ex As Exception
            Dim Trace As New StackTrace(True)
            ' Built from the exception, the trace's first frame is where the error was thrown;
            ' GetFileLineNumber gives 0 when no debug symbols are present.
            Trace = New StackTrace(ex, True) 'True significa que queremos informações da linha do erro
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name + vbNewLine + "Linha: " + Trace.GetFrame(0).GetFileLineNumber().ToString(), Me.Name, Nothing)

        End Try

    End Sub
    Private Sub btn_Adicionar_Certificado_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Adicionar_Certificado.Click

        Try

            Dim OFD As New OpenFileDialog

            With OFD
                .Title = "Selecione o Documento"
                .InitialDirectory = "C:\"
                ' The filter lists PEM files first and CRT files second.
                .Filter = "Documento (*.PEM) |*.pem | (*.CRT) |*.crt"

                If .ShowDialog = DialogResult.OK Then
                    Dim Arquivo As New System.IO.FileInfo(OFD.FileName)

                    Me.txt_Caminho_Arquivo.Text = Arquivo.FullName

                    Dim FS As StreamReader
                    FS = New StreamReader(Arquivo.FullName)
                    ' The whole file is read as text into the certificate field, so the field
                    ' holds the file's exact content.
                    Me.txt_Ds_Certificado.Text = FS.ReadToEnd.ToString()
                    FS.Close()

                    ' As with the activation code, non-empty text updates the object before
                    ' validation, so Gravar's ValidarDados sees the file's content.
                    If Trim(txt_Ds_Certificado.Text) <> "" Then
                        CertificadoSAT.Ds_Certificado = txt_Ds_Certificado.Text
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Ds_Certificado, CertificadoSAT.ValidarCampo(CertificadoSAT, "Ds_Certificado"))
                    Else
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Ds_Certificado, CertificadoSAT.ValidarCampo(CertificadoSAT, "Ds_Certificado"))
                    End If
                End If
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub
    Private Sub btn_Enviar_Certificado_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Enviar_Certificado.Click
        Try

            ' The record is saved first so the stored certificate matches the screen. Gravar
            ' returns nothing, so the send runs whatever Gravar did, using the object's state at
            ' that point, which after a successful save is the reloaded record.
            Gravar(0)
            ' The response is kept and shown once, as given by EnviarCertificadoSAT.
            Dim Resposta As Object = CertificadoSAT.EnviarCertificadoSAT()

            'RF001 - PDVU-21
            MsgBox(Resposta, MsgBoxStyle.Information, My.Application.Info.Title)

        Catch ex As Exception
            Dim Trace As New StackTrace(True)
            Trace = New StackTrace(ex, True) 'True significa que queremos informações da linha do erro
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name + vbNewLine + "Linha: " + Trace.GetFrame(0).GetFileLineNumber().ToString(), Me.Name, Nothing)

        End Try

    End Sub


End Class

' Edits and saves the SAT or MFe CF-e activation record for the current company and branch
' (equipment, state, subcommand, activation code, layout, active flag) and triggers device
' activation. On Load, CarregarDados fills the combos, the user's permissions are read, and
' Localizar loads the record into the shared EquipamentoVinculadoSAT object, copies it into the
' controls and locks them through Controla_Botoes(4). While editing, each control's
' SelectedIndexChanged or Validating handler writes its value back into that same object, which
' Gravar then validates, saves and reloads. Toolbar clicks send keystrokes that the form's KeyDown
' handler turns into actions. When Codigo_Modelo_Impressora is MfeCfe, the equipment is fixed, the
' SAT-only fields are disabled and the activation step after saving is skipped.
Imports Microsoft.VisualBasic.ControlChars
Imports Mivorio.Suporte.Online
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports ADODB
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports nMivorio.TabOrder
Imports nMivorio.SATCFe
Imports nMivorio.SATCFe.Modelo

Public Class frm_Cadastro_SATCFe

    ''' <summary>
    ''' Given the shared connection and a client cursor on Load. In this file it is only cancelled
    ''' in Gravar's error path and closed on FormClosed, in both cases only while its State is 1
    ''' (open).
    ''' </summary>
    Dim TbConfiguracao As New ADODB.Recordset
    ''' <summary>
    ''' Filled by Get_Permissao_Usuario on Load. Its X_INCLUIR, X_ALTERAR and X_EXCLUIR fields
    ''' decide which buttons Controla_Botoes enables and whether FormClosing offers to save, so it
    ''' must be loaded before the first Localizar.
    ''' </summary>
    Dim TbPermissoes As New ADODB.Recordset
    Dim Ds_Pesquisa As New DataSet
    Dim Bs_Pesquisa As New BindingSource
    Dim Dt_Adapter As OleDbDataAdapter
    Dim myDA As SqlDataAdapter
    Dim myDataSet As DataSet
    Dim frm_Chamou_Local As String
    ''' <summary>
    ''' The one model object shared by every handler. Localizar, CarregarEquipamentos and
    ''' AtivarEquipamento replace it with the object they return, so code should always read it
    ''' through this field rather than keep an earlier reference.
    ''' </summary>
    Public EquipamentoVinculadoSAT As New SATCFe.AtivacaoSAT(Codigo_Empresa, Codigo_Filial)
    Public SATAssociar As New SATCFe.CertificadosSAT(Codigo_Empresa, Codigo_Filial)
    ''' <summary>
    ''' Its Implementados list becomes the DataSource of cmb_Equipamentos for SAT printers. It is
    ''' also searched for the entry whose Id equals the stored Cd_Equipamento.
    ''' </summary>
    Public Equipamentos As New EquipamentosSAT()
    ''' <summary>
    ''' Snapshots of the screen values taken by Carrega_Vetor_Dados_Tela. A one-element array is the
    ''' "no snapshot yet" state that Controla_Botoes tests with Length &gt; 1.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String
    ''' <summary>
    ''' Holds the EquipamentoAttribute found in CarregarEquipamentos, or Nothing when no Id matches.
    ''' Localizar reselects the equipment combo from this object's text, not from the freshly loaded
    ''' Cd_Equipamento.
    ''' </summary>
    Dim EquipamentoSelecionado As Object = String.Empty
    Dim Crypto As New Cryptografia


    ''' <summary>
    ''' Icons are taken by fixed positions in frm_Principal.img_Menus. If an index is past the end
    ''' of that list, the exception goes to Trata_Erros and the buttons after it get no image.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try

            'Configura Barra de Menus
            Me.bar_Menu.ImageList = frm_Principal.img_Menus

            btn_Editar.Image = frm_Principal.img_Menus.Images.Item(1)
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            btn_Salvar.Image = frm_Principal.img_Menus.Images.Item(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images.Item(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)

            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images.Item(96)
            btn_Ativar_SAT.Image = frm_Principal.img_Menus.Images.Item(60)
            btn_Demais_Ativacoes_SAT.Image = frm_Principal.img_Menus.Images.Item(10)

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    ''' <summary>
    ''' Comando picks a mode: 1 for a new record, 3 for editing, 4 for browsing after a load or
    ''' save. Any other value only runs the shared tail at TRATA_TOOLBAR. A user holding none of the
    ''' three permissions gets locked fields and jumps straight to the tail, skipping the mode
    ''' switch and the change log.
    ''' </summary>
    Private Sub Controla_Botoes(Comando As Byte)
        Try

            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            ' DoEvents lets the status text repaint before the slower work starts.
            Application.DoEvents()

            'Testar permissões de acesso do usuário para o formulário.

            If TbPermissoes.Fields("X_INCLUIR").Value = False And
                 TbPermissoes.Fields("X_EXCLUIR").Value = False And
                  TbPermissoes.Fields("X_ALTERAR").Value = False Then

                Call Habilita_Campo(2, Me)

                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False

                GoTo TRATA_TOOLBAR

            End If

            Select Case Comando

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

                    ' Resetting both snapshots to one element means the next Case 4 skips
                    ' Grava_Vetor_Dados_Tela, because the previous snapshot no longer has more
                    ' than one element.
                    ReDim Vetor_Dados_Atual(0)
                    ReDim Vetor_Dados_Anterior(0)

                    btn_Novo.Enabled = False
                    btn_Editar.Enabled = False
                    btn_Cancelar.Enabled = True

                    frm_Principal.ErrorProvider.Clear()

                ' Without X_ALTERAR this case changes nothing, and the buttons keep the state from
                ' the last Case 4.
                Case 3  '' ALTERADO

                    If TbPermissoes.Fields("X_ALTERAR").Value = True Then

                        Call Habilita_Campo(1, Me)

                        btn_Salvar.Enabled = True
                        btn_Editar.Enabled = False

                        If TbPermissoes.Fields("X_EXCLUIR").Value = True Then btn_Excluir.Enabled = True Else btn_Excluir.Enabled = False

                        btn_Cancelar.Enabled = True

                    End If

                ' Browse mode: fields locked, and Novo and Editar offered only when the user holds
                ' the matching permission.
                Case 4

                    Call Habilita_Campo(2, Me)

                    If TbPermissoes.Fields("X_INCLUIR").Value = True Then btn_Novo.Enabled = True Else btn_Novo.Enabled = False

                    btn_Salvar.Enabled = False

                    If TbPermissoes.Fields("X_ALTERAR").Value = True Then btn_Editar.Enabled = True Else btn_Editar.Enabled = False

                    btn_Excluir.Enabled = False
                    btn_Cancelar.Enabled = False

                    frm_Principal.ErrorProvider.Clear()

                    'Capturando os Valores dos Componentes (INICIO)
                    Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                    ' Only runs when a real earlier snapshot exists. It passes both snapshots, the
                    ' table name and the record code shown in lbl_Cod. On the first Localizar
                    ' after Load, Vetor_Dados_Anterior still has its single declared element, so
                    ' nothing is written.
                    If Vetor_Dados_Anterior.Length > 1 Then Grava_Vetor_Dados_Tela(Me,
                                                                                    "TBL_SAT_ATIVACAO",
                                                                                     lbl_Cod.Text,
                                                                                     Vetor_Dados_Atual,
                                                                                     Vetor_Dados_Anterior)

                    ' Arrays are assigned by reference. That is harmless here because
                    ' Vetor_Dados_Atual is reassigned with a new array on every Case 4 rather than
                    ' modified in place.
                    Vetor_Dados_Anterior = Vetor_Dados_Atual

            End Select

TRATA_TOOLBAR:

            ' Runs after Habilita_Campo, so the CSR box stays disabled even in edit mode.
            ControlaCSR()

            ' For MFe, HabilitarCamposSat(False) re-disables the equipment, subcommand, layout and
            ' CSR controls that Habilita_Campo(1) may have enabled. For SAT, only cmbAtivo is
            ' forced off, so the active flag is editable only on MFe.
            If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                HabilitarCamposSat(False)
            Else
                cmbAtivo.Enabled = False
            End If

            Loading_Fim()

            frm_Principal.st_Status.Text = "Pronto."

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub Alterar()

        Try

            ' KeyDown calls this directly, so the Editar button's state is the guard that keeps
            ' the shortcut key within the current mode and permissions.
            If btn_Editar.Enabled = False Then Exit Sub

            Call Controla_Botoes(3) ''' ALTERADO.

            frm_Principal.st_Status.Text = "Pronto."

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub Cancelar()

        Try

            ' After Type_Cast, Localizar reloads the stored record, discarding unsaved edits and
            ' returning to browse mode through Controla_Botoes(4).
            Call Type_Cast(Me)

            Call Localizar()


        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    ''' <summary>
    ''' Collects field errors into frm_Principal.ErrorProvider, fills Cd_Equipamento and Ativo,
    ''' validates, and saves through AtivacaoSAT.Gravar. It then resolves the new id, creates the
    ''' device object if none exists, activates SAT equipment, and reloads with Localizar.
    ''' </summary>
    Private Sub Gravar(Comando As Byte)
        ' Set from the equipment combo for SAT, or to the fixed 2 for MFe, before being copied
        ' into Cd_Equipamento.
        Dim tipoEquipamento As Integer = 0
        Try

            ' Same guard as Alterar: the save shortcut reaches this method through KeyDown in any
            ' mode.
            If btn_Salvar.Enabled = False Then Exit Sub

            ' Focus moves on to the next control now, so the Validating handler of the one it
            ' leaves copies its value into EquipamentoVinculadoSAT before the save.
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

            If Not Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then

                If tipoEquipamento = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, cmb_Equipamentos, EquipamentoVinculadoSAT.ValidarCampo(EquipamentoVinculadoSAT, "Cd_Equipamento"))
                End If

                If cmb_Nr_SubComando.SelectedIndex = 0 Then Call Provider_Erro(frm_Principal.ErrorProvider, cmb_Nr_SubComando, EquipamentoVinculadoSAT.ValidarCampo(EquipamentoVinculadoSAT, "Nr_Subcomando"))
                ' ValueMember is "Id", so SelectedValue is the Implementados entry's Id. If
                ' nothing is selected, SelectedValue is Nothing and ToString throws, which ends in
                ' Trata_Erros with nothing saved.
                tipoEquipamento = Convert.ToInt32(cmb_Equipamentos.SelectedValue.ToString())
            Else
                ' MFe always uses equipment 2, the single entry CarregarEquipamentos adds for that
                ' model.
                tipoEquipamento = 2
            End If

            If Trim(txt_Codigo_Ativacao.Text) = "" Then Call Provider_Erro(frm_Principal.ErrorProvider, txt_Codigo_Ativacao, EquipamentoVinculadoSAT.ValidarCampo(EquipamentoVinculadoSAT, "Cd_Ativacao"))
            ' Index 0 of the state list counts as "not chosen". The same rule is used in
            ' cmb_Cd_UF_IBGE_Validating.
            If cmb_Cd_UF_IBGE.SelectedIndex = 0 Then Call Provider_Erro(frm_Principal.ErrorProvider, cmb_Cd_UF_IBGE, EquipamentoVinculadoSAT.ValidarCampo(EquipamentoVinculadoSAT, "Cd_UF_IBGE"))

            EquipamentoVinculadoSAT.Cd_Equipamento = tipoEquipamento

            ' CBool of the index: 0 gives False, 1 gives True, and -1 (no selection) also gives
            ' True, since any nonzero value converts to True.
            EquipamentoVinculadoSAT.Ativo = CBool(cmbAtivo.SelectedIndex)

            If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then

                ' MFe saves are blocked by any message already on the form's ErrorProvider. The
                ' SAT branch instead relies on the result of ValidarDados.
                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                    Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                    Exit Sub
                End If

                SATCFe.AtivacaoSAT.Gravar(EquipamentoVinculadoSAT, True)
            Else
                If Not EquipamentoVinculadoSAT.ValidarDados(EquipamentoVinculadoSAT) Then
                    Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                    Exit Sub
                End If

                SATCFe.AtivacaoSAT.Gravar(EquipamentoVinculadoSAT, False)
            End If

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' A label that is blank, non-numeric, or 0 or less means the record was just inserted.
            ' Its id is then read back as MAX(CD_ID) from TBL_SAT_ATIVACAO. A label of "15" keeps
            ' Cd_Id as loaded.
            If Not IsNumeric(lbl_Cod.Text) OrElse CDbl(lbl_Cod.Text) <= 0.0 Then

                EquipamentoVinculadoSAT.Cd_Id = Funcoes.retornarValorConsulta(Of Integer)("SELECT MAX(CD_ID) FROM TBL_SAT_ATIVACAO", 0, False)

            End If


            ' Shares the saved id with the rest of the program through the global
            ' Codigo_Pesquisado and shows it on screen.
            Codigo_Pesquisado = EquipamentoVinculadoSAT.Cd_Id

            lbl_Cod.Text = EquipamentoVinculadoSAT.Cd_Id

            If IsNothing(EquipamentoSAT) Then
                ' Created only while EquipamentoSAT is Nothing, so changing the equipment later
                ' does not replace an existing device object. CByte throws an OverflowException if
                ' Cd_Equipamento is outside 0 to 255.
                EquipamentoSAT = nMivorio.SATCFe.SAT.Factory(CType(CByte(EquipamentoVinculadoSAT.Cd_Equipamento), ListaDeEquipamentos), False)
            End If

            'Ativando/Registrando o Equipamento
            If Not Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                ' Runs after the save because AtivarEquipamento reloads the activation data from
                ' storage instead of using the form's values.
                AtivarEquipamento()
            End If

            ' Reloading returns the form to browse mode, and Controla_Botoes(4) then writes the
            ' change log from the two snapshots.
            Call Localizar()


            frm_Principal.st_Status.Text = "Pronto."

        Catch Erro As Exception

            ' ADO State 1 is an open recordset, so pending changes are cancelled only when there
            ' is something to cancel.
            If TbConfiguracao.State = 1 Then TbConfiguracao.CancelUpdate()

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    ''' <summary>
    ''' Loading_Inicia is paired with the Loading_Fim at the end of Controla_Botoes. An exception
    ''' before Controla_Botoes(4) leaves the remaining controls unfilled and the form in its earlier
    ''' mode.
    ''' </summary>
    Private Sub Localizar()

        Try

            Call Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()
            Call Loading_Inicia()


            ' The current model is handed in and the returned object replaces it. The values
            ' copied into the controls below come only from that returned object.
            EquipamentoVinculadoSAT = SATCFe.AtivacaoSAT.Localizar(EquipamentoVinculadoSAT)

            lbl_DtCadastro.Text = EquipamentoVinculadoSAT.Dt_Cadastro
            lbl_Usuario.Text = EquipamentoVinculadoSAT.Ds_Login
            lbl_UsuarioAt.Text = EquipamentoVinculadoSAT.Ds_LoginAt
            lbl_DtAtualizacao.Text = EquipamentoVinculadoSAT.Dt_Atualizacao
            lbl_Cod.Text = EquipamentoVinculadoSAT.Cd_Id
            ' Setting SelectedIndex raises SelectedIndexChanged, which resets the subcommand combo
            ' to index 1 or 0. That is why the stored subcommand must be applied after this line.
            cmb_Equipamentos.SelectedIndex = SetarIndiceNaListaDoComboBox(cmb_Equipamentos, EquipamentoSelecionado)
            ' The state and subcommand are stored as list positions, because their handlers save
            ' SelectedIndex. A stored value past the end of the list throws
            ' ArgumentOutOfRangeException, which is caught and stops the load here.
            cmb_Cd_UF_IBGE.SelectedIndex = Convert.ToInt32(EquipamentoVinculadoSAT.Cd_UF_IBGE)
            cmb_Nr_SubComando.SelectedIndex = Convert.ToInt32(EquipamentoVinculadoSAT.Nr_Subcomando)
            txt_Codigo_Ativacao.Text = EquipamentoVinculadoSAT.Cd_Ativacao
            txt_Ds_CSR.Text = EquipamentoVinculadoSAT.Ds_CSR
            ' FindString matches on the leading text of an item. An empty or unmatched layout
            ' gives -1, which clears the selection.
            cmb_Layout.SelectedIndex = cmb_Layout.FindString(Trim(EquipamentoVinculadoSAT.Layout))
            ' Convert.ToInt32 of a Boolean gives 0 or 1, mirroring the CBool(SelectedIndex) used
            ' in Gravar.
            cmbAtivo.SelectedIndex = Convert.ToInt32(EquipamentoVinculadoSAT.Ativo)


            If Not Me.ActiveControl Is Nothing Then txt_DescCampo = Me.ActiveControl.Text

            Call Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub


    ''' <summary>
    ''' Closes both recordsets only while open (State 1) and drops the references before Libera_Form
    ''' releases the form.
    ''' </summary>
    Private Sub frm_Cadastro_SAT_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try

            If TbConfiguracao.State = 1 Then TbConfiguracao.Close()
            TbConfiguracao = Nothing

            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            Call Libera_Form(Me)

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    ''' <summary>
    ''' Handles the function keys held in the Cd_ globals, only when Shift is not held. The toolbar
    ''' buttons reach these branches through SendKeys, so mouse and keyboard follow the same path.
    ''' Handled stays False in every branch, leaving the key available to other handlers.
    ''' </summary>
    Private Sub frm_Cadastro_SAT_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try

            ' The Novo, Excluir and Pesquisar keys trigger no action on this form.
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then

                e.Handled = False


            ElseIf e.KeyCode = Cd_Salvar And e.Shift = 0 Then

                e.Handled = False
                Call Gravar(0)


            ElseIf e.KeyCode = Cd_Editar And e.Shift = 0 Then

                e.Handled = False
                Call Alterar()


            ElseIf e.KeyCode = Cd_Excluir And e.Shift = 0 Then

                e.Handled = False


            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = 0 Then

                e.Handled = False

                Call Cancelar()


            ElseIf e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then

                e.Handled = False


            ElseIf e.KeyCode = Cd_Excluir And e.Shift = 0 Then

                e.Handled = False


            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = 0 Then

                e.Handled = False

                Call Cancelar()


            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then

                e.Handled = False
                ' Passes the table name and the query name so Informacao_Tabelas can describe this
                ' record's table.
                Call Informacao_Tabelas(Me, "TBL_SAT_ATIVACAO", "SEL_SAT_ATIVACAO")

            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then

                e.Handled = False
                ' Closing runs FormClosing, which may prompt to save or cancel the close.
                Me.Close()


            End If
            ''Fim da Ação do Toolbar

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub frm_Cadastro_SAT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Try

            ' Enter_Tab receives every key character typed on the form.
            Call Enter_Tab(Me, e)

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub

#Region "BARRA DE MENUS (TOOLBAR)"

    ''' <summary>
    ''' Each toolbar button converts its key code into the key name from Busca_Descricao_Tecla and
    ''' wraps it in braces, the SendKeys notation for a named key. The work is then done in the
    ''' KeyDown handler.
    ''' </summary>
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As EventArgs) Handles btn_Historico_Alteracoes.Click
    End Sub

#End Region

    ''' <summary>
    ''' For SAT, this loads the stored activation data for Codigo_Empresa and Codigo_Filial, binds
    ''' the implemented equipment list and selects the stored entry. For MFe, it adds one text item
    ''' and sets SelectedValue to 2, so EquipamentoSelecionado keeps its initial empty string.
    ''' </summary>
    Private Sub CarregarEquipamentos()
        Try

            If Not Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                EquipamentoVinculadoSAT = EquipamentoVinculadoSAT.CarregarDadosAtivacao(Codigo_Empresa, Codigo_Filial)

                ' FirstOrDefault returns Nothing when no implemented equipment has the stored Id.
                ' The lookup in SetarIndiceNaListaDoComboBox then throws on ToString and falls
                ' back to index 0.
                EquipamentoSelecionado = Equipamentos.Implementados.Where(Function(eq As EquipamentoAttribute) eq.Id = EquipamentoVinculadoSAT.Cd_Equipamento).FirstOrDefault()

                cmb_Equipamentos.DataSource = Equipamentos.Implementados
                cmb_Equipamentos.DisplayMember = "Equipamento"
                cmb_Equipamentos.ValueMember = "Id"

                ' Binding the DataSource has already raised SelectedIndexChanged. This assignment
                ' raises it again with the matched index, so Cd_Equipamento and the subcommand
                ' combo follow the final selection.
                cmb_Equipamentos.SelectedIndex = SetarIndiceNaListaDoComboBox(cmb_Equipamentos, EquipamentoSelecionado)
            Else
                'SAT ELGIN
                cmb_Equipamentos.Items.Add("2 - ELGIN - LINKER S@T")
                cmb_Equipamentos.SelectedValue = 2 'Linker S@T - ELGIN
            End If
        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    ''' <summary>
    ''' Returns the index of the first item whose text starts with Objeto's text, or 0 when none
    ''' matches. The Integer from FindString is held as text and compared with "-1". For example, a
    ''' match at position 3 gives "3" and then 3, while no match gives "-1" and then 0. A Nothing
    ''' Objeto throws, is reported, and also returns 0.
    ''' </summary>
    Private Function SetarIndiceNaListaDoComboBox(ByVal Controle As System.Windows.Forms.ComboBox, ByVal Objeto As Object) As Integer
        Dim indice As Integer = 0
        Dim posicao As String = String.Empty
        Try
            posicao = Controle.FindString(Objeto.ToString())
            indice = If(posicao.Equals("-1"), 0, Convert.ToInt32(posicao))
        Catch Erro As Exception
            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
        End Try
        Return indice
    End Function
    ''' <summary>
    ''' Binds the state list with Id as the value. Localizar later overrides the selection by index,
    ''' so the SelectedItem assignment here matters only until the first load.
    ''' </summary>
    Private Sub CarregarEstadosIBGE()

        Dim listaEstadosIBGE As New List(Of SATCFe.EstadosIBGE)

        Try

            listaEstadosIBGE = SATCFe.EstadosIBGE.CarregarEstadosIBGE()

            cmb_Cd_UF_IBGE.DataSource = listaEstadosIBGE
            cmb_Cd_UF_IBGE.DisplayMember = "Descricao"
            cmb_Cd_UF_IBGE.ValueMember = "Id"
            cmb_Cd_UF_IBGE.SelectedItem = EquipamentoVinculadoSAT.Cd_UF_IBGE

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    ''' <summary>
    ''' Index 0 of this list is the entry that Gravar and cmb_Nr_SubComando_Validating treat as "no
    ''' subcommand chosen".
    ''' </summary>
    Private Sub CarregarCertificados()

        Dim ListaCertificadosSAT As New List(Of SATCFe.CertificadosSAT)

        Try

            ListaCertificadosSAT = SATCFe.CertificadosSAT.CarregarCertificados()

            cmb_Nr_SubComando.DataSource = ListaCertificadosSAT
            cmb_Nr_SubComando.DisplayMember = "Descricao"
            cmb_Nr_SubComando.ValueMember = "Id"

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub


    ''' <summary>
    ''' Equipment is loaded first because it replaces EquipamentoVinculadoSAT, and
    ''' CarregarEstadosIBGE reads Cd_UF_IBGE from it. Each loader catches its own errors, so one
    ''' failure does not stop the next.
    ''' </summary>
    Private Sub CarregarDados()
        Try
            Call CarregarEquipamentos()
            Call CarregarEstadosIBGE()
            Call CarregarCertificados()


        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub

    ''' <summary>
    ''' The order matters: the combos are filled before Localizar selects by index, and permissions
    ''' are read before Localizar reaches Controla_Botoes, which reads TbPermissoes. The title
    ''' depends only on the printer model.
    ''' </summary>
    Private Sub frm_Cadastro_SAT_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim n_Tab_Scheme As nMivorio.TabOrder.TabOrderManager.TabScheme
        Dim tabs = New nMivorio.TabOrder.TabOrderManager(Me)
        Try

            n_Tab_Scheme = TabOrderManager.TabScheme.AcrossFirst

            tabs.SetTabOrder(n_Tab_Scheme)

            CarregarDados()

            If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                Me.Text = "Cadastro e Ativação MFe CF-e"
            Else
                Me.Text = "Cadastro e Ativação SAT CF-e"
            End If

            'Busca as permissões do usuário para o Formulário
            Call Get_Permissao_Usuario(TbPermissoes, Me)

            'Desabilita Botões da Toolbar
            Call Dicas_BarraMenu(Me, bar_Menu)

            'Ok
            Call Carrega_Imagens()
            'Ok
            Call Carrega_Configuracoes_Formulario(Me)
            'Ok
            Call Cria_TxtFoco(Me)


            'Ok
            TbConfiguracao.ActiveConnection = ConexaoBd.CnBanco
            ' A client-side cursor keeps the recordset's rows in local memory instead of on the
            ' server.
            TbConfiguracao.CursorLocation = Global.ADODB.CursorLocationEnum.adUseClient

            'Capturando a última pesquisa.
            Codigo_Pesquisado = EquipamentoVinculadoSAT.Cd_Id
            frm_Chamou_Local = frm_Nome

            Call Localizar()

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub

    ''' <summary>
    ''' Applies only to users with X_Alterar. A disabled Editar button means the form is in new or
    ''' edit mode, so the user is asked Yes, No or Cancel, with Cancel as the default. Cancel keeps
    ''' the form open, Yes runs Gravar, and No drops the edits, disposing the form when the MDI
    ''' parent is closing. Afterwards the close is refused while any error is still shown, so Yes
    ''' with a blank activation code leaves the form open on that error.
    ''' </summary>
    Private Sub frm_Cadastro_SAT_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Try

            If TbPermissoes.Fields("X_Alterar").Value = True Then

                frm_Principal.ErrorProvider.Clear()

                If btn_Editar.Enabled = False Then

                    Select Case MsgBox(Me.Text & " não salvo." & vbCr &
                                            "Salvar Registro?",
                                            vbQuestion + vbYesNoCancel + vbDefaultButton3, My.Application.Info.Title)

                        Case vbCancel

                            e.Cancel = True
                            Exit Sub

                        Case vbYes

                            Call Gravar(0)

                        Case vbNo

                            frm_Principal.ErrorProvider.Clear()

                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                ' Called only when the close comes from the MDI parent, which is
                                ' closing as well.
                                MyBase.Dispose()
                            End If

                    End Select

                End If

                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)

                If Not e.Cancel Then frm_Principal.ErrorProvider.Clear()

            End If

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub txt_Codigo_Ativacao_GotFocus(sender As Object, e As EventArgs) Handles txt_Codigo_Ativacao.GotFocus
        Call ComFocus(txt_Codigo_Ativacao, "Código de Ativação", 0)
    End Sub
    Private Sub txt_Codigo_Ativacao_LostFocus(sender As Object, e As EventArgs) Handles txt_Codigo_Ativacao.LostFocus
        Call SemFocus(txt_Codigo_Ativacao, 1)
    End Sub
    Private Sub txt_Codigo_Ativacao_Validating(sender As Object, e As CancelEventArgs) Handles txt_Codigo_Ativacao.Validating
        Try

            ' The text is copied into the model before validation. Gravar relies on this by moving
            ' focus away so this handler runs before the save.
            EquipamentoVinculadoSAT.Cd_Ativacao = txt_Codigo_Ativacao.Text

            ' Validating never sets e.Cancel, so focus always moves on. An empty code only leaves
            ' an ErrorProvider message, and an empty string clears it.
            If Trim(txt_Codigo_Ativacao.Text) = "" OrElse String.IsNullOrEmpty(txt_Codigo_Ativacao.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Codigo_Ativacao, EquipamentoVinculadoSAT.ValidarCampo(EquipamentoVinculadoSAT, "Cd_Ativacao"))
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Codigo_Ativacao, "")
            End If

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    ''' <summary>
    ''' Cd_Equipamento receives the list position here, not the entry's Id. Position 2 hides the
    ''' first item of the extra activations menu and locks the subcommand to index 1. Any other
    ''' position re-enables both and resets the subcommand to 0, which later validation treats as
    ''' missing. Changing the subcommand index raises its own handler and updates Nr_Subcomando. A
    ''' list with fewer than two subcommands makes the index 1 assignment throw, which is reported
    ''' by Trata_Erros.
    ''' </summary>
    Private Sub cmb_Equipamentos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Equipamentos.SelectedIndexChanged
        Try

            EquipamentoVinculadoSAT.Cd_Equipamento = cmb_Equipamentos.SelectedIndex

            If EquipamentoVinculadoSAT.Cd_Equipamento = 2 Then
                btn_Demais_Ativacoes_SAT.DropDownItems.Item(0).Enabled = False
                btn_Demais_Ativacoes_SAT.DropDownItems.Item(0).Visible = False
                cmb_Nr_SubComando.Enabled = False
                cmb_Nr_SubComando.SelectedIndex = 1
            Else
                btn_Demais_Ativacoes_SAT.DropDownItems.Item(0).Enabled = True
                btn_Demais_Ativacoes_SAT.DropDownItems.Item(0).Visible = True
                cmb_Nr_SubComando.Enabled = True
                cmb_Nr_SubComando.SelectedIndex = 0
            End If

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub cmb_Equipamentos_Validating(sender As Object, e As CancelEventArgs) Handles cmb_Equipamentos.Validating

        Try
            ' Position 0 counts as no equipment chosen and gets the ValidarCampo message. Any
            ' other position clears the error.
            If cmb_Equipamentos.SelectedIndex = 0 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, cmb_Equipamentos, EquipamentoVinculadoSAT.ValidarCampo(EquipamentoVinculadoSAT, "Cd_Equipamento"))
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, cmb_Equipamentos, "")
            End If

            EquipamentoVinculadoSAT.Cd_Equipamento = cmb_Equipamentos.SelectedIndex

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub AtivarEquipamento()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Ativando Equipamento SAT."
            Application.DoEvents()

            ' Builds a fresh AtivacaoSAT for the global company and branch and loads the stored
            ' data, replacing the shared model. Values typed but not yet saved are therefore not
            ' sent to the device.
            EquipamentoVinculadoSAT = New SATCFe.AtivacaoSAT(Codigo_Empresa, Codigo_Filial).CarregarDadosAtivacao(Codigo_Empresa, Codigo_Filial)

            ' The text returned by AtivarEquipamentoSAT is shown as it is in an information box.
            MsgBox(EquipamentoVinculadoSAT.AtivarEquipamentoSAT(), MsgBoxStyle.Information, My.Application.Info.Title)
            Loading_Fim()

            frm_Principal.st_Status.Text = "Pronto."
        Catch Erro As Exception
            Dim trace As New StackTrace(True)
            ' The second StackTrace reads the caught exception with file information. Frame 0's
            ' GetFileLineNumber returns 0 when no symbol file is available.
            trace = New StackTrace(Erro, True)

            Call Trata_Erros(Erro.Message & vbCrLf &
                                 "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name &
                                 vbCrLf & "Linha: " & trace.GetFrame(0).GetFileLineNumber().ToString(),
                                 Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub btn_Ativar_SAT_Click(sender As Object, e As EventArgs) Handles btn_Ativar_SAT.Click
        Try

            ' Activates from stored data without saving the form first.
            AtivarEquipamento()

        Catch Erro As Exception
            Dim trace As New StackTrace(True)
            trace = New StackTrace(Erro, True)

            Call Trata_Erros(Erro.Message & vbCrLf &
                                 "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name &
                                 vbCrLf & "Linha: " & trace.GetFrame(0).GetFileLineNumber().ToString(),
                                 Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    ''' <summary>
    ''' The CSR field is always shown read-only with a ButtonFace background, whatever mode
    ''' Controla_Botoes has set. Only its label stays enabled.
    ''' </summary>
    Private Sub ControlaCSR()
        Try

            label_Ds_CSR.Enabled = True
            txt_Ds_CSR.Enabled = False
            txt_Ds_CSR.BackColor = SystemColors.ButtonFace

        Catch Erro As Exception
            Dim trace As New StackTrace(True)
            trace = New StackTrace(Erro, True)

            Call Trata_Erros(Erro.Message & vbCrLf &
                                 "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name &
                                 vbCrLf & "Linha: " & trace.GetFrame(0).GetFileLineNumber().ToString(),
                                 Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub cmb_Nr_SubComando_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Nr_SubComando.SelectedIndexChanged
        Try

            ' Keeps Nr_Subcomando equal to the list position, including when the equipment handler
            ' changes the index in code.
            EquipamentoVinculadoSAT.Nr_Subcomando = cmb_Nr_SubComando.SelectedIndex

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub

    Private Sub cmb_Nr_SubComando_Validating(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Nr_SubComando.Validating
        Try

            ' Same rule as the equipment combo: position 0 is reported as missing, then the
            ' position is stored in the model.
            If cmb_Nr_SubComando.SelectedIndex = 0 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, cmb_Nr_SubComando, EquipamentoVinculadoSAT.ValidarCampo(EquipamentoVinculadoSAT, "Nr_Subcomando"))
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, cmb_Nr_SubComando, "")
            End If

            EquipamentoVinculadoSAT.Nr_Subcomando = cmb_Nr_SubComando.SelectedIndex

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub cmb_Cd_UF_IBGE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Cd_UF_IBGE.SelectedIndexChanged
        Try
            ' The state is stored as its list position, which Localizar later uses directly as
            ' SelectedIndex.
            EquipamentoVinculadoSAT.Cd_UF_IBGE = cmb_Cd_UF_IBGE.SelectedIndex

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub
    Private Sub cmb_Cd_UF_IBGE_Validating(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Cd_UF_IBGE.Validating

        Try

            If cmb_Cd_UF_IBGE.SelectedIndex = 0 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, cmb_Cd_UF_IBGE, EquipamentoVinculadoSAT.ValidarCampo(EquipamentoVinculadoSAT, "Cd_UF_IBGE"))
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, cmb_Cd_UF_IBGE, "")
            End If

            EquipamentoVinculadoSAT.Cd_UF_IBGE = cmb_Cd_UF_IBGE.SelectedIndex

        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub

        End Try
    End Sub

    Private Sub mnu_Enviar_Certificado_SAT_Click(sender As Object, e As EventArgs) Handles mnu_Enviar_Certificado_SAT.Click
        Try

            ' Opens the certificate form centred and not maximised. For MFe, HabilitarCamposSat
            ' hides this menu entry.
            Centra_Detalhamento_Sem_Maximizar(frm_Cadastro_Certificado_SATCFe, 1)
        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub
        End Try
    End Sub
    Private Sub mnu_Associar_Assinatura_SAT_Click(sender As Object, e As EventArgs) Handles mnu_Associar_Assinatura_SAT.Click
        Try

            Centra_Detalhamento_Sem_Maximizar(frm_AssociacaoACSAT, 1)
        Catch Erro As Exception

            Call Trata_Erros(Erro.Message & vbCrLf &
                                  "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name,
                                  Me.Name, Nothing)
            Exit Sub
        End Try
    End Sub

    Private Sub cmb_Layout_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles cmb_Layout.Validating
        ' Stores the selected item as it is. Localizar trims the stored text before searching the
        ' list.
        EquipamentoVinculadoSAT.Layout = cmb_Layout.SelectedItem
    End Sub


    ''' <summary>
    ''' The argument sets the enabled state of the equipment, subcommand, layout and CSR controls.
    ''' The certificate menu is hidden whatever the argument is.
    ''' </summary>
    Private Sub HabilitarCamposSat(impressoraSat As Boolean)
        cmb_Equipamentos.Enabled = impressoraSat
        cmb_Nr_SubComando.Enabled = impressoraSat
        cmb_Layout.Enabled = impressoraSat
        txt_Ds_CSR.Enabled = impressoraSat
        mnu_Enviar_Certificado_SAT.Visible = False
    End Sub
End Class

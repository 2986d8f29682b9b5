''' <summary>
''' Maintains POS terminal records in TBL_POS through a single-record form for creating, viewing,
''' editing and deleting a terminal with its name, serial, branch, merchant ID, request key, key and
''' contributor CNPJ. Toolbar buttons only replay their shortcut key through SendKeys, so every
''' action runs through the form's KeyDown dispatcher into Novo, Gravar, Localizar, Alterar, Excluir
''' or Cancelar. Controla_Botoes switches between new (1), edit (3) and view (4) modes and uses the
''' user's permission row in TbPermissoes to decide which buttons and fields are enabled. The
''' class-level tbPos recordset is shared: Localizar opens it on the loaded row, Gravar updates or
''' appends through it, and Novo(2) closes it. The shared txt_DescCampo value lets each Validating
''' handler skip a field whose text equals the recorded value.
''' </summary>
Public Class frmCadastroPOS
    Dim tbPos As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset
    Private Sub frmCadastroPOS_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Each branch acts only when Shift is not held, so Shift plus a command key falls
            ' through untouched. Novo(0) runs its own checks: it returns when btn_Novo is disabled
            ' and offers to save when a record is being entered or edited.
            If e.KeyCode = Cd_Novo And e.Shift = False Then
                e.Handled = False
                Novo(0)
            End If

            'VERIFICA SE COMANDO DEVE SER [SALVAR]
            If e.KeyCode = Cd_Salvar And e.Shift = False Then
                ' Saving by key needs the X_ALTERAR or X_INCLUIR permission. It is also only offered while
                ' btn_Editar is disabled, which Controla_Botoes does in new (1) and edit (3) mode.
                ' In view mode (4) the key does nothing.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Or TbPermissoes.Fields("X_INCLUIR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Gravar(0)
                            Exit Sub
                        End If
                        ' Answering No leaves the entered values in place and only clears the
                        ' error marks, so the user can keep editing.
                        frm_Principal.ErrorProvider.Clear()
                    End If
                End If
            End If

            'VERIFICA SE COMANDO DEVE SER [PESQUISAR]
            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                ' Search is refused while any field still shows an error mark. Localizar then
                ' loads whatever code Codigo_Pesquisado holds after the search form closes, and
                ' does nothing when it is 0.
                e.Handled = False
                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then Exit Sub
                frm_Nome = Me.Name
                Centra_Pesquisa(frm_PesqPadrao_Tres_Colunas, "frmCadastroPOS")
                Localizar()
                Exit Sub
            End If

            'VERIFICA SE COMANDO DEVE SER [EDITAR]
            If e.KeyCode = Cd_Editar And e.Shift = False Then
                ' Alterar and Excluir check their own button's Enabled state, so these keys obey
                ' the same permission and mode rules as the toolbar.
                e.Handled = False
                Alterar()
                Exit Sub
            End If

            'VERIFICA SE COMANDO DEVE SER [EXCLUIR]
            If e.KeyCode = Cd_Excluir And e.Shift = False Then
                e.Handled = False
                Excluir()
                Exit Sub
            End If

            'VERIFICA SE COMANDO DEVE SER [CANCELAR]
            If e.KeyCode = Cd_Cancelar And e.Shift = False Then
                e.Handled = False
                Cancelar()
                Exit Sub
            End If

            'VERIFICA SE COMANDO DEVE SER [AJUDA]
            If e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                ' Opens the table information screen for TBL_POS with this form as owner.
                Informacao_Tabelas(Me, "TBL_POS", "TBL_POS")
                Exit Sub
            End If

            'VERIFICA SE COMANDO DEVE SER [SAIR]
            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Close()
            End If
        Catch ex As System.Exception
            ' Any exception from a command is reported through Trata_Erros with the handler's name
            ' rather than propagating out of the key event.
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frmCadastroPOS_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            ' Permissions must be loaded first, because Novo and Controla_Botoes read the
            ' X_INCLUIR, X_ALTERAR and X_EXCLUIR fields of TbPermissoes.
            Get_Permissao_Usuario(TbPermissoes, Me)
            Dicas_BarraMenu(Me, bar_Menu)
            Me.Carrega_Imagens()
            Carrega_Configuracoes_Formulario(Me)
            Cria_TxtFoco(Me)

            ' tbPos must have its connection and client-side cursor (CursorLocation 3) set before
            ' any Open; the client cursor is what lets Localizar rely on RecordCount.
            tbPos.ActiveConnection = CnBanco
            tbPos.CursorLocation = 3
            ' Starts the form in new-record mode.
            Novo(0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    'NOME DO POS
    Private Sub txtNome_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNome.GotFocus
        ComFocus(txtNome, "Nome POS.", 0)
    End Sub
    Private Sub txtNome_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNome.LostFocus
        SemFocus(txtNome, 1)
    End Sub
    Private Sub txtNome_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNome.KeyPress
        ' Each keystroke is passed through Letras, which may replace the typed character before it
        ' reaches the box.
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txtNome_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtNome.Validating
        Try

            ' An unchanged value, equal to the one recorded in txt_DescCampo, is not revalidated.
            If txtNome.Text = txt_DescCampo Then Exit Sub
            ' A blank name (only spaces counts as blank) sets an error mark; any other text clears
            ' it. Gravar later refuses to save while any mark remains.
            If Trim(txtNome.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txtNome, "O Nome do POS é Obrigatório.")

            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txtNome, "")

            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    'SÉRIE DO POS
    Private Sub txtSerie_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSerie.GotFocus
        ComFocus(txtSerie, "Série POS.", 0)
    End Sub
    Private Sub txtSerie_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSerie.LostFocus
        SemFocus(txtSerie, 1)
    End Sub
    Private Sub txtSerie_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSerie.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txtSerie_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSerie.Validating
        Try
            ' Same rule as the name: blank serial sets the error mark, anything else clears it.
            ' Uniqueness of the serial is checked only in Gravar.
            If txtSerie.Text = txt_DescCampo Then Exit Sub
            If Trim(txtSerie.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txtSerie, "Série do POS é Obrigatório.")

            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txtSerie, "")

            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    'COMANDOS DO MENU
    Private Sub btn_Novo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Novo.Click
        ' Every toolbar button below works the same way: it looks up the description of its
        ' command key and sends it in braces via SendKeys, so the form's KeyDown handler does the
        ' real work and keyboard and mouse share one path.
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Editar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Excluir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Excluir.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click

        Try
            ' frm_Chamou records this form as the caller before the search key is replayed.
            frm_Chamou = Me.Name
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Salvar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    'FILIAL
    Private Sub txtFilial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilial.GotFocus
        ComFocus(txtFilial, "Código da Filial.", 0)
    End Sub
    Private Sub txtFilial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilial.LostFocus
        SemFocus(txtFilial, 1)
    End Sub
    Private Sub txtFilial_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFilial.KeyPress
        ' The character is converted to its code, filtered by Numeros and converted back, so the
        ' box accepts only what Numeros lets through.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txtFilial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFilial.KeyDown
        Try
            ' The Cd_Campo_Pesq key opens the branch lookup, exactly as clicking btn_Filial does.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Filial_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txtFilial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFilial.Validating
        Try

            ' Emptiness is checked before the txt_DescCampo shortcut, so an empty branch is always
            ' flagged even if the recorded value is also empty.
            If txtFilial.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txtFilial, "Código da Filial é Obrigatório.")
                Exit Sub
            End If

            If txtFilial.Text = txt_DescCampo Then Exit Sub

            ' A numeric code is looked up in TBL_EMPRESAS_FILIAIS for the current company
            ' (Codigo_Empresa). For example, typing 3 finds the row with CD_FILIAL 3 of that
            ' company and shows its DS_FILIAL in lbl_Filial.
            If IsNumeric(txtFilial.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()

                ' A short-lived recordset is used so the shared tbPos, which may hold the record
                ' being edited, is not disturbed.
                Dim TbFilial2 As New ADODB.Recordset
                Dim Sql As String

                With TbFilial2
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3

                    Sql = "SELECT DS_FILIAL" _
                        & " FROM DBO.TBL_EMPRESAS_FILIAIS" _
                        & " WHERE CD_FILIAL = " & txtFilial.Text _
                        & " AND CD_EMPRESA = " & Codigo_Empresa
                    Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbFilial2, Sql)
                    Sql = ""

                    ' When no branch matches, e.Cancel keeps focus in the box until a valid code
                    ' is entered; the label is left as it was.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txtFilial, "Nenhuma Filial com este Código")
                        e.Cancel = True
                    Else
                        lbl_Filial.Text = .Fields("DS_FILIAL").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txtFilial, "")

                    End If
                    .Close()
                End With
                TbFilial2 = Nothing
            Else
                ' Non-numeric text clears the branch name and marks the field as required, but
                ' does not cancel focus change.
                lbl_Filial.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txtFilial, "Código da Filial é Obrigatório.")

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub btn_Filial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Filial.Click
        Try
            ' txt_DescCampo is set to the current code so that when focus returns,
            ' txtFilial_Validating skips revalidating an unchanged code.
            frm_Nome = Me.Name
            txt_DescCampo = txtFilial.Text
            Centra_Pesquisa(frm_PesqFilial, "frm_Filial")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    'MERCHANTID
    Private Sub txtMerchantID_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMerchantID.GotFocus
        ComFocus(txtMerchantID, "MerchantID POS.", 0)
    End Sub
    Private Sub txtMerchantID_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMerchantID.LostFocus
        SemFocus(txtMerchantID, 1)
    End Sub
    Private Sub txtMerchantID_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMerchantID.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txtMerchantID_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMerchantID.Validating
        Try
            ' No rule is enforced for this field beyond the unchanged-value shortcut; Gravar saves
            ' it as typed, even when empty.
            If txtMerchantID.Text = txt_DescCampo Then Exit Sub
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ' TXT Requisicao
    Private Sub txtRequisicao_GotFocus(sender As System.Object, e As System.EventArgs) Handles txtRequisicao.GotFocus
        ' The hint and formatting are applied to txtMerchantID, not to txtRequisicao itself.
        ComFocus(txtMerchantID, "Requisicao POS.", 0)
    End Sub
    Private Sub txtRequisicao_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRequisicao.LostFocus
        SemFocus(txtRequisicao, 1)
    End Sub
    Private Sub txtRequisicao_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRequisicao.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txtRequisicao_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRequisicao.Validating
        Try
            ' Controla_Botoes always disables this box; its value comes from the GUID created in
            ' new mode or from the loaded record.
            If txtRequisicao.Text = txt_DescCampo Then Exit Sub
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ' TXT Chave
    Private Sub txtChave_GotFocus(sender As System.Object, e As System.EventArgs) Handles txtChave.GotFocus
        ComFocus(txtChave, "Chave POS.", 0)
    End Sub
    Private Sub txtChave_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtChave.LostFocus
        SemFocus(txtChave, 1)
    End Sub
    Private Sub txtChave_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtChave.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txtChave_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtChave.Validating
        Try
            ' The box is always disabled by Controla_Botoes, so its value comes only from the code
            ' or from the loaded record.
            If txtChave.Text = txt_DescCampo Then Exit Sub
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ' TXT CNPJ Contribuinte
    Private Sub txtCnpjContribuinte_GotFocus(sender As System.Object, e As System.EventArgs) Handles txtCnpjContribuinte.GotFocus
        ComFocus(txtCnpjContribuinte, "CNPJ Contribuinte.", 0)
    End Sub
    Private Sub txtCnpjContribuinte_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCnpjContribuinte.LostFocus
        SemFocus(txtCnpjContribuinte, 1)
    End Sub
    Private Sub txtCnpjContribuinte_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCnpjContribuinte.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txtCnpjContribuinte_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCnpjContribuinte.Validating
        Try
            ' Saved as typed; no format or check-digit check is made here.
            If txtCnpjContribuinte.Text = txt_DescCampo Then Exit Sub
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    'DEMAIS ROTINAS
    Private Sub Carrega_Imagens()
        Try
            ' Images are taken by fixed position from the main form's list; index 4 is not used by
            ' any button here, so reordering that list changes these icons.
            bar_Menu.ImageList = frm_Principal.img_Menus
            btn_Novo.Image = frm_Principal.img_Menus.Images.Item(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images.Item(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images.Item(2)
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            btn_Salvar.Image = frm_Principal.img_Menus.Images.Item(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images.Item(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Comando selects the mode: 1 = new, 3 = edit, 4 = view; any other value changes no buttons
    ''' and only applies the tail after Aqui.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()
            ' A user with none of the three permissions gets the read-only layout whatever the
            ' mode, and the Select is skipped.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Call Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
                GoTo Aqui
            End If
            Select Case Comando
                Case 1
                    If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                        Call Habilita_Campo(1, Me)
                        btn_Salvar.Enabled = True
                        ' btn_Excluir is set here but forced back to False a few lines below, so
                        ' in new mode delete is always disabled.
                        btn_Excluir.Enabled = True
                    Else
                        Call Habilita_Campo(2, Me)
                        btn_Salvar.Enabled = False
                        btn_Excluir.Enabled = False
                    End If
                    btn_Novo.Enabled = False
                    btn_Editar.Enabled = False
                    btn_Cancelar.Enabled = True
                    btn_Excluir.Enabled = False
                    ' New mode takes its code from Busca_MaxItem over CD_ID; Gravar appends a row
                    ' when no row with that code exists yet.
                    txt_Codigo.Text = Busca_MaxItem("CD_ID", "TBL_POS", "")
                    frm_Principal.ErrorProvider.Clear()
                    ' Each new record gets a fresh GUID as its request key, shown in the
                    ' always-disabled txtRequisicao.
                    txtRequisicao.Text = Guid.NewGuid().ToString()
                Case 3
                    ' Without X_ALTERAR, edit mode changes no button or field state, so the form
                    ' stays as it was in view mode.
                    If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                        Call Habilita_Campo(1, Me)
                        btn_Salvar.Enabled = True
                        btn_Editar.Enabled = False
                        btn_Excluir.Enabled = True

                        If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                            btn_Excluir.Enabled = True
                        Else
                            btn_Excluir.Enabled = False
                        End If

                        btn_Cancelar.Enabled = True
                    End If
                Case 4
                    ' View mode disables input and enables only Novo and Editar, each according to
                    ' its permission.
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
            End Select
Aqui:
            ' These three boxes are disabled in every mode, after Habilita_Campo, so the user can
            ' never type into them.
            txt_Codigo.Enabled = False
            txtRequisicao.Enabled = False
            txtChave.Enabled = False
            ' The key field is reset only in new mode; view and edit keep the key loaded from the
            ' record.
            If Comando = 1 Then txtChave.Text = "00000000-0000-0000-0000-000000000000"

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Cancelar()
        Try
            ' A numeric code reloads that row from the database, discarding unsaved edits; if no
            ' row has the code, Localizar only refills txt_Codigo with the next code. Otherwise
            ' the form is cleared back to new mode.
            If IsNumeric(txt_Codigo.Text) Then
                Codigo_Pesquisado = txt_Codigo.Text
                Localizar()

            Else
                Type_Cast(Me)
                Controla_Botoes(1)

            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Excluir()
        Try
            ' Delete is allowed only while btn_Excluir is enabled, which Controla_Botoes grants
            ' only in edit mode with X_EXCLUIR.
            If btn_Excluir.Enabled = False Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()

            ' A numeric code deletes that TBL_POS row after confirmation; otherwise the question
            ' is whether to abandon the entry. Answering No in either case leaves the form
            ' untouched.
            If IsNumeric(txt_Codigo.Text) Then 'DELETANDO UM CADASTRO

                If MsgBox("Confirma Exclusão do POS : " & txtNome.Text & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
                Call Loading_Inicia()
                Call Deleta_Dados("TBL_POS", "(CD_ID = " & txt_Codigo.Text & ")")

            Else
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

            End If

            ' Novo(2) closes tbPos and returns the form to new mode, so no stale row is kept after
            ' a delete or cancel.
            Novo(2)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Alterar()
        Try
            ' Edit mode can be entered only when btn_Editar is enabled, meaning view mode with
            ' X_ALTERAR.
            If btn_Editar.Enabled = False Then Exit Sub
            Controla_Botoes(3)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Novo(ByVal Comando As Byte)
        Try

            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            ' Comando 0 is the interactive path: it respects btn_Novo and, when btn_Editar is
            ' disabled (new or edit mode), offers to save the current entry first.
            If Comando = 0 Then
                If btn_Novo.Enabled = False Then Exit Sub
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then Gravar(0)

                End If
            End If

            ' Comando 2 closes tbPos so the next Gravar opens a fresh recordset and appends
            ' instead of reusing the previous row.
            If Comando = 2 Then
                If tbPos.State = 1 Then tbPos.Close()
            End If

            Type_Cast(Me)
            Controla_Botoes(1)

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Gravar(ByVal Comando As Byte)

        Try

            ' Saving is possible only while btn_Salvar is enabled. The Tab keystroke moves focus
            ' off the current field.
            If btn_Salvar.Enabled = False Then Exit Sub
            SendKeys.Send("{TAB}")

            ' Counts other rows that already use this serial, excluding the record's own CD_ID;
            ' single quotes are doubled for the SQL literal. Editing row 5 with serial AB ignores
            ' row 5 itself, so only a different row with AB blocks the save.
            If retornarValorConsulta(Of Integer)($"SELECT COUNT(CD_ID) FROM TBL_POS WHERE DS_SERIE = '{txtSerie.Text.Replace("'", "''")}' AND CD_ID <> {Val(txt_Codigo.Text)}", 0, False) > 0 Then
                MsgBox("Já existe um POS com o serial informado!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            ' Name and serial are rechecked here, since their Validating handlers may not have run
            ' for untouched fields.
            If Trim(txtNome.Text) = "" Then Call Provider_Erro(frm_Principal.ErrorProvider, txtNome, "Nome POS é Obrigatório.")
            If Trim(txtSerie.Text) = "" Then Call Provider_Erro(frm_Principal.ErrorProvider, txtSerie, "Série é Obrigatório.")

            ' Any remaining error mark, from these checks or from earlier field validation such as
            ' an unknown branch, stops the save and moves focus to a faulty field.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            ' In new mode tbPos is closed, so an editable pessimistic recordset filtered on CD_ID
            ' = 0 is opened to give AddNew the table's columns. In view or edit mode it is already
            ' open on the loaded row.
            If tbPos.State = 0 Then
                Dim sql As String
                sql = "SELECT * FROM DBO.TBL_POS WHERE (CD_ID = 0)"
                tbPos.Open(sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                sql = ""
            End If

            ' Whether to append is decided by the database, not by the mode: a code with no row
            ' appends, and only then are creator and creation date set. Otherwise the current row
            ' of tbPos is overwritten.
            If retornarValorConsulta(Of Integer)($"SELECT COUNT(CD_ID) FROM TBL_POS WHERE CD_ID = {txt_Codigo.Text}", 0, False) = 0 Then
                tbPos.AddNew()
                tbPos.Fields("CD_USUARIO").Value = Codigo_Usuario
                tbPos.Fields("DT_CADASTRO").Value = Busca_DataHora_Servidor(4)
            End If

            tbPos.Fields("DS_NOME").Value = txtNome.Text
            ' CD_FILIAL is assigned twice; the value from txtFilial, written afterwards, is the
            ' one stored.
            tbPos.Fields("CD_FILIAL").Value = Codigo_Filial
            tbPos.Fields("DS_SERIE").Value = txtSerie.Text
            tbPos.Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
            tbPos.Fields("CD_FILIAL").Value = txtFilial.Text
            tbPos.Fields("DS_MERCHANTID").Value = txtMerchantID.Text
            tbPos.Fields("DS_CHAVE_REQUISICAO").Value = txtRequisicao.Text
            tbPos.Fields("DS_CHAVE").Value = txtChave.Text
            tbPos.Fields("DS_CNPJCONTRIBUINTE").Value = txtCnpjContribuinte.Text
            tbPos.Update()

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."
            ' Reloading the saved code through Localizar refreshes every field from the database
            ' and switches the form to view mode.
            Codigo_Pesquisado = txt_Codigo.Text
            Localizar()
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' On failure, pending changes in an open tbPos are cancelled so a half-filled row is
            ' not left for a later Update.
            If tbPos.State = 1 Then tbPos.CancelUpdate()
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub Localizar()
        Try
            ' Codigo_Pesquisado is the shared input; 0 means nothing to load. It is reset to 0
            ' right after the query so a later call does not reload the same row by accident.
            If Codigo_Pesquisado = 0 Then Exit Sub
            Type_Cast(Me)
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            With tbPos
                ' The shared recordset is closed and reopened on the requested row, editable with
                ' pessimistic locking so Gravar can update it in place.
                If tbPos.State = 1 Then .Close()
                Dim Sql As String = "SELECT * FROM DBO.TBL_POS WHERE (CD_ID = " & Codigo_Pesquisado & ")"
                tbPos.Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                Codigo_Pesquisado = 0
                Sql = ""

                ' When no row matches, only the next code is filled in and the method returns
                ' early, without switching to view mode.
                If tbPos.RecordCount <= 0 Then
                    txt_Codigo.Text = Busca_MaxItem("CD_ID", "TBL_POS", "")
                    Exit Sub
                Else
                    If IsNumeric(.Fields("CD_ID").Value) Then txt_Codigo.Text = .Fields("CD_ID").Value

                    ' Null columns are skipped, so those boxes keep whatever Type_Cast left in
                    ' them.
                    If Not IsDBNull(tbPos.Fields("DS_NOME").Value) Then txtNome.Text = tbPos.Fields("DS_NOME").Value
                    If Not IsDBNull(tbPos.Fields("DS_SERIE").Value) Then txtSerie.Text = tbPos.Fields("DS_SERIE").Value

                    If Not IsDBNull(tbPos.Fields("CD_FILIAL").Value) Then
                        txtFilial.Text = tbPos.Fields("CD_FILIAL").Value
                        ' The branch name is looked up separately for the current company, since
                        ' TBL_POS stores only the branch code.
                        lbl_Filial.Text = retornarValorConsulta(Of String)($"SELECT DS_FILIAL FROM TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = {txtFilial.Text} AND CD_EMPRESA = {Codigo_Empresa}", Nothing, False)
                    End If

                    If Not IsDBNull(tbPos.Fields("DS_MERCHANTID").Value) Then
                        txtMerchantID.Text = tbPos.Fields("DS_MERCHANTID").Value
                    End If

                    If Not IsDBNull(tbPos.Fields("DS_CHAVE_REQUISICAO").Value) Then
                        txtRequisicao.Text = tbPos.Fields("DS_CHAVE_REQUISICAO").Value
                    End If

                    If Not IsDBNull(tbPos.Fields("DS_CHAVE").Value) Then
                        txtChave.Text = tbPos.Fields("DS_CHAVE").Value
                    End If

                    If Not IsDBNull(tbPos.Fields("DS_CNPJCONTRIBUINTE").Value) Then
                        txtCnpjContribuinte.Text = tbPos.Fields("DS_CNPJCONTRIBUINTE").Value
                    End If

                End If

            End With

            ' Records the focused control's text so its Validating handler treats that value as
            ' unchanged and skips revalidating it.
            If Me.ActiveControl Is Nothing = False Then txt_DescCampo = Me.ActiveControl.Text
            Controla_Botoes(4)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

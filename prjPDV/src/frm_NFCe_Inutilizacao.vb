' Captures a range of NFC-e numbers to void ("inutilização"), saves it to TBL_NFCE_INUTILIZADAS,
' reads it back through the SEL_NFCE_INUTILIZADAS view, and passes the saved code to
' nfe.XML_NFCe_Inutilizacao along with a service object. Load opens the user's permission row into
' TbPermissoes. Every later button-state change in Controla_Botoes reads that row, and Novo(0)
' then prepares a blank record. Gravar validates the fields, inserts or updates through
' TbInutilizacao, picks up the identity code, and calls Localizar, which reloads the row and
' switches the buttons to browse state. Toolbar buttons do not act directly: they send the
' configured shortcut key with SendKeys, so all actions are dispatched from the form's KeyDown
' handler. State passes between screens through the globals Codigo_Pesquisado, frm_Nome,
' frm_Chamou and txt_DescCampo.
Imports System.ComponentModel
Imports System.Reflection
Imports ADODB
Imports nMivorio_NFe

Public Class frm_NFCe_Inutilizacao

    ''' <summary>
    ''' Holds the record being edited. Gravar opens it on the base table when it is closed;
    ''' Localizar reopens it on the view. When Localizar has loaded a row, Gravar's update goes
    ''' through that same open recordset. FormClosed closes it.
    ''' </summary>
    Dim TbInutilizacao As New ADODB.Recordset
    ''' <summary>
    ''' Permission row for this form and the current user, opened once by Get_Permissao_User.
    ''' Controla_Botoes and Relatorio read its X_INCLUIR, X_EXCLUIR and X_ALTERAR flags, so it must
    ''' be open before either runs.
    ''' </summary>
    Dim TbPermissoes As New ADODB.Recordset

    ''' <summary>
    ''' Loads the permission row and marks the window title as read-only when the user may neither
    ''' include, delete nor alter on this form.
    ''' </summary>
    Private Function Get_Permissao_User() As Byte

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            Application.DoEvents()

            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Filtering on the form's own Name lets one permissions view serve every screen; only
            ' the row for this form and the logged-in user is wanted.
            Dim SQL As String = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
            Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, [Name], TbPermissoes, SQL)
            SQL = String.Empty
            ' If no row matches, reading fields at EOF raises an ADO error, which the Catch passes
            ' to Trata_Erros, and the title is left unchanged.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Text = Text & " - SOMENTE LEITURA"
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Assigns toolbar images by fixed position in the main form's shared image list, so these
    ''' indexes must follow that list's order.
    ''' </summary>
    Private Sub Carrega_Imagens()

        Try

            bar_Menu.ImageList = frm_Principal.img_Menus
            btn_Novo.Image = frm_Principal.img_Menus.Images.Item(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images.Item(1)
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images.Item(4)
            btn_Inutilizar.Image = frm_Principal.img_Menus.Images.Item(20)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images.Item(96)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Sets field and button state for a mode: 1 is a new record, 3 is editing the loaded record, 4
    ''' is browsing a loaded record. With no insert, delete or alter rights, the read-only branch
    ''' runs whatever the mode. Any other Comando value changes nothing.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()

            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Inutilizar.Enabled = False
                btn_Editar.Enabled = False
            Else

                Select Case Comando
                    Case 1

                        ' Entry and the save/void button are opened only with insert rights. Novo
                        ' and Editar stay off while a new record is being composed.
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Habilita_Campo(1, Me)
                            btn_Inutilizar.Enabled = True
                        Else
                            Habilita_Campo(2, Me)
                            btn_Inutilizar.Enabled = False
                        End If

                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False

                        ' Throwaway arguments for calling the Validating handler directly;
                        ' whatever Cancel it sets is ignored here.
                        Dim e As New CancelEventArgs

                        frm_Principal.st_Status.Text = "Buscando dados da Filial."
                        Application.DoEvents()

                        ' ed_Filial_Validating exits early when the text equals txt_DescCampo.
                        ' Clearing it first forces the lookup, so lbl_Filial is filled for the
                        ' logged-in branch. For example, if a search had left "1" there and branch
                        ' 1 is set, the lookup would otherwise be skipped.
                        txt_DescCampo = ""
                        ed_Filial.Text = Codigo_Filial
                        ed_Filial_Validating(Me, e)

                        ' Cleared again so the value set above does not suppress a later
                        ' validation of the same text.
                        txt_DescCampo = ""

                        ed_Modelo.Text = "65"

                        ' Drops any messages raised while filling the defaults, so a fresh form
                        ' shows no errors.
                        frm_Principal.ErrorProvider.Clear()

                    Case 3
                        ' Without alter rights this mode changes nothing and the screen stays in
                        ' its browse state.
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Habilita_Campo(1, Me)
                            btn_Inutilizar.Enabled = True
                            btn_Editar.Enabled = False
                        End If
                    Case 4
                        ' Browse state: fields are locked and Novo and Editar follow the insert
                        ' and alter rights.
                        Habilita_Campo(2, Me)

                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            btn_Novo.Enabled = True
                        Else
                            btn_Novo.Enabled = False
                        End If

                        btn_Inutilizar.Enabled = False

                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            btn_Editar.Enabled = True
                        Else
                            btn_Editar.Enabled = False
                        End If

                        ' The protocol check is applied last and overrides the rights above. With
                        ' no protocol yet, Editar and Inutilizar are enabled even when X_ALTERAR
                        ' is False. Once a protocol is stored, both are disabled and the record
                        ' can no longer be changed or resent.
                        If Trim(ed_Protocolo.Text) = "" Then
                            btn_Editar.Enabled = True
                            btn_Inutilizar.Enabled = True
                        Else
                            btn_Editar.Enabled = False
                            btn_Inutilizar.Enabled = False
                        End If

                        frm_Principal.ErrorProvider.Clear()
                End Select
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Prints the current record, first making sure it is saved, because the report is filtered by
    ''' its code.
    ''' </summary>
    Private Sub Relatorio()

        Try

            ' An unsaved record is saved first. If Gravar stops on validation, lbl_Cod is still
            ' not numeric and printing is abandoned.
            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    ' 36 is Yes/No buttons (4) plus the question icon (32). Users without alter
                    ' rights are not offered a save.
                    If MsgBox("Salvar Registro?", 36, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Gravar(0)
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
            ' Limits the report to the current record's CD_INUTILIZACAO before Centra_Relatorio is
            ' called.
            Ds_Formula_Relatorio = "{SEL_NFCE_INUTILIZADAS.CD_INUTILIZACAO} = " & lbl_Cod.Text
            Centra_Relatorio("rel_NFCE_Inutilizacao.lay", "INUTILIZAÇÃO NFC-e.", "Relatório de NFC-e Inutilizada", False, 0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Enters edit mode for the loaded record.
    ''' </summary>
    Private Sub Alterar()

            Try

                ' The shortcut key reaches this method even when the button is disabled, so this
                ' check keeps the key from bypassing the button state.
                If Not btn_Editar.Enabled Then Exit Sub

                Controla_Botoes(3)

                If txt_Ano.Enabled Then txt_Ano.Focus()

                frm_Principal.st_Status.Text = "Pronto."

            Catch ex As Exception
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
            End Try

    End Sub

    ''' <summary>
    ''' Validates the fields and inserts or updates the record. Then it reloads the record through
    ''' Localizar so labels, dates and buttons reflect what is stored.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)

        Try

            ' Every save path (the Inutilizar button, Relatorio and Novo) passes through this
            ' guard, so nothing is saved while the button is disabled, for example in read-only or
            ' browse mode.
            If Not btn_Inutilizar.Enabled Then Exit Sub

            ' Queues a Tab so the field being typed in loses focus and its own Validating handler
            ' runs. The DoEvents below lets that key be processed before the checks.
            SendKeys.Send("{TAB}")

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            ' Branch and year must be numeric; the remaining fields only need to be non-blank.
            ' Each failure leaves a message on the shared ErrorProvider.
            If Not IsNumeric(ed_Filial.Text) Then Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Código da Filial é Obrigatório.")
            If Not IsNumeric(txt_Ano.Text) Then Provider_Erro(frm_Principal.ErrorProvider, txt_Ano, "Ano é Obrigatório.")
            If Trim(txt_NrInicial.Text) = "" Then Provider_Erro(frm_Principal.ErrorProvider, txt_NrInicial, "Documento Inicial é Obrigatório.")
            If Trim(txt_NrFinal.Text) = "" Then Provider_Erro(frm_Principal.ErrorProvider, txt_NrFinal, "Documento Final é Obrigatório.")
            If Trim(txt_Serie.Text) = "" Then Provider_Erro(frm_Principal.ErrorProvider, txt_Serie, "Série é Obrigatório.")
            If Trim(txt_Justificativa.Text) = "" Then Provider_Erro(frm_Principal.ErrorProvider, txt_Justificativa, "Justificativa é Obrigatório.")

            ' Save is refused while Verifica_ErrorProvider reports errors for this form, whether
            ' they came from the checks above or from a field's Validating handler. Focus is moved
            ' to the failing control.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            Loading_Inicia()
            With TbInutilizacao
                Dim SQL As String = ""
                ' A closed recordset is opened on the base table filtered to code 0, which gives
                ' an updatable column layout for AddNew.
                If .State = ADODB.ObjectStateEnum.adStateClosed Then
                    SQL = "SELECT CD_INUTILIZACAO, CD_USUARIO, CD_USUARIOAT, CD_EMPRESA, CD_FILIAL, DS_JUSTIFICATIVA, DS_MODELO, DS_SERIE, NR_ANO, NR_PROTOCOLO, NR_INICIAL, NR_FINAL, DT_CADASTRO, DT_ATUALIZACAO FROM DBO.TBL_NFCE_INUTILIZADAS WHERE (CD_INUTILIZACAO = 0)"
                    .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    SQL = String.Empty
                End If
                ' With no numeric code the record is new: AddNew is called and the creator is set
                ' once. The fields below are written on both insert and update.
                If Not IsNumeric(lbl_Cod.Text) Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                End If
                ' Control texts are assigned directly and ADO converts them to the column types on
                ' update.
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_FILIAL").Value = ed_Filial.Text
                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                .Fields("DS_MODELO").Value = ed_Modelo.Text
                .Fields("DS_SERIE").Value = txt_Serie.Text
                .Fields("NR_ANO").Value = txt_Ano.Text
                .Fields("NR_INICIAL").Value = txt_NrInicial.Text
                .Fields("NR_FINAL").Value = txt_NrFinal.Text
                .Fields("DS_JUSTIFICATIVA").Value = txt_Justificativa.Text
                ' The timestamp comes from the server clock rather than the workstation.
                ' DT_CADASTRO is not written here.
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                .Update()
            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' Every call to Gravar passes 0, so the buttons always switch to browse state after a
            ' save.
            If Comando = 0 Then Controla_Botoes(4)

            ' The identity is fetched only after Update has inserted the row. Localizar then
            ' reopens the record from the view, replacing the base-table recordset.
            If Not IsNumeric(lbl_Cod.Text) Then
                lbl_Cod.Text = Busca_Identity("TBL_NFCE_INUTILIZADAS")
            End If

            Codigo_Pesquisado = lbl_Cod.Text
            Localizar()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Discards pending field changes so a failed save does not leave a half-edited row in
            ' the shared recordset for the next Gravar.
            TbInutilizacao.CancelUpdate()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the range, then passes its code to the NFC-e voiding routine.
    ''' </summary>
    Private Sub btn_Inutilizar_Click(sender As Object, e As EventArgs) Handles btn_Inutilizar.Click

        Try

            Gravar(0)
            ' Gravar may stop on validation or on its button guard; without a saved code there is
            ' nothing to send.
            If Not IsNumeric(lbl_Cod.Text) Then
                MsgBox("DADOS NÃO ESTÃO SALVOS!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            Dim nfe_Xml As New nfe
            Dim nfe_Servico As New nMivorio_NFe.nMivorio_NFe
            nfe_Xml.XML_NFCe_Inutilizacao(nfe_Servico, lbl_Cod.Text)

            ' Only on success is the record reloaded. A protocol stored by the service then makes
            ' Controla_Botoes(4) disable Editar and Inutilizar.
            If nfe_Servico.Util.Validacoes.Sucesso_Solicitacao Then
                Codigo_Pesquisado = lbl_Cod.Text
                Localizar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the record whose code is in Codigo_Pesquisado into the controls and switches to browse
    ''' state. A code of 0 means nothing to load.
    ''' </summary>
    Private Sub Localizar()

        Try

            If Codigo_Pesquisado = 0 Then Exit Sub

            Type_Cast(Me)
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            Loading_Inicia()
            With TbInutilizacao
                Dim SQL As String = ""
                ' Any open recordset, from a base-table save or an earlier load, is closed so it
                ' can be reopened on the view with login and branch names.
                If .State = ADODB.ObjectStateEnum.adStateOpen Then
                    .Close()
                End If

                SQL = "SELECT CD_INUTILIZACAO, CD_USUARIO, DS_LOGIN, CD_USUARIOAT, DS_LOGINAT, CD_EMPRESA, CD_FILIAL, DS_FILIAL, DS_JUSTIFICATIVA, DS_MODELO, DS_SERIE, NR_ANO, NR_PROTOCOLO, NR_INICIAL, NR_FINAL, DT_CADASTRO, DT_ATUALIZACAO FROM DBO.SEL_NFCE_INUTILIZADAS WHERE (CD_INUTILIZACAO = " & Codigo_Pesquisado & ")"
                .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                ' Reset right after the query so a stale code is not reloaded by a later call.
                Codigo_Pesquisado = 0
                SQL = String.Empty
                ' With no matching row the controls and buttons keep their previous state.
                If .RecordCount <= 0 Then
                    Loading_Fim()
                    Exit Sub
                End If

                ' Numeric and date columns are copied only when valid, so a NULL leaves the
                ' control's previous text. Series, justification and protocol are blanked on NULL;
                ' the model is not.
                If IsNumeric(.Fields("CD_INUTILIZACAO").Value) Then
                    lbl_Cod.Text = .Fields("CD_INUTILIZACAO").Value
                End If

                If IsNumeric(.Fields("CD_FILIAL").Value) Then
                    ed_Filial.Text = .Fields("CD_FILIAL").Value
                End If

                If IsNumeric(.Fields("NR_ANO").Value) Then
                    txt_Ano.Text = .Fields("NR_ANO").Value
                End If

                If IsNumeric(.Fields("NR_FINAL").Value) Then
                    txt_NrFinal.Text = .Fields("NR_FINAL").Value
                End If

                If IsNumeric(.Fields("NR_INICIAL").Value) Then
                    txt_NrInicial.Text = .Fields("NR_INICIAL").Value
                End If

                If Not IsDBNull(.Fields("DS_MODELO").Value) Then
                    ed_Modelo.Text = .Fields("DS_MODELO").Value
                End If

                If Not IsDBNull(.Fields("DS_SERIE").Value) Then
                    txt_Serie.Text = .Fields("DS_SERIE").Value
                Else
                    txt_Serie.Text = ""
                End If

                If Not IsDBNull(.Fields("DS_JUSTIFICATIVA").Value) Then
                    txt_Justificativa.Text = .Fields("DS_JUSTIFICATIVA").Value
                Else
                    txt_Justificativa.Text = ""
                End If

                ' An empty protocol here keeps the record editable in Controla_Botoes(4).
                If Not IsDBNull(.Fields("NR_PROTOCOLO").Value) Then
                    ed_Protocolo.Text = .Fields("NR_PROTOCOLO").Value
                Else
                    ed_Protocolo.Text = ""
                End If

                If IsDate(.Fields("DT_CADASTRO").Value) Then
                    lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                End If

                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then
                    lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value
                End If

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()

                If Not IsDBNull(.Fields("DS_LOGIN").Value) Then
                    lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                End If
                If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then
                    lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                End If
                If Not IsDBNull(.Fields("DS_FILIAL").Value) Then
                    lbl_Filial.Text = .Fields("DS_FILIAL").Value
                End If
                ' A record saved without a numeric branch gets the logged-in branch and company
                ' written straight to the table. Localizar then calls itself to reload. The second
                ' pass finds a numeric CD_FILIAL and runs the normal tail, so Exit Sub avoids
                ' running it twice.
                If Not IsNumeric(.Fields("CD_FILIAL").Value) Then

                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Código da Filial da Inutilização."
                    Application.DoEvents()

                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NFCE_INUTILIZADAS SET CD_FILIAL = " & Codigo_Filial & ", CD_EMPRESA = " & Codigo_Empresa & " WHERE CD_INUTILIZACAO = " & lbl_Cod.Text)
                    Codigo_Pesquisado = lbl_Cod.Text
                    Localizar()

                    Exit Sub
                End If

            End With

            Loading_Fim()
            Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the form for a new record. Comando 0 is a user request and is checked against the
    ''' Novo button; 2 also closes the record recordset so Gravar reopens an empty one.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            If Comando = 0 Then
                If Not btn_Novo.Enabled Then
                    Exit Sub
                Else
                    ' Editar is off in new and edit modes, so an entry still in progress is
                    ' offered a save before it is cleared.
                    If Not btn_Editar.Enabled Then
                        If MsgBox("Salvar Registro?", 36, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Gravar(0)
                        End If
                    End If
                End If
            End If

            If Comando = 2 Then
                ' Closing forces Gravar to reopen on code 0 instead of updating through the
                ' previously loaded row.
                If TbInutilizacao.State = ADODB.ObjectStateEnum.adStateOpen Then
                    TbInutilizacao.Close()
                End If
            End If

            Type_Cast(Me)

            ' Mode 1 fills the logged-in branch and model "65". The year is set afterwards.
            Controla_Botoes(1)

            ' Default year is taken from the server date captured at login.
            txt_Ano.Text = Year(Dt_Servidor_Login)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub


    ''' <summary>
    ''' Releases both recordsets and clears frm_Chamou, so the next opening does not prefill from
    ''' the management grid.
    ''' </summary>
    Private Sub frm_NFCe_Inutilizacao_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Try

            If TbInutilizacao.State = ADODB.ObjectStateEnum.adStateOpen Then
                TbInutilizacao.Close()
            End If
            TbInutilizacao = Nothing

            If TbPermissoes.State = ADODB.ObjectStateEnum.adStateOpen Then
                TbPermissoes.Close()
            End If
            TbPermissoes = Nothing

            frm_Chamou = String.Empty

            Libera_Form(Me)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Central dispatcher for every action. The toolbar buttons send these same keys. Handling keys
    ''' pressed inside child controls at form level requires KeyPreview on the form. Combinations
    ''' with Shift are ignored.
    ''' </summary>
    Private Sub frm_NFCe_Inutilizacao_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try

            If e.KeyCode = Cd_Novo And e.Shift = False Then
                e.Handled = False
                Novo(0)
                If txt_Ano.Enabled Then txt_Ano.Focus()
            ElseIf e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
                ' frm_Nome tells the search form which screen called it. Localizar runs once
                ' Centra_Pesquisa returns and loads whatever code is then in Codigo_Pesquisado; 0
                ' loads nothing.
                frm_Nome = [Name]
                Centra_Pesquisa(frm_PesqNFCE_Inutilizacoes, "")
                Localizar()
            ElseIf e.KeyCode = Cd_Editar And e.Shift = False Then
                e.Handled = False
                Alterar()
            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = False Then
                e.Handled = False
                Relatorio()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                Informacao_Tabelas(Me, "TBL_NFCE_INUTILIZADAS", "SEL_NFCE_INUTILIZADAS")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Close()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Passes every keypress to Enter_Tab for form-wide Enter handling.
    ''' </summary>
    Private Sub frm_NFCe_Inutilizacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Permissions are read first because Novo and Controla_Botoes read TbPermissoes. The record
    ''' recordset gets its connection before Novo so Gravar can open it later.
    ''' </summary>
    Private Sub frm_NFCe_Inutilizacao_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try

            Get_Permissao_User()

            Dicas_BarraMenu(Me, bar_Menu)

            Carrega_Imagens()
            Carrega_Configuracoes_Formulario(Me)
            Cria_TxtFoco(Me)

            With TbInutilizacao
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Novo(0)

            ' When opened from the NFC-e management screen, the selected coupon number fills both
            ' ends, giving a range of one number. For example, coupon 150 gives initial 150 and
            ' final 150.
            Select Case frm_Chamou
                Case "frm_NFCe_Gerenciamento"
                    If Not IsDBNull(frm_NFCe_Gerenciamento.dgv_Pesquisa.CurrentRow.Cells("NR_CUPOM_FISCAL").Value) Then
                        txt_Ano.Text = Year(Dt_Servidor_Login)
                        txt_NrInicial.Text = frm_NFCe_Gerenciamento.dgv_Pesquisa.CurrentRow.Cells("NR_CUPOM_FISCAL").Value
                        txt_NrFinal.Text = frm_NFCe_Gerenciamento.dgv_Pesquisa.CurrentRow.Cells("NR_CUPOM_FISCAL").Value
                    End If
            End Select

            ' Any standard PAF NFC-e message held by the main form is appended to the title in
            ' parentheses.
            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
                Text = String.Format("{0} ({1})", Text, frm_Principal.mensagemPadraoPafNFCe)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    Private Sub txt_Ano_GotFocus(sender As Object, e As EventArgs) Handles txt_Ano.GotFocus
        Try
            ' The text is the hint ComFocus shows while the year field has focus.
            ComFocus(txt_Ano, "Ano da Inutilização.", 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try
    End Sub

    Private Sub txt_Ano_LostFocus(sender As Object, e As EventArgs) Handles txt_Ano.LostFocus
        Try
            SemFocus(txt_Ano, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try
    End Sub

    Private Sub txt_Ano_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Ano.KeyPress
        ' Each typed character passes through Numeros by character code, and the returned code
        ' replaces it.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Flags a blank year and clears the flag otherwise. Text equal to txt_DescCampo is skipped, as
    ''' in the other Validating handlers.
    ''' </summary>
    Private Sub txt_Ano_Validating(sender As Object, e As CancelEventArgs) Handles txt_Ano.Validating

        Try
            If txt_Ano.Text = txt_DescCampo Then Exit Sub

            If Trim(txt_Ano.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Ano, "Ano da Inutilização é Obrigatório.")
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Ano, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    Private Sub txt_Serie_GotFocus(sender As Object, e As EventArgs) Handles txt_Serie.GotFocus
        Try
            ' The text is the hint shown while the series field has focus.
            ComFocus(txt_Serie, "Número da Série da NF-e.", 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try
    End Sub

    Private Sub txt_Serie_LostFocus(sender As Object, e As EventArgs) Handles txt_Serie.LostFocus
        Try
            SemFocus(txt_Serie, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try
    End Sub

    Private Sub txt_Serie_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Serie.KeyPress
        ' Same numeric key filter as the year field.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A blank series is flagged here, and Gravar checks it again before saving.
    ''' </summary>
    Private Sub txt_Serie_Validating(sender As Object, e As CancelEventArgs) Handles txt_Serie.Validating

        Try
            If txt_Serie.Text = txt_DescCampo Then Exit Sub

            If Trim(txt_Serie.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Serie, "Número da Série da NF-e é Obrigatório.")
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Serie, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Handlers named txt_Modelo serve the ed_Modelo control.
    ''' </summary>
    Private Sub txt_Modelo_GotFocus(sender As Object, e As EventArgs) Handles ed_Modelo.GotFocus
        Try
            ComFocus(ed_Modelo, "Modelo da NF-e.", 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try
    End Sub

    Private Sub txt_Modelo_LostFocus(sender As Object, e As EventArgs) Handles ed_Modelo.LostFocus
        Try
            SemFocus(ed_Modelo, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try
    End Sub

    Private Sub txt_Modelo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_Modelo.KeyPress
        ' Same numeric key filter; Controla_Botoes(1) defaults the model to "65".
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A blank model is flagged. Gravar does not recheck the model itself, so this handler's error
    ''' is what blocks a save.
    ''' </summary>
    Private Sub txt_Modelo_Validating(sender As Object, e As CancelEventArgs) Handles ed_Modelo.Validating

        Try
            If ed_Modelo.Text = txt_DescCampo Then Exit Sub

            If Trim(ed_Modelo.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, ed_Modelo, "Modelo da NF-e é Obrigatório.")
            Else
                Provider_Erro(frm_Principal.ErrorProvider, ed_Modelo, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    Private Sub txt_Justificativa_GotFocus(sender As Object, e As EventArgs) Handles txt_Justificativa.GotFocus
        ' These three justification handlers have no Try block, so an error in ComFocus, SemFocus
        ' or Letras is not passed to Trata_Erros here.
        ComFocus(txt_Justificativa, "Informe a Justificativa da Inutilização da NF-e.", 0)
    End Sub

    Private Sub txt_Justificativa_LostFocus(sender As Object, e As EventArgs) Handles txt_Justificativa.LostFocus
        SemFocus(txt_Justificativa, 1)
    End Sub

    Private Sub txt_Justificativa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Justificativa.KeyPress
        ' Letras filters the typed character directly, rather than by character code as Numeros
        ' does.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    ''' <summary>
    ''' A blank justification is flagged; any other text clears the flag.
    ''' </summary>
    Private Sub txt_Justificativa_Validating(sender As Object, e As CancelEventArgs) Handles txt_Justificativa.Validating

        Try
            If txt_Justificativa.Text = txt_DescCampo Then Exit Sub

            If Trim(txt_Justificativa.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Justificativa, "Informe a Justificativa da Inutilização da NF-e é Obrigatório.")
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Justificativa, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    Private Sub txt_NrInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_NrInicial.GotFocus
        Try
            ' The text is the hint shown while the initial-number field has focus.
            ComFocus(txt_NrInicial, "Número Inicial a ser Inutilizado.", 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try
    End Sub

    Private Sub txt_NrInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_NrInicial.LostFocus
        Try
            SemFocus(txt_NrInicial, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try
    End Sub

    Private Sub txt_NrInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrInicial.KeyPress
        ' Same numeric key filter as the other number fields.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Only emptiness is checked; nothing here compares the initial and final numbers.
    ''' </summary>
    Private Sub txt_NrInicial_Validating(sender As Object, e As CancelEventArgs) Handles txt_NrInicial.Validating

        Try
            If txt_NrInicial.Text = txt_DescCampo Then Exit Sub

            If Trim(txt_NrInicial.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrInicial, "Número Inicial a ser Inutilizado é Obrigatório.")
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrInicial, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    Private Sub txt_NrFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_NrFinal.GotFocus
        Try
            ' The text is the hint shown while the final-number field has focus.
            ComFocus(txt_NrFinal, "Número Final a ser Inutilizado.", 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try
    End Sub

    Private Sub txt_NrFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_NrFinal.LostFocus
        Try
            SemFocus(txt_NrFinal, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try
    End Sub

    Private Sub txt_NrFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrFinal.KeyPress
        ' Same numeric key filter as the initial number.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Like the initial number, only a blank value is flagged.
    ''' </summary>
    Private Sub txt_NrFinal_Validating(sender As Object, e As CancelEventArgs) Handles txt_NrFinal.Validating

        Try
            If txt_NrFinal.Text = txt_DescCampo Then Exit Sub

            If Trim(txt_NrFinal.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrFinal, "Número Final a ser Inutilizado é Obrigatório.")
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrFinal, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub


    ''' <summary>
    ''' Toolbar buttons only send their shortcut key, so each action runs through KeyDown and its
    ''' guards.
    ''' </summary>
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click

        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click

        Try
            ' Marks this form as the caller before the search key is sent.
            frm_Chamou = [Name]
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    Private Sub btn_Imprimir_Click(sender As Object, e As EventArgs) Handles btn_Imprimir.Click

        Try
            ' Sends the print key, which KeyDown routes to Relatorio.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click

        Try
            ' Sends the key configured as Cd_Ajuda.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click

        Try
            ' Sends the table-information key, which KeyDown routes to Informacao_Tabelas.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click

        Try
            ' Sends the exit key, which closes the form through KeyDown.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' When another screen opened this form with frm_Nome "CHAMOU_CADASTRO" and a positive code,
    ''' that record is loaded. This runs after Load's Novo(0) has reset the form.
    ''' </summary>
    Private Sub frm_NFCe_Inutilizacao_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Try

            Select Case frm_Nome
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then Localizar()
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As EventArgs) Handles btn_Historico_Alteracoes.Click
        ' Records this form in frm_Nome only when a record code is loaded.
        If IsNumeric(lbl_Cod.Text) Then
            frm_Nome = [Name]
        End If
    End Sub


    Private Sub ed_Filial_GotFocus(sender As Object, e As EventArgs) Handles ed_Filial.GotFocus
        ' The last argument is 1 here, unlike the 0 passed for the other fields.
        ComFocus(ed_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub ed_Filial_LostFocus(sender As Object, e As EventArgs) Handles ed_Filial.LostFocus
        SemFocus(ed_Filial, 1)
    End Sub

    Private Sub ed_Filial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_Filial.KeyPress
        ' Branch codes accept only what Numeros lets through.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub ed_Filial_KeyDown(sender As Object, e As KeyEventArgs) Handles ed_Filial.KeyDown

        Try
            ' The field-search key opens the branch search as if its button were clicked.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Filial_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the typed branch against the company's branches and shows its name. An unknown code
    ''' sets e.Cancel, which holds focus in the field when raised by WinForms. A direct call from
    ''' Controla_Botoes ignores the Cancel.
    ''' </summary>
    Private Sub ed_Filial_Validating(sender As Object, e As CancelEventArgs) Handles ed_Filial.Validating

        Try
            If ed_Filial.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Código da Filial é Obrigatório.")
                Exit Sub
            ElseIf ed_Filial.Text = txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(ed_Filial.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()
                Dim TbFilial As New Recordset
                With TbFilial
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The lookup is scoped to the logged-in company, so a branch code of another
                ' company is not found here.
                Dim SQL = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & ed_Filial.Text & " AND CD_EMPRESA = " & Codigo_Empresa
                Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, [Name], TbFilial, SQL)
                SQL = String.Empty

                With TbFilial
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        lbl_Filial.Text = .Fields("DS_FILIAL").Value
                        Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "")
                    End If
                    .Close()
                End With
                TbFilial = Nothing
            Else
                ' Non-numeric text clears the name and is reported as missing, without setting
                ' Cancel.
                lbl_Filial.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Código da Filial é Obrigatório.")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the current branch in txt_DescCampo before searching. If the search leaves the code
    ''' unchanged, for example "3" before and after, Validating sees the match and skips the lookup.
    ''' </summary>
    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click

        Try
            frm_Nome = [Name]
            txt_DescCampo = ed_Filial.Text
            Centra_Pesquisa(frm_PesqFilial, "frm_Filial")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click

        Try
            ' Sends the edit key, which KeyDown routes to Alterar and its button-state guard.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, [Name], Nothing)
        End Try

    End Sub

End Class

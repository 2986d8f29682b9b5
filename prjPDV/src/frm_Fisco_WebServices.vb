''' <summary>
''' Edits the one fiscal web service address kept for each company and branch in
''' TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE, with new, edit, save, delete, search, print and close
''' actions. Toolbar buttons only send their shortcut key, so every action runs through the form's
''' KeyDown handler, which calls Novo, Gravar, Localizar, Alterar, Excluir, Cancelar or Relatorio.
''' Controla_Botoes switches the state: mode 1 prepares a blank record, 3 unlocks a loaded one and 4
''' locks the form after a save or load. The rest of the code treats a disabled btn_Editar as an
''' edit in progress. The TbNFeConfiguracoes recordset is shared, so the row Localizar opens is the
''' row Gravar later updates, and Load must set up permissions and the connection before its first
''' Novo(0).
''' </summary>
Public Class frm_Fisco_WebServices
    ''' <summary>
    ''' Localizar leaves this recordset open on the loaded row so Gravar can edit that row in place;
    ''' Novo(2) closes it, and Gravar reopens it whenever it finds it closed.
    ''' </summary>
    Private TbNFeConfiguracoes As New ADODB.Recordset             'RecordSet para o Cadastro de Retorno Fiscal
    ''' <summary>
    ''' Filled by Get_Permissao_Usuario at Load, and read by Controla_Botoes, Relatorio, KeyDown and
    ''' FormClosing through its X_INCLUIR, X_ALTERAR and X_EXCLUIR fields, so it must stay open
    ''' until FormClosed.
    ''' </summary>
    Private TbPermissoes As New ADODB.Recordset                   'RecordSet que Controla as Permissões

    ''' <summary>
    ''' Holds the screen snapshot that Carrega_Vetor_Dados_Tela produces each time mode 4 runs.
    ''' </summary>
    Private Vetor_Dados_Atual(0) As String                        'Array que Armazena o Conteúdo Atual dos Controles
    ''' <summary>
    ''' Baseline that the current snapshot is compared against when changes are logged; a length of
    ''' 1, the ReDim(0) state, means no baseline exists yet and nothing is logged.
    ''' </summary>
    Private Vetor_Dados_Anterior(0) As String                     'Array que Armazena o Conteúdo Anterior dos Controles

#Region "Procedimentos"
    ''' <summary>
    ''' Assigns toolbar icons by fixed position from the main form's shared ImageList, so reordering
    ''' that list changes which picture each button shows. All assignments share one Try, so an
    ''' index missing from the list leaves the remaining buttons without images and is reported
    ''' through Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        '---------------------------------------------------------------------------------------
        'Procedimento    : Carrega_Imagens
        'Data            : 19/12/2012
        'Objetivo        : Carrega Imagens dos Botões
        '---------------------------------------------------------------------------------------
        '
        Try
            'Carrega a Lista de Imagens com as Logos.
            bar_Menu.ImageList = frm_Principal.img_Menus

            'Habilita as Logos de Acordo com o Menu.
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

        Catch ex As Exception
            ' Error pattern used throughout the form: the message plus the running method's name
            ' goes to Trata_Erros with this form's name, and the method then just ends without
            ' rethrowing.
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Sets field and button state for a mode. The permissions row overrides every mode: when all
    ''' three rights are False, everything is disabled and the mode is ignored. Mode 2 and any other
    ''' value not listed fall through the Select and change nothing apart from the status text.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        '---------------------------------------------------------------------------------------
        'Procedimento    : Controla_Botoes
        'Data            : 23/09/08
        'Objetivo        : Controla a Ativação e Desativação dos Botões.
        '---------------------------------------------------------------------------------------
        '
        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            ' DoEvents lets the status bar repaint before the work below holds the UI thread.
            System.Windows.Forms.Application.DoEvents()

            'Verifica as permissões do Usuário
            If (TbPermissoes.Fields("X_INCLUIR").Value = False) And (TbPermissoes.Fields("X_EXCLUIR").Value = False) And (TbPermissoes.Fields("X_ALTERAR").Value = False) Then
                'Desabilita todos os Campos
                Call Habilita_Campo(2, Me)

                'Desabilita todos os Botões
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else
                ' Reached only when at least one right is True; each case then re-checks the
                ' specific right it needs.
                Select Case Comando
                    Case 1 'Inicialização
                        'Habilita Campos com Foco
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            ' Fields and Salvar open only with the insert right. btn_Excluir is
                            ' enabled with them because, for a record that has never been saved,
                            ' Excluir acts as 'cancel this new record'.
                            Call Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Call Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If

                        ' Resetting both arrays to one element makes Vetor_Dados_Anterior.Length
                        ' equal 1, so the first save of this new record writes no change log.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)

                        'Desabilita Botões
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        ' Cancel stays available even without the insert right, so the user can
                        ' leave the blank record.
                        btn_Cancelar.Enabled = True

                        'Carrega a Filial Padrão
                        Dim Ev_Validacao As New System.ComponentModel.CancelEventArgs
                        frm_Principal.st_Status.Text = "Buscando dados da Filial."
                        System.Windows.Forms.Application.DoEvents()
                        ed_Filial.Text = Codigo_Filial
                        ' The default branch code is put into the field and ed_Filial_Validating
                        ' is called directly with a throwaway CancelEventArgs, so lbl_Filial is
                        ' filled without the user leaving the field. The Cancel flag it may set is
                        ' never read here.
                        Call ed_Filial_Validating(Me, Ev_Validacao)
                        ' Clearing txt_DescCampo makes the next Validating of any field treat its
                        ' value as changed. It happens after the lookup, so a leftover value equal
                        ' to Codigo_Filial would have made the lookup above skip its query.
                        txt_DescCampo = ""
                        ' Removes error marks left by the previous record, including any that the
                        ' branch lookup just set, so a new record starts unmarked.
                        frm_Principal.ErrorProvider.Clear()
                    Case 3 'Alterando
                        ' Without the update right this case changes nothing. Mode 4 already
                        ' leaves btn_Editar disabled for such users, so Alterar exits before
                        ' reaching here.
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Call Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            ' A disabled btn_Editar marks the record as being edited; Relatorio,
                            ' Novo, KeyDown and FormClosing test exactly this to decide whether to
                            ' offer a save.
                            btn_Editar.Enabled = False
                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                'Habilita Botões
                                btn_Excluir.Enabled = True
                            Else
                                'Desabilita Botões
                                btn_Excluir.Enabled = False
                            End If
                            btn_Cancelar.Enabled = True
                        End If
                    Case 4 'Gravando
                        ' After a save or load the fields lock, and Salvar, Excluir and Cancelar
                        ' are disabled. Deleting a loaded record therefore requires mode 3 first,
                        ' and even then only with the delete right.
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

                        ' After the errors are cleared, the screen is snapshotted. If an earlier
                        ' mode 4 left a baseline (length above 1), the differences are logged
                        ' under this table and lbl_Cod, and the snapshot then becomes the new
                        ' baseline. Example: load record 5 (baseline set), press Editar, change
                        ' the address and save; the second mode 4 compares the two arrays and logs
                        ' the change. After the assignment both fields refer to the same array.
                        frm_Principal.ErrorProvider.Clear()

                        'Atualiza vetores
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        'Grava as alterações no aquivo de log de alterações
                        If Vetor_Dados_Anterior.Length > 1 Then Grava_Vetor_Dados_Tela(Me, "TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)

                        'Passa os dados atuais para o Vetor de Dados anterior
                        Vetor_Dados_Anterior = Vetor_Dados_Atual

                End Select
            End If

            ' Shown even when the chosen mode changed nothing.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Prints the current record, saving it first when needed because the report is filtered by
    ''' lbl_Cod. A new record (non-numeric code) is saved without asking, and if that save does not
    ''' go through the report is abandoned. A record in edit mode gets a Yes/No save prompt, and the
    ''' report then runs on the stored data either way.
    ''' </summary>
    Private Sub Relatorio()
        '---------------------------------------------------------------------------------------
        'Procedimento    : Relatorio
        'Data            : 25/09/08
        'Objetivo        : Imprime o Relatório do Registro
        '---------------------------------------------------------------------------------------
        '
        Try
            'Se o cadastro não estiver salvo
            If IsNumeric(lbl_Cod.Text) = False Then
                ' Gravar(0) also switches to mode 4; if it exits early, lbl_Cod stays non-numeric
                ' and the check below stops the report.
                Call Gravar(0)

                'Verifica se Gravou
                If IsNumeric(lbl_Cod.Text) = False Then
                    Exit Sub
                End If
                'Se estiver alterando e o usuário esquecer de salvar
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True AndAlso btn_Editar.Enabled = False Then
                If MsgBox("Salvar Registro?",
                          MsgBoxStyle.Question + MsgBoxStyle.YesNo,
                          My.Application.Info.Title) = vbYes Then
                    Call Gravar(0)
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            System.Windows.Forms.Application.DoEvents()

            'Pesquisa Relatório
            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' Limits the report to this code, passed to Centra_Relatorio through the shared
            ' Ds_Formula_Relatorio. For lbl_Cod '12' the formula reads
            ' {SEL_PDV_CONFIGURACOES_FISCO_WEBSERVICE.CD_WEBSERVICE} = 12.
            Ds_Formula_Relatorio = "{SEL_PDV_CONFIGURACOES_FISCO_WEBSERVICE.CD_WEBSERVICE} = " & lbl_Cod.Text

            Call Centra_Relatorio("rel_FISCO_WebService.lay", "WEBSERVICE FISCO.", "WebService FISCO", False, 0)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Enters edit mode. The btn_Editar check makes the keyboard shortcut follow the same state as
    ''' the button, since both reach this method through KeyDown.
    ''' </summary>
    Private Sub Alterar()
        '---------------------------------------------------------------------------------------
        'Procedimento    : Alterar
        'Data            : 25/09/08
        'Objetivo        : Habilita campos para Alteração
        '---------------------------------------------------------------------------------------
        '
        Try
            If btn_Editar.Enabled = False Then Exit Sub

            Call Controla_Botoes(Comando:=3)

            ' Focus moves only when mode 3 actually enabled the field, that is, when the update
            ' right exists.
            If txt_Endereco.Enabled = True Then txt_Endereco.Focus()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Discards edits. A record that was never saved is reset through Type_Cast and mode 1; a
    ''' stored record is reread from the database by Localizar, which replaces the screen values and
    ''' returns to mode 4.
    ''' </summary>
    Private Sub Cancelar()
        '---------------------------------------------------------------------------------------
        'Procedimento    : Cancelar
        'Data            : 25/09/08
        'Objetivo        : Cancela alterações
        '---------------------------------------------------------------------------------------
        '
        Try
            If Not IsNumeric(lbl_Cod.Text) Then
                Call Type_Cast(Me)

                Call Controla_Botoes(Comando:=1)
            Else
                ' Localizar takes its key from the shared Codigo_Pesquisado and resets it to 0
                ' after opening.
                Codigo_Pesquisado = lbl_Cod.Text
                Call Localizar()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes a stored record after a confirmation whose default answer is No, or abandons a
    ''' record that was never saved. Both paths end in Novo(2). Answering No returns at once and
    ''' leaves the record, the buttons and the status text as they were.
    ''' </summary>
    Private Sub Excluir()
        '---------------------------------------------------------------------------------------
        'Procedimento    : Excluir
        'Data            : 25/09/08
        'Objetivo        : Deleta dados e desabilita campos
        '---------------------------------------------------------------------------------------
        '
        Try
            If btn_Excluir.Enabled = False Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            System.Windows.Forms.Application.DoEvents()

            If IsNumeric(lbl_Cod.Text) = True Then
                If MsgBox("Confirma Exclusão da Configuração ?",
                          MsgBoxStyle.Question + MsgBoxStyle.YesNo + vbDefaultButton2,
                          My.Application.Info.Title) = vbNo Then Exit Sub

                'inicia o Processo de Loading
                Call Loading_Inicia()

                ' The row is selected only by CD_WEBSERVICE taken from lbl_Cod, which the
                ' IsNumeric check above has required to be numeric.
                Call Deleta_Dados("TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE", "(CD_WEBSERVICE = " & lbl_Cod.Text & ")")

            Else
                If MsgBox("Cancelar Cadastro?",
                          MsgBoxStyle.Question + MsgBoxStyle.YesNo + vbDefaultButton2,
                          My.Application.Info.Title) = vbNo Then Exit Sub
            End If

            ' Mode 2 closes TbNFeConfiguracoes, so the next save reopens it instead of reusing the
            ' row just deleted.
            Call Novo(2)

            If txt_Endereco.Enabled = True Then txt_Endereco.Focus()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the record and writes it through the shared recordset: it inserts when lbl_Cod is
    ''' not numeric and otherwise updates the row already loaded. Comando 0 also moves the form to
    ''' mode 4, and every caller in this form passes 0. It does nothing while btn_Salvar is
    ''' disabled, as it is after mode 4.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)
        '---------------------------------------------------------------------------------------
        'Procedimento    : Gravar
        'Data            : 25/09/08
        'Objetivo        : Grava informações nas tabelas
        '---------------------------------------------------------------------------------------
        '
        Try
            If btn_Salvar.Enabled = False Then Exit Sub

            'Força batida do último TextBox para Validar Edição.
            System.Windows.Forms.SendKeys.Send("{TAB}")

            ' The TAB queued above moves focus off the current field so its Validating handler can
            ' run and update the ErrorProvider before the checks below read it; DoEvents gives the
            ' queued key a chance to be processed.
            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            System.Windows.Forms.Application.DoEvents()
            'Verificando os campos obrigatórios
            '###################################################################################
            '# VERIFICA CAMPOS OBRIGATÓRIOS                                                    #
            '###################################################################################
            If Trim(txt_Endereco.Text) = "" Then
                ' Marks an empty address directly, so the rule holds even when the field's own
                ' Validating skipped its check because the text matched txt_DescCampo.
                Provider_Erro(frm_Principal.ErrorProvider, txt_Endereco, "Endereço do WebService é Obrigatório.")
            End If

            'Se algum validando ocorreu, aborta.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                ' Any error still marked on the form, whether from this check or from an earlier
                ' Validating, blocks the save, and Seta_Foco_Erro moves focus to a marked control.
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!",
                       MsgBoxStyle.Exclamation,
                       My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            'Verifica se A empresa já foi configurada
            If Not IsNumeric(lbl_Cod.Text) Then
                ' Only one configuration per company and branch is allowed, and this is checked
                ' only for inserts. The branch goes through Val and CLng: '007' is compared as 7,
                ' and because Val stops at the first non-digit, '12a' becomes 12.
                If Busca_Count("TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE", "(CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(Val(ed_Filial.Text)) & ") ") > 0 Then
                    MsgBox("Já Existe um WebService Configurado com os Dados Informados.",
                           MsgBoxStyle.Critical,
                           My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            System.Windows.Forms.Application.DoEvents()

            'inicia o Processo de Loading
            Call Loading_Inicia()

            With TbNFeConfiguracoes
                'Abre a tabela
                If .State = 0 Then
                    ' When the recordset is closed, it is opened on a filter of code 0, used only
                    ' to get the table's columns for AddNew; the two 2 arguments ask ADO for a
                    ' dynamic cursor with pessimistic locking on the connection set at Load.
                    Dim Cm_Ssql As String = "SELECT * FROM DBO.TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE WHERE (CD_WEBSERVICE = 0)"
                    .Open(Cm_Ssql, , 2, 2)
                    Cm_Ssql = String.Empty
                End If

                'Anexa um registro novo
                If Not IsNumeric(lbl_Cod.Text) Then
                    ' The creator is set only on insert. On update the row loaded by Localizar is
                    ' edited, so its stored CD_USUARIO is kept.
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                End If

                'Dados para gravação
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                ' The branch is stored as the typed text, while the duplicate check above used its
                ' numeric form.
                .Fields("CD_FILIAL").Value = ed_Filial.Text
                .Fields("DS_URL").Value = txt_Endereco.Text
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                ' Update sends the row. If it throws, the Catch calls CancelUpdate while the
                ' recordset is open, so the pending edit is not carried into the next save on this
                ' shared recordset.
                Call .Update
            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' Mode 4 runs before lbl_Cod receives the new identity, so on an insert its snapshot
            ' is taken while the code label is still non-numeric.
            If Comando = 0 Then Call Controla_Botoes(Comando:=4)

            'Atribui ao lbl_Cod o Código do Ultimo Registro se estiver inserindo
            If IsNumeric(lbl_Cod.Text) = False Then
                ' Busca_Identity reads the key generated by the insert; from then on lbl_Cod is
                ' numeric, which turns later saves of this record into updates.
                lbl_Cod.Text = Busca_Identity("DBO.TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE")
            End If
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' State 1 is ADO's open state.
            If TbNFeConfiguracoes.State = 1 Then TbNFeConfiguracoes.CancelUpdate()

            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the record whose code is in the shared Codigo_Pesquisado and locks the form in mode 4.
    ''' A value of 0 means nothing was chosen, and the method returns at once. The recordset stays
    ''' open on the loaded row for Gravar.
    ''' </summary>
    Private Sub Localizar()
        '---------------------------------------------------------------------------------------
        'Procedimento    : Localizar
        'Data            : 25/09/08
        'Objetivo        : Localiza código informado.
        '---------------------------------------------------------------------------------------
        '
        Try
            If Codigo_Pesquisado = 0 Then Exit Sub

            Call Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            System.Windows.Forms.Application.DoEvents()

            'inicia o Processo de Loading
            Call Loading_Inicia()

            With TbNFeConfiguracoes
                'Se já tiver um select na tabela, cancela
                If .State = 1 Then .Close()

                'Comando para buscar os dados
                Dim Cm_Ssql As String = "SELECT * FROM DBO.SEL_PDV_CONFIGURACOES_FISCO_WEBSERVICE WHERE (CD_WEBSERVICE = " & Codigo_Pesquisado & ")"
                ' Reads from the SEL_ view rather than the table, because it also supplies the
                ' login and branch names shown in the labels.
                .Open(Cm_Ssql, , 2, 2)
                ' Reset right after opening, so calling Localizar again without a new search
                ' returns at once.
                Codigo_Pesquisado = 0
                Cm_Ssql = String.Empty

                If .RecordCount > 0 Then
                    ' Each column is copied only when it holds a usable value, so a null or
                    ' non-numeric value leaves that control's current content in place.
                    If IsNumeric(.Fields("CD_WEBSERVICE").Value) Then lbl_Cod.Text = .Fields("CD_WEBSERVICE").Value
                    If IsNumeric(.Fields("CD_FILIAL").Value) Then ed_Filial.Text = .Fields("CD_FILIAL").Value
                    If Not IsDBNull(.Fields("DS_URL").Value) Then txt_Endereco.Text = .Fields("DS_URL").Value
                    If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                    If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value

                    'Relacionamentos
                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                    System.Windows.Forms.Application.DoEvents()

                    If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                    If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                    If Not IsDBNull(.Fields("DS_FILIAL").Value) Then lbl_Filial.Text = .Fields("DS_FILIAL").Value
                Else
                    ' When no row matches, the loading indicator started above is ended and the
                    ' form keeps its current mode, without any message.
                    Call Loading_Fim()
                    Exit Sub
                End If
            End With

            'Guarda o Conteúdo do Controle Ativo
            If Me.ActiveControl IsNot Nothing Then txt_DescCampo = Me.ActiveControl.Text

            ' txt_DescCampo, set just above from the active control, lets that control's
            ' Validating handler treat the loaded value as unchanged and skip its checks.
            System.Windows.Forms.Application.DoEvents()
            ' Mode 4 makes the loaded values the baseline that the next save's change log is
            ' compared against.
            Call Controla_Botoes(Comando:=4)
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Prepares a blank record. Comando 0 is the user's New action and the call from Load; it is
    ''' ignored while btn_Novo is disabled and offers a save when a record is being edited. Comando
    ''' 2, used after deleting or abandoning a record, closes the shared recordset. Unless it exits
    ''' early, it then resets through Type_Cast and enters mode 1.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        '---------------------------------------------------------------------------------------
        'Procedimento    : Novo
        'Data            : 25/09/08
        'Objetivo        : Controla o Botão Novo
        '---------------------------------------------------------------------------------------
        '
        Try
            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            System.Windows.Forms.Application.DoEvents()

            If Comando = 0 Then
                If btn_Novo.Enabled = False Then Exit Sub

                If btn_Editar.Enabled = False Then
                    ' Answering No discards the pending edits before the form moves on to a blank
                    ' record.
                    If MsgBox("Salvar Registro?",
                              MsgBoxStyle.Question + MsgBoxStyle.YesNo,
                              My.Application.Info.Title) = vbYes Then Call Gravar(0)
                End If
            End If

            'Se o usuário cancelou a ação de inserir um novo valor
            If Comando = 2 Then
                If TbNFeConfiguracoes.State = 1 Then TbNFeConfiguracoes.Close()
            End If

            Call Type_Cast(Me)
            Call Controla_Botoes(Comando:=1)
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try

    End Sub
#End Region

#Region "Geral"

    ''' <summary>
    ''' Releases both recordsets, closing each one only if ADO reports it open (State 1), then hands
    ''' the form to Libera_Form.
    ''' </summary>
    Private Sub frm_Fisco_WebServices_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '---------------------------------------------------------------------------------------
        'Procedimento    : frm_Fisco_WebServices_FormClosed
        'Data            : 25/09/08
        'Objetivo        : Fecha Form
        '---------------------------------------------------------------------------------------
        '
        Try
            'Se Existir RecordSet, Fecha esta recordSet.
            If TbNFeConfiguracoes.State = 1 Then TbNFeConfiguracoes.Close()
            TbNFeConfiguracoes = Nothing

            'Se Existir RecordSet, Fecha esta recordSet.
            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            Call Libera_Form(Me)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Central dispatcher: every toolbar button sends its shortcut here, so each action is written
    ''' once. A branch reacts only when Shift is not held, and returns after its action. e.Handled
    ''' stays False, so the key also goes on to normal processing. Keys are compared with shared
    ''' shortcut codes, so changing a code changes both the keyboard shortcut and its button.
    ''' </summary>
    Private Sub frm_Fisco_WebServices_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '---------------------------------------------------------------------------------------
        'Procedimento    : frm_Fisco_WebServices_KeyDown
        'Data            : 25/09/08
        'Objetivo        : Escolhe tecla para ação
        '---------------------------------------------------------------------------------------
        '
        Try
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then
                e.Handled = False
                Call Novo(0)
                ' Focus goes to the address only when mode 1 enabled it, that is, with the insert
                ' right.
                If txt_Endereco.Enabled = True Then txt_Endereco.Focus()
                Exit Sub
            End If

            If e.KeyCode = Cd_Salvar And e.Shift = 0 Then
                e.Handled = False
                Gravar(0)
                Exit Sub
            End If

            If e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then
                e.Handled = False

                'Se estiver alterando e o usuário esquecer de salvar
                If TbPermissoes.Fields("X_ALTERAR").Value = True AndAlso btn_Editar.Enabled = False Then
                    ' During an edit, a save is offered only if Verifica_Localizar accepts the
                    ' current code for this table. Answering No clears the error marks so the
                    ' check below does not block the search.
                    If Verifica_Localizar(lbl_Cod.Text, "TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE", "CD_WEBSERVICE", 0) = True Then
                        If MsgBox("Salvar Registro?",
                                  MsgBoxStyle.Question + MsgBoxStyle.YesNo + vbDefaultButton2,
                                  My.Application.Info.Title) = vbYes Then
                            Call Gravar(0)
                        Else
                            frm_Principal.ErrorProvider.Clear()
                        End If
                    End If
                End If
                ' An error mark that is still present cancels the search and keeps the user on the
                ' unsaved record.
                If (Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True) Then Exit Sub
                ' frm_Nome tells the shared search form which form called it. Localizar then loads
                ' whatever code ended up in Codigo_Pesquisado, and does nothing if it is still 0.
                frm_Nome = Me.Name
                Call Centra_Pesquisa(frm_PesqFisco_WebServices, Me.Name)
                Call Localizar()
                Exit Sub
            End If

            If e.KeyCode = Cd_Imprimir And e.Shift = 0 Then
                e.Handled = False
                Call Relatorio()
                Exit Sub
            End If

            If e.KeyCode = Cd_Editar And e.Shift = 0 Then
                e.Handled = False
                Call Alterar()
                Exit Sub
            End If

            If e.KeyCode = Cd_Excluir And e.Shift = 0 Then
                e.Handled = False
                Call Excluir()
                Exit Sub
            End If

            If e.KeyCode = Cd_Cancelar And e.Shift = 0 Then
                e.Handled = False
                ' Focus moves to the address before Cancelar resets or reloads the record.
                If txt_Endereco.Enabled = True Then txt_Endereco.Focus()
                Call Cancelar()
                Exit Sub
            End If

            If e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                ' Shows information about both the base table and the view this form reads from.
                Call Informacao_Tabelas(Me,
                                        "TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE",
                                        "SEL_PDV_CONFIGURACOES_FISCO_WEBSERVICE")
                Exit Sub
            End If

            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                ' Close raises FormClosing, which may still cancel it.
                Close()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_Fisco_WebServices_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        '---------------------------------------------------------------------------------------
        'Procedimento    : frm_Fisco_WebServices_KeyPress
        'Data            : 25/09/08
        'Objetivo        : Quando o form for chamado e a tecla enter digitada, tecla é pulada.
        '---------------------------------------------------------------------------------------
        '
        Try
            ' Every KeyPress that reaches the form is handed to Enter_Tab, so Enter is handled the
            ' same way for all fields.
            Call Enter_Tab(Me, e)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Botoes"
    Private Sub btn_Novo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Novo.Click
        '---------------------------------------------------------------------------------------
        'Procedimento    : btn_Novo_Click
        'Data            : 19/12/2012
        'Objetivo        : Click do Botão Novo
        '---------------------------------------------------------------------------------------
        '
        Try
            ' Sends the New shortcut instead of calling Novo, so the click takes exactly the
            ' KeyDown path. Busca_Descricao_Tecla supplies the key name, wrapped in braces as
            ' SendKeys requires for named keys.
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Editar.Click
        '---------------------------------------------------------------------------------------
        'Procedimento    : btn_Editar_Click
        'Data            : 19/12/2012
        'Objetivo        : Click do Botão Editar
        '---------------------------------------------------------------------------------------
        '
        Try
            ' Reaches Alterar through KeyDown, where the btn_Editar check is repeated.
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Excluir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Excluir.Click
        '---------------------------------------------------------------------------------------
        'Procedimento    : btn_Excluir_Click
        'Data            : 19/12/2012
        'Objetivo        : Click do Botão Excluir
        '---------------------------------------------------------------------------------------
        '
        Try
            ' Reaches Excluir through KeyDown, which asks for confirmation before anything is
            ' removed.
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        '---------------------------------------------------------------------------------------
        'Procedimento    : btn_Pesquisar_Click
        'Data            : 19/12/2012
        'Objetivo        : Click do Botão Pesquisar
        '---------------------------------------------------------------------------------------
        '
        Try
            ' frm_Chamou is set before the key is sent, so the search started in KeyDown can see
            ' which form called it.
            frm_Chamou = Me.Name
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Imprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Imprimir.Click
        '---------------------------------------------------------------------------------------
        'Procedimento    : btn_Imprimir_Click
        'Data            : 19/12/2012
        'Objetivo        : Click do Botão Imprimir
        '---------------------------------------------------------------------------------------
        '
        Try
            ' Reaches Relatorio through KeyDown, which may save the record before printing.
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Salvar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click
        '---------------------------------------------------------------------------------------
        'Procedimento    : btn_Salvar_Click
        'Data            : 19/12/2012
        'Objetivo        : Click do Botão Update
        '---------------------------------------------------------------------------------------
        '
        Try
            ' Reaches Gravar through KeyDown; the TAB that Gravar queues is processed after this
            ' click returns.
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        '---------------------------------------------------------------------------------------
        'Procedimento    : btn_Cancelar_Click
        'Data            : 19/12/2012
        'Objetivo        : Click do Botão Cancelar
        '---------------------------------------------------------------------------------------
        '
        Try
            ' Reaches Cancelar through KeyDown, which first moves focus to the address when it is
            ' enabled.
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        '---------------------------------------------------------------------------------------
        'Procedimento    : btn_Ajuda_Click
        'Data            : 19/12/2012
        'Objetivo        : Click do Botão Ajuda
        '---------------------------------------------------------------------------------------
        '
        Try
            ' No branch of this form's KeyDown tests Cd_Ajuda, so this form's dispatcher takes no
            ' action for the key sent here.
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        '---------------------------------------------------------------------------------------
        'Procedimento    : btn_Informacao_Click
        'Data            : 19/12/2012
        'Objetivo        : Click do Botão Informação
        '---------------------------------------------------------------------------------------
        '
        Try
            ' Reaches Informacao_Tabelas through the Cd_InfoTab branch of KeyDown.
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        '---------------------------------------------------------------------------------------
        'Procedimento    : btn_Sair_Click
        'Data            : 19/12/2012
        'Objetivo        : Click do Botão Sair
        '---------------------------------------------------------------------------------------
        '
        Try
            ' Goes through KeyDown and Close, so the exit runs the same FormClosing checks as the
            ' shortcut.
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Order matters here. The permissions recordset must be filled before Novo(0) runs
    ''' Controla_Botoes, which reads it, and TbNFeConfiguracoes needs its connection before
    ''' Localizar or Gravar open it. Novo(0) still respects btn_Novo.Enabled at this point.
    ''' </summary>
    Private Sub frm_Fisco_WebServices_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '---------------------------------------------------------------------------------------
        'Procedimento    : frm_Fisco_WebServices_Load
        'Data            : 25/09/08
        'Objetivo        : Carrega configurações do Form
        '---------------------------------------------------------------------------------------
        '
        Try
            'Filtro de Permissões do Usuário.
            Call Get_Permissao_Usuario(TbPermissoes, Me)

            'Cria Dicas para a Barra de Menu
            Call Dicas_BarraMenu(Me, bar_Menu)

            'Carrega Imagens dos Botões
            Call Carrega_Imagens()

            'Carrega Cores de Configuração para o Formulário
            Call Carrega_Configuracoes_Formulario(Me)

            'Cria TextBox de Foco
            Call Cria_TxtFoco(Me)

            'passa a conexão com o BD para o RecordSet
            TbNFeConfiguracoes.ActiveConnection = ConexaoBd.CnBanco
            ' Cursor location 3 is ADO's client-side cursor, which gives RecordCount a real count
            ' for the check in Localizar.
            TbNFeConfiguracoes.CursorLocation = 3

            'Inicia o form
            Call Novo(0)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Only users with the update right are asked about unsaved work, and without that right this
    ''' handler never cancels the close. An edit in progress prompts Yes/No/Cancel, with Cancel as
    ''' the default. Afterwards, any error mark still on the form cancels the close, so a Yes whose
    ''' save failed validation keeps the form open.
    ''' </summary>
    Private Sub frm_Fisco_WebServices_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '---------------------------------------------------------------------------------------
        'Procedimento    : frm_Fisco_WebServices_Closing
        'Data            : 25/09/08
        'Objetivo        : Tratamento para fechar o formulário
        '---------------------------------------------------------------------------------------
        '
        Try
            'Verifica se há permissão de alteração
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If btn_Editar.Enabled = False Then
                    ' A blank new record in mode 1 also has btn_Editar disabled, so it triggers
                    ' this prompt as well.
                    Select Case MsgBox(Me.Text & " não salvo." & vbCr & "Salvar Registro?",
                                       MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3,
                                       My.Application.Info.Title)
                        'Cancela a saída do formulário
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                        Case MsgBoxResult.Yes
                            Call Gravar(0)
                        Case MsgBoxResult.No
                            ' No discards the edits and clears error marks so the check below lets
                            ' the form close; when the MDI parent is closing, the form is disposed
                            ' here.
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                Me.Dispose()
                            End If
                    End Select
                End If
                ' Runs after any of the three answers except Cancel, and also when nothing was
                ' being edited.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub

#Region "Cadastro"
    'Endereço WebService
    Private Sub txt_Endereco_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Endereco.GotFocus
        '---------------------------------------------------------------------------------------
        'Procedimento    : txt_Endereco_GotFocus
        'Data            : 18/03/2009
        'Objetivo        : Muda Cor quando o Campo Recebe Foco.
        '---------------------------------------------------------------------------------------
        '
        Call ComFocus(txt_Endereco, "Informe o Endereço WebService", 0)
    End Sub
    ''' <summary>
    ''' ComFocus and SemFocus work as a pair to mark the field while it has focus; the GotFocus call
    ''' also passes the hint text shown for it.
    ''' </summary>
    Private Sub txt_Endereco_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Endereco.LostFocus
        '---------------------------------------------------------------------------------------
        'Procedimento    : txt_Endereco_LostFocus
        'Data            : 18/03/2009
        'Objetivo        : Retorna Cor Original quando o Campo perde o Foco.
        '---------------------------------------------------------------------------------------
        '
        Call SemFocus(txt_Endereco, 1)
    End Sub
    ''' <summary>
    ''' Each typed character is replaced by what Letras returns, so the field keeps only what Letras
    ''' lets through.
    ''' </summary>
    Private Sub txt_Endereco_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Endereco.KeyPress
        '---------------------------------------------------------------------------------------
        'Procedimento    : txt_Endereco_KeyPress
        'Data            : 18/03/2009
        'Objetivo        : Aceita apenas Letras
        '---------------------------------------------------------------------------------------
        '
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    ''' <summary>
    ''' Skips its check while the text still equals the value last stored in txt_DescCampo.
    ''' Otherwise a blank address sets the error and any other text clears it. Cancel is never set,
    ''' so focus may leave, and Gravar's ErrorProvider check enforces the rule.
    ''' </summary>
    Private Sub txt_Endereco_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Endereco.Validating
        '---------------------------------------------------------------------------------------
        'Procedimento    : txt_Endereco_Validating
        'Data            : 18/03/2009
        'Objetivo        : Valida Informações do Campo
        '---------------------------------------------------------------------------------------
        '
        Try
            If txt_Endereco.Text = txt_DescCampo Then Exit Sub

            'Verifica Preenchimento
            If Trim(txt_Endereco.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Endereco, "Endereço WebService é Obrigatório.")
                Exit Sub
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Endereco, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub

    'Código da Filial
    Private Sub ed_Filial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ed_Filial.GotFocus
        '---------------------------------------------------------------------------------------
        'Procedimento    : ed_Filial_GotFocus
        'Data            : 18/03/2009
        'Objetivo        : Muda Cor quando o Campo Recebe Foco.
        '---------------------------------------------------------------------------------------
        '
        Call ComFocus(ed_Filial, "Código da Filial.", 1)
    End Sub
    Private Sub ed_Filial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ed_Filial.LostFocus
        '---------------------------------------------------------------------------------------
        'Procedimento    : ed_Filial_LostFocus
        'Data            : 18/03/2009
        'Objetivo        : Retorna Cor Original quando o Campo perde o Foco.
        '---------------------------------------------------------------------------------------
        '
        Call SemFocus(ed_Filial, 1)
    End Sub
    ''' <summary>
    ''' Numeros works on character codes, so the character is converted to its code and back again;
    ''' typing '5' passes 53.
    ''' </summary>
    Private Sub ed_Filial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ed_Filial.KeyPress
        '---------------------------------------------------------------------------------------
        'Procedimento    : ed_Filial_KeyPress
        'Data            : 18/03/2009
        'Objetivo        : Aceita apenas Números
        '---------------------------------------------------------------------------------------
        '
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' The search key pressed in the branch field opens the same branch search as btn_Filial.
    ''' </summary>
    Private Sub ed_Filial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ed_Filial.KeyDown
        '---------------------------------------------------------------------------------------
        'Procedimento    : ed_Filial_KeyDown
        'Data            : 18/03/2009
        'Objetivo        : Chama tabela de pesquisa.
        '---------------------------------------------------------------------------------------
        '
        Try
            'Botão para chamar tabela de pesquisa
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Filial_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Checks the branch code against the company's branches. Empty text is flagged before the
    ''' txt_DescCampo check, so an empty field is always marked. A numeric code is looked up: if it
    ''' is not found, the error and Cancel are set and focus stays in the field; if it is found,
    ''' lbl_Filial is filled. Non-numeric text clears the label and sets the error but does not
    ''' cancel.
    ''' </summary>
    Private Sub ed_Filial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ed_Filial.Validating
        '---------------------------------------------------------------------------------------
        'Procedimento    : ed_Filial_Validating
        'Data            : 18/03/2009
        'Objetivo        : Valida Informações da Critica
        '---------------------------------------------------------------------------------------
        '
        Try
            'Verifica Preenchimento
            If ed_Filial.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Código da Filial é Obrigatório.")
                Exit Sub
            End If

            If ed_Filial.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(ed_Filial.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                System.Windows.Forms.Application.DoEvents()

                Dim Cm_BuscaFilial As New ADODB.Recordset       'RecordSet com Comando sql para o Pesquisa de Filial
                Dim Cm_Ssql As String                           'String com Comando Sql

                With Cm_BuscaFilial
                    'Verificando existência de filial já cadastrada
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = 3

                    ' Looks up the branch together with the session's Codigo_Empresa and opens it
                    ' through Abrir_RecordSet, on the client cursor set just above so that
                    ' RecordCount is a real count.
                    Cm_Ssql = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & ed_Filial.Text & " AND CD_EMPRESA = " & Codigo_Empresa
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Cm_BuscaFilial, Cm_Ssql)
                    Cm_Ssql = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Nenhuma Filial com este Código")
                        e.Cancel = True
                    Else
                        lbl_Filial.Text = .Fields("DS_FILIAL").Value
                        Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "")
                    End If

                    .Close()
                End With
                Cm_BuscaFilial = Nothing
            Else
                ' Here the error is set without e.Cancel, so focus can leave and the save is
                ' blocked later by Gravar's ErrorProvider check.
                lbl_Filial.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Código da Filial é Obrigatório.")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' frm_Nome records the calling form for the branch search opened next; this handler does not
    ''' read the chosen code back.
    ''' </summary>
    Private Sub btn_Filial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Filial.Click
        '---------------------------------------------------------------------------------------
        'Procedimento    : btn_Filial_Click
        'Data            : 18/03/2009
        'Objetivo        : Chama tabela de pesquisa
        '---------------------------------------------------------------------------------------
        '
        Try
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqFilial, "frm_Filial")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)
        End Try
    End Sub
#End Region

End Class

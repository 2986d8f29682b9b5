' Runs the contact editing screen: the button and field state, new, edit, cancel, delete, save and
' report actions for rows of TBL_ENTIDADES_CONTATOS. Controla_Botoes is the central state switch,
' driven by the permission flags in TbPermissoes; Novo, Alterar and Cancelar move the screen into
' new or edit mode through it. Gravar validates the screen, then writes it through the shared
' recordset TbContatos. A non-numeric lbl_Cod marks an unsaved record, and that same test decides
' between insert and update, delete and cancel. After a first insert, Gravar also copies the phone
' data into TBL_AGENDA_TELEFONICA. Each method catches its own exceptions and passes them to
' Trata_Erros together with its name.
Imports ADODB

Partial Public Class frm_Contatos
    Inherits System.Windows.Forms.Form

    '
    '
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        ' Comando 1 sets up a new record, 3 enters edit mode and 4 returns to the saved, read-only
        ' state; any other value changes nothing but the status text. Habilita_Campo mode 1 is
        ' always paired with Salvar enabled and mode 2 with Salvar disabled.
        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()
            '
            'NENHUM PADRÃO DE BOTÕES
            If TbPermissoes!X_INCLUIR = False And TbPermissoes!X_EXCLUIR = False And TbPermissoes!X_ALTERAR = False Then
                ' A user with none of the include, delete or alter rights gets a locked screen
                ' whatever Comando asks for.
                Call Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False

            Else
                Select Case Comando
                    Case 1 'NOVO REGISTRO
                        If TbPermissoes!X_INCLUIR = True Then
                            Call Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            ' In new mode Excluir stays enabled because Excluir, with no numeric
                            ' lbl_Cod, acts as "cancel this new record".
                            btn_Excluir.Enabled = True
                        Else
                            Call Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If

                        ' Resetting both snapshots to one element means the first save after Novo
                        ' skips Grava_Vetor_Dados_Tela, since case 4 only calls it when
                        ' Vetor_Dados_Anterior has more than one element.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)
                        '
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True
                        '
                        If Cod_Entidade > 0 Then
                            ' A positive Cod_Entidade pre-fills the entity of the new contact.
                            txt_Entidade.Text = Cod_Entidade
                            lbl_Entidade.Text = Desc_Entidade
                        End If
                        ' When the screen was opened from the client, supplier or carrier form,
                        ' the entity is fixed to that caller and cannot be changed.
                        Select Case frm_Chamou_Local
                            Case "frm_Clientes"
                                txt_Entidade.Enabled = False
                                btn_Entidade.Enabled = False
                            Case "frm_Fornecedor"
                                txt_Entidade.Enabled = False
                                btn_Entidade.Enabled = False
                            Case "frm_Transportador"
                                txt_Entidade.Enabled = False
                                btn_Entidade.Enabled = False
                            Case Else
                                txt_Entidade.Enabled = True
                                btn_Entidade.Enabled = True
                        End Select
                        '
                        frm_Principal.ErrorProvider.Clear()
                        '
                    Case 3 'EDITAR REGISTRO
                        ' Without X_ALTERAR this case has no else branch, so the buttons and
                        ' fields stay exactly as they were.
                        If TbPermissoes!X_ALTERAR = True Then
                            Call Habilita_Campo(1, Me)

                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False

                            If TbPermissoes!X_EXCLUIR = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If
                            '
                            btn_Cancelar.Enabled = True
                            '
                            Select Case frm_Chamou_Local
                                Case "frm_Clientes"
                                    txt_Entidade.Enabled = False
                                    btn_Entidade.Enabled = False
                                Case "frm_Fornecedor"
                                    txt_Entidade.Enabled = False
                                    btn_Entidade.Enabled = False
                                Case "frm_Transportador"
                                    txt_Entidade.Enabled = False
                                    btn_Entidade.Enabled = False
                                Case Else
                                    txt_Entidade.Enabled = True
                                    btn_Entidade.Enabled = True
                            End Select
                        End If

                    Case 4 'GRAVAR
                        Call Habilita_Campo(2, Me)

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

                        ' Takes a fresh snapshot of the screen. It is compared against the
                        ' previous one only when a real previous snapshot exists, and then it
                        ' becomes the baseline for the next save.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Call Grava_Vetor_Dados_Tela(Me, "TBL_ENTIDADES_CONTATOS", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select
            End If
            '
            frm_Principal.st_Status.Text = "Pronto."
            '
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    '
    Private Sub Relatorio()
        Try
            ' A disabled Editar button with alter rights means a record is being edited or
            ' created, so the user is offered a save before the report. Gravar(0) itself does
            ' nothing if Salvar is disabled.
            If (TbPermissoes!X_ALTERAR = True) AndAlso (btn_Editar.Enabled = False) Then
                ' 36 is Yes/No buttons (4) plus the question icon (32).
                If MsgBox("Salvar Registro?", 36, My.Application.Info.Title) = vbYes Then
                    Call Gravar(0) 'Gravar Registro
                End If
            End If
            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()
            '
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
            ' The report formula is cleared so the contact report is not filtered by a formula
            ' left over from an earlier report.
            Ds_Formula_Relatorio = ""
            '
            Call Centra_Relatorio("rel_Cliente_Contatos.lay", "RELATÓRIO CONTATO CLIENTE.", "Relatório de Contatos", False, 0)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    '
    Private Sub Novo(ByVal Comando As Byte)
        ' Comando 0 is a user request and goes through the guard and save prompt. Comando 2 comes
        ' from Excluir and first closes TbContatos; any other value goes straight to the reset.
        Try
            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()
            '
            If Comando = 0 Then
                ' The disabled Novo button blocks the action however Novo was invoked, so the
                ' include right is enforced here too.
                If btn_Novo.Enabled = False Then
                    Exit Sub
                End If
                '
                If btn_Editar.Enabled = False Then
                    ' If the save left validation errors, Novo stops, so the unsaved input is not
                    ' wiped by the reset.
                    If MsgBox("Salvar Registro?", 36, My.Application.Info.Title) = vbYes Then
                        Call Gravar(0) 'GRAVAR REGISTRO
                        If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                            Exit Sub
                        End If
                    End If
                End If
                '
            End If
            '
            If Comando = 2 Then
                ' State 1 is adStateOpen. Closing the recordset makes the next Gravar reopen it on
                ' the empty query and insert.
                If TbContatos.State = 1 Then TbContatos.Close()
            End If
            '
            'NOVO REGISTRO
            Call Type_Cast(Me)
            Call Controla_Botoes(1)
            '
            frm_Principal.st_Status.Text = "Pronto."
            '
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    '
    Private Sub Alterar()
        Try
            ' Edit mode is only entered from a state where Editar is enabled, which
            ' Controla_Botoes(4) grants only with alter rights.
            If btn_Editar.Enabled = False Then
                Exit Sub
            End If
            '
            Call Controla_Botoes(3)
            '
            If txt_Entidade.Enabled = True Then
                txt_Entidade.Focus()
            End If
            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    '
    Private Sub Cancelar()
        Try
            ' With an entity code on screen the grid is reloaded, and otherwise the screen resets
            ' to a blank new record. The status text is not reset on either path.
            If IsNumeric(txt_Entidade.Text) Then
                Carrega_Grid()
            Else
                Call Type_Cast(Me)
                Call Controla_Botoes(1)
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    '
    Private Sub Excluir()
        Try
            If btn_Excluir.Enabled = False Then
                Exit Sub
            End If
            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()
            '
            If IsNumeric(lbl_Cod.Text) Then
                ' 4 + 32 + 256 is Yes/No, question icon, with No as the default button.
                If MsgBox("Confirma Exclusão da Tabela : " & txt_Entidade.Text & "?", 4 + 32 + 256, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If
                Loading_Inicia()
                Call Deleta_Dados("TBL_ENTIDADES_CONTATOS", "(CD_CONTATO = " & lbl_Cod.Text & ")")
                Loading_Fim()
            Else
                If MsgBox("Cancelar Cadastro?", 4 + 32 + 256, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If
            End If
            ' After deleting or cancelling, Novo(2) closes the recordset and leaves the screen
            ' ready for a new record without asking to save.
            Call Novo(2)
            '
            If txt_Entidade.Enabled = True Then
                txt_Entidade.Focus()
            End If
            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    '
    Private Sub Gravar(ByVal Comando As Byte)
        Try
            ' Salvar disabled means no editable record, which keeps callers such as Novo and
            ' Relatorio from saving a read-only screen.
            If btn_Salvar.Enabled = False Then
                Exit Sub
            End If
            ' TAB moves focus off the control being typed in before the checks below read the
            ' fields.
            SendKeys.Send("{TAB}")
            '
            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()
            '
            If IsNumeric(txt_Entidade.Text) = False Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Código do Produto é Obrigatório.")
            End If
            If Trim(txt_Contato.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Contato, "Nome do Contato é Obrigatório.")
            End If
            If IsNumeric(txt_Departamento.Text) = False Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "Código do Departamento é Obrigatório.")
            End If
            '
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", 48, My.Application.Info.Title)
                'Efetua a seleção de página
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If
            '
            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()
            '
            Call Loading_Inicia()
            '
            With TbContatos
                Dim Txt_Sql As String = ""
                ' A closed recordset, or an open one with no numeric lbl_Cod, is opened on the
                ' CD_CONTATO = 0 query so that AddNew can follow. An open recordset with a numeric
                ' lbl_Cod is used as it stands, and the fields below update its current row.
                If .State = ADODB.ObjectStateEnum.adStateClosed Then
                    Txt_Sql = "SELECT * FROM DBO.TBL_ENTIDADES_CONTATOS WHERE (CD_CONTATO = 0)"
                    .Open(Txt_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    Txt_Sql = String.Empty
                Else
                    If Not IsNumeric(lbl_Cod.Text) Then
                        .Close()
                        Txt_Sql = "SELECT * FROM DBO.TBL_ENTIDADES_CONTATOS WHERE (CD_CONTATO = 0)"
                        .Open(Txt_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                        Txt_Sql = String.Empty
                    End If
                End If
                '
                If Not IsNumeric(lbl_Cod.Text) Then
                    ' CD_USUARIO records who created the row and is set only on insert, while
                    ' CD_USUARIOAT is overwritten on every save.
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                End If
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_ENTIDADE").Value = txt_Entidade.Text
                .Fields("CD_DEPARTAMENTO").Value = txt_Departamento.Text
                .Fields("DS_CONTATO").Value = txt_Contato.Text
                .Fields("NR_DDD").Value = txt_DDD.Text
                .Fields("NR_TELEFONE").Value = txt_Telefone.Text
                .Fields("DS_EMAIL").Value = txt_Email.Text
                .Fields("DS_TIME").Value = txt_Time.Text
                ' Optional values that are blank, non-numeric or not a date are stored as NULL, so
                ' txt_Tipo "" gives CD_TIPO NULL while "7" stores 7. Plain text fields such as
                ' DS_HOBBY keep an empty string.
                If Trim(txt_Grupo.Text) <> "" Then
                    .Fields("DS_GRUPO_CONTATO").Value = txt_Grupo.Text
                Else
                    .Fields("DS_GRUPO_CONTATO").Value = DBNull.Value
                End If
                .Fields("DS_HOBBY").Value = txt_Hobby.Text
                .Fields("DS_OBS").Value = txt_OBS.Text
                '
                If IsNumeric(txt_Tipo.Text) Then
                    .Fields("CD_TIPO").Value = txt_Tipo.Text
                Else
                    .Fields("CD_TIPO").Value = DBNull.Value
                End If
                If IsNumeric(txt_Classificacao.Text) Then
                    .Fields("CD_CLASSIFICACAO").Value = txt_Classificacao.Text
                Else
                    .Fields("CD_CLASSIFICACAO").Value = DBNull.Value
                End If
                If IsDate(txt_DtNascimento.Text) Then
                    .Fields("DT_NASCIMENTO").Value = txt_DtNascimento.Text
                Else
                    .Fields("DT_NASCIMENTO").Value = DBNull.Value
                End If
                '
                .Fields("X_SEGUNDA").Value = cmb_Segunda.SelectedIndex
                .Fields("X_TERCA").Value = cmb_Terca.SelectedIndex
                .Fields("X_QUARTA").Value = cmb_Quarta.SelectedIndex
                .Fields("X_QUINTA").Value = cmb_Quinta.SelectedIndex
                .Fields("X_SEXTA").Value = cmb_Sexta.SelectedIndex
                .Fields("X_SABADO").Value = cmb_Sabado.SelectedIndex
                .Fields("X_DOMINGO").Value = cmb_Domingo.SelectedIndex
                '
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                '
                .Update()
            End With
            '
            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."
            '
            If Not IsNumeric(lbl_Cod.Text) Then
                ' After Update on an AddNew row, the recordset holds the key the database
                ' generated, and lbl_Cod now turns numeric. So the agenda copy runs only once per
                ' contact, and later edits do not reach the agenda.
                lbl_Cod.Text = TbContatos.Fields("CD_CONTATO").Value
                'Reliza a gravação da agenda telefonica com os dados da tela de contatos
                Gravar_Agenda_Telefonica()
            End If
            '
            Codigo_Pesquisado = lbl_Cod.Text
            ' Localizar uses Codigo_Pesquisado, which is set just above, to reload the saved
            ' record, and then the grid is refreshed.
            Call Localizar()
            Carrega_Grid()
            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            ' Discards the pending AddNew or field edits so the open recordset is not left
            ' mid-update after a failure.
            If TbContatos.State <> ADODB.ObjectStateEnum.adStateClosed Then TbContatos.CancelUpdate()
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Gravar_Agenda_Telefonica()
        Try

            frm_Principal.st_Status.Text = "Aguarde... Gravando Agenda Entidade."
            Application.DoEvents()

            ' The contact row is already saved when this runs. Errors here are caught locally, so
            ' Gravar still goes on to Localizar and Carrega_Grid.
            Dim Cmd As New ADODB.Command
            With Cmd
                .ActiveConnection = ConexaoBd.CnBanco
                .CommandText = "INSERT INTO DBO.TBL_AGENDA_TELEFONICA (    CD_ENTIDADE,                  CD_USUARIO,             CD_USUARIOAT,            NR_DDD,                    NR_TELEFONE,                    DS_EMAIL,                    DS_CONTATO) VALUES                                (?, ?, ?, ?, ?, ?, ?)"
                ' The ? placeholders are positional, so the order of the Append calls must match
                ' the column list in the INSERT. Each size is the text length plus one, so an
                ' empty field still gets size 1.
                .Parameters.Append(.CreateParameter("CD_ENTIDADE", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(txt_Entidade.Text) + 1, txt_Entidade.Text))
                .Parameters.Append(.CreateParameter("CD_USUARIO", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(CStr(Codigo_Usuario)) + 1, CStr(Codigo_Usuario)))
                .Parameters.Append(.CreateParameter("CD_USUARIOAT", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(CStr(Codigo_Usuario)) + 1, CStr(Codigo_Usuario)))
                .Parameters.Append(.CreateParameter("NR_DDD", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(txt_DDD.Text) + 1, txt_DDD.Text))
                .Parameters.Append(.CreateParameter("NR_TELEFONE", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(txt_Telefone.Text) + 1, txt_Telefone.Text))
                .Parameters.Append(.CreateParameter("DS_EMAIL", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(txt_Email.Text) + 1, txt_Email.Text))
                .Parameters.Append(.CreateParameter("DS_CONTATO", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(txt_Contato.Text) + 1, txt_Contato.Text))
                .Execute()
            End With

            frm_Principal.st_Status.Text = "Gravação Agenda Concluída com Sucesso."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

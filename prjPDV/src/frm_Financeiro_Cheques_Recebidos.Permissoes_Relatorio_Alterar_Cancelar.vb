' Loads this form's access rights for the current user and uses them to set the toolbar, field
' locking, report printing and the edit and cancel actions. Get_Permissao_User fills the shared
' TbPermissoes recordset, and Controla_Botoes, Relatorio and Alterar then read its X_INCLUIR,
' X_EXCLUIR and X_ALTERAR flags, so it must run before any of them. Controla_Botoes takes a mode
' number: 1 for a new entry, 3 for editing and 4 for browsing. Alterar and Cancelar move the form
' between these modes, and Cancelar reloads the saved record through Localizar when there is one.
Imports ADODB
Imports System.ComponentModel

Partial Public Class frm_Financeiro_Cheques_Recebidos
    Inherits System.Windows.Forms.Form

#Region "ROTINA PERMISSÕES E CONFIGURAÇÕES VISUAIS"

    ''' <summary>
    ''' Opens TbPermissoes with a client-side cursor, selecting the row that matches this form's
    ''' Name and Codigo_Usuario. When the include, delete and alter rights are all False, it appends
    ''' " - SOMENTE LEITURA" to the window title.
    ''' </summary>
    Private Function Get_Permissao_User() As Byte
        Try
            'Armazena a Permissao de Acesso do Usuario
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' DoEvents lets the status bar text repaint before the query blocks the UI thread.
            Application.DoEvents()
            With TbPermissoes
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            Dim Sql As String = "SELECT * " &
                                "FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS " &
                                "WHERE (DS_NOMEFORM = '" & Me.Name & "') AND " &
                                "(CD_CODUSUARIO = " & Codigo_Usuario & ")"
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPermissoes, Sql)
            Sql = String.Empty

            If ((TbPermissoes.Fields("X_INCLUIR").Value = False) And (TbPermissoes.Fields("X_EXCLUIR").Value = False) And (TbPermissoes.Fields("X_ALTERAR").Value = False)) Then
                Me.Text = Me.Text & " - SOMENTE LEITURA"
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    Private Sub Carrega_Imagens()
        'Configura Menu
        Try
            ' Images 0 to 9 of img_Menus are assigned in toolbar order, so the list needs at least
            ' ten images. A shorter list makes the indexing throw, and the Catch then shows
            ' Err.Description.
            bar_Menu.ImageList = frm_Principal.img_Menus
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

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Comando 1 prepares a new entry, 3 prepares editing and 4 prepares browsing, and any other
    ''' value only resets the status text. A user with no include, delete or alter right always ends
    ''' up with fields locked and New, Save, Edit and Delete disabled, whatever the mode.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            'Habilitar Opções de Acesso ao Menu.
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()

            If ((TbPermissoes.Fields("X_INCLUIR").Value = False) And (TbPermissoes.Fields("X_EXCLUIR").Value = False) And (TbPermissoes.Fields("X_ALTERAR").Value = False)) Then
                Habilita_Campo(2, Me) 'Habilita ou Desabilita os Campos do Formulário
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else
                Select Case Comando

                    Case 1
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Habilita_Campo(1, Me) 'Habilita ou Desabilita os Campos do Formulário
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True

                        Else
                            Habilita_Campo(2, Me) 'Habilita ou Desabilita os Campos do Formulário
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False

                        End If
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True
                        frm_Principal.st_Status.Text = "Buscando dados da Filial."
                        ' The branch field is prefilled with Codigo_Filial, and its Validating
                        ' handler is called directly with fresh CancelEventArgs so the branch
                        ' lookup runs as if the user had left the field.
                        txt_Filial.Text = Codigo_Filial
                        txt_Filial_Validating(Me, New CancelEventArgs)

                        ' Both dates default to the value returned by Busca_DataHora_Servidor(1),
                        ' and Formata_Campos is called after the values are set.
                        txt_DtLancamento.Text = Busca_DataHora_Servidor(1)
                        txt_DtBomPara.Text = Busca_DataHora_Servidor(1)
                        Call Formata_Campos()

                        frm_Principal.ErrorProvider.Clear()

                    ' Without the alter right, mode 3 changes nothing, and the buttons keep their
                    ' previous state.
                    Case 3
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Habilita_Campo(1, Me) 'Habilita ou Desabilita os Campos do Formulário
                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False
                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If
                            btn_Cancelar.Enabled = True
                        End If

                    ' In browse mode the fields are locked, New and Edit follow the include and
                    ' alter rights, and Save, Delete and Cancel are turned off.
                    Case 4
                        Habilita_Campo(2, Me) 'Habilita ou Desabilita os Campos do Formulário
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

            End If

            ' Only reached when no exception occurred, since the Catch leaves the status text as
            ' it was.
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "ROTINA PARA RELATÓRIO"

    ''' <summary>
    ''' Makes sure the record is saved before printing. With no numeric code it calls Gravar(0) and
    ''' stops if there is still no code afterwards. With a code and the alter right, while editing
    ''' (Edit disabled) it asks whether to save first.
    ''' </summary>
    Private Sub Relatorio()
        Try
            If Not (IsNumeric(lbl_Cod.Text)) Then
                Call Gravar(0)
                If Not (IsNumeric(lbl_Cod.Text)) Then
                    Exit Sub
                End If
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar(0)
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            ' Shows the print settings form before the report is configured.
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' For example, lbl_Cod "125" gives the shared filter
            ' "{SEL_FINANCEIRO_CHEQUES_RECEBIDOS.CD_LANCAMENTO} = 125". frm_Chamou records this
            ' form as the caller for the report routine.
            Ds_Formula_Relatorio = "{SEL_FINANCEIRO_CHEQUES_RECEBIDOS.CD_LANCAMENTO} = " & lbl_Cod.Text
            frm_Chamou = Me.Name
            Call Centra_Relatorio("rel_Cheque.lay", "IMPRESSÃO DE CHEQUES.", "Relatório de Título a Pagar", True, 0)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "ROTINA PARA ALTERAR E CANCELAR"

    Private Sub Alterar()
        Try
            ' Editing is refused when Get_Situacao_Periodo_Contabil_Fiscal reports the period
            ' closed for this company, branch and launch date.
            Dim blnFechado = Get_Situacao_Periodo_Contabil_Fiscal(Codigo_Empresa, txt_Filial.Text, txt_DtLancamento.Text)
            If blnFechado = True Then
                Exit Sub
            End If

            ' Edit is enabled only in browse mode with the alter right, so this check also blocks
            ' repeated edit requests while already editing.
            If btn_Editar.Enabled = False Then
                Exit Sub
            Else
                'Verifica Status 
                Call Controla_Botoes(3)
                ' Focus goes to txt_Entidade only when mode 3 has actually unlocked the fields.
                If txt_Entidade.Enabled = True Then
                    txt_Entidade.Focus()
                End If
            End If
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Cancelar()
        Try
            ' A numeric code means the record was saved: Codigo_Pesquisado receives the code and
            ' Localizar reloads it, which discards any unsaved changes. Otherwise the form is
            ' reset with Type_Cast and returns to new-entry mode.
            If IsNumeric(lbl_Cod.Text) = True Then
                Codigo_Pesquisado = lbl_Cod.Text
                Call Localizar()
            Else
                Call Type_Cast(Me)
                Call Controla_Botoes(1)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


#End Region

End Class

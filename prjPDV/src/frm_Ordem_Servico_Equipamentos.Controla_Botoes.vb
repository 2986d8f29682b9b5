' Sets up the equipment service-order form's toolbar and field states according to the current
' user's permissions. The permission flags X_INCLUIR, X_EXCLUIR and X_ALTERAR are read from the
' shared TbPermissoes recordset, which must already hold the user's row before Controla_Botoes
' runs. Controla_Botoes moves the form between a new-record state, an edit state and a read state
' after saving or cancelling. In the read state it passes snapshots of the screen fields to
' Grava_Vetor_Dados_Tela for change history. Each method reports exceptions through Trata_Erros
' instead of rethrowing them.
Partial Public Class frm_Ordem_Servico_Equipamentos
    Inherits System.Windows.Forms.Form

#Region "CONTROLES"

#End Region

#Region "VARIÁVEIS"

#End Region

#Region "METODOS"

    ''' <summary>
    ''' Opens TbPermissoes filtered by this form's name and the logged-in user, then reads the flags
    ''' from the current row to decide whether the title gets a read-only suffix.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte

        Try

            Dim Sql As String

            st_Status.Text = "Aguarde... Verificando Permissões de Acesso."

            ' DoEvents lets the status text repaint before the query blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            With TbPermissoes
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' Apostrophes in the form name are doubled so the name stays inside its SQL string
            ' literal; Codigo_Usuario is inserted as a bare number.
            Sql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Replace(Me.Name, "'", "''") & "')" & _
                  " AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"

            Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbPermissoes, Sql)

            Sql = String.Empty

            'Configuração para Usuario sem nenhuma Permissão
            If ((TbPermissoes.Fields("X_INCLUIR").Value = False) And _
                (TbPermissoes.Fields("X_EXCLUIR").Value = False) And _
                (TbPermissoes.Fields("X_ALTERAR").Value = False)) Then
                ' The suffix is appended to the existing caption rather than replacing it.
                Me.Text = Me.Text & " - SOMENTE LEITURA"
            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Function

    Private Sub Carrega_Imagens()

        Try

            ' Each image is taken by a fixed index from the main form's img_Menus list, so
            ' reordering that list changes these icons. An index beyond the list's count raises an
            ' exception, which Trata_Erros reports, and the remaining buttons keep their old
            ' images.
            Me.bar_Menu.ImageList = My.Forms.frm_Principal.img_Menus
            Me.btn_Novo.Image = My.Forms.frm_Principal.img_Menus.Images.Item(0)
            Me.btn_Editar.Image = My.Forms.frm_Principal.img_Menus.Images.Item(1)
            Me.btn_Excluir.Image = My.Forms.frm_Principal.img_Menus.Images.Item(22)
            Me.btn_Imprimir.Image = My.Forms.frm_Principal.img_Menus.Images.Item(4)
            Me.btn_Salvar.Image = My.Forms.frm_Principal.img_Menus.Images.Item(5)
            Me.btn_Cancelar.Image = My.Forms.frm_Principal.img_Menus.Images.Item(6)
            Me.btn_Ajuda.Image = My.Forms.frm_Principal.img_Menus.Images.Item(7)
            Me.btn_Informacao.Image = My.Forms.frm_Principal.img_Menus.Images.Item(8)
            Me.btn_Sair.Image = My.Forms.frm_Principal.img_Menus.Images.Item(9)
            Me.btn_Serie.Image = My.Forms.frm_Principal.img_Menus.Images.Item(10)
            Me.btn_Historico_Alteracoes.Image = My.Forms.frm_Principal.img_Menus.Images.Item(96)

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Comando 1 prepares a new record, 3 opens the loaded record for editing, and 4 returns to the
    ''' read state; any other value leaves the buttons unchanged. A user with none of the three
    ''' permissions is held in the read-only state whatever Comando is.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)

        Try

            st_Status.Text = "Aguarde... Configurando Menu."

            Application.DoEvents()

            'Configuração para Usuario sem nenhuma Permissão
            If ((TbPermissoes.Fields("X_INCLUIR").Value = False) And _
                (TbPermissoes.Fields("X_EXCLUIR").Value = False) And _
                (TbPermissoes.Fields("X_ALTERAR").Value = False)) Then
                Call Habilita_Campo(2, Me)

                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False

            Else
                Select Case Comando

                    'Novo
                    Case 1

                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Call Habilita_Campo(1, Me)

                            btn_Salvar.Enabled = True
                            ' Delete is enabled together with Save whenever inclusion is allowed,
                            ' regardless of X_EXCLUIR.
                            btn_Excluir.Enabled = True
                        Else
                            Call Habilita_Campo(2, Me)

                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If

                        Call Configura_Campos(Me)

                        ' Shrinking both snapshots to one element marks the record as new, so the
                        ' next Comando 4 stores a baseline without writing change history.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)

                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True

                        ' Focus is only requested when Habilita_Campo left the field enabled.
                        If txt_Equipamento.Enabled = True Then
                            txt_Equipamento.Focus()
                        End If

                        lbl_Equipamento.Text = ""

                        Call Formata_Campos()

                        Call Carrega_Dados_Cabecalho()

                        My.Forms.frm_Principal.ErrorProvider.Clear()

                        txt_DtEntrega.Text = Busca_DataHora_Servidor(1)

                        'Caso o Usuario tenha permissão para alterar
                    Case 3

                        ' Without X_ALTERAR this case leaves every button as it was.
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then

                            Call Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False
                            Call Configura_Campos(Me)

                            'Caso o Usuario tenha Permissão para Excluir
                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                                'Usuario não tem permissão de exclusão
                            Else
                                btn_Excluir.Enabled = False
                            End If

                            btn_Cancelar.Enabled = True

                        End If

                        'Salvar
                        'Cancelar
                    Case 4

                        Call Habilita_Campo(2, Me)

                        'Habilita Incluir
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            btn_Novo.Enabled = True
                            'Não tem permissão para incluir
                        Else
                            btn_Novo.Enabled = False
                        End If

                        btn_Salvar.Enabled = False

                        'Habilita Alterar
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            btn_Editar.Enabled = True
                            'Não tem permissão para alterar
                        Else
                            btn_Editar.Enabled = False
                        End If

                        btn_Excluir.Enabled = False
                        btn_Cancelar.Enabled = False

                        My.Forms.frm_Principal.ErrorProvider.Clear()

                        'Estado de Leitura, popula vetor de retorno
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        ' After Novo, Vetor_Dados_Anterior has length 1, so the first save only
                        ' records a snapshot. A later edit and save finds that multi-element
                        ' snapshot and logs the differences against lbl_ID.Text.
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Call Grava_Vetor_Dados_Tela(Me, "TBL_ORDEM_SERVICO_EQUIPAMENTOS", lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If

                        ' Both names now refer to the same array, which becomes the baseline for
                        ' the next save.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual

                End Select
            End If

            ' This line is skipped when an exception occurs, so the status bar then keeps the
            ' "Aguarde" text.
            st_Status.Text = "Pronto."

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

#End Region
End Class

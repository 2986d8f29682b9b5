' Holds the helper routines of a form that edits one stored network interface configuration,
' covering wired or wireless mode, IP, mask, gateway, DNS and proxy settings. Get_Permissao_User
' loads the current user's permission row for this form into the shared TbPermissoes recordset. It
' must run before Controla_Botoes, Relatorio or Alterar, because each of them reads the X_INCLUIR,
' X_ALTERAR and X_EXCLUIR fields from that recordset. Controla_Botoes switches the toolbar and
' field state by a command code and calls VerificaCampos, which enables or clears dependent fields
' from the combo selections. It also records change history by comparing two screen snapshots kept
' in Vetor_Dados_Anterior and Vetor_Dados_Atual.
Partial Public Class frm_Interface_Rede
    Inherits System.Windows.Forms.Form

#Region "Funcoes"

    ''' <summary>
    ''' Queries the permissions view for the row matching this form's Name and Codigo_Usuario,
    ''' leaving it open in TbPermissoes for the other methods. When include, delete and alter are
    ''' all false, it appends a read-only suffix to the caption. The return is 0 on both paths,
    ''' since Nothing converts to a zero Byte and the Catch path falls through to the default value.
    ''' </summary>
    Private Function Get_Permissao_User() As Byte

        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' DoEvents lets the status bar repaint before the database call blocks the UI thread.
            Application.DoEvents()

            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor keeps the rows in memory, so later methods can keep reading
                ' the fields after the query returns.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim SQL_Pesquisa As String = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Name & "')" & " AND " & "(CD_CODUSUARIO = " & Codigo_Usuario & ")"

            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPermissoes, SQL_Pesquisa)

            SQL_Pesquisa = String.Empty

            ' Only the current row's flags are tested, and this same three-flag test decides the
            ' locked state in Controla_Botoes.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Me.Text = Me.Text + " - SOMENTE LEITURA"
            End If

            Return Nothing

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Copies icons from the main form's shared image list onto the toolbar buttons by fixed
    ''' position, so reordering that list changes which icon each button shows.
    ''' </summary>
    Private Sub Carrega_Imagens()

        Try

            bar_Menu.ImageList = frm_Principal.img_Menus

            btn_Novo.Image = frm_Principal.img_Menus.Images.Item(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images.Item(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images.Item(2)
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images.Item(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images.Item(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images.Item(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)

            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images.Item(96)
            btn_TransferirConfiguracoes.Image = frm_Principal.img_Menus.Images.Item(60)
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Comando 1 prepares a new record, 3 enters edit mode and 4 returns to the view state. Any
    ''' other value changes only the status text. If the user has none of the three permissions,
    ''' Comando is ignored and the fields and the new, save, edit and delete buttons are disabled.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)

        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()

            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else

                Select Case Comando

                    'Novo
                    Case Is = 1
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            ' Delete is enabled alongside Save here without checking X_EXCLUIR,
                            ' unlike the edit case.
                            btn_Excluir.Enabled = True
                        Else
                            Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If
                        ' Shrinking both snapshots to one element makes the Length > 1 test in
                        ' case 4 false. So the first save after a new record writes no history and
                        ' only stores the baseline.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True
                        Formata_Campos()
                        ' Runs after Formata_Campos so the dependent fields end up disabled and
                        ' blank to match the combos' state.
                        VerificaCampos()
                        frm_Principal.ErrorProvider.Clear()

                        'Editar
                    Case Is = 3
                        ' Without alter permission this case changes nothing, and the buttons keep
                        ' their previous state.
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
                            VerificaCampos()
                        End If


                    Case Is = 4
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

                        ' Takes a snapshot of the current screen values, which case 4 compares
                        ' against the previous snapshot.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        'GRAVA HISTÓRICO DE ALTERAÇÕES
                        If Vetor_Dados_Anterior.Length > 1 Then
                            ' Reached only when an earlier case 4 stored a snapshot longer than
                            ' one element. It writes the differences between the old and new
                            ' values for the record whose key is shown in lbl_Cod.
                            Grava_Vetor_Dados_Tela(Me, "TBL_SAT_CONFIGURACOES_REDE", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If

                        ' The current snapshot becomes the baseline for the next case 4, so each
                        ' history write covers only the changes since the last one.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual

                End Select

            End If

            frm_Principal.st_Status.Text = "Pronto."

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' A combo at index 0 disables and blanks the fields that depend on it: the interface type
    ''' governs the wireless fields, the LAN type governs the addressing, credential and
    ''' proxy-choice fields, and the proxy choice governs the proxy fields.
    ''' </summary>
    Private Sub VerificaCampos()

        Try

            If cmb_TipoInterface.SelectedIndex = 0 Then

                txt_NomeRedeSemFio.Enabled = False
                cmb_TipoSeguranca.Enabled = False
                txt_SenhaWifi.Enabled = False

                txt_NomeRedeSemFio.Text = ""
                cmb_TipoSeguranca.SelectedIndex = 0
                txt_SenhaWifi.Text = ""

            Else
                txt_NomeRedeSemFio.Enabled = True
                cmb_TipoSeguranca.Enabled = True
                txt_SenhaWifi.Enabled = True
            End If

            If cmb_TipoRedeLan.SelectedIndex = 0 Then
                txt_EnderecoIP.Enabled = False
                txt_MascaraSubRede.Enabled = False
                txt_GatewayPadrao.Enabled = False
                txt_DNSPreferencial.Enabled = False
                txt_DNSAlternativo.Enabled = False
                txt_UsuarioRede.Enabled = False
                txt_SenhaRedeLan.Enabled = False
                cmb_Proxy.Enabled = False

                txt_EnderecoIP.Text = ""
                txt_MascaraSubRede.Text = ""
                txt_GatewayPadrao.Text = ""
                txt_DNSPreferencial.Text = ""
                txt_DNSAlternativo.Text = ""
                txt_UsuarioRede.Text = ""
                txt_SenhaRedeLan.Text = ""
                ' The LAN block resets the proxy combo before the proxy block below reads it. So
                ' LAN index 0 also clears the proxy fields in the same pass, and this order must
                ' be kept.
                cmb_Proxy.SelectedIndex = 0
            Else
                txt_EnderecoIP.Enabled = True
                txt_MascaraSubRede.Enabled = True
                txt_GatewayPadrao.Enabled = True
                txt_DNSPreferencial.Enabled = True
                txt_DNSAlternativo.Enabled = True
                txt_UsuarioRede.Enabled = True
                txt_SenhaRedeLan.Enabled = True
                cmb_Proxy.Enabled = True
            End If

            If cmb_Proxy.SelectedIndex = 0 Then
                txt_IPProxy.Enabled = False
                txt_PortaProxy.Enabled = False
                txt_UsuarioProxy.Enabled = False
                txt_SenhaProxy.Enabled = False

                txt_IPProxy.Text = ""
                txt_PortaProxy.Text = ""
                txt_UsuarioProxy.Text = ""
                txt_SenhaProxy.Text = ""
            Else
                txt_IPProxy.Enabled = True
                txt_PortaProxy.Enabled = True
                txt_UsuarioProxy.Enabled = True
                txt_SenhaProxy.Enabled = True
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Makes sure the record is stored before report setup. A non-numeric lbl_Cod means an unsaved
    ''' record, so it saves with Gravar(0) and stops if lbl_Cod is still not numeric afterwards. For
    ''' a stored record, a disabled Edit button signals edit mode, and a user with alter permission
    ''' is asked whether to save first.
    ''' </summary>
    Private Sub Relatorio()

        Try

            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                If Not btn_Editar.Enabled Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Gravar(0)
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."

            Application.DoEvents()


        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing unless Edit is currently enabled, which Controla_Botoes grants only with alter
    ''' permission. It then switches to edit mode and focuses txt_Empresa when that field was
    ''' enabled.
    ''' </summary>
    Private Sub Alterar()

        Try

            If Not btn_Editar.Enabled Then Exit Sub

            Controla_Botoes(3)

            If txt_Empresa.Enabled Then txt_Empresa.Focus()

            frm_Principal.st_Status.Text = "Pronto."

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region


End Class

' Loads the current user's rights for this form, gives the toolbar buttons icons from the main
' form's shared image list, and switches buttons and field editing between the new, edit and abort
' states. Controla_Botoes reads the current row of TbPermissoes, so that recordset must already be
' open on a row before it runs; Get_Permissao_User_OLD is the method here that opens it. The abort
' state takes a snapshot of the screen into Vetor_Dados_Atual and compares it with
' Vetor_Dados_Anterior to record changes. The main form's status bar is updated with DoEvents so
' it repaints while the work runs.
Imports ADODB

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Opens TbPermissoes with a client-side cursor on the shared connection, filtered by this
    ''' form's name and the user code, then marks the caption read-only when the insert, delete and
    ''' alter rights are all false.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' DoEvents lets the status text repaint before the query blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            Dim SQL As String
            ' Single quotes in the form name are doubled so it stays one SQL literal, e.g. a'b
            ' becomes 'a''b'; Codigo_Usuario is concatenated as a bare number.
            SQL = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Replace(Me.Name, "'", "''") & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
            Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbPermissoes, SQL)
            SQL = String.Empty
            ' Only the current row is read, so if the query returned no row the field access
            ' raises and control goes to the Catch.
            If (TbPermissoes("X_INCLUIR").Value = False) And (TbPermissoes("X_EXCLUIR").Value = False) And (TbPermissoes("X_ALTERAR").Value = False) Then
                ' The suffix is appended each time this runs, so a second call adds it again.
                Me.Text = Me.Text & " - SOMENTE LEITURA"
            End If
        Catch Exc As Exception
            ' Errors are passed to Trata_Erros with the method name and form name; no return value
            ' is assigned on any path.
            Call Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Function

    Private Sub Carrega_Imagens()
        Try
            ' Each index must exist in img_Menus, up to 116. A missing index throws, and every
            ' assignment after it is skipped through the Catch.
            Me.bar_Menu.ImageList = frm_Principal.img_Menus
            Me.btn_Novo.Image = frm_Principal.img_Menus.Images(0)
            Me.btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            Me.btn_Excluir.Image = frm_Principal.img_Menus.Images(22)
            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            Me.btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)
            Me.btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            Me.btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            Me.btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            Me.btn_Detalhamento.Image = frm_Principal.img_Menus.Images(10)
            Me.btn_Importar_Doc.Image = frm_Principal.img_Menus.Images(60)
            Me.btn_Custos.Image = frm_Principal.img_Menus.Images(69)
            Me.btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)
            Me.btn_Finalizar.Image = frm_Principal.img_Menus.Images(11)
            Me.btn_Cancelar_OS.Image = frm_Principal.img_Menus.Images(22)
            Me.btn_Nota.Image = frm_Principal.img_Menus.Images(21)
            Me.btn_Importar_Doc.Image = frm_Principal.img_Menus.Images(60)
            Me.btn_Orcamento.Image = frm_Principal.img_Menus.Images(114)
            Me.btn_Gerar_Pedido.Image = frm_Principal.img_Menus.Images(116)
            Me.btn_Copiar.Image = frm_Principal.img_Menus.Images(31)

        Catch Exc As Exception
            Call Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Comando 1 is new, 3 is edit and 4 is abort, as the case comments mark. Any other value only
    ''' updates the status text. When the user has no insert, delete or alter right, fields are
    ''' locked whatever Comando is.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)

        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            System.Windows.Forms.Application.DoEvents()

            If (TbPermissoes("X_INCLUIR").Value = False) And (TbPermissoes("X_EXCLUIR").Value = False) And (TbPermissoes("X_ALTERAR").Value = False) Then
                ' Mode 2 of Habilita_Campo is used wherever editing is off and mode 1 wherever it
                ' is on.
                Call Habilita_Campo(2, Me)
                Me.btn_Novo.Enabled = False
                Me.btn_Salvar.Enabled = False
                Me.btn_Editar.Enabled = False
                Me.btn_Excluir.Enabled = False
            Else

                Select Case Comando
                    Case 1 'Novo
                        If (TbPermissoes("X_INCLUIR").Value = True) Then
                            Call Habilita_Campo(1, Me)
                            Me.btn_Salvar.Enabled = True
                            ' In new mode, delete is enabled together with save.
                            Me.btn_Excluir.Enabled = True
                        Else
                            Call Habilita_Campo(2, Me)
                            Me.btn_Salvar.Enabled = False
                            Me.btn_Excluir.Enabled = False
                        End If
                        Call Configura_Campos(Me)

                        'Carrega campos auto incremento
                        Call Set_Registro_Bloqueado(True, 0, TbOrdem_Servico, Me)

                        ' Both snapshots shrink to one element. On a later abort,
                        ' Vetor_Dados_Anterior.Length is 1, so the first snapshot of a new record
                        ' is stored without logging a change.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)

                        Me.btn_Novo.Enabled = False
                        Me.btn_Editar.Enabled = False
                        Me.btn_Cancelar_OS.Enabled = True
                        Me.btn_Finalizar.Enabled = True

                        Vl_Desconto_Itens = ""
                        ' Discount, total and item count fields start at zero for a new order.
                        Me.ed_VlDesconto_Itens.Text = 0
                        Me.ed_VlDesconto_Servicos.Text = 0
                        Me.ed_VlTotalNF.Text = 0
                        Me.ed_NrItens.Text = 0

                        'Sugere Data Servidor
                        Me.txt_DtEmissao.Text = Dt_Servidor
                        Me.txt_DtEntrega.Text = Dt_Servidor
                        Me.txt_DtLancamento.Text = Dt_Servidor

                        'Sugere Hora Servidor
                        Me.txt_HrEntrega.Text = Busca_DataHora_Servidor(3)
                        ' Arrival time copies the delivery time, so both come from one server
                        ' reading.
                        Me.txt_HrChegada.Text = Me.txt_HrEntrega.Text

                        'Apresenta Situação OS Padrão
                        Me.txt_Status_Situacao.Text = Cd_Situacao
                        Me.lbl_Status_Situacao.Text = Ds_Situacao

                        Dim Cancela1 As New System.ComponentModel.CancelEventArgs

                        'Apresenta Status padrão
                        frm_Principal.st_Status.Text = "Validando Status."
                        System.Windows.Forms.Application.DoEvents()

                        ' If the default status code is not numeric, the status falls back to 1
                        ' and the validating handler is called directly to fill its label. The
                        ' Cancel flag in Cancela1 is never checked afterwards.
                        If IsNumeric(Cod_Status_Padrao) Then
                            Me.ed_Status.Text = Cod_Status_Padrao
                            Me.lbl_Status.Text = Ds_Status_Padrao
                        Else
                            Me.ed_Status.Text = 1
                            Call ed_Status_Validating(Me, Cancela1)
                        End If

                        Call Get_Cotacao_Moeda()

                        Call Formata_Campos()

                        'Tipo de Atendimento Padrão
                        Me.txt_Tipo_Atendimento.Text = Cod_Tipo_Atendimento
                        ' The validating handler is called directly so fields that depend on the
                        ' default attendance type are filled.
                        Call txt_Tipo_Atendimento_Validating(Me, New System.ComponentModel.CancelEventArgs)


                        ' Clears error markers that the handlers called above may have set.
                        frm_Principal.ErrorProvider.Clear()

                    Case 3 'Alterar
                        If (TbPermissoes("X_ALTERAR").Value = True) Then

                            ' A True result from lock mode 1 leaves the form read-only and exits
                            ' early, so the status text stays "Configurando Menu.". Without the
                            ' alter right, this branch changes nothing.
                            If Set_Registro_Bloqueado(True, 1, TbOrdem_Servico, Me) = True Then
                                Exit Sub
                            Else
                                Call Habilita_Campo(1, Me)
                                Me.btn_Salvar.Enabled = True
                                Me.btn_Editar.Enabled = False
                                Call Configura_Campos(Me)
                                If (TbPermissoes("X_EXCLUIR").Value = True) Then
                                    Me.btn_Excluir.Enabled = True
                                Else
                                    Me.btn_Excluir.Enabled = False
                                End If
                                ' Resets the change flag at the start of each edit.
                                X_Alterou_Valores = False
                            End If
                        End If

                    Case 4 'Abortar
                        Call Habilita_Campo(2, Me)

                        'Libera trava de alteração
                        Call Set_Registro_Bloqueado(True, 2, TbOrdem_Servico, Me)

                        If (TbPermissoes("X_INCLUIR").Value = True) Then
                            Me.btn_Novo.Enabled = True
                        Else
                            Me.btn_Novo.Enabled = False
                        End If

                        Me.btn_Salvar.Enabled = False

                        If (TbPermissoes("X_ALTERAR").Value = True) Then
                            Me.btn_Editar.Enabled = True
                        Else
                            Me.btn_Editar.Enabled = False
                        End If

                        Me.btn_Excluir.Enabled = False

                        ' CDbl throws on empty or non-numeric status text, which skips the rest of
                        ' this branch. Status 2 enables the OS cancel button and disables finish;
                        ' any other status does the reverse.
                        If CDbl(Me.ed_Status.Text) = 2 Then
                            Me.btn_Cancelar_OS.Enabled = True
                        Else
                            Me.btn_Cancelar_OS.Enabled = False
                        End If

                        If CDbl(Me.ed_Status.Text) <> 2 Then
                            Me.btn_Finalizar.Enabled = True
                        Else
                            Me.btn_Finalizar.Enabled = False
                        End If

                        frm_Principal.ErrorProvider.Clear()

                        'Guarda o Estado dos dados antes de salvar
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        ' A change is logged only when a previous snapshot longer than one element
                        ' exists. Example: new, then abort, then edit, then abort logs only on the
                        ' second abort.
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Call Grava_Vetor_Dados_Tela(Me, "TBL_ORDEM_SERVICO", Me.lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If

                        'Atribui o que foi lido para vetor anterior
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select
            End If

            ' Reached on every path except the early exit in the edit case and a thrown exception.
            frm_Principal.st_Status.Text = "Pronto."

        Catch Exc As Exception
            Call Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


End Class

' Sets the toolbar of the service-order item form from the current user's permissions for this
' screen, and opens the order report. Permissions are held in the shared TbPermissoes recordset,
' which Get_Permissao_User_OLD fills. Controla_Botoes reads its X_INCLUIR, X_ALTERAR and X_EXCLUIR
' fields on every call, so the recordset must be open on a row before any button command runs.
' Controla_Botoes acts on a new, edit or cancel command, and on cancel it compares screen
' snapshots to write a change log. Relatorio saves the record when needed before printing, and
' every method here sends its errors to Trata_Erros with the method name.
Imports ADODB
Imports nMivorio.Configuracoes.Dados
Imports nMivorio.Configuracoes.Dados.SubSis_Empresarial
Imports System.Reflection

Partial Public Class frm_Ordem_Servico_Produtos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nothing is ever assigned to the return value. The useful work is filling TbPermissoes for
    ''' this form and user, and marking the window title when the user can only read.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte

        Try
            ' DoEvents repaints the form so the status text shows before the database query blocks
            ' the UI thread.
            st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            Application.DoEvents()

            '-> Preenche Recordset com a Tabela da Permissão do Usuário do Sistema
            With TbPermissoes
                ' The connection and client-side cursor are set here, while the recordset is still
                ' closed, because ADO only accepts a CursorLocation change on a closed recordset.
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' The form name has its single quotes doubled so that a name such as O'X becomes
            ' 'O''X' and keeps the SQL literal intact. The user code is appended without quotes,
            ' as a number.
            Dim Sql As String = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE " & _
                                       "(DS_NOMEFORM = '" & Name.Replace("'", "''") & "') AND " & _
                                       "(CD_CODUSUARIO = " & Codigo_Usuario & ")"

            Call Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Name, TbPermissoes, Sql)
            Sql = String.Empty

            '--------------------------------------------
            '-> Verificando Permissão do Usuário do Sistema para cada Tela
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                ' Only when all three flags are False does the title gain the suffix, so "Itens"
                ' becomes "Itens - SOMENTE LEITURA". If the query returns no row, reading Fields
                ' raises an error, which the Catch below handles.
                Me.Text = Me.Text & " - SOMENTE LEITURA"
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try

    End Function

    Private Sub Carrega_Imagens()
        Try

            ' Every icon is an index into the shared frm_Principal.img_Menus list, so reordering
            ' that list changes these buttons. Serie and Detalhamento both use image 10.
            bar_Menu.ImageList = frm_Principal.img_Menus

            btn_Novo.Image = frm_Principal.img_Menus.Images(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images(22)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            btn_Serie.Image = frm_Principal.img_Menus.Images(10)
            btn_Detalhamento.Image = frm_Principal.img_Menus.Images(10)
            btn_Custos.Image = frm_Principal.img_Menus.Images(69)
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Comando is matched against Gerenciador_de_botoes values. A value with no matching Case
    ''' leaves the buttons unchanged and only resets the status text.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try

            st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()

            '-> Verificando Permissão do Usuário do Sistema para cada Tela
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then

                '-> Usuário não possui acesso a Inclusão e Alteração e Exclusão
                Call Habilita_Campo(TipoHabilitacao.Cancela, Me)

                ' With no insert, edit or delete rights, every command ends in this same locked
                ' state, whatever Comando holds.
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False

            Else

                Select Case Comando

                    Case Gerenciador_de_botoes.Btn_Novo

                        '-> Verificando Permissão do Usuário do Sistema para cada Tela
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then

                            '-> Usuário possui acesso a Inclusão
                            Call Habilita_Campo(TipoHabilitacao.Habilita, Me)

                            ' The insert right also enables Excluir in the new-record state.
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True

                        Else

                            '-> Usuário não possui acesso a Inclusão
                            Call Habilita_Campo(TipoHabilitacao.Cancela, Me)

                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If


                        Call Configura_Campos(Me)

                        ' Both snapshots are reset to one-element arrays. Because of this, a
                        ' cancel right after Novo sees Length = 1 and writes no log entry; it only
                        ' stores the snapshot.
                        Vetor_Dados_Atual = New String(0) {}
                        Vetor_Dados_Anterior = New String(0) {}
                        ' The promotion state and the price table to validate are cleared so that
                        ' values from the previous item do not carry into the new one.
                        X_Produto_Promocao = False
                        Promocao = Nothing
                        Ds_Mensagem_Promocao = ""

                        lbl_Tabela_Preco.Text = ""
                        lbl_Tabela_Preco_Nome.Text = ""

                        Cod_Tabela_Preco_Validar = ""

                        ' Novo and Editar are blocked until Cancelar returns the form to idle.
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True

                        If txt_Produto.Enabled = True Then
                            txt_Produto.Focus()
                        End If

                        txt_Motivo_VlUnitario.Visible = False
                        lab_Motivo_VlUnitario.Visible = False

                        txt_Vl_Unitario_Moeda.Enabled = False
                        Label_Vl_Unitario_Moeda.Enabled = False

                        If txt_Vl_Unitario_Moeda.Enabled = False Then
                            ' The currency price box was disabled just above, so this test hides
                            ' both currency columns of the grid.
                            dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = False
                            dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = False
                        Else
                            dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = True
                            dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = True
                        End If

                        '-> Formata Caixas de Diversos
                        Call Formata_Campos()

                        '-> Carrego os Dados do Cabeçalho para controle de utilização dos Campos
                        Call Carrega_Dados_Cabecalho()

                        ' Clears validation markers left by an earlier save attempt.
                        frm_Principal.ErrorProvider.Clear()

                    ' Without X_ALTERAR this branch changes nothing, and the form stays in its
                    ' current state.
                    Case Gerenciador_de_botoes.Btn_Editar

                        '-> Verificando Permissão do Usuário do Sistema para cada Tela
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then

                            '-> Usuário possui acesso a Alteração
                            Call Habilita_Campo(TipoHabilitacao.Habilita, Me)

                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False

                            Call Configura_Campos(Me)

                            ' Delete is granted separately from edit, so an editor may still be
                            ' denied Excluir.
                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If

                            btn_Cancelar.Enabled = True

                            txt_Vl_Unitario_Moeda.Enabled = False
                            Label_Vl_Unitario_Moeda.Enabled = False

                            If txt_Vl_Unitario_Moeda.Enabled = False Then
                                dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = False
                                dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = False
                            Else
                                dgv_Detalhamento.Columns("VL_UNITARIO_MOEDA").Visible = True
                                dgv_Detalhamento.Columns("VL_TOTAL_MOEDA").Visible = True
                            End If

                        End If

                    ' Cancel returns to idle, re-enabling Novo and Editar only as far as the
                    ' permissions allow.
                    Case Gerenciador_de_botoes.Btn_Cancelar

                        '-> Pode Cancelar
                        Call Habilita_Campo(TipoHabilitacao.Cancela, Me)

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

                        ' Only when the form was opened from frm_Ordem_Servico is the promotion
                        ' re-checked. The check takes the payment form and issue date from that
                        ' form and passes txt_VlUnitario along with the promotion variables. Other
                        ' callers skip this step.
                        If frm_Chamou_Item = "frm_Ordem_Servico" Then
                            '-> Verifica se o Produto é promocional e Retorna se existe Valor Promocional
                            Call Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Ordem_Servico.txt_FrPagto.Text, frm_Ordem_Servico.txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, False, Promocao)
                        ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then
                        End If

                        '-> Tratamento para gravar Log de Alterações
                        Vetor_Dados_Atual = CType(Carrega_Vetor_Dados_Tela(Me), String())

                        If Vetor_Dados_Anterior.Length > 1 Then
                            ' A log row for TBL_ORDEM_SERVICO_ITENS, keyed by lbl_ID, is written
                            ' only when an earlier snapshot of more than one element exists. The
                            ' current snapshot then becomes the baseline for the next cancel.
                            Call Grava_Vetor_Dados_Tela(Me, "TBL_ORDEM_SERVICO_ITENS", lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If

                        '-> Tratamento para gravar Log de Alterações
                        Vetor_Dados_Anterior = Vetor_Dados_Atual


                End Select

            End If

            ' This is reached only when no exception occurred, so after an error the status text
            ' keeps its "Aguarde..." message.
            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub Relatorio()
        Try

            ' A non-numeric ID means the item is not yet saved. Gravar(0) inserts it, and if the
            ' ID is still not numeric afterwards, the insert was abandoned and printing stops. For
            ' a saved record, a user with edit rights who is in edit mode (Editar disabled) is
            ' asked whether to save first.
            If Not IsNumeric(lbl_ID.Text) Then
                '-> Caso necessário a Inclusão
                Gravar(0)

                '-> Se a inclusão do pedido foi cancelada
                If Not IsNumeric(lbl_ID.Text) Then Exit Sub

            ElseIf TbPermissoes.Fields.Item("X_ALTERAR").Value = True Then

                '-> Caso usuário não tenha permissão
                If btn_Editar.Enabled = False Then
                    '-> Caso necessário a Inclusão
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Gravar(0)
                End If

            End If

            st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            Dim Nm_Relatorio As String
            Dim Ds_Titulo As String

            ' The print settings form is centred without being maximised before the report is
            ' configured.
            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' The report filter selects one order by the code in ed_Ordem. For example, 123 gives
            ' "{SEL_ORDEM_SERVICO.CD_ORDEM} = 123". The code is stored in the shared
            ' Ds_Formula_Relatorio variable.
            Ds_Formula_Relatorio = "{SEL_ORDEM_SERVICO.CD_ORDEM} = " & ed_Ordem.Text

            Nm_Relatorio = "rel_Ordem_Servico.lay"
            Ds_Titulo = "DADOS DA ORDEM DE SERVIÇO."

            ' Opens the rel_Ordem_Servico.lay layout with the title and caption given here, using
            ' the filter built above.
            Call Centra_Relatorio(Nm_Relatorio, Ds_Titulo, "Relatório da Ordem de Serviço", False, 0)


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

End Class

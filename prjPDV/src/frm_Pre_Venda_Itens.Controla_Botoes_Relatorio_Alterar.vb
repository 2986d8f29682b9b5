Imports DirectShowLib.DsGuids
Imports DirectShowLib.Utils
Imports Mivorio.Empresarial.Utilitarios
Imports nMivorio.Tools.Ninject
Imports Mivorio.Empresarial.Repositorio.Repositorios
Imports Mivorio.Empresarial.Entities.Models
Imports Mivorio.Empresarial.Entities.Repositorios.Parametros


Partial Public Class frm_Pre_Venda_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read-only is flagged when the user lacks all three rights: include, delete and alter. Keep
    ''' this test in step with the one in Controla_Botoes that locks the fields.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte
        Try
            st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' DoEvents lets the status text repaint before the database query blocks the form.
            Application.DoEvents()

            Dim StrSql As String = "" ' StrSql de pesquisa

            ' Pegando as Permissões de Menu
            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = 3 ' adUseClient
            End With
            StrSql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, TbPermissoes, StrSql)
            StrSql = String.Empty
            '  Permissões de Botões de Menus
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Me.Text = Me.Text & " - SOMENTE LEITURA"
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally
        End Try
    End Function
    Private Sub Carrega_Imagens()
        Try
            bar_Menu.ImageList = frm_Principal.img_Menus
            btn_Novo.Image = frm_Principal.img_Menus.Images.Item(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images.Item(1)
            ' Indexes are positions in frm_Principal.img_Menus, so reordering that list changes
            ' these icons. An index out of range throws, is reported through Trata_Erros, and
            ' leaves the remaining buttons without images.
            btn_Excluir.Image = frm_Principal.img_Menus.Images.Item(22)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images.Item(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images.Item(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images.Item(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)

            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images.Item(96)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            ' Precisamos associar ao menu e associar sua permissão ( se ele poder visualizar os botões headers.) 11/04/2016
            st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()
            '  Permissões de ToolStrip.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Call Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else
                ' Comando 2 has no branch here, so only the status text changes for it.
                Select Case Comando '     1-Novo     2-Cancelado    3-Alterado     4-Salvo 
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
                        ' A one-element array has Length 1, which keeps the Length > 1 test in the
                        ' save branch false. The first save after a new item is therefore not
                        ' compared for the change log.
                        Vetor_Dados_Atual = New String(0) {}
                        Vetor_Dados_Anterior = New String(0) {}
                        X_Produto_Promocao = False
                        Promocao = Nothing
                        Ds_Mensagem_Promocao = ""
                        lbl_Tabela_Preco.Text = ""
                        Cod_Tabela_Preco_Validar = ""
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True
                        If txt_Produto.Enabled Then
                            txt_Produto.Focus()
                        End If
                        ' Only the unit price depends on X_Altera_Valor_Pre_Venda. The discount
                        ' and surcharge fields are always enabled for a new item.
                        If Not X_Altera_Valor_Pre_Venda Then
                            txt_VlUnitario.Enabled = False
                        Else
                            txt_VlUnitario.Enabled = True
                        End If

                        txt_Motivo_VlUnitario.Visible = False
                        lab_Motivo_VlUnitario.Visible = False
                        txt_VlDesconto.Enabled = True
                        txt_PrDesconto.Enabled = True
                        lab_VlDesconto.Enabled = True
                        lab_PrDesconto.Enabled = True
                        txt_VlAcrescimo.Enabled = True
                        txt_PrAcrescimo.Enabled = True
                        lab_VlAcrescimo.Enabled = True
                        lab_PrAcrescimo.Enabled = True
                        Call Formata_Campos()
                        Call Carrega_Dados_Cabecalho()
                        frm_Principal.ErrorProvider.Clear()
                        ' Parametro vinculação pro desconto aos meios de pagamento.
                        If X_Usa_Desconto_Valor = True Then
                            Usar_Desconto_Vinculado_Forma_Pagamento()
                        End If
                    Case 3
                        ' Without the alter right nothing changes here, and the buttons keep their
                        ' previous state.
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Call Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False
                            ' In edit mode, Delete needs both the alter and the delete rights.
                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If
                            btn_Cancelar.Enabled = True
                            If Not X_Altera_Valor_Pre_Venda Then
                                txt_VlUnitario.Enabled = False
                            Else
                                txt_VlUnitario.Enabled = True
                            End If
                            ' Parametro vinculação pro desconto aos meios de pagamento.
                            If X_Usa_Desconto_Valor = True Then
                                Usar_Desconto_Vinculado_Forma_Pagamento()
                            End If
                        End If
                    Case 4
                        ' After a save the fields are locked. New and Edit follow the user's
                        ' rights, and Delete and Cancel are always off.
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

                        ' This runs before the screen snapshot is taken, so anything it writes
                        ' into txt_VlUnitario is part of that snapshot.
                        Call Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Pre_Venda.txt_FrPagto.Text, frm_Pre_Venda.txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, False, Promocao)

                        ' Pegando os Dados existentes na Tela.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)
                        ' Only a snapshot loaded from an existing record has more than one
                        ' element, so only those saves are compared and logged.
                        If Vetor_Dados_Anterior.Length > 1 Then ' Rotina de Padronização para o Log.
                            Call Grava_Vetor_Dados_Tela(Me, "TBL_PDV_PRE_VENDA_ITENS", lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If
                        ' The saved screen becomes the baseline for the next save's comparison.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select
            End If
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Relatorio()
        Try
            ' Printing is always refused here; the method only shows this message.
            MsgBox("Impressão de Pré-Venda não Permitida. [EM ACORDO COM PAF-ECF]", vbInformation + vbOKOnly, My.Application.Info.Title)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    Private Sub Alterar()
        Try
            ' Returning while the Edit button is disabled makes the button state set by
            ' Controla_Botoes also gate this path.
            If btn_Editar.Enabled = False Then Exit Sub
            ' CDbl throws on empty or non-numeric status text. The Catch below then reports the
            ' error and the form does not enter edit mode.
            If CDbl(frm_Pre_Venda.ed_Status.Text) = 2 Then ' Status Finalizada.    09/06/2016
                MsgBox("Atenção... Pré-Venda Nr. " & frm_Pre_Venda.lbl_Cod.Text & " FINALIZADA OU FATURADA." & Chr(13) & "IMPOSSÍVEL FAZER ALTERAÇÕES. Pois ela gerou Cupom Fiscal.", vbInformation + vbOKOnly, My.Application.Info.Title)
                Exit Sub
            Else
                ' When the record is outside the allowed edit window, this exits without changing
                ' any buttons or fields.
                If Verifica_Dias_Alterar_Dados(Me, Me.ed_DtCadastro.Text) = False Then
                    Exit Sub
                End If
            End If
            ' Controla_Botoes(3) is reached only when the order is not finalized and is still
            ' within the edit window.
            Call Controla_Botoes(3)
            If txt_Produto.Enabled Then txt_Produto.Focus()
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
End Class

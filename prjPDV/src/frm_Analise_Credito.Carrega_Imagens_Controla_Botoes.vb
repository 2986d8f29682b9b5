' Puts icons from the main form's shared menu image list onto this credit-analysis form's buttons,
' and enables or disables buttons and fields from a command code and the permission record in
' TbPermissoes. Controla_Botoes also keeps the audit snapshots Vetor_Dados_Anterior and
' Vetor_Dados_Atual: a new record resets them, and a save or cancel compares the current screen
' with the previous snapshot and then makes the current one the new baseline. Each method reports
' any exception through Trata_Erros instead of throwing it.
Imports nMivorio.Tools
Imports System.ComponentModel.DataAnnotations

Partial Public Class frm_Analise_Credito
    Inherits Form

#Region "Funcoes"
    Private Sub Carrega_Imagens()
        Try

            bar_Menu.ImageList = frm_Principal.img_Menus   'carrega a imagem com todas as imagens que serao utilizadas no menu da tela.

            ' Toolbar buttons take indexes 0 through 9 in order. The per-tab Salvar and Novo
            ' buttons reuse indexes 5 and 0.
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

            btn_Salvar_Bem.Image = frm_Principal.img_Menus.Images(5)
            btn_Salvar_Consulta.Image = frm_Principal.img_Menus.Images(5)
            btn_Salvar_Referencia.Image = frm_Principal.img_Menus.Images(5)
            btn_Salvar_Conta.Image = frm_Principal.img_Menus.Images(5)
            btn_Salva_Socio.Image = frm_Principal.img_Menus.Images(5)
            btn_Salvar_Garantia.Image = frm_Principal.img_Menus.Images(5)

            btn_Novo_Bem.Image = frm_Principal.img_Menus.Images(0)
            btn_Novo_Consulta.Image = frm_Principal.img_Menus.Images(0)
            btn_Novo_Referencia.Image = frm_Principal.img_Menus.Images(0)
            btn_Novo_Conta.Image = frm_Principal.img_Menus.Images(0)
            btn_Novo_Socio.Image = frm_Principal.img_Menus.Images(0)
            btn_Novo_Garantia.Image = frm_Principal.img_Menus.Images(0)

            ' Index 96 means the list must hold at least 97 images. Otherwise Images(96) throws,
            ' the catch reports it, and only this last assignment is lost, since it comes last.
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)

        Catch ex As Exception
            ' The report carries the exception text plus the running method's name, taken by
            ' reflection, so the same line works unchanged in either method.
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Controla_Botoes(Comando As Byte)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            ' DoEvents lets the status bar repaint the waiting text before the buttons are
            ' reconfigured.
            Application.DoEvents()
            ' When all three permissions are false, the form is locked and the editing buttons are
            ' disabled whatever Comando is. The Select below only runs if at least one permission
            ' is true.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else

                ' Comando values other than 1, 3 and 4 match no case, so only the status text
                ' changes.
                Select Case Comando
                    Case 1 'Botão novo.
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If
                        ' ReDim (0 To 0) leaves each array with length 1. This makes the Length >
                        ' 1 test at the next save skip the audit write, so a brand-new record
                        ' produces no change history.
                        ReDim Vetor_Dados_Atual(0 To 0)
                        ReDim Vetor_Dados_Anterior(0 To 0)
                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True
                        ' The code and description labels are filled only for a positive
                        ' Cod_Entidade. Otherwise they keep whatever text they already had.
                        If Cod_Entidade > 0 Then
                            lbl_Cod.Text = Cod_Entidade
                            lbl_Entidade.Text = Desc_Entidade
                        End If
                        Vl_Limite = 0
                        txt_VlLimite_Credito.Text = 0
                        frm_Principal.ErrorProvider.Clear()
                        ' The credit-limit field depends only on X_Altera_VlLimite_Credito, not on
                        ' the table permissions, so a user may edit a record but not its limit.
                        If X_Altera_VlLimite_Credito = False Then
                            lab_VlLimite_Credito.Enabled = False
                            txt_VlLimite_Credito.Enabled = False
                        Else
                            lab_VlLimite_Credito.Enabled = True
                            txt_VlLimite_Credito.Enabled = True
                        End If
                    Case 3 'Botão Editar
                        ' Without X_ALTERAR this case changes nothing, and every button stays as
                        ' it was.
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

                            If X_Altera_VlLimite_Credito = False Then
                                lab_VlLimite_Credito.Enabled = False
                                txt_VlLimite_Credito.Enabled = False
                            Else
                                lab_VlLimite_Credito.Enabled = True
                                txt_VlLimite_Credito.Enabled = True
                            End If

                        End If
                    Case 4 'Botoes Salvar e Cancelar.
                        ' Save and Cancel share this reset. Novo and Editar come back only if the
                        ' matching permission is true, and Excluir and Cancelar are always
                        ' disabled.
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

                        tab_Acessos.Enabled = True

                        '####################################################################################################
                        'Gravar Alterações da Auditoria
                        'gravar os dados da Auditoria.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        ' Example: after a new record, the previous snapshot has length 1, so
                        ' nothing is written. After an edit, the previous snapshot is the screen
                        ' as saved last time, so the differences are written against lbl_Cod.
                        If Vetor_Dados_Anterior.Length > 1 Then
                            Grava_Vetor_Dados_Tela(Me, "TBL_ANALISE_CREDITO", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)
                        End If

                        ' The array is assigned by reference, so the baseline for the next save is
                        ' this same snapshot.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                        '####################################################################################################

                End Select
            End If


            ' This is reached only when no exception occurs. After an error the status bar keeps
            ' the waiting message.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class

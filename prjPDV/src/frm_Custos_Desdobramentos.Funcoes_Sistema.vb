' Helpers for this form that load the current user's permission row, assign toolbar icons, and
' switch fields and buttons between editing and browsing states. Get_Permissao_User fills
' TbPermissoes, and Controla_Botoes reads its X_INCLUIR, X_EXCLUIR and X_ALTERAR fields on every
' call, so the permission query must run before any state change. When all three flags are false,
' the form stays read-only whatever command is passed. In the new-record state the form also
' suggests the item number, competence month, launch date and the share of the total still to be
' split.
Imports prj_PDV.nMivorio.Tools
Imports Mivorio.Empresarial.Negocios.ValidationManager
Imports Mivorio.Empresarial.Design.ViewModels

Partial Public Class frm_Custos_Desdobramentos
    Inherits System.Windows.Forms.Form

#Region "Funções do Sistema"

    ''' <summary>
    ''' Queries the permission view for this form's name and the logged-in user's code through
    ''' Abrir_RecordSet. The result stays in the TbPermissoes field so that later Controla_Botoes
    ''' calls can read the flags without querying again.
    ''' </summary>
    Private Function Get_Permissao_User() As Byte
        Try
            st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' DoEvents lets the status text repaint before the query blocks the UI thread.
            Application.DoEvents()
            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                ' In ADO, 3 means a client-side cursor, so the rows are fetched into the
                ' recordset.
                .CursorLocation = 3

                Dim ls_SQL As String = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS" & _
                                       " WHERE (DS_NOMEFORM = '" & Me.Name & "')" & _
                                       " AND (CD_CODUSUARIO = " & Variaveis.Codigo_Usuario & ")"
                Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Me.TbPermissoes, ls_SQL)
                ls_SQL = String.Empty
                ' A user with none of the include, delete or alter rights sees the caption marked
                ' as read-only. The rest of the read-only handling is in Controla_Botoes.
                If (TbPermissoes.Fields("X_INCLUIR").Value = False) And (TbPermissoes.Fields("X_EXCLUIR").Value = False) And (TbPermissoes.Fields("X_ALTERAR").Value = False) Then
                    Me.Text = Me.Text & " - SOMENTE LEITURA"
                End If
            End With
        Catch ex As Exception
            ' Any failure, including a missing permission row, is passed to Trata_Erros with the
            ' method name, so callers never see the exception.
            Call Trata_Erros(ex.Message & vbNewLine & _
                 "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
        Exit Function
    End Function

    Private Sub Carrega_Imagens()
        Try
            ' The icons come from the shared list on frm_Principal by position. An index outside
            ' that list raises an error, and the handler then only shows a message box.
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

            btn_Pesquisa_Lancamentos.Image = frm_Principal.img_Menus.Images(128)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Comando 1 prepares a new entry, 3 enables editing, and 4 returns to browsing. Any other
    ''' value changes only the status text.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()
            If (TbPermissoes.Fields("X_INCLUIR").Value = False) And (TbPermissoes.Fields("X_EXCLUIR").Value = False) And (TbPermissoes.Fields("X_ALTERAR").Value = False) Then
                ' The read-only branch ignores Comando entirely.
                Call Habilita_Campo(TpStatus.Desabilita, Me)

                Me.btn_Novo.Enabled = False
                Me.btn_Salvar.Enabled = False
                Me.btn_Editar.Enabled = False
                Me.btn_Excluir.Enabled = False
            Else
                Select Case Comando
                    Case 1
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Call Habilita_Campo(TpStatus.Habilita, Me)

                            Me.btn_Salvar.Enabled = True
                            Me.btn_Excluir.Enabled = True
                        Else
                            Call Habilita_Campo(TpStatus.Desabilita, Me)

                            Me.btn_Salvar.Enabled = False
                            Me.btn_Excluir.Enabled = False
                        End If

                        ' In the new-entry state, Novo and Editar are disabled and Cancelar is
                        ' enabled, whether or not the include right is held.
                        Me.btn_Novo.Enabled = False
                        Me.btn_Editar.Enabled = False
                        Me.btn_Cancelar.Enabled = True
                        If txt_Centro_Custo.Enabled Then txt_Centro_Custo.Focus()
                        ' Me.Tag "1" to "6" chooses the CD_ORIGEM used to find the next item under
                        ' Cd_Lancamento. Any other Tag leaves ed_Item as it is.
                        Select Case Me.Tag
                            Case "1"
                                Me.ed_Item.Text = Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 1")
                            Case "2"
                                Me.ed_Item.Text = Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 2")
                            Case "3"
                                Me.ed_Item.Text = Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 3")
                            Case "4"
                                Me.ed_Item.Text = Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 4")
                            Case "5"
                                Me.ed_Item.Text = Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 5")
                            Case "6"
                                Me.ed_Item.Text = Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 6")
                        End Select
                        ' Keeps only the month and year of ed_DtEmissao as MM/yyyy. A non-date
                        ' value there raises an error, which goes to Trata_Erros.
                        ed_DtCompetencia.Text = Format(CDate(ed_DtEmissao.Text), "MM/yyyy")

                        ' The flag chooses between the server's current date and the origin
                        ' launch's date.
                        If Not X_Sugerir_Data_Lancamento_Desdobro_Igual_Lcto_Origem Then
                            txt_DtLancamento.Text = Busca_DataHora_Servidor(TpBusca.Resumida)
                        Else
                            Sugerir_Data_Origem()
                        End If

                        ' With no split rows yet, the whole total at 100% is suggested. Otherwise
                        ' the remainder is suggested: for a total of 1000 with 250 already split,
                        ' the cost is 750 and the percentage is 100 - 25 = 75. Parsing follows the
                        ' current culture, as the "100,00" literal assumes a decimal comma.
                        If dgv_Detalhamento.RowCount <= 0 Then
                            txt_NrPercentual.Text = "100,00"
                            txt_VlCusto.Text = ed_VlTotal.Text
                        Else
                            txt_VlCusto.Text = CDbl(ed_VlTotal.Text) - CDbl(ed_TotalVl_Desdobrado.Text)
                            txt_NrPercentual.Text = (CDbl(ed_TotalVl_Desdobrado.Text) / CDbl(ed_VlTotal.Text)) * 100
                            txt_NrPercentual.Text = 100 - CDbl(txt_NrPercentual.Text)
                        End If
                        frm_Principal.ErrorProvider.Clear()

                        ' Formata_Campos runs after the values are filled, so it formats the
                        ' suggested numbers.
                        Call Formata_Campos()
                    Case 3
                        ' Without the alter right, state 3 changes nothing, and the buttons keep
                        ' their previous state.
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Call Habilita_Campo(TpStatus.Habilita, Me)

                            Me.btn_Salvar.Enabled = True
                            Me.btn_Editar.Enabled = False
                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                Me.btn_Excluir.Enabled = True
                            Else
                                Me.btn_Excluir.Enabled = False
                            End If
                            Me.btn_Cancelar.Enabled = True
                        End If
                    Case 4
                        ' The browsing state locks the fields. Novo and Editar then follow the
                        ' include and alter rights.
                        Call Habilita_Campo(TpStatus.Desabilita, Me)

                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Me.btn_Novo.Enabled = True
                        Else
                            Me.btn_Novo.Enabled = False
                        End If
                        Me.btn_Salvar.Enabled = False
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            Me.btn_Editar.Enabled = True
                        Else
                            Me.btn_Editar.Enabled = False
                        End If
                        Me.btn_Excluir.Enabled = False
                        Me.btn_Cancelar.Enabled = False
                        frm_Principal.ErrorProvider.Clear()
                End Select
            End If
            ' Reached only when no exception occurred, so after an error the status keeps its
            ' "Aguarde" text.
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                 "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
        Exit Sub
    End Sub

#End Region

    ''' <summary>The split's launch date is the origin launch's date (ed_DtEmissao, its DT_LANCAMENTO).</summary>
    Private Sub Sugerir_Data_Origem()
        ' When ed_DtEmissao does not hold a date, txt_DtLancamento keeps its previous text.
        ' Otherwise any time part is dropped by the dd/MM/yyyy format.
        If IsDate(ed_DtEmissao.Text) Then txt_DtLancamento.Text = Format(CDate(ed_DtEmissao.Text), "dd/MM/yyyy")
    End Sub

End Class

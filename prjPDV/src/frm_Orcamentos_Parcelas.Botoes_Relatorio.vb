' Runs the installment screen of a quote: it enables fields and toolbar buttons from user
' permissions, sets toolbar images, prints the quote report, enters edit mode and deletes one
' installment. The permission recordset TbPermissoes is shared state. Get_Permissao_User_OLD opens
' it, and Controla_Botoes, Relatorio and the read-only caption read its X_INCLUIR, X_EXCLUIR and
' X_ALTERAR flags, so it must be open before those run. Alterar and Excluir first check the
' calling screen named in frm_Chamou_Parcelas for a finished or expired quote. Every method
' reports exceptions through Trata_Erros with its own name instead of rethrowing.
Imports prj_PDV.Rotinas
Imports System.Windows.Forms
Imports ADODB


Partial Public Class frm_Orcamentos_Parcelas
    Inherits System.Windows.Forms.Form

#Region "Funcoes Locais"

    ''' <summary>
    ''' Opens TbPermissoes with the rows for this form and the current user, then reads only the
    ''' current row's flags; when all three are False the caption gets a read-only suffix.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte
        Try
            st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' DoEvents lets the status text repaint before the query blocks the UI thread.
            Application.DoEvents()

            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPermissoes, "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")")

            ' VB's And does not short-circuit, so all three fields are read; if the query returned
            ' no rows, reading Value at EOF raises an ADO error and control goes to the Catch.
            If (TbPermissoes.Fields.Item("X_INCLUIR").Value = False) And
               (TbPermissoes.Fields.Item("X_EXCLUIR").Value = False) And
               (TbPermissoes.Fields.Item("X_ALTERAR").Value = False) Then
                Me.Text += " - SOMENTE LEITURA"
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    Private Sub Carrega_Imagens()
        Try

            ' Indices are positions in frm_Principal.img_Menus; an index beyond the list throws,
            ' and the Catch leaves every later button without its image.
            Nav_Bar.ImageList = frm_Principal.img_Menus
            btn_Novo.Image = frm_Principal.img_Menus.Images.Item(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images.Item(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images.Item(2)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images.Item(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images.Item(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images.Item(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
            btn_GerarParcelas.Image = frm_Principal.img_Menus.Images.Item(11)
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images.Item(96)


            ' Only the PDV counter caller gets image 127 for the multi-delete button; every other
            ' caller gets 135.
            If frm_Chamou = "frm_Orcamentos_Balcao_PDV" Then
                btn_Excluir_Multiplo.Image = frm_Principal.img_Menus.Images.Item(127)
            Else
                btn_Excluir_Multiplo.Image = frm_Principal.img_Menus.Images.Item(135)
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Comando 1 prepares a new record, 3 enters editing, 4 returns to browsing; other values
    ''' change only the status text. When all three permission flags are False, the read-only branch
    ''' runs whatever Comando is.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try
            st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()

            If (TbPermissoes.Fields.Item("X_INCLUIR").Value = False) And
                   (TbPermissoes.Fields.Item("X_EXCLUIR").Value = False) And
                   (TbPermissoes.Fields.Item("X_ALTERAR").Value = False) Then
                ' Mode 2 of Habilita_Campo is used wherever saving is turned off, and mode 1
                ' wherever it is turned on.
                Habilita_Campo(2, Me)

                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False
            Else
                Select Case Comando
                    Case 1
                        If TbPermissoes.Fields.Item("X_INCLUIR").Value = True Then
                            Habilita_Campo(1, Me)

                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Habilita_Campo(2, Me)

                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If

                        ' Shrinking both vectors to one element makes the Length > 1 test in case
                        ' 4 fail, so the first case 4 after a new record writes no change history.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)

                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True

                        ' An empty installment number marks the record as unsaved; Cancelar,
                        ' Excluir and Relatorio branch on IsNumeric of these fields.
                        ed_NrParcela.Text = ""

                        Formata_Campos()

                        Carrega_Dados_Cabecalho()

                        frm_Principal.ErrorProvider.Clear()
                    Case 3
                        If TbPermissoes.Fields.Item("X_ALTERAR").Value = True Then
                            Habilita_Campo(1, Me)

                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False

                            If TbPermissoes.Fields.Item("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If

                            btn_Cancelar.Enabled = True
                        End If
                    Case 4
                        Habilita_Campo(2, Me)

                        If TbPermissoes.Fields.Item("X_INCLUIR").Value = True Then
                            btn_Novo.Enabled = True
                        Else
                            btn_Novo.Enabled = False
                        End If

                        btn_Salvar.Enabled = False

                        If TbPermissoes.Fields.Item("X_ALTERAR").Value = True Then
                            btn_Editar.Enabled = True
                        Else
                            btn_Editar.Enabled = False
                        End If

                        btn_Excluir.Enabled = False
                        btn_Cancelar.Enabled = False

                        frm_Principal.ErrorProvider.Clear()

                        ' Takes a snapshot of the screen values; when an earlier snapshot exists
                        ' it is compared and written for this TBL_ORCAMENTOS_PARCELAS row keyed by
                        ' lbl_ID, then the current snapshot becomes the earlier one. Example: new
                        ' record (earlier length 1) then case 4 writes nothing; the next case 4
                        ' compares against that snapshot.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        If Vetor_Dados_Anterior.Length > 1 Then Grava_Vetor_Dados_Tela(Me, "TBL_ORCAMENTOS_PARCELAS", lbl_ID.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)

                        Vetor_Dados_Anterior = Vetor_Dados_Atual
                End Select
            End If

            st_Status.Text = "Pronto."
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Botões de Comando"

    ''' <summary>
    ''' Needs a saved quote number: if there is none, Gravar(0) is tried and the report is abandoned
    ''' if the number is still not numeric. When editing is active (btn_Editar disabled) and the
    ''' user may alter, saving is offered first.
    ''' </summary>
    Private Sub Relatorio()
        Try
            If Not IsNumeric(ed_Orcamento.Text) Then
                Gravar(0)

                If Not IsNumeric(ed_Orcamento.Text) Then Exit Sub
            Else
                If TbPermissoes.Fields.Item("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Gravar(0)
                    End If
                End If
            End If

            st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            ' The print configuration window is shown before the report is prepared.
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' Selection formula limits the report to this quote; quote 1520 gives
            ' "{SEL_ORCAMENTOS.CD_ORCAMENTO} = 1520".
            Ds_Formula_Relatorio = "{SEL_ORCAMENTOS.CD_ORCAMENTO} = " & ed_Orcamento.Text

            Centra_Relatorio("rel_Orcamento.lay", "DADOS DO ORÇAMENTOS.", "Relatório de Orçamento de Vendas", False, 0)
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Refuses editing when the calling quote has status 2 or the due-date check reports it
    ''' expired, then requires btn_Editar enabled and the allowed days since ed_DtCadastro before
    ''' switching to edit mode.
    ''' </summary>
    Private Sub Alterar()
        Try
            Select Case frm_Chamou_Parcelas
                Case "frm_Orcamentos"
                    ' Text is compared with the number 2 by implicit conversion, so "2" matches;
                    ' non-numeric text throws and ends in the Catch.
                    If frm_Orcamentos.ed_Status.Text = 2 Then
                        MsgBox("Atenção... Lançamento Nr. " & ed_Orcamento.Text & " FINALIZADO OU FATURADO." & vbCr & "IMPOSSÍVEL FAZER ALTERAÇÕES.", MsgBoxStyle.Information, My.Application.Info.Title)

                        Exit Sub
                    End If

                    If Get_Lancamento_Vencido(frm_Orcamentos.txt_DtVencimento.Text, Me, True, False) Then Exit Sub
                ' Both counter callers read status and due date from frm_Orcamentos_Balcao; a
                ' caller name not listed skips these checks entirely.
                Case "frm_Orcamentos_Balcao", "frm_Orcamentos_Balcao_PDV"
                    If frm_Orcamentos_Balcao.ed_Status.Text = 2 Then
                        MsgBox("Atenção... Lançamento Nr. " & ed_Orcamento.Text & " FINALIZADO OU FATURADO." & vbCr & "IMPOSSÍVEL FAZER ALTERAÇÕES.", MsgBoxStyle.Information, My.Application.Info.Title)

                        Exit Sub
                    End If

                    If Get_Lancamento_Vencido(frm_Orcamentos_Balcao.txt_DtVencimento.Text, Me, True, False) Then Exit Sub
            End Select

            ' The button check comes after the status checks, so their messages show even when
            ' editing is not allowed.
            If Not btn_Editar.Enabled Then Exit Sub
            If Not Verifica_Dias_Alterar_Dados(Me, ed_DtCadastro.Text) Then Exit Sub

            Controla_Botoes(3)

            If txt_VlParcela.Enabled Then txt_VlParcela.Focus()

            st_Status.Text = "Pronto."
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A saved installment is reloaded through Localizar using Codigo_Pesquisado; an unsaved one is
    ''' cleared and the form goes back to the new-record state.
    ''' </summary>
    Private Sub Cancelar()
        Try
            If IsNumeric(ed_NrParcela.Text) Then
                Codigo_Pesquisado = CLng(ed_NrParcela.Text)

                Localizar()
            Else
                Type_Cast(Me)

                Controla_Botoes(1)
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


#Region "Botoes de Exclusao"

    ''' <summary>
    ''' Runs only when btn_Excluir is enabled. It requires a selected installment, rechecks the due
    ''' date, confirms with No as the default, then deletes, renumbers, reloads the grid,
    ''' redistributes values over the caller's total, refreshes totals and resets the form.
    ''' </summary>
    Private Sub Excluir()
        Try
            If btn_Excluir.Enabled Then
                If Not IsNumeric(ed_NrParcela.Text) Then
                    MsgBox("Nenhuma Parcela Selecionada. Selecione uma Parcela com 2 cliques na Tabela!", MsgBoxStyle.Critical, My.Application.Info.Title)

                    Exit Sub
                End If

                st_Status.Text = "Aguarde... Excluíndo Dados."
                Application.DoEvents()

                Select Case frm_Chamou_Parcelas
                    Case "frm_Orcamentos"
                        If Get_Lancamento_Vencido(frm_Orcamentos.txt_DtVencimento.Text, Me, True, False) Then Exit Sub
                    Case "frm_Orcamentos_Balcao", "frm_Orcamentos_Balcao_PDV"
                        If Get_Lancamento_Vencido(frm_Orcamentos_Balcao.txt_DtVencimento.Text, Me, True, False) Then Exit Sub
                End Select

                If IsNumeric(ed_NrParcela.Text) Then
                    If MsgBox("Confirma Exclusão Parcela Nr. : " & ed_NrParcela.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

                    Procedures.Loading_Inicia()

                    ' Deletes by both quote and installment number, so only that one installment
                    ' of this quote is removed.
                    Deleta_Dados("TBL_ORCAMENTOS_PARCELAS", "(CD_ORCAMENTO = " & ed_Orcamento.Text & ") AND (NR_PARCELA = " & ed_NrParcela.Text & ")")

                    ' Linha_Atual drops by one for the removed row before the renumbering and the
                    ' grid reload.
                    Linha_Atual -= 1

                    Atualiza_Numero_Parcelas()

                Else
                    If MsgBox("Cancelar Cadastro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
                End If

                Carrega_Dat_Parcelas()

                Select Case frm_Chamou_Parcelas
                    Case "frm_Orcamentos"
                        ' The standard quote passes ed_VlTotal as the total, while the counter
                        ' callers pass ed_VlTotalNF; each also passes its own payment-form field.
                        Atualiza_Valor_Parcelas(Me, ed_Orcamento.Text, "0", frm_Orcamentos.ed_VlTotal.Text, "0", dgv_Detalhamento, st_Status, True, frm_Orcamentos.txt_FrPagto.Text)
                    Case "frm_Orcamentos_Balcao", "frm_Orcamentos_Balcao_PDV"
                        Atualiza_Valor_Parcelas(Me, ed_Orcamento.Text, "0", frm_Orcamentos_Balcao.ed_VlTotalNF.Text, "0", dgv_Detalhamento, st_Status, True, frm_Orcamentos_Balcao.txt_FrPagto.Text)
                End Select

                Carrega_Totais_Parcelas()

                ' Novo(2) runs after the totals are refreshed, so the form is reset against the
                ' updated installment list.
                Novo(2)

                If txt_VlParcela.Enabled Then txt_VlParcela.Focus()

                st_Status.Text = "Pronto."
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region


#End Region

End Class

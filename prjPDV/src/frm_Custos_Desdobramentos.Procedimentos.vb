' Procedures for a form that edits split cost lines (TBL_CUSTOS_DESDOBRADOS) belonging to one
' launch. A numeric lbl_ID.Text is taken throughout as the sign that the current record is already
' stored, and each procedure branches on it. Relatorio saves before printing. Get_Item fills
' ed_Item from a query chosen by the cost regime and the form's Tag. Alterar, Cancelar and Excluir
' move the form between modes through Controla_Botoes and the shared fields Codigo_Pesquisado and
' Linha_Atual.
Imports ADODB
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Mivorio.Empresaria.DBO
Imports Mivorio.Empresarial.Repositorio

Partial Public Class frm_Custos_Desdobramentos
    Inherits System.Windows.Forms.Form

#Region "Procedimentos"
    ''' <summary>
    ''' Prints the quotation report for the launch in ed_Lancamento, first saving the record so the
    ''' report reads stored data.
    ''' </summary>
    Private Sub Relatorio()
        Try
            'Verifica Se à um registro digitado
            If Not IsNumeric(lbl_ID.Text) Then
                ' A new record is saved first, and the ID label is checked again. If Gravar did
                ' not leave a numeric ID, nothing was stored and no report is produced.
                Gravar(0)
                If Not IsNumeric(lbl_ID.Text) Then Exit Sub
            Else

                ' Only users whose permission row has X_ALTERAR set are asked to save. A disabled
                ' Editar button is treated here as the sign that the form is in editing mode with
                ' changes possibly pending.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If Not btn_Editar.Enabled Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Gravar(0)
                        End If
                    End If
                End If
            End If

            st_Status.Text = "Aguarde... Configurando Relatório."
            ' Lets the status text repaint before the report setup blocks the UI thread.
            Application.DoEvents()

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' The launch text is concatenated into the selection formula as it stands, so it must
            ' hold a plain number. For example, "125" gives "{SEL_COMPRAS_COTACAO.CD_LANCAMENTO} =
            ' 125".
            Ds_Formula_Relatorio = "{SEL_COMPRAS_COTACAO.CD_LANCAMENTO} = " & ed_Lancamento.Text

            Centra_Relatorio("rel_Compras_Cotacao.lay", "DADOS DA COTAÇÃO DE COMPRA.", "Relatório da Cotação de Compra", True, 0)

        Catch Ex As Exception
            ' Each handler in this region passes the message and the current method's name to
            ' Trata_Erros, so errors are reported rather than thrown to the caller.
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills ed_Item with the value Busca_MaxItem returns for the current launch, filtered by
    ''' CD_ORIGEM equal to the form's Tag. The outer Select picks the regime (1, 2 or 3) and the
    ''' inner one the Tag string. Any regime or Tag not listed leaves ed_Item unchanged. Regime 2
    ''' accepts only 6, 10, 11, 16 and 99. Regime 3 accepts regime 1's tags plus 10 and 11.
    ''' </summary>
    Private Sub Get_Item()
        Try

            Select Case Nr_Regime_Apuracao_Custo
                Case 1

                    Select Case Me.Tag

                        Case "1"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 1")
                        Case "2"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 2")
                        Case "3"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 3")
                        Case "4"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 4")
                        Case "6"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 6")
                        Case "7"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 7")
                        Case "8"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 8")
                        Case "16"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 16")
                        Case "18"
                            ' Origin 18 also restricts CD_ITEM to the item shown on
                            ' frm_Ordem_Servico_Produtos. CLng raises an error if that text is not
                            ' numeric, and the error is caught below.
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ITEM = " & CLng(frm_Ordem_Servico_Produtos.ed_Item.Text) & " AND CD_ORIGEM = 18")
                        Case "19"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 19")
                        Case "21"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 21")
                        Case "22"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 22")
                        Case "99"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 99")
                    End Select

                Case 2

                    Select Case Me.Tag
                        Case "6"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 6")
                        Case "10"
                            ' Origins 10 and 11 also filter by the installment on
                            ' frm_Financeiro_Baixa_Titulos_Baixa. For example, launch 500 with
                            ' installment "3" gives "CD_LANCAMENTO = 500 AND NR_PARCELA = 3 AND
                            ' CD_ORIGEM = 10".
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND NR_PARCELA = " & CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_NrParcela.Text) & " AND CD_ORIGEM = 10")
                        Case "11"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND NR_PARCELA = " & CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_NrParcela.Text) & " AND CD_ORIGEM = 11")
                        Case "16"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 16")
                        Case "99"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 99")
                    End Select

                Case 3

                    Select Case Me.Tag

                        Case "1"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 1")
                        Case "2"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 2")
                        Case "3"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 3")
                        Case "4"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 4")
                        Case "6"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 6")
                        Case "7"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 7")
                        Case "8"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 8")
                        Case "10"
                            ' Same installment filter as in regime 2, so regime 3 covers both the
                            ' item-based and the installment-based origins.
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND NR_PARCELA = " & CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_NrParcela.Text) & " AND CD_ORIGEM = 10")
                        Case "11"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND NR_PARCELA = " & CLng(frm_Financeiro_Baixa_Titulos_Baixa.ed_NrParcela.Text) & " AND CD_ORIGEM = 11")
                        Case "16"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 16")
                        Case "18"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ITEM = " & CLng(frm_Ordem_Servico_Produtos.ed_Item.Text) & " AND CD_ORIGEM = 18")
                        Case "19"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 19")
                        Case "21"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 21")
                        Case "22"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 22")
                        Case "99"
                            ed_Item.Text = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ORIGEM = 99")
                    End Select

            End Select
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the form into editing mode, but only when Editar is enabled. The same guard lets
    ''' keyboard or menu calls be ignored while already editing.
    ''' </summary>
    Private Sub Alterar()
        Try

            If Not btn_Editar.Enabled Then Exit Sub

            Controla_Botoes(3)

            ' Focus is only moved to an enabled control, because a disabled field cannot take
            ' focus.
            If txt_Centro_Custo.Enabled Then txt_Centro_Custo.Focus()

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Discards pending input. A stored record is reloaded from the database through Localizar
    ''' using the current item number; an unsaved one has the form passed to Type_Cast and the
    ''' buttons reset with mode 1.
    ''' </summary>
    Private Sub Cancelar()
        Try

            If IsNumeric(lbl_ID.Text) Then
                'Verifica se estava inputando um novo ou editando um já existente
                Codigo_Pesquisado = ed_Item.Text
                Localizar()
            Else

                Type_Cast(Me)

                Controla_Botoes(1)
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the current stored item after confirmation, or abandons an unsaved entry. Both paths
    ''' then refresh totals and prepare a fresh entry.
    ''' </summary>
    Private Sub Excluir()
        Try

            If Not btn_Excluir.Enabled Then Exit Sub

            st_Status.Text = "Aguarde... Excluíndo Dados."

            Application.DoEvents()

            ' Confirmation uses DefaultButton2, so pressing Enter answers No and nothing is
            ' deleted.
            If IsNumeric(lbl_ID.Text) Then

                'Confirma Exclusão de Registro
                If MsgBox("Confirma Exclusão do Item : " & lbl_Centro_Custo.Text & "?",
                          MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) =
                          MsgBoxResult.No Then Exit Sub

                ' Uses a parameterised ADODB command on the shared connection ConexaoBd.CnBanco.
                Dim Cmd As New ADODB.Command
                Cmd.ActiveConnection = ConexaoBd.CnBanco
                Cmd.CommandType = CommandTypeEnum.adCmdText
                Cmd.CommandText = "DELETE FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE (CD_LANCAMENTO = ?) AND (CD_ITEM = ?)"
                ' The ? placeholders are bound by position, so the Append order must match the
                ' order in the SQL: launch first, item second. Both are sent as text of up to 50
                ' characters.
                Cmd.Parameters.Append(Cmd.CreateParameter("CD_LANCAMENTO", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 50, ed_Lancamento.Text))
                Cmd.Parameters.Append(Cmd.CreateParameter("CD_ITEM", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 50, ed_Item.Text))
                Cmd.Execute()

                ' One row fewer now exists, so the shared row counter is moved back by one before
                ' Atualiza_Item runs.
                Linha_Atual -= 1

                Atualiza_Item()

            Else

                'Confirma Exclusão de Registro
                If MsgBox("Cancelar Cadastro?",
                          MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) =
                          MsgBoxResult.No Then Exit Sub

            End If

            ' Runs for both the deleted and the abandoned case, so totals reflect the item list
            ' after the change.
            Carrega_Totais_Itens()

            ' Starts a new entry with mode 2, which leaves the form ready for the next item of the
            ' same launch.
            Novo(2)

            ' Focus again only moves when the field is enabled, matching Alterar.
            If txt_Centro_Custo.Enabled Then txt_Centro_Custo.Focus()

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
#End Region

End Class

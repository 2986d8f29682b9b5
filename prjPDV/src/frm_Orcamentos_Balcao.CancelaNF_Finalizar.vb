' Cancels or finalizes the quote loaded in this form, which is identified by the number in
' lbl_Cod. Each handler checks the displayed status and a permission flag in TBL_USUARIOS, then
' asks the user to confirm. It then updates CD_STATUS in TBL_ORCAMENTOS between Transacao_Iniciar
' and Transacao_Finalizar and calls GravarMD5 on the same row. Afterwards it stores the code in
' Variaveis.Codigo_Pesquisado and calls Localizar. Cancelling may also cancel a linked invoice
' through frm_Notas_Faturamento and applies a one-day limit against server time. Any exception
' calls Transacao_Cancelar and then Trata_Erros.
Imports ADODB

Imports Mivorio.Empresarial.Bibliotecas
Imports System.Deployment.Application
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Windows.Forms.DataGridViewCellStyle


Imports CrystalDecisions.CrystalReports.Engine


Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

#Region "Declarações das variáveis de trabalho"

#End Region

#Region "Eventos Personalizados"

    ''' <summary>
    ''' Cancels the loaded quote by setting CD_STATUS to 4 and appending the typed reason to DS_OBS.
    ''' The header flag X_GERAR_NF_TRANSFERENCIA_AUTOMATICA picks the route. When it is True, the
    ''' one-day limit applies only if SEL_ORCAMENTO_VINCULO_CANCELAMENTO has a row, and no invoice
    ''' is cancelled. Otherwise X_Cancelar_Nota_Fiscal_Vinculada governs both the limit and the
    ''' linked invoice cancellation.
    ''' </summary>
    Private Sub btn_CancelaNF_Click(sender As Object, e As EventArgs) Handles btn_CancelaNF.Click
        Try

            ' Every later query puts lbl_Cod.Text straight into its WHERE clause, so this guard
            ' also keeps those clauses numeric.
            If Not (IsNumeric(lbl_Cod.Text)) Then
                Exit Sub
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' VERIFICA SE O DOCUMENTO JÁ ESTA CANCELADO
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If CDbl(ed_Status.Text) = 4 Then
                ' 4 is the status this method writes, so a quote cancelled earlier stops here.
                ' CDbl throws on an empty ed_Status, which lands in the Catch.
                MsgBox("O STATUS DO LANÇAMENTO NÃO PERMITE O CANCELAMENTO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' DoEvents lets the status bar repaint before the blocking permission lookup.
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissão de Cancelar Orçamento."
            Application.DoEvents()
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' VERIFICA CONFIGURAÇÕES DO USUÁRIO
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If Not (CBool(Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name,
                                                     "",
                                                     "X_PERMITIR_CANCELAR_ORCAMENTO",
                                                     "TBL_USUARIOS",
                                                     "CD_CODUSUARIO = " & Variaveis.Codigo_Usuario,
                                                     "",
                                                     "",
                                                     False))) Then
                ' Reached when the user's X_PERMITIR_CANCELAR_ORCAMENTO value converts to False.
                ' This check runs before the confirmation, so a user without permission is never
                ' asked to confirm.
                MsgBox("Usuário sem Permissão de Cancelar Orçamentos!" & Chr(13) & Chr(10) &
                       "Verifique as Configurações do Usuário." & Chr(13) & Chr(10) &
                       "[Menu / Gerenciador Empresa / Cadastro de Usuários].",
                       MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If
            If MsgBox("Confirma Cancelar Orçamento Atual?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
                Exit Sub
            End If
            ' X_Motivo_Cancelamento starts empty; X_Data_Hora and X_Obs are assigned inside
            ' whichever branch runs.
            Dim X_Motivo_Cancelamento As String = ""
            Dim X_Data_Hora As String
            Dim X_Obs As String
            ' A null flag takes the outer Else, whose steps are the same as the False branch.
            If Not (IsDBNull(TbCabecalho.Fields("X_GERAR_NF_TRANSFERENCIA_AUTOMATICA").Value)) Then
                If TbCabecalho.Fields("X_GERAR_NF_TRANSFERENCIA_AUTOMATICA").Value = True Then

                    ' If a row exists in SEL_ORCAMENTO_VINCULO_CANCELAMENTO, the one-day limit
                    ' applies first; then the reason is asked and the quote cancelled as below.
                    If Funcoes.Busca_Count("dbo.SEL_ORCAMENTO_VINCULO_CANCELAMENTO", "CD_ORCAMENTO  = " & Me.lbl_Cod.Text) > 0 Then
                        ' The elapsed time is measured against the server's clock, not the
                        ' workstation's.
                        X_Data_Hora = CStr(Funcoes.Busca_DataHora_Servidor(4))
                        'Dia
                        X_Obs = String.Empty

                        ' DateDiff with "s" returns seconds, and 86400 is one day. Example:
                        ' lbl_DtAtualizacao is 10:00:00 yesterday and the server says 10:00:01
                        ' today, giving 86401, so cancelling is refused. Exactly 86400 still
                        ' passes.
                        If CDbl(CStr(DateDiff("s", CDate(lbl_DtAtualizacao.Text), CDate(X_Data_Hora)))) > 86400 Then
                            MsgBox("ATENÇÃO! " & vbNewLine &
                               vbNewLine &
                               "CANCELAMENTO NÃO PODE SER FEITO PELO PROCESSO AUTOMÁTICO DEVIDO DATA DO ORÇAMENTO SER SUPERIOR AO PRAZO DE CANCELAMENTO DA NF-E ",
                               MsgBoxStyle.Information, My.Application.Info.Title)
                            Exit Sub
                        End If

                    End If

                        ' The reason is asked only after the date check passes, and before any
                        ' transaction opens.
                        X_Motivo_Cancelamento = InputBox("Digite o Motivo do Cancelamento: ", "Motivo", "")
                        ' A blank or all-space reason aborts with nothing written.
                        If Trim(X_Motivo_Cancelamento) = "" Then
                            MsgBox("O Motivo deve ser Informado! Operação não Realizada.", MsgBoxStyle.Critical, My.Application.Info.Title)
                            Exit Sub
                        End If

                        ' DS_OBS is read fresh from TBL_ORCAMENTOS so the reason is appended to
                        ' the stored text.
                        X_Obs = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "DS_OBS", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                        If Trim(X_Obs) <> "" Then
                            X_Obs &= " "
                        End If
                        ' Example: stored "Entregar cedo" becomes "Entregar cedo " and is then
                        ' trimmed back, giving "Entregar cedo Motivo Cancelamento: troca". An
                        ' empty DS_OBS gives " Motivo Cancelamento: troca", with a leading space.
                        X_Obs = Trim(X_Obs) & " Motivo Cancelamento: " & X_Motivo_Cancelamento

                        ' If the transaction cannot start, the method leaves before any write.
                        If Not Transacao_Iniciar(Me) Then
                            Exit Sub
                        End If
                        frm_Principal.st_Status.Text = "Aguarde... Cancelando Orçamento."
                        Application.DoEvents()

                        ' Single quotes in the observation are doubled so the SQL string literal
                        ' stays intact.
                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 4, DS_OBS = '" & Replace(X_Obs, "'", "''") & "' WHERE CD_ORCAMENTO = " & lbl_Cod.Text)
                        ' GravarMD5 runs after the update and before the commit, using the same
                        ' CD_ORCAMENTO filter as the UPDATE.
                        GravarMD5($"CD_ORCAMENTO = {lbl_Cod.Text}", "TBL_ORCAMENTOS", "")
                        ' On a failed commit the method exits before Localizar, so the form is not
                        ' reloaded.
                        If Not Transacao_Finalizar(Me) Then
                            Exit Sub
                        End If
                Else

                    ' In this branch the linked-invoice setting decides whether the one-day limit
                    ' applies.
                    If X_Cancelar_Nota_Fiscal_Vinculada = True Then

                        X_Data_Hora = CStr(Funcoes.Busca_DataHora_Servidor(4))
                        'Dia
                        X_Obs = String.Empty

                        If CDbl(CStr(DateDiff("s", CDate(lbl_DtAtualizacao.Text), CDate(X_Data_Hora)))) > 86400 Then
                            MsgBox("ATENÇÃO! " & vbNewLine &
                               vbNewLine &
                               "CANCELAMENTO NÃO PODE SER FEITO DEVIDO DATA DO ORÇAMENTO SER SUPERIOR AO PRAZO DE CANCELAMENTO DA NF-E ",
                               MsgBoxStyle.Information, My.Application.Info.Title)
                            Exit Sub
                        End If

                    End If

                    ' Asked on every path of this branch, whether or not a linked invoice is
                    ' involved.
                    X_Motivo_Cancelamento = InputBox("Digite o Motivo do Cancelamento: ", "Motivo", "")
                    If Trim(X_Motivo_Cancelamento) = "" Then
                        MsgBox("O Motivo deve ser Informado! Operação não Realizada.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Exit Sub
                    End If

                    If X_Cancelar_Nota_Fiscal_Vinculada = True Then

                        ' Looks up the linked invoice's CD_LANCAMENTO. A non-numeric result skips
                        ' the invoice cancellation and the quote is still cancelled.
                        Dim x_CD_LANCAMENTO As String = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "CD_LANCAMENTO", "SEL_ORCAMENTOS_NOTA_FISCAL_VENDA_VINCULADA", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                        If IsNumeric(x_CD_LANCAMENTO) Then
                            ' The invoice cancellation receives the same reason text. It runs
                            ' before Transacao_Iniciar, outside the quote's transaction.
                            frm_Notas_Faturamento.Documento_Cancela_Nota_Faturamento(x_CD_LANCAMENTO, X_Motivo_Cancelamento)
                        End If

                    End If

                    X_Obs = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "DS_OBS", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                    If Trim(X_Obs) <> "" Then
                        X_Obs &= " "
                    End If
                    X_Obs = Trim(X_Obs) & " Motivo Cancelamento: " & X_Motivo_Cancelamento


                    ' The quote transaction opens only after all prompts and the invoice step, so
                    ' no transaction is held while a dialog waits.
                    If Not Transacao_Iniciar(Me) Then
                        Exit Sub
                    End If
                    frm_Principal.st_Status.Text = "Aguarde... Cancelando Orçamento."
                    Application.DoEvents()

                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 4, DS_OBS = '" & Replace(X_Obs, "'", "''") & "' WHERE CD_ORCAMENTO = " & lbl_Cod.Text)
                    GravarMD5($"CD_ORCAMENTO = {lbl_Cod.Text}", "TBL_ORCAMENTOS", "")
                    If Not Transacao_Finalizar(Me) Then
                        Exit Sub
                    End If

                End If
            Else

                ' Null transfer flag: the same sequence as the False branch.
                If X_Cancelar_Nota_Fiscal_Vinculada = True Then

                    X_Data_Hora = CStr(Funcoes.Busca_DataHora_Servidor(4))
                    'Dia
                    X_Obs = String.Empty

                    If CDbl(CStr(DateDiff("s", CDate(lbl_DtAtualizacao.Text), CDate(X_Data_Hora)))) > 86400 Then
                        MsgBox("ATENÇÃO! " & vbNewLine &
                               vbNewLine &
                               "CANCELAMENTO NÃO PODE SER FEITO DEVIDO DATA DO ORÇAMENTO SER SUPERIOR AO PRAZO DE CANCELAMENTO DA NF-E ",
                               MsgBoxStyle.Information, My.Application.Info.Title)
                        Exit Sub
                    End If

                End If

                X_Motivo_Cancelamento = InputBox("Digite o Motivo do Cancelamento: ", "Motivo", "")
                If Trim(X_Motivo_Cancelamento) = "" Then
                    MsgBox("O Motivo deve ser Informado! Operação não Realizada.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    Exit Sub
                End If

                If X_Cancelar_Nota_Fiscal_Vinculada = True Then

                    ' Same linked-invoice lookup and cancellation as in the branch above, keyed by
                    ' CD_ORCAMENTO.
                    Dim x_CD_LANCAMENTO As String = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "CD_LANCAMENTO", "SEL_ORCAMENTOS_NOTA_FISCAL_VENDA_VINCULADA", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                    If IsNumeric(x_CD_LANCAMENTO) Then
                        frm_Notas_Faturamento.Documento_Cancela_Nota_Faturamento(x_CD_LANCAMENTO, X_Motivo_Cancelamento)
                    End If

                End If

                X_Obs = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "DS_OBS", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                If Trim(X_Obs) <> "" Then
                    X_Obs &= " "
                End If
                X_Obs = Trim(X_Obs) & " Motivo Cancelamento: " & X_Motivo_Cancelamento


                If Not Transacao_Iniciar(Me) Then
                    Exit Sub
                End If
                frm_Principal.st_Status.Text = "Aguarde... Cancelando Orçamento."
                Application.DoEvents()

                ' Same update as the other branches: status 4 plus the observation with the reason
                ' appended.
                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 4, DS_OBS = '" & Replace(X_Obs, "'", "''") & "' WHERE CD_ORCAMENTO = " & lbl_Cod.Text)
                GravarMD5($"CD_ORCAMENTO = {lbl_Cod.Text}", "TBL_ORCAMENTOS", "")
                If Not Transacao_Finalizar(Me) Then
                    Exit Sub
                End If

            End If
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' RELOCALIZA REGISTRO APÓS ALTERAÇÕES
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Variaveis.Codigo_Pesquisado = CLng(lbl_Cod.Text)
            ' Reloads the quote so the form shows status 4 and the new DS_OBS.
            Localizar()
        Catch ex As Exception
            Try
                ' The nested Try keeps a failing rollback, such as one with no open transaction,
                ' from replacing the original error.
                Transacao_Cancelar(Me)
            Catch exc As Exception
            End Try
            ' The message carries this method's name so the report identifies the event.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Finalizes the loaded quote by setting CD_STATUS to 2. It first runs the permission check and
    ''' the two ECF document checks, then the carteira's minimum total check inside the transaction.
    ''' After the reload, it may validate whether the current situação allows a transfer request.
    ''' </summary>
    Private Sub btn_Finalizar_Click(sender As Object, e As EventArgs) Handles btn_Finalizar.Click
        Try

            If Not (IsNumeric(lbl_Cod.Text)) Then
                Exit Sub
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' VERIFICA SE O DOCUMENTO JÁ ESTA FINALIZADO
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If CDbl(ed_Status.Text) = 2 Then
                ' Status 2 is the value this method writes, so a second finalize stops here.
                MsgBox("ORÇAMENTO ATUAL JÁ ENCONTRA-SE FINALIZADO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissão de Finalizar Orçamento."
            Application.DoEvents()
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' VERIFICA CONFIGURAÇÕES DO USUÁRIO
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If Not (CBool(Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name,
                                                     "",
                                                     "X_PERMITIR_FINALIZAR_ORCAMENTO",
                                                     "TBL_USUARIOS",
                                                     "CD_CODUSUARIO = " & Variaveis.Codigo_Usuario,
                                                     "",
                                                     "",
                                                     False))) Then
                ' Reached when the user's X_PERMITIR_FINALIZAR_ORCAMENTO value converts to False.
                MsgBox("Usuário sem Permissão de Finalizar Orçamentos!" & Chr(13) & Chr(10) &
                       "Verifique as Configurações do Usuário." & Chr(13) & Chr(10) &
                       "[Menu / Gerenciador Empresa / Cadastro de Usuários].",
                       MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            ''''''''''''''''''''''''''''''''''''''''''''
            ' VERIFICA NUMERÁRIO LANÇADO NO DOCUMENTO
            ''''''''''''''''''''''''''''''''''''''''''''
            If Funcoes.Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then
                ' A True result from either ECF check ends the method before confirmation, with no
                ' transaction open.
                Exit Sub
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''
            ' VERIFICA FORMA PAGTO LANÇADO NO DOCUMENTO
            ''''''''''''''''''''''''''''''''''''''''''''''
            If Funcoes.Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then
                Exit Sub
            End If

            ' Confirmation comes after every read-only check.
            If MsgBox("Confirma Finalizar Orçamento Atual?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
                Exit Sub
            End If

            ' The transaction opens before the minimum-value check, so that check's early exit
            ' must roll back itself.
            If Not Transacao_Iniciar(Me) Then
                Exit Sub
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' CONSISTE VALOR MÍNIMO PARA ORÇAMENTO COM BASE NA CARTEIRA NO MOMENTO DA CONFIRMAÇÃO
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim x_Retorno As String = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name,
                                                                 "",
                                                                 "VL_MINIMO_ORCAMENTOS",
                                                                 "TBL_FINANCEIRO_CARTEIRA",
                                                                 "CD_CARTEIRA = " & CLng(txt_Carteira.Text),
                                                                 "",
                                                                 "",
                                                                 False)

            ' A minimum of 0 or less disables the check. Example: with a minimum of 50, a product
            ' total of 49.90 is refused and 50.00 passes. CLng throws on an empty txt_Carteira,
            ' which reaches the Catch.
            If CDbl(x_Retorno) > 0 Then
                ' Compares the product total shown in ed_VlProdutos with the minimum, not a value
                ' read from the database.
                If CDbl(ed_VlProdutos.Text) < CDbl(x_Retorno) Then
                    ' The rollback happens before the message box, so the transaction is not held
                    ' open while the user reads it.
                    Transacao_Cancelar(Me)
                    MsgBox("Valor Total do Orçamento é Inferior ao Mínimo Configurado para a Carteira Atual." & Chr(13) & Chr(10) &
                           "Verifique o Total do Orçamento!",
                           MsgBoxStyle.Critical, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Finalizando Orçamento."
            Application.DoEvents()

            ' Only the status changes here; DS_OBS is left as it is.
            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2 WHERE CD_ORCAMENTO = " & lbl_Cod.Text)

            GravarMD5($"CD_ORCAMENTO = {lbl_Cod.Text}", "TBL_ORCAMENTOS", "")
            ' On a failed commit the method exits before Localizar and before the transfer checks.
            If Not Transacao_Finalizar(Me) Then
                Exit Sub
            End If


            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' RELOCALIZA REGISTRO APÓS ALTERAÇÕES
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Variaveis.Codigo_Pesquisado = CLng(lbl_Cod.Text)
            ' Localizar runs first, so the checks below read TbCabecalho and txt_Status_Situacao
            ' after the reload.
            Localizar()

            If Not (IsDBNull(TbCabecalho.Fields("X_GERAR_NF_TRANSFERENCIA_AUTOMATICA").Value)) Then
                If TbCabecalho.Fields("X_GERAR_NF_TRANSFERENCIA_AUTOMATICA").Value = True Then

                    ' A non-numeric situação skips the transfer check silently, because that text
                    ' goes into the CD_STATUS filter.
                    If IsNumeric(txt_Status_Situacao.Text) Then

                        frm_Principal.st_Status.Text = "Aguarde... Validação Situação Permite Gerar Solicitação TRF."
                        Application.DoEvents()

                        ' Uses the X_PERMITE_SOLICITACAO_TRANSFERENCIA flag of the situação in
                        ' TBL_STATUS_ORDEM_SERVICO.
                        If CBool(Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name,
                                                            "",
                                                            "X_PERMITE_SOLICITACAO_TRANSFERENCIA",
                                                            "TBL_STATUS_ORDEM_SERVICO",
                                                            "CD_STATUS = " & txt_Status_Situacao.Text,
                                                            "",
                                                            "",
                                                            False)) Then

                            ' The only effect of an allowed situação in this method is storing
                            ' this form's name in Variaveis.frm_Nome.
                            Variaveis.frm_Nome = Me.Name

                        Else
                            ' Only a warning: the quote was already committed as finalized, and
                            ' that is not undone.
                            MsgBox("Situação do Lançamento não Permite Gerar Solicitação de Transferência!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        End If


                    End If

                End If
            End If

        Catch ex As Exception
            Try
                ' Also reached when the minimum check's conversions throw while the transaction is
                ' open.
                Transacao_Cancelar(Me)
            Catch exc As Exception
            End Try

            ' Reported with this method's name, as in the cancel handler.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


#End Region

End Class

' Reprices the items of a counter quote and routes the form's keyboard commands. The repricing
' routine can first check and save the open document through Gravar. It then reads every item of
' the quote from TBL_ORCAMENTOS_ITENS and overwrites each unit price with the product's current
' sale price. It recomputes each line total, logs old and new prices, and reloads the grid and
' totals. The KeyDown handler compares the key against the Cd_* codes to run New, Save, Search,
' Print, Edit, Delete, Cancel, table info or Exit; the toolbar buttons only send those same keys,
' so mouse and keyboard commands share one path. FormClosed releases the record lock and closes
' the form's shared recordsets.
Imports System.Data.SqlClient

Imports System.Runtime.InteropServices
Imports ADODB
Imports ADODB.Recordset
Imports System.Data.OleDb

Imports nMivorio.Tools.Framework
Imports nMivorio.Tools.Reflection
Imports nMivorio.Tools.Frameworks.Extensao
Imports nMivorio.Tools

Imports Mivorio.Desktop.Utilitarios
Imports Mivorio.Mapper
Imports Mivorio.Design.Utils

Imports Mivorio.Empresarial.Bibliotecas.Mivorio.System.DataBase
Imports Mivorio.Empresarial.Utilitarios



Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

#Region "Propriedades"

#End Region

#Region "Controles"
#End Region

#Region "Atualização de Valores"

    ''' <summary>
    ''' X_Validar = True runs the checks, the confirmation prompt and the save before repricing;
    ''' False goes straight to the item updates. X_Atualizar_Vencido = True also moves the due date
    ''' to the server login date instead of reloading the quote through Localizar.
    ''' </summary>
    Private Function Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto(Optional ByVal X_Validar As Boolean = True, Optional ByVal X_Atualizar_Vencido As Boolean = False) As Boolean
        Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto = False
        Try
            If X_Validar = True Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando dados do documento atual."
                System.Windows.Forms.Application.DoEvents()

                ' The quote code is concatenated into the SQL below, so repricing needs a numeric
                ' code, which only a saved quote has.
                If IsNumeric(lbl_Cod.Text) = False Then
                    Exit Function
                End If

                If dgv_Detalhamento.RowCount <= 0 Then
                    Exit Function
                End If

                ' The text is converted to a number for the comparison; a status of 2 is treated
                ' as invoiced and blocks repricing. Non-numeric text throws and lands in the outer
                ' Catch.
                If ed_Status.Text = 2 Then
                    MsgBox("Atenção!. O Documento Atual já se Encontra Faturado.",
                           MsgBoxStyle.Information,
                           My.Application.Info.Title)
                    Exit Function
                End If

                ' The same implicit conversion applies here: a total of zero or less stops the
                ' routine with a warning.
                If ed_VlTotalNF.Text <= 0 Then
                    MsgBox("Documento sem Valor.",
                           MsgBoxStyle.Exclamation,
                           My.Application.Info.Title)
                    Exit Function
                End If

                ' DefaultButton2 makes No the default, so pressing Enter by reflex does not
                ' confirm the repricing.
                If MsgBox("Confirma Atualizar Valor Unitário?",
                          MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2,
                          My.Application.Info.Title) = vbNo Then
                    Exit Function
                End If

                ' Saves pending screen edits first, so the item rows read back from the database
                ' match what the user sees. If the save flags fields on the ErrorProvider, focus
                ' moves to the error and nothing is repriced.
                Gravar(0)

                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                    Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                    Exit Function
                End If
            End If

            ' DoEvents lets the status bar repaint before the blocking database work starts.
            frm_Principal.st_Status.Text = "Aguarde... Atualizando Itens da Nota Atual."
            System.Windows.Forms.Application.DoEvents()

            Dim TbRegs As New ADODB.Recordset
            Dim SQL As String = ""

            Try

            With TbRegs
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount return the real row count; an ADO
                ' forward-only server cursor would report -1.
                .CursorLocation = CursorLocationEnum.adUseClient

                SQL = "SELECT" & " CD_ID, CD_ORCAMENTO, CD_ITEM, CD_MATERIAL, VL_UNITARIO FROM DBO.TBL_ORCAMENTOS_ITENS" & " WHERE CD_ORCAMENTO = " & lbl_Cod.Text

                ' Opens TbRegs with the item query; the method name and form name are passed along
                ' with it.
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbRegs, SQL)

                SQL = String.Empty

                ' A quote with no item rows gets no updates or logs, but the reload of grid and
                ' totals below still runs.
                If .RecordCount > 0 Then
                    Dim X_Valor As String = ""

                    Do While Not .EOF
                        ' The price arrives as text in regional format. Replacing the comma gives
                        ' the period decimal that a SQL numeric literal needs, so "12,50" becomes
                        ' 12.50.
                        X_Valor = Funcoes.Busca_Valor_Venda_Cad_Produto(!CD_MATERIAL.Value)

                        ' Rows are matched on quote, item and material together. This update must
                        ' run before the next one, because the total is recomputed in the database
                        ' from the stored unit price.
                        CnBanco.Execute("UPDATE TBL_ORCAMENTOS_ITENS" &
                                        " SET VL_UNITARIO = " & Replace(X_Valor, ",", ".") &
                                        " WHERE CD_ORCAMENTO = " & !CD_ORCAMENTO.Value &
                                        " AND CD_ITEM =" & !CD_ITEM.Value &
                                        " AND CD_MATERIAL = " & !CD_MATERIAL.Value)

                        ' Worked example: with a new unit price of 12.50 and NR_QUANTIDADE 3,
                        ' VL_TOTAL becomes 37.50.
                        CnBanco.Execute("UPDATE TBL_ORCAMENTOS_ITENS" &
                                        " SET VL_TOTAL = VL_UNITARIO * NR_QUANTIDADE" &
                                        " WHERE CD_ORCAMENTO = " & !CD_ORCAMENTO.Value &
                                        " AND CD_ITEM =" & !CD_ITEM.Value &
                                        " AND CD_MATERIAL = " & !CD_MATERIAL.Value)

                        ' Called once per item, after its row has been updated, with the quote
                        ' code and the item number.
                        Atualiza_Registro_D4(lbl_Cod.Text, TbRegs!CD_ITEM.Value, "ORCAMENTO_ITEM", True, 1)

                        ' The client-side recordset is not requeried after the UPDATE, so its
                        ' VL_UNITARIO still holds the price read before the change. The log
                        ' therefore pairs the new price, X_Valor, with the old one.
                        Gravar_Log_Manual(!CD_ID.Value, "TBL_ORCAMENTOS_ITENS", "txt_VlUnitario", X_Valor, !VL_UNITARIO.Value, Me)

                        .MoveNext()
                    Loop

                    ' After the per-item entries, one entry is written against the quote header,
                    ' and it names this method as the source of the change.
                    Gravar_Log_Manual(CLng(lbl_Cod.Text), "TBL_ORCAMENTOS",
                                      "txt_VlUnitario", "ATUALIZOU VALOR UNITARIO DE ACORDO COM VALOR DO CADASTRO DO PRODUTO - FUNCAO: " &
                                      System.Reflection.MethodBase.GetCurrentMethod().Name, "", Me)

                    ' Records the MD5 over the quote's item rows only after all of them have
                    ' changed, so it reflects the final prices.
                    GravarMD5(String.Format("CD_ORCAMENTO = {0}", txt_Codigo.Text),
                              "TBL_ORCAMENTOS_ITENS", "")
                End If

                .Close()
            End With
            Finally
                ' The Finally block closes the recordset even when a query or update throws; State
                ' 1 is ADO's open state.
                If TbRegs.State = 1 Then TbRegs.Close()
            End Try
            TbRegs = Nothing

            ' On the normal path the quote is reloaded from the database by setting
            ' Codigo_Pesquisado and calling Localizar.
            If X_Atualizar_Vencido = False Then
                Codigo_Pesquisado = CLng(lbl_Cod.Text)

                Call Localizar()
            Else
                ' The expired-quote path runs only when the server login date parses as a date;
                ' otherwise the due date is left as it is.
                If IsDate(Dt_Servidor_Login) Then
                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Data Vencimento Orçamento Atual."
                    System.Windows.Forms.Application.DoEvents()

                    ' The yyyyMMdd literal is unambiguous to SQL Server whatever the regional date
                    ' settings, so the stored due date does not depend on the machine's locale.
                    CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS" &
                                    " SET DT_VENCIMENTO = '" &
                                    Format(CDate(Dt_Servidor_Login), "yyyyMMdd") &
                                    "' WHERE CD_ORCAMENTO = " &
                                    lbl_Cod.Text)

                    ' The header row changed too, so its MD5 is recorded again after the due-date
                    ' update.
                    GravarMD5(String.Format("CD_ORCAMENTO = {0}", lbl_Cod.Text),
                              "TBL_ORCAMENTOS", "")

                    ' Shows the new due date on screen without reloading the whole quote.
                    txt_DtVencimento.Text = Dt_Servidor_Login

                    MsgBox("DADOS DOS PRODUTOS ATUALIZADOS DE ACORDO COM VALORES ATUAIS DE VENDA!",
                           vbInformation,
                           My.Application.Info.Title)
                End If
            End If

            ' Both paths finish by reloading the item grid and the totals, so the repriced values
            ' appear on screen.
            Call Carrega_Grid_Itens()
            Call Carrega_Totais_NF()
        Catch ex As Exception
            ' Any exception, including a failed text-to-number conversion above, is reported here
            ' with the method name appended.
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

#End Region

#Region "Eventos"

    ''' <summary>
    ''' The lock release comes first because it receives TbCabecalho, which is still open at that
    ''' point. Each shared recordset is then closed only if open and its reference dropped.
    ''' </summary>
    Private Sub frm_Orcamentos_Balcao_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Call Set_Registro_Bloqueado(True, 0, TbCabecalho, Me)

            If TbCabecalho.State = 1 Then TbCabecalho.Close()
            TbCabecalho = Nothing

            If TbItens.State = 1 Then TbItens.Close()
            TbItens = Nothing

            If TbTotais.State = 1 Then TbTotais.Close()
            TbTotais = Nothing

            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            ' The MD5 log for the items is written only when a saved quote, with a numeric code,
            ' is on screen.
            If IsNumeric(lbl_Cod.Text) = True Then
                MD5_Orcamento_Itens_LOG(lbl_Cod.Text, "")
            End If

            frm_Principal.st_Status.Text = "PRONTO."
            frm_Principal.lbl_Produto.Text = "PRONTO."
            System.Windows.Forms.Application.DoEvents()

            ' Libera_Form runs last, after the recordsets are closed and the status texts are
            ' reset.
            Libera_Form(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Every form command arrives here, whether typed or sent by a toolbar button. Each branch
    ''' requires e.Shift = 0, so none of them runs while Shift is held down.
    ''' </summary>
    Private Sub frm_Orcamentos_Balcao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Dim SQL As String = ""

            ' e.Handled = False leaves the key open to further processing after the command runs.
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then     'N=NOVO
                e.Handled = False
                Call Novo(0)

                If txt_Cliente.Enabled = True Then txt_Cliente.Focus()

            ElseIf e.KeyCode = Cd_Salvar And e.Shift = 0 Then 'S=SALVAR
                e.Handled = False

                ' A quote linked to a fiscal coupon (NR_CUPOM_FISCAL in TBL_PDV with CD_DAV equal
                ' to the code) cannot be saved. SQL is reused here to hold the coupon number. The
                ' stored record is reloaded so unsaved edits are discarded.
                If IsNumeric(lbl_Cod.Text) = True Then
                    SQL = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)

                    If IsNumeric(SQL) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." &
                               ControlChars.NewLine &
                               "Cupom Fiscal Nr.: " & SQL, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                        If IsNumeric(lbl_Cod.Text) Then
                            Codigo_Pesquisado = CLng(lbl_Cod.Text)

                            Call Localizar()
                        End If

                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                        System.Windows.Forms.Application.DoEvents()

                        ' Either print check returning True stops the save. An unsaved quote with
                        ' a non-numeric code skips all of these checks and goes straight to
                        ' Gravar.
                        If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then
                            Exit Sub
                        End If

                        If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then
                            Exit Sub
                        End If
                    End If
                End If

                Call Gravar(0)

            ElseIf e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then  'P=PESQUISAR
                e.Handled = False

                ' If the user has X_ALTERAR permission, btn_Editar is disabled and
                ' Verifica_Localizar returns True for the current code, the user is offered a save
                ' before the search opens. Declining clears the ErrorProvider so stale errors do
                ' not block the search.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If Verifica_Localizar(lbl_Cod.Text, "TBL_ORCAMENTOS", "CD_ORCAMENTO", 0) Then
                            If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbYes Then
                                Call Gravar(0)
                            Else
                                frm_Principal.ErrorProvider.Clear()
                            End If
                        End If
                    End If
                End If

                ' Errors left by a save made just above stop the search from opening.
                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then Exit Sub

                ' frm_Nome is set to this form's name before the search form is opened.
                frm_Nome = Me.Name
                Centra_Pesquisa(frm_PesqOrcamentos, "frm_Orcamentos_Balcao")

                ' Resets the grid position so Localizar starts from the first row.
                Linha_Atual = 0
                iTopRow = 0

                Call Localizar()

            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = 0 Then  'I=IMPRIMIR
                e.Handled = False

                ' A standard report number of 5 prints the DAV report, but only when neither print
                ' check returns True. Any other value prints Relatorio(0) with no checks.
                Select Case Nr_Relatorio_Padrao
                    Case 5
                        If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then
                            Exit Sub
                        End If

                        If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then
                            Exit Sub
                        End If
                        Call Relatorio_DAV()
                    Case Else
                        Call Relatorio(0)
                End Select

            ElseIf e.KeyCode = Cd_Editar And e.Shift = 0 Then  'E=ALTERAR
                e.Handled = False

                ' Same coupon and print checks as Save; Alterar is reached only when none of them
                ' stops the command.
                If IsNumeric(lbl_Cod.Text) = True Then
                    SQL = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)

                    If IsNumeric(SQL) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." &
                               ControlChars.NewLine &
                               "Cupom Fiscal Nr.: " & SQL, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                        If IsNumeric(lbl_Cod.Text) Then
                            Codigo_Pesquisado = CLng(lbl_Cod.Text)

                            Call Localizar()
                        End If

                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                        System.Windows.Forms.Application.DoEvents()

                        If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then
                            Exit Sub
                        End If

                        If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then
                            Exit Sub
                        End If
                    End If
                End If

                Call Alterar()

            ElseIf e.KeyCode = Cd_Excluir And e.Shift = 0 Then 'EXCLUIR
                ' With X_PDV set, deletion is always refused. Otherwise a saved quote is still
                ' refused after passing the coupon and print checks. Excluir is reached only when
                ' the code is not numeric.
                If X_PDV = True Then
                    MsgBox("EXCLUSÃO DE DADOS BLOQUEADA DE ACORDO COM A LEGISLAÇÃO DO PAF-ECF!" &
                           ControlChars.NewLine &
                           "[Requisito VI do Roteiro PAF-ECF]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                Else
                    e.Handled = False

                    If IsNumeric(lbl_Cod.Text) = True Then
                        SQL = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)

                        If IsNumeric(SQL) Then
                            MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." &
                                   ControlChars.NewLine &
                                   "Cupom Fiscal Nr.: " & SQL, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                            If IsNumeric(lbl_Cod.Text) Then
                                Codigo_Pesquisado = CLng(lbl_Cod.Text)

                                Call Localizar()
                            End If

                            Exit Sub
                        Else
                            frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                            System.Windows.Forms.Application.DoEvents()

                            If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then
                                Exit Sub
                            End If

                            If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then
                                Exit Sub
                            End If

                            MsgBox("EXCLUSÃO DE DADOS BLOQUEADA DE ACORDO COM A LEGISLAÇÃO DO PAF-ECF!" &
                                   ControlChars.NewLine &
                                   "[Requisito VI do Roteiro PAF-ECF]", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                            Exit Sub
                        End If
                    Else
                        Call Excluir()
                    End If
                End If

            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = 0 Then   'C=CANCELAR
                e.Handled = False

                ' Same checks as Save and Edit; focus moves to the client field before Cancelar
                ' runs.
                If IsNumeric(lbl_Cod.Text) = True Then
                    SQL = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)

                    If IsNumeric(SQL) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." &
                               ControlChars.NewLine &
                               "Cupom Fiscal Nr.: " & SQL, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                        If IsNumeric(lbl_Cod.Text) Then
                            Codigo_Pesquisado = CLng(lbl_Cod.Text)

                            Call Localizar()
                        End If

                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                        System.Windows.Forms.Application.DoEvents()

                        If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then
                            Exit Sub
                        End If

                        If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then
                            Exit Sub
                        End If
                    End If
                End If

                If txt_Cliente.Enabled = True Then txt_Cliente.Focus()

                Call Cancelar()

            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then  'T=INFORMAÇÃO TABELA
                e.Handled = False
                ' Shows table information for TBL_ORCAMENTOS and SEL_ORCAMENTOS.
                Informacao_Tabelas(Me, "TBL_ORCAMENTOS", "SEL_ORCAMENTOS")

            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then     'SAIR DO CADASTRO
                e.Handled = False
                ' Closing the form raises FormClosed, which releases the lock and the recordsets.
                Me.Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Orcamentos_Balcao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key press on the form is passed to Enter_Tab along with the form.
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Novo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Novo.Click
        Try
            ' The key name is wrapped in braces for SendKeys, so a name of F5 would be sent as
            ' {F5}. KeyDown then handles it exactly as a typed key.
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            ' frm_Chamou is set to this form's name before the search key is sent.
            frm_Chamou = Me.Name
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        Try
            ' Sends the key stored in Cd_Ajuda; no branch of the KeyDown handler compares against
            ' Cd_Ajuda.
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            ' Routes through the Cd_InfoTab branch, which opens the table information.
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            ' Routes through the Cd_Sair branch, which closes the form and so raises FormClosed.
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class

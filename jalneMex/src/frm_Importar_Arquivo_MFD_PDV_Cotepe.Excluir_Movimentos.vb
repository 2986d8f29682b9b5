' Deletes imported point-of-sale coupon data, its linked financial records and its reduction Z
' records for one company and branch, narrowed by printer, reduction Z number and a date range
' taken from the form's text boxes. After validation and confirmation, it selects coupons from
' TBL_PDV. For each coupon it deletes, or only unlinks, the receivable titles and daily
' current-account entries, then deletes payment forms, items and the coupon itself. It then
' deletes the reduction Z records (ICMS and ISSQN rates first, then the header) whose numbers the
' deleted coupons carried, or, when no coupon matched, the ones that the reduction search finds.
' The delete triggers on four tables stay disabled while rows are removed and are re-enabled after
' the deletions and in the error handler. Audit rows go to TBL_LOG through CnBanco_Log when
' X_Database_Log is set.
Imports Microsoft
Imports ADODB
Imports System.IO.StringWriter
Imports System.Reflection
Imports System.Security.Cryptography
Imports QAssinador
Partial Public Class frm_Importar_Arquivo_MFD_PDV_Cotepe
    Inherits System.Windows.Forms.Form

#Region "Procedimentos"
    ''---------------------------------------------------------------
    ''ROTINA PARA EXCLUSÃO DE DADOS DA IMPORTAÇÃO DE PDV
    ''---------------------------------------------------------------
    Private Sub Excluir_Movimentos(ByVal X_Completo As Boolean)
        ' Set only after Loading_inicia has run, so the error handler closes the loading indicator
        ' only when it was opened.
        Dim X_Loading_Ativo As Boolean = False
        Try

            ' Form code read from TBL_FORMULARIOS. The audit inserts run only when this value is
            ' numeric.
            Dim X_CDFORM As String

            ' Clears the tree before validation, so the previous contents are gone even if
            ' validation or a confirmation ends the routine.
            TreeView.Nodes.Clear()
            Dim X As New TreeNode

            '-------------------------------------------------------
            'Empresa
            If Not IsNumeric(txt_Empresa.Text) Then
                ' Each failed check marks its field through PROVIDER_ERRO instead of stopping, so
                ' every invalid field is flagged before the single check below.
                PROVIDER_ERRO(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            End If

            'Filial
            If Not IsNumeric(txt_Filial.Text) Then
                PROVIDER_ERRO(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            End If

            'Data Inicial
            If Not IsDate(txt_DtInicial.Text) Then
                PROVIDER_ERRO(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatória.")
            End If

            'Data Final
            If Not IsDate(txt_DtFinal.Text) Then
                PROVIDER_ERRO(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatória.")
            End If

            ' If any field still carries an error, the user is warned, focus moves to a field in
            ' error and nothing is deleted.
            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            ' Printer and reduction Z are both optional filters. The confirmation text names the
            ' printer only when both are numeric, and names the period and branch otherwise.
            If IsNumeric(txt_Impressora.Text) And IsNumeric(txt_ReducaoZ.Text) Then
                If MsgBox("Atenção, Esta Operação não Poderá ser Desfeita!" & vbNewLine & _
                          "Todos os Dados Importados da Impressora " & lbl_Impressora.Text & " serão Excluídos." & vbNewLine & _
                          "Confirma a Exclusão dos Dados Importados? ", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If
            Else
                If MsgBox("Atenção, Esta Operação não Poderá ser Desfeita!" & vbNewLine & _
                        "Todos os Dados Importados do Período (" & txt_DtInicial.Text & " à " & txt_DtFinal.Text & ") da Filial Selecionada serão EXCLUÍDOS!" & vbNewLine & _
                        "Confirma a Exclusão dos Dados Importados? ", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            ' X_Completo False is the partial mode. Financial rows tied to the coupons are kept
            ' and only their CD_PDV link is cleared further down, so this extra confirmation
            ' states that.
            If X_Completo = False Then
                If MsgBox("Atenção, O Financeiro Vinculado aos Cupons Fiscais NÃO serão excluídos!" & vbNewLine & _
                          "Confirma a Exclusão dos Dados Importados? ", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            '----------------------------------------------------------
            st_Status.Text = "Aguarde... Buscando Código do Formulário."
            Application.DoEvents()
            '----------------------------------------------------------
            X_CDFORM = Busca_Campo_Tabela(Me.Name, "CD_FORMULARIO", "TBL_FORMULARIOS", "DS_NOMEFORM = 'frm_Importar_Arquivo_MFD_PDV_Cotepe'", "")
            ' Audit row written before any deletion, with empty previous and current data, so the
            ' attempt is logged even if the deletion fails later. CD_CHAVE_TABELA is fixed at 1,
            ' and single quotes in the login name are doubled to keep the SQL literal closed.
            If X_Database_Log = True Then
                If IsNumeric(X_CDFORM) Then
                    '----------------------------------------------------------
                    st_Status.Text = "Aguarde... Gravando Log de Alterações."
                    Application.DoEvents()
                    '----------------------------------------------------------
                    CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG (    CD_USUARIO,         CD_CHAVE_TABELA, " & _
                                        "CD_FORMULARIO,           DS_FORMULARIO,      DS_NOMEFORM,       " & _
                                        "DS_DATABASE_LOG,              DT_LOG,     DS_CAMPO,                  " & _
                                        "DS_DADOS_ANTERIORES, DS_DADOS_ATUAIS,     DS_TABELA            ,    " & _
                                        "DS_LOGIN    )" & _
                                        "VALUES                  (" & _
                                        "" & Codigo_Usuario & ", 1,           " & _
                                        X_CDFORM & ", '" & Me.Name & "',  '" & Me.Text & "', " & _
                                        "'" & CnBanco.DefaultDatabase & "', GETDATE(), 'EXCLUSÃO DADOS COTEPE/PDV', " & _
                                        "''                , " & _
                                        "'',                  " & _
                                        "'IMPORTAR_COTEPE_PDV','" & Replace(frm_Principal.st_Usuario.Text, "'", "''") & "')")
                End If
            End If

            ' Each recordset is given a client-side cursor on CnBanco below. With ADO client
            ' cursors RecordCount returns the real row count, which the code uses both as the "any
            ' rows" test and as the progress bar maximum.
            Dim X_REC_REDUCAO_Z As New ADODB.Recordset
            Dim X_REC_REDUCAO_Z_FILTRO As New ADODB.Recordset
            Dim X_REC_FINANCEIRO As New ADODB.Recordset
            Dim X_REC_PESQ As New ADODB.Recordset
            Dim X_REC_ITEM_PAGTO_MULTIPLO As New ADODB.Recordset
            Dim X_REC_AUXILIAR As New ADODB.RecordsetClass
            ' Holds the text of the query that selected the deleted rows. It is stored in the
            ' log's DS_DADOS_ATUAIS column, so the audit shows which filter was applied.
            Dim X_DADOS_ANTERIOR As String = ""
            ' True means the outer loop makes a second pass. Only the printer plus reduction Z
            ' filter keeps it True, and every other filter sets it False after building its query.
            Dim X_INCLUI_PESQ As Boolean = True
            ' Lowest and highest non-null CD_REDUCAO_Z among the deleted coupons, kept as strings.
            ' They bound the reduction Z deletion when no reduction number was typed.
            Dim X_REDUCAO_INICIAL As String = ""
            Dim X_REDUCAO_FINAL As String = ""

            ' Becomes True as soon as any coupon or reduction Z row is found. It only chooses
            ' between the success and the "nothing found" message at the end.
            Dim X_Existe_Dados As Boolean = False

            '--------------------------------------------------------
            'Cria uma instãncia de conexão para o recordset
            X_REC_REDUCAO_Z.CursorLocation = CursorLocationEnum.adUseClient
            X_REC_REDUCAO_Z.ActiveConnection = CnBanco
            X_REC_REDUCAO_Z_FILTRO.CursorLocation = CursorLocationEnum.adUseClient
            X_REC_REDUCAO_Z_FILTRO.ActiveConnection = CnBanco
            X_REC_FINANCEIRO.CursorLocation = CursorLocationEnum.adUseClient
            X_REC_FINANCEIRO.ActiveConnection = CnBanco
            X_REC_PESQ.CursorLocation = CursorLocationEnum.adUseClient
            X_REC_PESQ.ActiveConnection = CnBanco
            X_REC_ITEM_PAGTO_MULTIPLO.CursorLocation = CursorLocationEnum.adUseClient
            X_REC_ITEM_PAGTO_MULTIPLO.ActiveConnection = CnBanco
            X_REC_AUXILIAR.CursorLocation = CursorLocationEnum.adUseClient
            X_REC_AUXILIAR.ActiveConnection = CnBanco

            '----------------------------------------------------------
            st_Status.Text = "Aguarde... Atribuindo Mudanças no Banco de Dados "
            Application.DoEvents()
            '----------------------------------------------------------

            Loading_inicia()
            X_Loading_Ativo = True

            ' Pass 1 and pass 2 differ only when printer and reduction Z are both given. Example:
            ' printer 3 and reduction 120 first delete the coupons of reduction 120, then the
            ' coupons of printer 3 in the date range that have no reduction at all.
            For y As Integer = 1 To 2

                With X_REC_PESQ

                    '----------------------------------------------------------
                    st_Status.Text = "Aguarde... Pesquisando Cupons da Impressora!"
                    Application.DoEvents()
                    '----------------------------------------------------------

                    If IsNumeric(txt_ReducaoZ.Text) And IsNumeric(txt_Impressora.Text) Then
                        ' With printer and reduction both given, the first pass ignores the dates
                        ' entirely, and the second pass uses them only together with CD_REDUCAO_Z
                        ' IS NULL.
                        If y = 1 Then
                            SqlPesq = "SELECT CD_PDV, NR_CUPOM_FISCAL, CD_REDUCAO_Z " & _
                                         "FROM DBO.TBL_PDV WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") " & _
                                         "AND (CD_FILIAL = " & txt_Filial.Text & ") " & _
                                         "AND (CD_IMPRESSORA =" & txt_Impressora.Text & ") " & _
                                         "AND (CD_REDUCAO_Z = " & txt_ReducaoZ.Text & ") " & _
                                         "ORDER BY CD_REDUCAO_Z"
                        Else
                            SqlPesq = "SELECT CD_PDV, NR_CUPOM_FISCAL, CD_REDUCAO_Z " & _
                                      "FROM DBO.TBL_PDV WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") " & _
                                      "AND (CD_FILIAL = " & txt_Filial.Text & ") " & _
                                      "AND (CD_IMPRESSORA =" & txt_Impressora.Text & ") " & _
                                      "AND (DT_LANCAMENTO >= CONVERT(DATETIME , '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) " & _
                                      "AND (DT_LANCAMENTO <= CONVERT(DATETIME , '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) " & _
                                      "AND (CD_REDUCAO_Z IS NULL) " & _
                                      "ORDER BY CD_REDUCAO_Z"
                        End If

                    Else
                        ' The remaining filters always apply the DT_LANCAMENTO date range, plus
                        ' the reduction number or the printer when one of them is numeric. With
                        ' neither, every coupon of the branch in the period is selected.
                        If IsNumeric(txt_ReducaoZ.Text) Then
                            SqlPesq = "SELECT CD_PDV, NR_CUPOM_FISCAL, CD_REDUCAO_Z " & _
                                     "FROM DBO.TBL_PDV WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") " & _
                                     "AND (CD_FILIAL = " & txt_Filial.Text & ") " & _
                                     "AND (CD_REDUCAO_Z = " & txt_ReducaoZ.Text & ") " & _
                                     "AND (DT_LANCAMENTO >= CONVERT(DATETIME , '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) " & _
                                     "AND (DT_LANCAMENTO <= CONVERT(DATETIME , '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) " & _
                                     "ORDER BY CD_REDUCAO_Z"

                        ElseIf IsNumeric(txt_Impressora.Text) Then
                            SqlPesq = "SELECT CD_PDV, NR_CUPOM_FISCAL, CD_REDUCAO_Z " & _
                                      "FROM DBO.TBL_PDV WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") " & _
                                      "AND (CD_FILIAL = " & txt_Filial.Text & ") " & _
                                      "AND (CD_IMPRESSORA =" & txt_Impressora.Text & ")" & _
                                      "AND (DT_LANCAMENTO >= CONVERT(DATETIME , '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) " & _
                                      "AND (DT_LANCAMENTO <= CONVERT(DATETIME , '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) " & _
                                      "ORDER BY CD_REDUCAO_Z"
                        ElseIf Not IsNumeric(txt_ReducaoZ.Text) And Not IsNumeric(txt_Impressora.Text) Then
                            SqlPesq = "SELECT CD_PDV, NR_CUPOM_FISCAL, CD_REDUCAO_Z " & _
                                            "FROM DBO.TBL_PDV WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") " & _
                                            "AND (CD_FILIAL = " & txt_Filial.Text & ") " & _
                                            "AND (DT_LANCAMENTO >= CONVERT(DATETIME , '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) " & _
                                            "AND (DT_LANCAMENTO <= CONVERT(DATETIME , '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) " & _
                                            "ORDER BY CD_REDUCAO_Z"
                        End If

                        ' These filters are complete in a single query, so the check after the
                        ' With block leaves the loop after the first pass.
                        X_INCLUI_PESQ = False
                    End If

                    ' State 1 is the ADO open state. The same recordset is reused on the second
                    ' pass, so it must be closed before it is reopened.
                    If (.State = 1) Then .Close()
                    .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    ' Captured before SqlPesq is cleared, because the later audit insert needs the
                    ' query text.
                    X_DADOS_ANTERIOR = SqlPesq

                    SqlPesq = String.Empty

                    'Atribui o valor maximo da barra de progresso
                    ProgressBar.Value = 0
                    ' Progress bar counts coupons here. It is reset and reused later for the
                    ' reduction Z rows.
                    ProgressBar.Maximum = .RecordCount
                    If Not (.RecordCount <= 0) Then

                        X_Existe_Dados = True

                        ' The REGDELETAR triggers are turned off only when there are coupons to
                        ' delete, and only on the tables this loop deletes from. The matching
                        ' ENABLE statements follow the reduction Z block and are repeated in the
                        ' error handler.
                        CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS DISABLE TRIGGER TRG_TBL_PDV_ITENS_REGDELETAR")
                        CnBanco.Execute("ALTER TABLE DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS DISABLE TRIGGER TRG_TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS_REGDELETAR")
                        CnBanco.Execute("ALTER TABLE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER DISABLE TRIGGER TRG_TBL_FINANCEIRO_TITULOS_ARECEBER_REGDELETAR")
                        CnBanco.Execute("ALTER TABLE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS DISABLE TRIGGER TRG_TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS_REGDELETAR")

                        ' Per coupon, financial data is handled first and the coupon header last,
                        ' so that rows referencing CD_PDV are gone or unlinked before the TBL_PDV
                        ' row is deleted.
                        Do While Not .EOF

                            With X_REC_FINANCEIRO

                                '----------------------------------------------------------
                                st_Status.Text = "Aguarde... Pesquisando Financeiro do Cupom -  " & X_REC_PESQ("NR_CUPOM_FISCAL").Value
                                Application.DoEvents()
                                '----------------------------------------------------------

                                If (.State = 1) Then .Close()
                                ' All receivable titles pointing to the current coupon. In full
                                ' mode each one is deleted, and in partial mode each one is
                                ' detached.
                                SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV  = " & X_REC_PESQ("CD_PDV").Value
                                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                SqlPesq = String.Empty

                                If Not (.RecordCount <= 0) Then

                                    Do While Not .EOF

                                        If X_Completo = True Then

                                            '----------------------------------------------------------
                                            st_Status.Text = "Aguarde... Excluindo Baixas do Financeiro/Contas à Receber do Cupom -  " & X_REC_PESQ("NR_CUPOM_FISCAL").Value
                                            Application.DoEvents()
                                            '----------------------------------------------------------
                                            CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = " & X_REC_FINANCEIRO("CD_LANCAMENTO").Value)

                                            '----------------------------------------------------------
                                            st_Status.Text = "Aguarde... Excluindo Parcelas do Financeiro/Contas à Receber do Cupom -  " & X_REC_PESQ("NR_CUPOM_FISCAL").Value
                                            Application.DoEvents()
                                            '----------------------------------------------------------
                                            CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = " & X_REC_FINANCEIRO("CD_LANCAMENTO").Value)

                                            '----------------------------------------------------------
                                            st_Status.Text = "Aguarde... Excluindo Financeiro/Contas à Receber do Cupom -  " & X_REC_PESQ("NR_CUPOM_FISCAL").Value
                                            Application.DoEvents()
                                            '----------------------------------------------------------
                                            CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = " & X_REC_FINANCEIRO("CD_LANCAMENTO").Value)

                                        Else

                                            '----------------------------------------------------------
                                            st_Status.Text = "Aguarde... Removendo Vínculos do Financeiro/Contas à Receber do Cupom -  " & X_REC_PESQ("NR_CUPOM_FISCAL").Value
                                            Application.DoEvents()
                                            '----------------------------------------------------------

                                            CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER SET CD_PDV = NULL WHERE CD_LANCAMENTO = " & X_REC_FINANCEIRO("CD_LANCAMENTO").Value)

                                        End If


                                        .MoveNext()
                                    Loop

                                End If

                            End With

                            ' The query orders by CD_REDUCAO_Z ascending, so the first non-null
                            ' value is the minimum and the last is the maximum. Example: coupons
                            ' with reductions NULL, 15, 15 and 17 give an initial of 15 and a
                            ' final of 17.
                            If Not IsDBNull(.Fields("CD_REDUCAO_Z").Value) Then
                                If Trim(X_REDUCAO_INICIAL) = "" Then
                                    X_REDUCAO_INICIAL = .Fields("CD_REDUCAO_Z").Value
                                End If
                                X_REDUCAO_FINAL = .Fields("CD_REDUCAO_Z").Value
                            End If

                            'EXCLUI ITENS DE PAGAMENTO MULTIPLO
                            '----------------------------------------------------------
                            st_Status.Text = "Aguarde... Excluindo Pagamentos Múltiplos do Cupom - " & X_REC_PESQ("CD_PDV").Value
                            Application.DoEvents()
                            '----------------------------------------------------------
                            CnBanco.Execute("DELETE FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS WHERE CD_PDV = " & X_REC_PESQ("CD_PDV").Value)

                            ' Same full versus partial rule as for titles. Daily current-account
                            ' entries are either deleted or kept with CD_PDV cleared.
                            If X_Completo = True Then
                                '----------------------------------------------------------
                                st_Status.Text = "Aguarde... Excluindo Lançamentos Diários do Cupom - " & .Fields("NR_CUPOM_FISCAL").Value
                                Application.DoEvents()
                                '----------------------------------------------------------
                                CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_PDV =" & .Fields("CD_PDV").Value)
                            Else
                                '----------------------------------------------------------
                                st_Status.Text = "Aguarde... Removendo Vínculos dos Lançamentos Diários do Cupom - " & .Fields("NR_CUPOM_FISCAL").Value
                                Application.DoEvents()
                                '----------------------------------------------------------
                                CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS SET CD_PDV = NULL WHERE CD_PDV =" & .Fields("CD_PDV").Value)
                            End If


                            '----------------------------------------------------------
                            st_Status.Text = "Aguarde... Excluindo Itens do Cupom - " & .Fields("NR_CUPOM_FISCAL").Value
                            Application.DoEvents()
                            '----------------------------------------------------------
                            CnBanco.Execute("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & .Fields("CD_PDV").Value)

                            '----------------------------------------------------------
                            st_Status.Text = "Aguarde... Excluindo Cupom - " & .Fields("NR_CUPOM_FISCAL").Value
                            Application.DoEvents()
                            '----------------------------------------------------------
                            CnBanco.Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = " & .Fields("CD_PDV").Value)

                            ProgressBar.Value = ProgressBar.Value + 1

                            .MoveNext()
                        Loop

                        '----------------------------------------------------------
                        st_Status.Text = "Aguarde... Excluindo Dados Redução Z"
                        Application.DoEvents()
                        '----------------------------------------------------------
                        If IsNumeric(X_REDUCAO_INICIAL) And IsNumeric(X_REDUCAO_FINAL) Then

                            With New ADODB.Recordset
                                .ActiveConnection = CnBanco
                                .CursorLocation = CursorLocationEnum.adUseClient

                                '----------------------------------------------------------
                                st_Status.Text = "AGUARDE... Pesquisando REDUÇÃO Z"
                                Application.DoEvents()
                                '----------------------------------------------------------

                                If (.State = 1) Then .Close()

                                ' The reduction filter mirrors the coupon filter. A typed
                                ' reduction number deletes that CD_LANCAMENTO directly without
                                ' dates, a printer alone uses printer and DT_MOVIMENTO range, and
                                ' with neither the bounds gathered from the coupons are combined
                                ' with the date range.
                                If IsNumeric(txt_ReducaoZ.Text) And IsNumeric(txt_Impressora.Text) Then
                                    SqlPesq = "SELECT CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") " & _
                                                                                                  "AND (CD_FILIAL = " & txt_Filial.Text & ") " & _
                                                                                                  "AND (CD_LANCAMENTO = " & txt_ReducaoZ.Text & ") " & _
                                                                                                  "AND (CD_IMPRESSORA = " & txt_Impressora.Text & ")"
                                ElseIf IsNumeric(txt_ReducaoZ.Text) Then
                                    SqlPesq = "SELECT CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") " & _
                                                                                                  "AND (CD_FILIAL = " & txt_Filial.Text & ") " & _
                                                                                                  "AND (CD_LANCAMENTO = " & txt_ReducaoZ.Text & ")"
                                ElseIf IsNumeric(txt_Impressora.Text) Then
                                    SqlPesq = "SELECT CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") " & _
                                                                                                 "AND (CD_FILIAL = " & txt_Filial.Text & ") " & _
                                                                                                 "AND (CD_IMPRESSORA = " & txt_Impressora.Text & ") " & _
                                                                                                 "AND (DT_MOVIMENTO >= CONVERT(DATETIME , '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) " & _
                                                                                                 "AND (DT_MOVIMENTO <= CONVERT(DATETIME , '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                                ElseIf Not IsNumeric(txt_ReducaoZ.Text) And Not IsNumeric(txt_Impressora.Text) Then
                                    ' Example: bounds 15 and 17 with period 1 to 31 delete
                                    ' reductions 15, 16 and 17 of the branch only if their
                                    ' movement date also falls inside the period.
                                    SqlPesq = "SELECT CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") " & _
                                                                                                  "AND (CD_FILIAL = " & txt_Filial.Text & ") " & _
                                                                                                  "AND (CD_LANCAMENTO >= " & X_REDUCAO_INICIAL & ") " & _
                                                                                                  "AND (CD_LANCAMENTO <= " & X_REDUCAO_FINAL & ") " & _
                                                                                                  "AND (DT_MOVIMENTO >= CONVERT(DATETIME , '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) " & _
                                                                                                  "AND (DT_MOVIMENTO <= CONVERT(DATETIME , '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                                End If

                                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                SqlPesq = String.Empty

                                ' The progress bar is reset to count reduction Z rows instead of
                                ' coupons.
                                If Not .RecordCount <= 0 Then

                                    ProgressBar.Value = 0
                                    ProgressBar.Maximum = .RecordCount

                                    Do While Not .EOF

                                        '----------------------------------------------------------
                                        st_Status.Text = "Aguarde... Excluindo Dados Redução Z - " & .Fields("CD_LANCAMENTO").Value
                                        Application.DoEvents()
                                        '----------------------------------------------------------
                                        CnBanco.Execute("DELETE FROM DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS WHERE CD_LANCAMENTO = " & .Fields("CD_LANCAMENTO").Value)

                                        CnBanco.Execute("DELETE FROM DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN WHERE CD_LANCAMENTO = " & .Fields("CD_LANCAMENTO").Value)

                                        CnBanco.Execute("DELETE FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_LANCAMENTO = " & .Fields("CD_LANCAMENTO").Value)

                                        ProgressBar.Value = ProgressBar.Value + 1

                                        .MoveNext()
                                    Loop

                                End If

                                ' This recordset is created inline by the With block and is not
                                ' reused, so it is closed here.
                                .Close()

                            End With

                        End If

                        ' Triggers are re-enabled once this pass's deletions are done. On the
                        ' two-pass filter they are disabled and re-enabled again if the second
                        ' pass finds coupons.
                        CnBanco.Execute("ALTER TABLE TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGDELETAR")
                        CnBanco.Execute("ALTER TABLE dbo.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS ENABLE TRIGGER TRG_TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS_REGDELETAR")
                        CnBanco.Execute("ALTER TABLE dbo.TBL_FINANCEIRO_TITULOS_ARECEBER ENABLE TRIGGER TRG_TBL_FINANCEIRO_TITULOS_ARECEBER_REGDELETAR")
                        CnBanco.Execute("ALTER TABLE dbo.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS ENABLE TRIGGER TRG_TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS_REGDELETAR")

                        '----------------------------------------------------------
                        st_Status.Text = "Aguarde... Buscando Código do Formulário."
                        Application.DoEvents()
                        '----------------------------------------------------------
                        X_CDFORM = Busca_Campo_Tabela(Me.Name, "CD_FORMULARIO", "TBL_FORMULARIOS", "DS_NOMEFORM = 'frm_Importar_Arquivo_MFD_PDV_Cotepe'", "")
                        If X_Database_Log = True Then
                            If IsNumeric(X_CDFORM) Then
                                '----------------------------------------------------------
                                st_Status.Text = "Aguarde... Gravando Log de Alterações."
                                Application.DoEvents()
                                '----------------------------------------------------------
                                CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG (    CD_USUARIO,         CD_CHAVE_TABELA, " & _
                                                    "CD_FORMULARIO,           DS_FORMULARIO,      DS_NOMEFORM,       " & _
                                                    "DS_DATABASE_LOG,              DT_LOG,     DS_CAMPO,                    " & _
                                                    "DS_DADOS_ANTERIORES,            DS_DADOS_ATUAIS,                    " & _
                                                    "DS_TABELA,                 DS_LOGIN)" & _
                                                    "VALUES                  (" & _
                                                    "" & Codigo_Usuario & ", 1,           " & _
                                                    X_CDFORM & ", '" & Me.Name & "',  '" & Me.Text & "', " & _
                                                    "'" & CnBanco.DefaultDatabase & "', GETDATE(), 'EXCLUSÃO DADOS COTEPE/PDV', " & _
                                                    "'NÚMERO CUPONS DELETADOS ', " & _
                                                    "'" & Replace(X_DADOS_ANTERIOR, "'", "") & "', " & _
                                                    "    'IMPORTAR_COTEPE_PDV', '" & Replace(frm_Principal.st_Usuario.Text, "'", "''") & "')")
                            End If
                        End If
                    Else
                        '----------------------------------------------------------
                        st_Status.Text = "Aguarde... Excluindo Dados Redução Z"
                        Application.DoEvents()
                        '----------------------------------------------------------

                        Call Busca_Reducao_Z(X_REDUCAO_INICIAL, X_REDUCAO_FINAL)

                        ' Reduction records are removed without coupons only when both bounds are
                        ' above zero.
                        If X_REDUCAO_INICIAL > 0 And X_REDUCAO_FINAL > 0 Then

                            '---------------------------------------------------------------------
                            'BUSCA SE EXISTEM CUPONS LANÇADOS NO INTERVALO/IMPRESSORA SELECIONADO
                            '---------------------------------------------------------------------
                            If Not Busca_Cupom_Periodo_ReducaoZ(X_REDUCAO_INICIAL, X_REDUCAO_FINAL) Then
                                Loading_Fim()
                                MsgBox("Atenção, Existem Cupons Lançados no Período! Por Favor, " & _
                                    "Utilize as Opções de Filtro por Impressora e Redução Z para " & _
                                    "Exclusão dos Dados!", MsgBoxStyle.Information, My.Application.Info.Title)
                                Exit Sub
                            End If

                            With New ADODB.Recordset
                                .ActiveConnection = CnBanco
                                .CursorLocation = CursorLocationEnum.adUseClient

                                If (.State = 1) Then .Close()

                                '----------------------------------------------------------
                                st_Status.Text = "AGUARDE... Pesquisando REDUÇÃO Z"
                                Application.DoEvents()
                                '----------------------------------------------------------
                                If IsNumeric(txt_ReducaoZ.Text) And IsNumeric(txt_Impressora.Text) Then
                                    SqlPesq = "SELECT CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") " & _
                                                                                                  "AND (CD_FILIAL = " & txt_Filial.Text & ") " & _
                                                                                                  "AND (CD_LANCAMENTO = " & txt_ReducaoZ.Text & ") " & _
                                                                                                  "AND (CD_IMPRESSORA = " & txt_Impressora.Text & ")"
                                Else
                                    SqlPesq = "SELECT CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") " & _
                                                                                                  "AND (CD_FILIAL = " & txt_Filial.Text & ") " & _
                                                                                                  "AND (CD_LANCAMENTO >= " & X_REDUCAO_INICIAL & ") " & _
                                                                                                  "AND (CD_LANCAMENTO <= " & X_REDUCAO_FINAL & ") " & _
                                                                                                  "AND (DT_MOVIMENTO >= CONVERT(DATETIME , '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) " & _
                                                                                                  "AND (DT_MOVIMENTO <= CONVERT(DATETIME , '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                                End If
                                ' The query text is kept for the audit insert that runs after this
                                ' reduction deletion.
                                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                                X_DADOS_ANTERIOR = SqlPesq
                                SqlPesq = String.Empty
                                ' Only reduction rows found here count as deleted data when no
                                ' coupon matched. The audit insert below also runs only in that
                                ' case.
                                If Not .RecordCount <= 0 Then
                                    X_Existe_Dados = True

                                    ProgressBar.Value = 0
                                    ProgressBar.Maximum = .RecordCount
                                    ' Same order as the coupon path: ICMS rates, then ISSQN rates,
                                    ' then the reduction header.
                                    Do While Not .EOF

                                        '----------------------------------------------------------
                                        st_Status.Text = "Aguarde... Excluindo Dados Redução Z - " & .Fields("CD_LANCAMENTO").Value
                                        Application.DoEvents()
                                        '----------------------------------------------------------
                                        CnBanco.Execute("DELETE FROM DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS WHERE CD_LANCAMENTO = " & .Fields("CD_LANCAMENTO").Value)

                                        CnBanco.Execute("DELETE FROM DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN WHERE CD_LANCAMENTO = " & .Fields("CD_LANCAMENTO").Value)

                                        CnBanco.Execute("DELETE FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_LANCAMENTO = " & .Fields("CD_LANCAMENTO").Value)

                                        ProgressBar.Value = ProgressBar.Value + 1

                                        .MoveNext()
                                    Loop

                                    '----------------------------------------------------------
                                    st_Status.Text = "Aguarde... Buscando Código do Formulário."
                                    Application.DoEvents()
                                    '----------------------------------------------------------
                                    X_CDFORM = Busca_Campo_Tabela(Me.Name, "CD_FORMULARIO", "TBL_FORMULARIOS", "DS_NOMEFORM = 'frm_Importar_Arquivo_MFD_PDV_Cotepe'", "")
                                    If X_Database_Log = True Then
                                        If IsNumeric(X_CDFORM) Then
                                            '----------------------------------------------------------
                                            st_Status.Text = "Aguarde... Gravando Log de Alterações."
                                            Application.DoEvents()
                                            '----------------------------------------------------------
                                            CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG (    CD_USUARIO,         CD_CHAVE_TABELA, " & _
                                                                "CD_FORMULARIO,           DS_FORMULARIO,      DS_NOMEFORM,       " & _
                                                                "DS_DATABASE_LOG,              DT_LOG,     DS_CAMPO,                    " & _
                                                                "DS_DADOS_ANTERIORES,            DS_DADOS_ATUAIS,                    " & _
                                                                "DS_TABELA,                 DS_LOGIN)" & _
                                                                "VALUES                  (" & _
                                                                "" & Codigo_Usuario & ", 1,           " & _
                                                                X_CDFORM & ", '" & Me.Name & "',  '" & Me.Text & "', " & _
                                                                "'" & CnBanco.DefaultDatabase & "', GETDATE(), 'EXCLUSÃO DADOS COTEPE/PDV', " & _
                                                                "'NÚMERO CUPONS DELETADOS ', " & _
                                                                "'" & Replace(X_DADOS_ANTERIOR, "'", "") & "', " & _
                                                                "    'IMPORTAR_COTEPE_PDV', '" & Replace(frm_Principal.st_Usuario.Text, "'", "''") & "')")
                                        End If
                                    End If
                                End If
                                .Close()
                            End With
                        End If

                    End If

                End With

                ' Ends after the first pass for every filter except printer plus reduction Z.
                If X_INCLUI_PESQ = False Then Exit For

            Next y

            ' X_REC_PESQ and X_REC_FINANCEIRO are reused across passes, so they are closed only
            ' once the loop is over.
            If (X_REC_PESQ.State = 1) Then X_REC_PESQ.Close()
            If (X_REC_FINANCEIRO.State = 1) Then X_REC_FINANCEIRO.Close()

            ' The success message is shown if any pass found coupons or reduction rows. Otherwise
            ' the user sees that nothing was found.
            If X_Existe_Dados = True Then
                MsgBox("Dados excluídos com sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                MsgBox("Nenhum Registro Localizado!", MsgBoxStyle.Information, My.Application.Info.Title)
            End If

            Call Loading_Fim()

        Catch ex As Exception

            ' Any failure lands here. The loading indicator is closed only if it was opened.
            If X_Loading_Ativo = True Then Call Loading_Fim()

            ' The four delete triggers are re-enabled unconditionally, so an error after they were
            ' disabled does not leave them off.
            CnBanco.Execute("ALTER TABLE TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGDELETAR")
            CnBanco.Execute("ALTER TABLE dbo.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS ENABLE TRIGGER TRG_TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS_REGDELETAR")
            CnBanco.Execute("ALTER TABLE dbo.TBL_FINANCEIRO_TITULOS_ARECEBER ENABLE TRIGGER TRG_TBL_FINANCEIRO_TITULOS_ARECEBER_REGDELETAR")
            CnBanco.Execute("ALTER TABLE dbo.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS ENABLE TRIGGER TRG_TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS_REGDELETAR")

            ' The error is passed to Trata_Erros together with the current method's name, obtained
            ' through reflection, and the form name.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#End Region

End Class

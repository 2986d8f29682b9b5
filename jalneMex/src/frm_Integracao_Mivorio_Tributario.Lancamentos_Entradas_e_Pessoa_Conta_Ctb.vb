' Runs batch integrations from this form. Each routine validates the form's date, company and
' filial fields, writes a start entry through Gravar_Log_Exportacao and reads a list of keys
' through the shared ADO connection Variaveis.CnBanco. It then hands each key in turn to one
' Mivorio_Tributario instance. Two routines walk entry invoices from database views and use the
' Comando argument to choose the plain or referenced-invoice method; the other two walk client or
' supplier rows of TBL_ENTIDADES and use X_Integrar_Conta_Contabil_Detalhamento to choose the
' account method. All four write to the same form-level counters, progress bar, log file name and
' start time, so each run overwrites what the previous one left there, and any exception ends the
' run and is logged with its elapsed time.
Imports System.Data.SqlClient
Imports ADODB
Imports MivorioTributarioRepositorio.Empresa_Repositorio


Partial Public Class frm_Integracao_Mivorio_Tributario
    Inherits System.Windows.Forms.Form

#Region "Lancamentos"

    ''' <summary>
    ''' Walks issued entry notes with operation 1 for the chosen company, filial and emission period
    ''' and sends each CD_NOTA to Mivorio_Tributario. Comando 0 is the interactive NF-e run, with a
    ''' confirmation prompt and result messages. Comando 1 runs without prompts or messages and
    ''' calls the referenced-invoice method instead. Any other value still queries and walks the
    ''' rows but calls nothing for them.
    ''' </summary>
    Private Sub Gerar_Arquivo_Entrada_Outras(ByVal Comando As Long)

        ' The log name is built from the clock time with its colons removed, so at 14:05:09 it
        ' becomes NFOE_Exp_140509_.txt; two runs started in the same second get the same name.
        Variaveis.Ds_Nome_Arquivo_Log = "NFOE_Exp_" + Replace(TimeString, ":", "") + "_.txt"
        ' Declared outside the Try so the Catch block can see it and close it if the failure comes
        ' after it was opened.
        Dim RS_Retorno_OUTRAS_ENTRADAS As ADODB.Recordset = Nothing

        Try

            ' Only the interactive mode asks for confirmation; Comando 1 goes straight to
            ' validation.
            If Comando = 0 Then
                If MsgBox("Confirma Integração Outras Entradas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            ' A failed check only marks its control through Provider_Erro and does not leave, so
            ' every bad field is flagged before the single test below decides whether to stop.
            If IsDate(txt_DtInicial.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            End If
            If IsDate(txt_DtFinal.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            End If
            If IsNumeric(txt_Empresa.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            End If
            If IsNumeric(txt_Filial.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            End If

            ' When Verifica_ErrorProvider returns True the run stops here, before any log entry,
            ' query or loading indicator, and focus moves to a flagged control.
            If Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
                Exit Sub
            End If

            ' Stores this form's name in the shared frm_Chamou before the log and integration
            ' calls run.
            frm_Chamou = Me.Name
            '--------------------------------------------------------------------------------------
            'Executa Gravação de Log
            '--------------------------------------------------------------------------------------
            t_inicioArquivo = Now()
            ' The start time is captured first so the Catch block can measure from it. This call
            ' opens the run's log entry with empty message, method and timing fields, and the
            ' error call further down fills those in.
            Call Gravar_Log_Exportacao(False,
                                       Variaveis.Ds_Nome_Arquivo_Log,
                                       TreeView,
                                       "",
                                       "",
                                       "",
                                       True)
            '--------------------------------------------------------------------------------------
            'Carrega Filtro SQL
            '--------------------------------------------------------------------------------------
            Dim Ds_FiltroSQL As String = ""
            ' Fixed part of the filter keeps positive note codes, operation 1 and status 2 or 4.
            ' The text box values are spliced into the SQL as typed, which is why the numeric
            ' checks above must pass first.
            Ds_FiltroSQL = "(CD_NOTA > 0) AND (CD_OPERACAO = " & 1 & ") AND (CD_STATUS = 2 OR CD_STATUS = 4)"
            Ds_FiltroSQL = Ds_FiltroSQL & " AND (CD_FILIAL = " & txt_Filial.Text & ") AND CD_EMPRESA = (" & txt_Empresa.Text & ")"

            ' CDate parses the dates under the current culture, and they are rewritten as
            ' yyyy-MM-dd for CONVERT style 102; BETWEEN includes both limits.
            Ds_FiltroSQL = Ds_FiltroSQL & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            ' The series condition is optional, and a blank or non-numeric series box leaves it
            ' out.
            If IsNumeric(txt_SerieNF.Text) = True Then
                Ds_FiltroSQL = Ds_FiltroSQL & " AND (CD_SERIE_NF = " & txt_SerieNF.Text & ")"
            End If
            ' The document range applies only when both limits are numeric; filling in just one of
            ' them drops the range entirely instead of leaving it open-ended.
            If IsNumeric(txt_NrDocumento_Inicial.Text) = True And IsNumeric(txt_NrDocumento_Final.Text) = True Then
                Ds_FiltroSQL = Ds_FiltroSQL & " AND (NR_DOCUMENTO >= " & txt_NrDocumento_Inicial.Text & ") AND (NR_DOCUMENTO <= " & txt_NrDocumento_Final.Text & ")"
            End If
            '--------------------------------------------------------------------------------------

            Call Loading_Inicia()

            Dim INSTRUCAO_SQL As String
            RS_Retorno_OUTRAS_ENTRADAS = New ADODB.Recordset
            RS_Retorno_OUTRAS_ENTRADAS.ActiveConnection = Variaveis.CnBanco
            ' With a client-side cursor ADO reads the rows into a static snapshot, which is what
            ' makes RecordCount below return the real row count.
            RS_Retorno_OUTRAS_ENTRADAS.CursorLocation = CursorLocationEnum.adUseClient

            ' Only CD_NOTA is selected, because the Mivorio_Tributario methods receive just this
            ' key. Rows come back in emission-date order, so notes are processed chronologically.
            INSTRUCAO_SQL = "SELECT CD_NOTA FROM " & "DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ENTRADA WHERE " & Ds_FiltroSQL & " ORDER BY DT_EMISSAO"

            RS_Retorno_OUTRAS_ENTRADAS.Open(INSTRUCAO_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            ' Clearing the text has no effect on the open recordset, which already holds its rows.
            INSTRUCAO_SQL = String.Empty

            ' An empty result skips the loop entirely; the recordset is still closed further down.
            If RS_Retorno_OUTRAS_ENTRADAS.RecordCount > 0 Then
                ' Nr_Registro and Nr_Registro_Atual are shared form-level counters used for the
                ' caption and status text. The bar keeps its own count from 0 up to RecordCount.
                Nr_Registro = RS_Retorno_OUTRAS_ENTRADAS.RecordCount
                Nr_Registro_Atual = 1
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = RS_Retorno_OUTRAS_ENTRADAS.RecordCount
                Application.DoEvents()

                ' One instance serves every row of this run.
                Dim Mivorio_ As Mivorio_Tributario = New Mivorio_Tributario

                ' Positions on the first row before the loop, which runs until EOF.
                RS_Retorno_OUTRAS_ENTRADAS.MoveFirst()

                Do While RS_Retorno_OUTRAS_ENTRADAS.EOF = False

                    ' The percentage is computed before the row is processed, so with 8 rows the
                    ' first pass shows 12.50 and the last 100.00. The Standard format gives two
                    ' decimals, with the decimal separator of the current culture.
                    Text = "Gerando: - " & Format(Nr_Registro_Atual / Nr_Registro * 100, "Standard") & "% Concluído"
                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Lcto: " & RS_Retorno_OUTRAS_ENTRADAS.Fields("CD_NOTA").Value
                    ' DoEvents lets the form repaint the caption and status text while the loop
                    ' holds the UI thread.
                    Application.DoEvents()

                    ' Comando chooses the method for each row. An exception from either method
                    ' leaves the loop, skips the remaining rows and lands in the Catch block.
                    Select Case Comando
                        Case 0 'NF-e
                            Call Mivorio_.LctoFisEnt_Outras_Notas_Entradas(RS_Retorno_OUTRAS_ENTRADAS.Fields("CD_NOTA").Value, False, False)
                        Case 1 'NF Referenciada 
                            Call Mivorio_.LctoFisEnt_Outras_Notas_Entradas_NF_Referenciada(RS_Retorno_OUTRAS_ENTRADAS.Fields("CD_NOTA").Value, False, False)

                    End Select

                    ' Advanced after the call, so the bar reaches its Maximum exactly when the
                    ' last row is done.
                    ProgressBar.Value += 1
                    Nr_Registro_Atual += 1
                    Application.DoEvents()

                    RS_Retorno_OUTRAS_ENTRADAS.MoveNext()

                Loop

                ' Result messages appear only in interactive mode; Comando 1 finishes silently
                ' whether or not rows were found.
                If Comando = 0 Then
                    MsgBox("Integração - Outras Entradas Gerada com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
                End If
            Else
                If Comando = 0 Then
                    MsgBox("Nenhum Registro Localizado para Integração!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If

            End If

            ' On success the recordset is closed and Loading_Fim ends the indicator started by
            ' Loading_Inicia; no closing log entry is written on this path.
            RS_Retorno_OUTRAS_ENTRADAS.Close()
            RS_Retorno_OUTRAS_ENTRADAS = Nothing
            Call Loading_Fim()

        Catch ex As Exception

            ' Loading_Fim runs here only when the recordset exists. Because the recordset is
            ' created after Loading_Inicia, this keeps the two calls paired, and a failure before
            ' that point never started the indicator.
            If RS_Retorno_OUTRAS_ENTRADAS IsNot Nothing Then
                If RS_Retorno_OUTRAS_ENTRADAS.State <> ObjectStateEnum.adStateClosed Then RS_Retorno_OUTRAS_ENTRADAS.Close()
                RS_Retorno_OUTRAS_ENTRADAS = Nothing
                Call Loading_Fim()
            End If

            ' Elapsed time is measured only on this error path.
            t_fimArquivo = Now()
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            ' Both figures are totals for the same interval, not minutes plus leftover seconds: 90
            ' seconds is written as 1.500000 minutos e 90.000000 segundos.
            Dim t_DecorridoEmMinutos As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            ' The error entry goes to the run's log file name and records the exception message,
            ' this routine's name taken through reflection, and the start, end and elapsed times.
            ' The exception is not rethrown, so callers get a normal return.
            Call Gravar_Log_Exportacao(True,
                                       Variaveis.Ds_Nome_Arquivo_Log,
                                       TreeView,
                                       ex.Message,
                                       System.Reflection.MethodBase.GetCurrentMethod().Name,
                                       "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & t_DecorridoEmMinutos,
                                       False)
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same flow as Gerar_Arquivo_Entrada_Outras but over purchase entries. It selects
    ''' CD_ENTRADA from the purchase invoice entry view, filters on entry date instead of emission
    ''' date, has no series or operation condition, and sends each key to the purchase methods.
    ''' </summary>
    Private Sub Gerar_Arquivo_Entradas_Compras(ByVal Comando As Long)

        ' At 09:30:00 the name becomes NFE_Exp_093000_.txt, replacing whatever name the previous
        ' run left in Variaveis.Ds_Nome_Arquivo_Log.
        Variaveis.Ds_Nome_Arquivo_Log = "NFE_Exp_" + Replace(TimeString, ":", "") + "_.txt"
        Dim RS_Retorno_Compras As ADODB.Recordset = Nothing

        Try

            ' Comando 1 skips this prompt as well as the messages at the end.
            If Comando = 0 Then
                If MsgBox("Confirma Integração Entradas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            ' The dates are checked with IsDate so that CDate in the filter below gets only
            ' parsable text.
            If IsDate(txt_DtInicial.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            End If
            If IsDate(txt_DtFinal.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            End If
            If IsNumeric(txt_Empresa.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            End If
            If IsNumeric(txt_Filial.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            End If

            ' Stops before the start log entry, so a form with invalid fields leaves nothing in
            ' the log.
            If Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Chamou = Me.Name
            '--------------------------------------------------------------------------------------
            'Executa Gravação de Log
            '--------------------------------------------------------------------------------------
            t_inicioArquivo = Now()
            ' Opens this run's log entry; in this routine only the error path writes to it again.
            Call Gravar_Log_Exportacao(False,
                                       Variaveis.Ds_Nome_Arquivo_Log,
                                       TreeView,
                                       "",
                                       "",
                                       "",
                                       True)
            '--------------------------------------------------------------------------------------
            'Carrega Filtro SQL
            '--------------------------------------------------------------------------------------
            Dim Ds_FiltroSQL As String = ""
            ' Keeps positive entry codes with status 2 or 4. Unlike the other-entries routine
            ' there is no CD_OPERACAO condition here.
            Ds_FiltroSQL = "(CD_ENTRADA > 0) AND (CD_STATUS = 2 OR CD_STATUS = 4)"
            Ds_FiltroSQL = Ds_FiltroSQL & " AND (CD_FILIAL = " & txt_Filial.Text & ") AND CD_EMPRESA = (" & txt_Empresa.Text & ")"

            ' Filters on DT_ENTRADA, the same column used to order the rows.
            Ds_FiltroSQL = Ds_FiltroSQL & " AND (DT_ENTRADA BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            ' As in the other-entries routine, either both document limits are numeric and
            ' applied, or neither is.
            If IsNumeric(txt_NrDocumento_Inicial.Text) = True And IsNumeric(txt_NrDocumento_Final.Text) = True Then
                Ds_FiltroSQL = Ds_FiltroSQL & " AND (NR_DOCUMENTO >= " & txt_NrDocumento_Inicial.Text & ") AND (NR_DOCUMENTO <= " & txt_NrDocumento_Final.Text & ")"
            End If
            '--------------------------------------------------------------------------------------

            Call Loading_Inicia()

            RS_Retorno_Compras = New ADODB.Recordset
            RS_Retorno_Compras.ActiveConnection = Variaveis.CnBanco
            ' The client cursor again gives an exact RecordCount for the progress bar and
            ' counters.
            RS_Retorno_Compras.CursorLocation = CursorLocationEnum.adUseClient
            Dim INSTRUCAO_SQL As String = "SELECT CD_ENTRADA FROM " & "DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA WHERE " & Ds_FiltroSQL & " ORDER BY DT_ENTRADA"

            RS_Retorno_Compras.Open(INSTRUCAO_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            INSTRUCAO_SQL = String.Empty

            ' With no rows nothing is sent, and only interactive mode tells the user.
            If RS_Retorno_Compras.RecordCount > 0 Then
                Nr_Registro = RS_Retorno_Compras.RecordCount
                Nr_Registro_Atual = 1
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = RS_Retorno_Compras.RecordCount
                Application.DoEvents()

                Dim Mivorio_ As Mivorio_Tributario = New Mivorio_Tributario

                RS_Retorno_Compras.MoveFirst()

                Do While RS_Retorno_Compras.EOF = False

                    ' For example, row 5 of 20 shows 25.00 before that row is processed.
                    Text = "Gerando: - " & Format(Nr_Registro_Atual / Nr_Registro * 100, "Standard") & "% Concluído"
                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Lcto: " & RS_Retorno_Compras.Fields("CD_ENTRADA").Value
                    Application.DoEvents()

                    ' Comando 0 uses LctoFisEnt_Compras and 1 uses the referenced-invoice variant;
                    ' the two False arguments are the same in both calls.
                    Select Case Comando
                        Case 0 'NF-e
                            Call Mivorio_.LctoFisEnt_Compras(RS_Retorno_Compras.Fields("CD_ENTRADA").Value, False, False)
                        Case 1 'NF Referenciada 
                            Call Mivorio_.LctoFisEnt_Compras_NF_Referenciada(RS_Retorno_Compras.Fields("CD_ENTRADA").Value, False, False)

                    End Select

                    ' After the last row Nr_Registro_Atual is one past Nr_Registro and the bar
                    ' sits at its Maximum.
                    ProgressBar.Value += 1
                    Nr_Registro_Atual += 1
                    Application.DoEvents()

                    RS_Retorno_Compras.MoveNext()

                Loop

                If Comando = 0 Then
                    MsgBox("Integração - Compras Gerada com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
                End If
            Else
                If Comando = 0 Then
                    MsgBox("Nenhum Registro Localizado para Integração!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If

            End If

            RS_Retorno_Compras.Close()
            RS_Retorno_Compras = Nothing
            Call Loading_Fim()

        Catch ex As Exception

            ' When the failure came before the recordset was created there is nothing to close and
            ' no indicator to stop.
            If RS_Retorno_Compras IsNot Nothing Then
                If RS_Retorno_Compras.State <> ObjectStateEnum.adStateClosed Then RS_Retorno_Compras.Close()
                RS_Retorno_Compras = Nothing
                Call Loading_Fim()
            End If

            t_fimArquivo = Now()
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            ' For example, 45 seconds is written as 0.750000 minutos e 45.000000 segundos.
            Dim t_DecorridoEmMinutos As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            ' The exception is logged and not rethrown; rows already sent before the failure are
            ' not undone here.
            Call Gravar_Log_Exportacao(True,
                                       Variaveis.Ds_Nome_Arquivo_Log,
                                       TreeView,
                                       ex.Message,
                                       System.Reflection.MethodBase.GetCurrentMethod().Name,
                                       "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & t_DecorridoEmMinutos,
                                       False)
        End Try

    End Sub

#End Region

#Region "Pessoa Conta Ctb."

    ''' <summary>
    ''' Walks every client row of TBL_ENTIDADES in code order and sends each CD_ENTIDADE to a
    ''' Mivorio_Tributario account method. It takes no mode argument, asks for no confirmation and
    ''' shows no result message, and an empty list just closes the recordset.
    ''' </summary>
    Private Sub Gerar_Arquivo_Pessoa_Conta_Ctb_Cliente()

        ' At 18:42:07 the log file is named CTB_CLI_Exp_184207_.txt.
        Variaveis.Ds_Nome_Arquivo_Log = "CTB_CLI_Exp_" + Replace(TimeString, ":", "") + "_.txt"
        Dim RS_Retorno_Promocoes As ADODB.Recordset = Nothing

        Try

            ' The dates and filial are validated even though the filter below does not use them,
            ' so the run still needs them filled in.
            If IsDate(txt_DtInicial.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            End If
            If IsDate(txt_DtFinal.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            End If
            If IsNumeric(txt_Empresa.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            End If
            If IsNumeric(txt_Filial.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            End If

            If Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Chamou = Me.Name
            '--------------------------------------------------------------------------------------
            'Executa Gravação de Log
            '--------------------------------------------------------------------------------------
            t_inicioArquivo = Now()
            Call Gravar_Log_Exportacao(False,
                                       Variaveis.Ds_Nome_Arquivo_Log,
                                       TreeView,
                                       "",
                                       "",
                                       "",
                                       True)
            '--------------------------------------------------------------------------------------
            'Carrega Filtro SQL
            '--------------------------------------------------------------------------------------
            Dim Ds_FiltroSQL As String = ""
            ' The filter is fixed, with no date, company or filial condition, so every client
            ' entity with a positive code is processed on each run.
            Ds_FiltroSQL = "(CD_ENTIDADE > 0) AND (X_CLIENTE = 1)"
            '--------------------------------------------------------------------------------------

            Call Loading_Inicia()

            Dim INSTRUCAO_SQL As String
            RS_Retorno_Promocoes = New ADODB.Recordset
            RS_Retorno_Promocoes.ActiveConnection = Variaveis.CnBanco
            RS_Retorno_Promocoes.CursorLocation = CursorLocationEnum.adUseClient

            ' Ordering by CD_ENTIDADE makes the status line step through codes in ascending order.
            INSTRUCAO_SQL = "SELECT CD_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE " & Ds_FiltroSQL & " ORDER BY CD_ENTIDADE"

            RS_Retorno_Promocoes.Open(INSTRUCAO_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            INSTRUCAO_SQL = String.Empty

            ' With no rows the loop is skipped and the run ends without a message.
            If RS_Retorno_Promocoes.RecordCount > 0 Then
                Nr_Registro = RS_Retorno_Promocoes.RecordCount
                Nr_Registro_Atual = 1
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = RS_Retorno_Promocoes.RecordCount
                Application.DoEvents()

                Dim Mivorio_ As Mivorio_Tributario = New Mivorio_Tributario

                RS_Retorno_Promocoes.MoveFirst()

                Do While RS_Retorno_Promocoes.EOF = False

                    Text = "Gerando: - " & Format(Nr_Registro_Atual / Nr_Registro * 100, "Standard") & "% Concluído"
                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Cliente: " & RS_Retorno_Promocoes.Fields("CD_ENTIDADE").Value
                    Application.DoEvents()

                    ' X_Integrar_Conta_Contabil_Detalhamento picks the same method for every row
                    ' of the run. Only the first branch passes the company code, converted from
                    ' txt_Empresa with Convert.ToInt32.
                    If X_Integrar_Conta_Contabil_Detalhamento = False Then

                        ' The second argument is True here, where the supplier routine passes
                        ' False to the same method.
                        Call Mivorio_.Pessoa_Conta_Ctb(RS_Retorno_Promocoes.Fields("CD_ENTIDADE").Value, True, False, False, Convert.ToInt32(txt_Empresa.Text))

                    Else

                        ' This variant receives the entity code and two flags but no company code.
                        Call Mivorio_.Pessoa_Conta_Ctb_Tabela_Entidade(RS_Retorno_Promocoes.Fields("CD_ENTIDADE").Value, True, False)

                    End If


                    ' Advances the bar and counter after the call, so the bar matches the rows
                    ' already handled.
                    ProgressBar.Value += 1
                    Nr_Registro_Atual += 1
                    Application.DoEvents()

                    RS_Retorno_Promocoes.MoveNext()

                Loop

            End If

            ' Normal end: closes and releases the recordset, then clears the loading indicator.
            RS_Retorno_Promocoes.Close()
            RS_Retorno_Promocoes = Nothing
            Call Loading_Fim()

        Catch ex As Exception

            ' Closes the recordset only if it is still open; Loading_Fim is tied to its existence
            ' as in the other routines.
            If RS_Retorno_Promocoes IsNot Nothing Then
                If RS_Retorno_Promocoes.State <> ObjectStateEnum.adStateClosed Then RS_Retorno_Promocoes.Close()
                RS_Retorno_Promocoes = Nothing
                Call Loading_Fim()
            End If

            t_fimArquivo = Now()
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            ' Two minutes is written as 2.000000 minutos e 120.000000 segundos.
            Dim t_DecorridoEmMinutos As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            ' Logs the failure under this routine's name with its timing; the loop is not resumed.
            Call Gravar_Log_Exportacao(True,
                                       Variaveis.Ds_Nome_Arquivo_Log,
                                       TreeView,
                                       ex.Message,
                                       System.Reflection.MethodBase.GetCurrentMethod().Name,
                                       "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & t_DecorridoEmMinutos,
                                       False)
        End Try

    End Sub

    ''' <summary>
    ''' Supplier counterpart of the client routine. It walks TBL_ENTIDADES rows with X_FORNECEDOR =
    ''' 1 in code order, uses the same method choice, and differs only in the log prefix, the filter
    ''' column, the status label and the second argument to Pessoa_Conta_Ctb.
    ''' </summary>
    Private Sub Gerar_Arquivo_Pessoa_Conta_Ctb_Fornecedor()

        ' At 07:15:30 the log file is named CTB_FOR_Exp_071530_.txt.
        Variaveis.Ds_Nome_Arquivo_Log = "CTB_FOR_Exp_" + Replace(TimeString, ":", "") + "_.txt"
        Dim RS_Retorno_Promocoes As ADODB.Recordset = Nothing

        Try

            ' As in the client routine, dates and filial must be valid even though this filter
            ' ignores them.
            If IsDate(txt_DtInicial.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            End If
            If IsDate(txt_DtFinal.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            End If
            If IsNumeric(txt_Empresa.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            End If
            If IsNumeric(txt_Filial.Text) = False Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            End If

            If Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Chamou = Me.Name
            '--------------------------------------------------------------------------------------
            'Executa Gravação de Log
            '--------------------------------------------------------------------------------------
            t_inicioArquivo = Now()
            Call Gravar_Log_Exportacao(False,
                                       Variaveis.Ds_Nome_Arquivo_Log,
                                       TreeView,
                                       "",
                                       "",
                                       "",
                                       True)
            '--------------------------------------------------------------------------------------
            'Carrega Filtro SQL
            '--------------------------------------------------------------------------------------
            Dim Ds_FiltroSQL As String = ""
            ' The client and supplier flags are separate columns, so an entity with both set to 1
            ' is processed by both routines.
            Ds_FiltroSQL = "(CD_ENTIDADE > 0) AND (X_FORNECEDOR = 1)"
            '--------------------------------------------------------------------------------------

            Call Loading_Inicia()

            Dim INSTRUCAO_SQL As String
            RS_Retorno_Promocoes = New ADODB.Recordset
            RS_Retorno_Promocoes.ActiveConnection = Variaveis.CnBanco
            RS_Retorno_Promocoes.CursorLocation = CursorLocationEnum.adUseClient

            INSTRUCAO_SQL = "SELECT CD_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE " & Ds_FiltroSQL & " ORDER BY CD_ENTIDADE"

            ' The client-side cursor makes RecordCount exact for the progress bar and the Entidade
            ' status line.
            RS_Retorno_Promocoes.Open(INSTRUCAO_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            INSTRUCAO_SQL = String.Empty

            ' No rows means no calls and no message.
            If RS_Retorno_Promocoes.RecordCount > 0 Then
                Nr_Registro = RS_Retorno_Promocoes.RecordCount
                Nr_Registro_Atual = 1
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = RS_Retorno_Promocoes.RecordCount
                Application.DoEvents()

                Dim Mivorio_ As Mivorio_Tributario = New Mivorio_Tributario

                RS_Retorno_Promocoes.MoveFirst()

                Do While RS_Retorno_Promocoes.EOF = False

                    Text = "Gerando: - " & Format(Nr_Registro_Atual / Nr_Registro * 100, "Standard") & "% Concluído"
                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Entidade: " & RS_Retorno_Promocoes.Fields("CD_ENTIDADE").Value
                    Application.DoEvents()

                    ' The same flag as in the client routine decides the method for every supplier
                    ' row.
                    If X_Integrar_Conta_Contabil_Detalhamento = False Then

                        ' The second argument is False; the other arguments match the client
                        ' routine, including the company code from txt_Empresa.
                        Call Mivorio_.Pessoa_Conta_Ctb(RS_Retorno_Promocoes.Fields("CD_ENTIDADE").Value, False, False, False, Convert.ToInt32(txt_Empresa.Text))

                    Else

                        ' Called with the same arguments as in the client routine.
                        Call Mivorio_.Pessoa_Conta_Ctb_Tabela_Entidade(RS_Retorno_Promocoes.Fields("CD_ENTIDADE").Value, True, False)

                    End If

                    ProgressBar.Value += 1
                    Nr_Registro_Atual += 1
                    Application.DoEvents()

                    RS_Retorno_Promocoes.MoveNext()

                Loop

            End If

            ' Normal end, closing the recordset and stopping the indicator.
            RS_Retorno_Promocoes.Close()
            RS_Retorno_Promocoes = Nothing
            Call Loading_Fim()

        Catch ex As Exception

            ' Cleanup mirrors the other routines: close if open, release, then stop the indicator.
            If RS_Retorno_Promocoes IsNot Nothing Then
                If RS_Retorno_Promocoes.State <> ObjectStateEnum.adStateClosed Then RS_Retorno_Promocoes.Close()
                RS_Retorno_Promocoes = Nothing
                Call Loading_Fim()
            End If

            t_fimArquivo = Now()
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim t_DecorridoEmMinutos As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            ' Writes the error entry to the CTB_FOR log name set at the start of this run, with
            ' the start, end and elapsed times.
            Call Gravar_Log_Exportacao(True,
                                       Variaveis.Ds_Nome_Arquivo_Log,
                                       TreeView,
                                       ex.Message,
                                       System.Reflection.MethodBase.GetCurrentMethod().Name,
                                       "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & t_DecorridoEmMinutos,
                                       False)
        End Try

    End Sub

#End Region

End Class

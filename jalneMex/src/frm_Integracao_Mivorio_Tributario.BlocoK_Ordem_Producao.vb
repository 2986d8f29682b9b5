' Sends SPED Block K production data from the database to the Mivorio_Tributario integration, one
' row at a time, as routines of frm_Integracao_Mivorio_Tributario. BlocoK_Ordem_Producao reads
' finished production orders from the K230 view for the company, branch and date range typed on
' the form, then calls BlocoK_Ordem_Producao_Consumo for the matching K235 consumption rows;
' BlocoK_Ordem_Producao_Terceiros reads third-party production from the K250 view the same way.
' Each routine fills one reused IntegracaoBlocoKConsumo, wraps it in a ParametrosBlocoKConsumo and
' hands it to a Mivorio_Tributario method per row, updating the caption, txt_Processados and
' ProgressBar as it goes. They share form-level state (log file name, start time, record counters,
' progress bar, the CnBanco connection), so the consumption routine overwrites what its caller
' set.
Imports System.Windows.Forms

Imports System
Imports System.IO.StreamReader

Imports ADODB
Imports Microsoft.Win32

Partial Public Class frm_Integracao_Mivorio_Tributario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks for confirmation, validates the filter fields, sends every K230 row, then runs the K235
    ''' consumption pass; errors are logged and swallowed here, not passed on.
    ''' </summary>
    Private Sub BlocoK_Ordem_Producao()
        ' The log name embeds the current time without colons, so a run at 14:05:09 writes to
        ' "Bloco_k_140509_.txt".
        Ds_Nome_Arquivo_Log = "Bloco_k_" & Replace(TimeString, ":", "") & "_.txt"

        Dim Recordset As Recordset = Nothing

        Try

            ' Answering No returns before validation, so nothing is logged and the loading
            ' indicator is never started.
            If MsgBox("Confirma Integração Ordem de Produção ?", MsgBoxStyle.YesNo + vbQuestion, My.Application.Info.Title) = vbNo Then
                Return
            End If

            ' All four checks run before testing, so every invalid field gets its own error mark
            ' instead of stopping at the first.
            If Not IsDate(txt_DtInicial.Text) Then Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            If Not IsNumeric(txt_Empresa.Text) Then Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If Not IsNumeric(txt_Filial.Text) Then Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

            ' Only when no field is flagged do the later CDate and numeric concatenations run,
            ' since they assume valid input.
            If Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            ' Built once and reused for every row; only IntegracaoConsumo changes inside the loop.
            Dim parametros As New ParametrosBlocoKConsumo
            parametros.CodigoFilialMivorioTributario = Codigo_Filial_Mivorio_Tributario
            parametros.CodigoEmpresaMivorioTributario = CodigoEmpresaMivorioTributario
            parametros.ExportacaoUnica = False
            parametros.IntegracaoWebService = False
            parametros.AtualizaProdutoSaida = Me.atualizaProdutoSaida
            parametros.SaidaProdutoReferencia = Me.saidaProdutoReferencia

            ' frm_Chamou and t_inicioArquivo are form-level values used by the logging routines
            ' and by the elapsed-time text in the catch block.
            frm_Chamou = Me.Name
            t_inicioArquivo = Now

            ' Opens the log for this run before any data is read; the error entry in the catch
            ' block goes to the same file name.
            Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)
            Loading_Inicia()

            Dim Sql As String

            Recordset = New Recordset
            With Recordset
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount available right after Open, which the
                ' counters and ProgressBar.Maximum depend on.
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Both date bounds are inclusive and are sent as yyyy-MM-dd text, so the filter does
            ' not depend on the regional date format of the form.
            Sql = " SELECT COD_DOC_OP, CD_MATERIAL, DT_INI_OP, DT_FIM_OP, QTD_ENC, CD_ORDEM_ANTERIOR, " &
                                       "DT_INI_OP_ORDEM_ANT, DT_EMISSAO  " &
                  "FROM DBO.SEL_EXPORTA_SPED_FISCAL_K230 " &
                  "WHERE CD_EMPRESA = " & txt_Empresa.Text & " AND CD_FILIAL = " & txt_Filial.Text & " AND " &
                  " ((DT_EMISSAO >= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) AND" &
                  " (DT_EMISSAO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) "

            Recordset.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly, -1)
            Sql = String.Empty

            Dim cd_filial_mivorio As String = ""

            ' With zero rows the user is told nothing was found and the consumption pass is
            ' skipped entirely.
            If Recordset.RecordCount > 0 Then
                ' One instance serves every row, so any field not set in the loop keeps its value
                ' from the previous row.
                Dim integracaoConsumo As New IntegracaoBlocoKConsumo
                Nr_Registro = Recordset.RecordCount
                Nr_Registro_Atual = 1

                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = Recordset.RecordCount

                Application.DoEvents()

                Dim Integracao_Mivorio_Tributario As New Mivorio_Tributario

                Recordset.MoveFirst()
                While Not Recordset.EOF
                    '
                    Text = "Gerando: - " & Format((Nr_Registro_Atual / Nr_Registro) * 100, "Standard") & "% Concluído"

                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Produto: " &
                                            Recordset.Fields("CD_MATERIAL").Value
                    '
                    Application.DoEvents()
                    '
                    If Me.integrarProdutoPorReferencia = False Then
                        ' Without the reference flag, the material code is sent as read from the
                        ' view.
                        cd_filial_mivorio = Recordset.Fields("CD_MATERIAL").Value
                    Else
                        ' With the flag on, the produced code becomes the CD_REFERENCIA of that
                        ' material in TBL_MATERIAIS; the Integer result is stored as text.
                        cd_filial_mivorio = retornarValorConsulta(Of Integer)(String.Format("SELECT CD_REFERENCIA FROM TBL_MATERIAIS WHERE CD_MATERIAL = {0}", Recordset.Fields("CD_MATERIAL").Value), 0, False)

                    End If

                    integracaoConsumo.Cod_Material_Produzir = cd_filial_mivorio
                    ' A K230 row describes only what was produced, so consumed material and loss
                    ' are zero.
                    integracaoConsumo.Cod_Material_Consumo = 0
                    integracaoConsumo.Nr_Quantidade = Recordset.Fields("QTD_ENC").Value
                    integracaoConsumo.Pr_Perda = 0
                    integracaoConsumo.DataEmissao = Recordset.Fields("DT_EMISSAO").Value

                    ' When the order continues an earlier one, the earlier order's code and start
                    ' date are sent instead of this order's own.
                    If Not IsDBNull(Recordset.Fields("CD_ORDEM_ANTERIOR").Value) Then
                        integracaoConsumo.Dt_Lacto = Recordset.Fields("DT_INI_OP_ORDEM_ANT").Value
                        integracaoConsumo.Cod_Ordem_Producao = Recordset.Fields("CD_ORDEM_ANTERIOR").Value
                    Else
                        integracaoConsumo.Dt_Lacto = Recordset.Fields("DT_INI_OP").Value
                        integracaoConsumo.Cod_Ordem_Producao = Recordset.Fields("COD_DOC_OP").Value
                    End If

                    ' The end date falls back in order: DT_FIM_OP, then the earlier order's start,
                    ' then this order's start. An open order with no predecessor therefore gets
                    ' start and end equal to DT_INI_OP.
                    If Not IsDBNull(Recordset.Fields("DT_FIM_OP").Value) Then
                        integracaoConsumo.Dt_Lacto_Fim = Recordset.Fields("DT_FIM_OP").Value
                    Else
                        If Not IsDBNull(Recordset.Fields("DT_INI_OP_ORDEM_ANT").Value) Then
                            integracaoConsumo.Dt_Lacto_Fim = Recordset.Fields("DT_INI_OP_ORDEM_ANT").Value
                        Else
                            integracaoConsumo.Dt_Lacto_Fim = Recordset.Fields("DT_INI_OP").Value
                        End If
                    End If

                    parametros.IntegracaoConsumo = integracaoConsumo
                    ' Unlike the consumption pass, the form's reference flag itself is passed,
                    ' even though the produced code may already be a CD_REFERENCIA.
                    Integracao_Mivorio_Tributario.BlocoK_Ordem_Producao(parametros, integrarProdutoPorReferencia)

                    ' Counter and bar advance only after the row was sent without error; an
                    ' exception leaves them on the failed row.
                    ProgressBar.Value += 1
                    Nr_Registro_Atual = Nr_Registro_Atual + 1

                    Application.DoEvents()

                    Recordset.MoveNext()
                End While
                ' Consumption (K235) is sent only after every produced row, and only when the K230
                ' query returned rows. It logs its own errors before passing them on, and it resets
                ' Ds_Nome_Arquivo_Log, t_inicioArquivo, Nr_Registro and the progress bar. An error
                ' raised here after that point is logged under the consumption file name and start
                ' time.
                BlocoK_Ordem_Producao_Consumo()


                ' Shown only when the consumption pass also finished, because an exception it
                ' rethrows jumps straight to the catch block below.
                MsgBox("Integração - Ordem de Produção com Sucesso!", vbInformation, My.Application.Info.Title)
            Else
                MsgBox("Nenhum Registro Localizado para Integração!", vbExclamation, My.Application.Info.Title)
            End If


            ' This is reached only when no exception occurs. On an exception, the catch block logs
            ' the error, closes the recordset and calls Loading_Fim.
            Recordset.Close()
            Recordset = Nothing

            Loading_Fim()

        Catch ex As Exception
            ' The elapsed time runs from t_inicioArquivo, which the consumption pass may have
            ' reset to its own start.
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)

            ' Both totals describe the whole duration; a 90-second run reads "1.500000 minutos e
            ' 90.000000 segundos".
            Dim Tempo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString() & "  Fim: " & t_fimArquivo.ToString() & " Tempo Decorido: " & Tempo, False)

            ' Loading_Fim runs here only when the recordset had been created, so it is tied to
            ' Recordset being set.
            If Recordset IsNot Nothing Then
                If Recordset.State = ObjectStateEnum.adStateOpen Then Recordset.Close()
                Recordset = Nothing
                Loading_Fim()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Sends every K235 consumption row for the same filters; it relies on its caller having
    ''' validated the form fields and rethrows any error after logging it.
    ''' </summary>
    Private Sub BlocoK_Ordem_Producao_Consumo()
        ' Gives the consumption pass its own log name, e.g. "Bloco_k_consumo140509_.txt",
        ' replacing the caller's name for the rest of the run.
        Ds_Nome_Arquivo_Log = "Bloco_k_consumo" & Replace(TimeString, ":", "") & "_.txt"

        Dim Recordset As Recordset = Nothing

        Try
            frm_Chamou = Me.Name
            t_inicioArquivo = Now
            Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)

            ' A separate parameter object with the same settings as the caller's, so the K230
            ' object is left untouched.
            Dim parametros As New ParametrosBlocoKConsumo
            parametros.CodigoFilialMivorioTributario = Codigo_Filial_Mivorio_Tributario
            parametros.CodigoEmpresaMivorioTributario = CodigoEmpresaMivorioTributario
            parametros.ExportacaoUnica = False
            parametros.IntegracaoWebService = False
            parametros.AtualizaProdutoSaida = Me.atualizaProdutoSaida
            parametros.SaidaProdutoReferencia = Me.saidaProdutoReferencia

            Loading_Inicia()
            st_Status.Text = "Aguarde... Verificando Dados Para Integração."
            Application.DoEvents()

            Dim Sql As String

            Recordset = New Recordset
            With Recordset
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Uses the same company, branch and date filters as the K230 query, so both passes
            ' cover the same period.
            Sql = " SELECT COD_DOC_OP, CD_ITEM_PRODUZIDO, DT_EMISSAO, CD_MATERIAL, " &
                                       "NR_QUANTIDADE_APONTADA, CD_ITEM_SUBSTITUTO  " &
                  "FROM DBO.SEL_EXPORTA_SPED_FISCAL_K235 " &
                  "WHERE CD_EMPRESA = " & txt_Empresa.Text & " AND CD_FILIAL = " & txt_Filial.Text & " AND " &
                  " ((DT_EMISSAO >= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) AND" &
                  " (DT_EMISSAO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) "

            Recordset.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly, -1)
            Sql = String.Empty


            ' With zero rows nothing is sent and no message appears; control simply returns to the
            ' caller, which then shows its success message.
            If Recordset.RecordCount > 0 Then
                Dim integracaoConsumo As New IntegracaoBlocoKConsumo
                Nr_Registro = Recordset.RecordCount
                Nr_Registro_Atual = 1

                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = Recordset.RecordCount

                Application.DoEvents()

                Dim Integracao_Mivorio_Tributario As New Mivorio_Tributario

                Recordset.MoveFirst()

                Dim cd_filial_mivorio As String = ""
                ' These hold either the raw material codes or their CD_REFERENCIA values,
                ' depending on the form's flag.
                Dim cd_filial_quesotr_item_produzido As String = ""
                While Not Recordset.EOF
                    '
                    If Me.integrarProdutoPorReferencia = False Then
                        cd_filial_mivorio = Recordset.Fields("CD_MATERIAL").Value
                        cd_filial_quesotr_item_produzido = Recordset.Fields("CD_ITEM_PRODUZIDO").Value
                    Else
                        ' Two lookups per row, one for the consumed material and one for the
                        ' produced item.
                        cd_filial_mivorio = retornarValorConsulta(Of Integer)(String.Format("SELECT CD_REFERENCIA FROM TBL_MATERIAIS WHERE CD_MATERIAL = {0}", Recordset.Fields("CD_MATERIAL").Value), 0, False)
                        cd_filial_quesotr_item_produzido = retornarValorConsulta(Of Integer)(String.Format("SELECT CD_REFERENCIA FROM TBL_MATERIAIS WHERE CD_MATERIAL = {0}", Recordset.Fields("CD_ITEM_PRODUZIDO").Value), 0, False)
                    End If

                    ' Unlike the K230 loop, the codes are resolved before the caption and status
                    ' text are updated.
                    Text = "Gerando: - " & Format((Nr_Registro_Atual / Nr_Registro) * 100, "Standard") & "% Concluído"

                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Produto: " &
                                            Recordset.Fields("CD_ITEM_PRODUZIDO").Value
                    '
                    Application.DoEvents()
                    '
                    integracaoConsumo.Cod_Ordem_Producao = Recordset.Fields("COD_DOC_OP").Value
                    ' Here the produced item is the product and the row's own material is what it
                    ' consumes.
                    integracaoConsumo.Cod_Material_Produzir = cd_filial_quesotr_item_produzido
                    integracaoConsumo.Dt_Lacto = Recordset.Fields("DT_EMISSAO").Value
                    integracaoConsumo.Cod_Material_Consumo = cd_filial_mivorio
                    integracaoConsumo.Nr_Quantidade = Recordset.Fields("NR_QUANTIDADE_APONTADA").Value
                    integracaoConsumo.Pr_Perda = 0

                    ' A missing substitute is sent as 0; otherwise it follows the same
                    ' raw-or-reference rule as the other codes.
                    If Not IsDBNull(Recordset.Fields("CD_ITEM_SUBSTITUTO").Value) Then
                        If Me.integrarProdutoPorReferencia = False Then
                            integracaoConsumo.Cod_Material_Substituto = Recordset.Fields("CD_ITEM_SUBSTITUTO").Value
                        Else
                            integracaoConsumo.Cod_Material_Substituto = retornarValorConsulta(Of Integer)(String.Format("SELECT CD_REFERENCIA FROM TBL_MATERIAIS WHERE CD_MATERIAL = {0}", Recordset.Fields("CD_ITEM_SUBSTITUTO").Value), 0, False)
                        End If
                    Else
                        integracaoConsumo.Cod_Material_Substituto = 0
                    End If

                    parametros.IntegracaoConsumo = integracaoConsumo
                    ' When the reference flag is on, all codes were already replaced by
                    ' CD_REFERENCIA above, and False is passed here.
                    Integracao_Mivorio_Tributario.BlocoK_Ordem_Producao_Consumo(parametros, False)

                    ' Same progress bookkeeping as the K230 loop, reset at the start of this pass.
                    ProgressBar.Value += 1
                    Nr_Registro_Atual = Nr_Registro_Atual + 1

                    Application.DoEvents()

                    Recordset.MoveNext()
                End While
            End If


            ' Closed only on success; the catch block closes it on failure.
            Recordset.Close()
            Recordset = Nothing

            Loading_Fim()

        Catch ex As Exception
            ' Elapsed time here is measured from this pass's own start.
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)

            Dim Tempo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString() & "  Fim: " & t_fimArquivo.ToString() & " Tempo Decorido: " & Tempo, False)

            If Recordset IsNot Nothing Then
                If Recordset.State = ObjectStateEnum.adStateOpen Then Recordset.Close()
                Recordset = Nothing
                Loading_Fim()
            End If
            ' Rethrowing lets BlocoK_Ordem_Producao skip its success message and log the error a
            ' second time.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Same structure as BlocoK_Ordem_Producao for third-party production from the K250 view, with
    ''' no reference lookup and no start or end dates per row.
    ''' </summary>
    Private Sub BlocoK_Ordem_Producao_Terceiros()
        ' Uses the same log name prefix as the K230 run, so the two share a file if started within
        ' the same second.
        Ds_Nome_Arquivo_Log = "Bloco_k_" & Replace(TimeString, ":", "") & "_.txt"

        Dim Recordset As Recordset = Nothing

        Try

            ' As in the K230 routine, declining ends the method before validation, logging or
            ' loading start.
            If MsgBox("Confirma Integração Ordem de Produção Terceiros ?", MsgBoxStyle.YesNo + vbQuestion, My.Application.Info.Title) = vbNo Then
                Return
            End If

            If Not IsDate(txt_DtInicial.Text) Then Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            If Not IsNumeric(txt_Empresa.Text) Then Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If Not IsNumeric(txt_Filial.Text) Then Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

            If Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            Dim parametros As New ParametrosBlocoKConsumo
            parametros.CodigoFilialMivorioTributario = Codigo_Filial_Mivorio_Tributario
            parametros.CodigoEmpresaMivorioTributario = CodigoEmpresaMivorioTributario
            parametros.ExportacaoUnica = False
            parametros.IntegracaoWebService = False
            parametros.AtualizaProdutoSaida = Me.atualizaProdutoSaida
            parametros.SaidaProdutoReferencia = Me.saidaProdutoReferencia

            frm_Chamou = Me.Name
            t_inicioArquivo = Now

            Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)

            Loading_Inicia()
            st_Status.Text = "Aguarde... Verificando Dados Para Integração."
            Application.DoEvents()

            Dim Sql As String

            Recordset = New Recordset
            With Recordset
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' K250 supplies only date, material and quantity, so each row fills just those three
            ' fields.
            Sql = " SELECT DT_EMISSAO, CD_MATERIAL, NR_QUANTIDADE_PRODUZIDA  " &
                  "FROM DBO.SEL_EXPORTA_SPED_FISCAL_K250 " &
                  "WHERE CD_EMPRESA = " & txt_Empresa.Text & " AND CD_FILIAL = " & txt_Filial.Text & " AND " &
                  " ((DT_EMISSAO >= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) AND" &
                  " (DT_EMISSAO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) "

            Recordset.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly, -1)
            Sql = String.Empty

            ' With zero rows the informational message is shown and the follow-up consumption
            ' routine is not called.
            If Recordset.RecordCount > 0 Then
                Dim integracaoConsumo As New IntegracaoBlocoKConsumo
                Nr_Registro = Recordset.RecordCount
                Nr_Registro_Atual = 1

                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = Recordset.RecordCount

                Application.DoEvents()

                ' The status text is updated before the branch lookup, which runs once for the
                ' whole batch rather than per row.
                st_Status.Text = "Aguarde... Buscando Código Mivorio da Filial."
                Application.DoEvents()

                'Busca CD_FILIAL_MIVORIO Para Integração
                Busca_Campo_Tabela(Me.Name, "CD_FILIAL_MIVORIO",
                                    "TBL_EMPRESAS_FILIAIS",
                                    "CD_EMPRESA = " & txt_Empresa.Text & " AND CD_FILIAL = " & txt_Filial.Text, "")

                Dim Integracao_Mivorio_Tributario As New Mivorio_Tributario

                Recordset.MoveFirst()

                While Not Recordset.EOF
                    '
                    Text = "Gerando: - " & Format((Nr_Registro_Atual / Nr_Registro) * 100, "Standard") & "% Concluído"

                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Produto: " &
                                            Recordset.Fields("CD_MATERIAL").Value
                    '
                    Application.DoEvents()
                    '
                    integracaoConsumo.Cod_Material_Produzir = Recordset.Fields("CD_MATERIAL").Value
                    ' Other fields of the fresh IntegracaoBlocoKConsumo are never set in this loop
                    ' and keep their initial values for every row.
                    integracaoConsumo.Dt_Lacto = Recordset.Fields("DT_EMISSAO").Value
                    integracaoConsumo.Nr_Quantidade = Recordset.Fields("NR_QUANTIDADE_PRODUZIDA").Value

                    parametros.IntegracaoConsumo = integracaoConsumo

                    ' No reference flag is passed and the material code goes as read, whatever
                    ' integrarProdutoPorReferencia holds.
                    Integracao_Mivorio_Tributario.BlocoK_Ordem_Producao_Terceiros(parametros)

                    ProgressBar.Value += 1
                    Nr_Registro_Atual = Nr_Registro_Atual + 1

                    Application.DoEvents()

                    Recordset.MoveNext()
                End While
                ' Runs only after every K250 row was sent, mirroring the K230-then-K235 order of
                ' the own-production routine.
                BlocoK_Ordem_Producao_Terceiros_Consumo()

                ' Reached only when the follow-up routine returned without raising an error.
                MsgBox("Integração - Ordem de Produção com Sucesso!", vbInformation, My.Application.Info.Title)
            Else
                MsgBox("Nenhum Registro Localizado para Integração!", vbExclamation, My.Application.Info.Title)
            End If


            Recordset.Close()
            Recordset = Nothing

            Loading_Fim()

        Catch ex As Exception
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)

            Dim Tempo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            ' As in BlocoK_Ordem_Producao, the error is logged and not rethrown, so the user gets
            ' no message box for it.
            Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString() & "  Fim: " & t_fimArquivo.ToString() & " Tempo Decorido: " & Tempo, False)

            If Recordset IsNot Nothing Then
                If Recordset.State = ObjectStateEnum.adStateOpen Then Recordset.Close()
                Recordset = Nothing
                Loading_Fim()
            End If
        End Try

    End Sub

End Class

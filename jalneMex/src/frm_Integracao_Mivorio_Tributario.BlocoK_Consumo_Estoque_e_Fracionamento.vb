' Runs three Bloco K integrations from this form: consumption per produced item, stock position at
' the final date, and splitting or internal movements. Each reads rows for the typed company,
' branch and period from a SEL_EXPORTA_SPED_FISCAL view and sends them one at a time to a
' Mivorio_Tributario instance. Each row is passed through a single ParametrosBlocoKConsumo and
' IntegracaoBlocoKConsumo pair. All three follow the same order: confirm, validate fields, write
' the opening log, show loading, query, loop with progress, then close. They share form-level
' state: the log file name, the start time, the Nr_Registro counters and the progress bar.
' Comando_Parametrizado builds the ADO commands whose ? markers carry company and branch.
Imports ADODB
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Math
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms

Partial Public Class frm_Integracao_Mivorio_Tributario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends summed consumption per company, produced item and consumed material within the period
    ''' to Mivorio_Tributario.BlocoK_Consumo_Especifico. It returns without touching the log or the
    ''' database if the user declines or any field fails validation.
    ''' </summary>
    Private Sub BlocoK_Consumo_Especifico()

        ' The log name is built from TimeString with the colons removed, so 14:05:09 gives
        ' "Bloco_k_140509_.txt". Runs started in the same second share one name.
        Ds_Nome_Arquivo_Log = "Bloco_k_" & Replace(TimeString, ":", "") & "_.txt"

        Dim rs As ADODB.Recordset = Nothing

        Try
            ' Declining leaves here before any log, loading indicator or query is started.
            If MsgBox("Confirma Integração Consumo Específico?", vbYesNo + vbQuestion, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            'Verifica o preechimento dos Campos
            If Not IsDate(txt_DtInicial.Text) Then Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            ' All four checks run before the verdict below, so every bad field is flagged in one
            ' pass rather than stopping at the first.
            If Not IsDate(txt_DtFinal.Text) Then Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            If Not IsNumeric(txt_Empresa.Text) Then Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If Not IsNumeric(txt_Filial.Text) Then Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

            'Se Existe Campos não OK
            If Verifica_ErrorProvider(Me, ErrorProvider) Then
                ' Leaving here also guarantees that the CDate calls on the date boxes further down
                ' only ever see text that passed IsDate.
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If


            ' Built once per run and reused for every row; only IntegracaoConsumo is reassigned
            ' inside the loop. This batch path sends ExportacaoUnica and IntegracaoWebService as
            ' False.
            Dim ParametrosIntegracao As New ParametrosBlocoKConsumo
            ParametrosIntegracao.CodigoFilialMivorioTributario = CInt(Codigo_Filial_Mivorio_Tributario)
            ParametrosIntegracao.CodigoEmpresaMivorioTributario = CodigoEmpresaMivorioTributario
            ParametrosIntegracao.ExportacaoUnica = False
            ParametrosIntegracao.IntegracaoWebService = False
            ParametrosIntegracao.AtualizaProdutoSaida = atualizaProdutoSaida
            ParametrosIntegracao.SaidaProdutoReferencia = saidaProdutoReferencia

            frm_Chamou = Me.Name

            ' Kept so the Catch block can compute the elapsed time of the run.
            t_inicioArquivo = Now

            ' Opening log entry, with the first Boolean False and empty message fields. The Catch
            ' block calls it again with True and fills in the exception message, method name and
            ' timing.
            Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)

            Loading_Inicia()

            rs = New ADODB.Recordset
            ' Dates are embedded as yyyy-MM-dd text and converted on the server with CONVERT style
            ' 102, so the period does not depend on the client's regional date format. Company and
            ' branch go through ? markers instead.
            Dim ds_comando As String

            ' A client-side cursor makes RecordCount available before the loop, which the progress
            ' bar maximum and the "x of N" text need. ADO opens client cursors as static whatever
            ' cursor type is requested.
            With rs
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' Rows are grouped by item and material, so several source rows for the same pair
            ' arrive as one. For example, quantities 10 and 5 with losses NULL and 2 become
            ' NR_QUANTIDADE 15 and PR_PERDA 2; ISNULL keeps an all-NULL loss group at 0.
            ds_comando = " SELECT CD_EMPRESA, CD_ITEM_PRODUZIDO, CD_MATERIAL, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, SUM(ISNULL(PR_PERDA, 0)) AS PR_PERDA " & _
                         " FROM DBO.SEL_EXPORTA_SPED_FISCAL_K230_REG0210" & _
                         " WHERE CD_EMPRESA = ?" & _
                        " AND CD_FILIAL = ?" & _
                        " AND  (" & _
                            "(DT_EMISSAO >= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) " & _
                            "AND (DT_EMISSAO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) " & _
                        " GROUP BY CD_EMPRESA, CD_ITEM_PRODUZIDO, CD_MATERIAL "

            ' The Command already carries CnBanco, so the recordset needs no ActiveConnection of
            ' its own. The arguments bind in the order of the ? markers: company first, then
            ' branch.
            rs.Open(Comando_Parametrizado(ds_comando, txt_Empresa.Text, txt_Filial.Text), , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            ds_comando = String.Empty

            ' With no rows, nothing is sent to Mivorio_Tributario and only the warning is shown.
            If rs.RecordCount > 0 Then

                ' A single instance is overwritten on each row, so every call below receives the
                ' same object with that row's values.
                Dim IntegracaoConsumoEspecifico As New IntegracaoBlocoKConsumo

                ' The counter starts at 1 so the first row reads "Registro: 1 de N".
                Nr_Registro = rs.RecordCount
                Nr_Registro_Atual = 1
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = rs.RecordCount
                Application.DoEvents()

                ' One Mivorio_Tributario instance serves every row of the run.
                Dim Dataset_Sped As New Mivorio_Tributario

                rs.MoveFirst()

                Do While Not rs.EOF

                    ' With row 3 of 8 this shows 37.50 (decimal separator per culture). The last
                    ' row always reads 100.
                    Me.Text = "Gerando: - " & Format(CDbl(Nr_Registro_Atual) / CDbl(Nr_Registro) * 100, "Standard") & "% Concluído"
                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Produto: " & rs.Fields("CD_MATERIAL").Value
                    Application.DoEvents()


                    ' The produced item goes to Cod_Material_Produzir and the consumed material to
                    ' Cod_Material_Consumo; the summed quantity and loss come from the GROUP BY
                    ' above.
                    IntegracaoConsumoEspecifico.Cod_Material_Produzir = rs.Fields("CD_ITEM_PRODUZIDO").Value
                    IntegracaoConsumoEspecifico.Cod_Material_Consumo = rs.Fields("CD_MATERIAL").Value
                    IntegracaoConsumoEspecifico.Nr_Quantidade = rs.Fields("NR_QUANTIDADE").Value
                    IntegracaoConsumoEspecifico.Pr_Perda = rs.Fields("PR_PERDA").Value

                    ParametrosIntegracao.IntegracaoConsumo = IntegracaoConsumoEspecifico

                    Dataset_Sped.BlocoK_Consumo_Especifico(ParametrosIntegracao)


                    ' After the last row Value equals Maximum, which was set to RecordCount.
                    ProgressBar.Value = ProgressBar.Value + 1
                    Nr_Registro_Atual = Nr_Registro_Atual + 1
                    Application.DoEvents()

                    rs.MoveNext()
                Loop
                ' Reached only after every row was sent. An exception on any row jumps to the
                ' Catch, and rows already sent stay sent.
                MsgBox("Integração - Consumo Específico com Sucesso!", vbInformation, My.Application.Info.Title)
            Else
                MsgBox("Nenhum Registro Localizado para Integração!", vbExclamation, My.Application.Info.Title)
            End If

            ' Normal-path cleanup, run after both the success and the empty-result branches.
            rs.Close()
            rs = Nothing

            Loading_Fim()

        Catch ex As Exception
            ' The recordset is closed only if it is still open, because the exception may come
            ' before or after rs.Open.
            If rs IsNot Nothing Then
                If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
                rs = Nothing
                Loading_Fim()
            End If
            t_fimArquivo = Now
            ' Both figures express the whole span, not minutes plus leftover seconds. A 90-second
            ' run logs "1.500000 minutos e 90.000000 segundos".
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim tempoExecucaoArquivo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") + " minutos e " + t_diferencaArquivo.TotalSeconds.ToString("0.000000") + " segundos"

            ' GetCurrentMethod().Name puts this routine's own name in the log, which tells apart
            ' errors from the three integrations that share one log format.
            Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString + "  Fim: " & t_fimArquivo.ToString + " Tempo Decorido: " & tempoExecucaoArquivo, False)
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds this user's stock snapshot in TMP_INVENTARIO_K200 as of the final date. It then
    ''' sends each material's available stock to Mivorio_Tributario.BlocoK_Estoque_Escriturado. Only
    ''' the final date shapes the queries here; the initial date is validated but not used.
    ''' </summary>
    Private Sub BlocoK_Estoque_Escriturado()

        Ds_Nome_Arquivo_Log = "Bloco_k_" & Replace(TimeString, ":", "") & "_.txt"

        Dim rs As ADODB.Recordset = Nothing

        Try
            If MsgBox("Confirma Integração Estoque Escriturado ?", vbYesNo + vbQuestion, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            'Verifica o preechimento dos Campos
            If Not IsDate(txt_DtInicial.Text) Then Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            If Not IsNumeric(txt_Empresa.Text) Then Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If Not IsNumeric(txt_Filial.Text) Then Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

            'Se Existe Campos não OK
            If Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If


            ' Same parameter set as the consumption integration, reused across all rows.
            Dim ParametrosIntegracao As New ParametrosBlocoKConsumo
            ParametrosIntegracao.CodigoFilialMivorioTributario = CInt(Codigo_Filial_Mivorio_Tributario)
            ParametrosIntegracao.CodigoEmpresaMivorioTributario = CodigoEmpresaMivorioTributario
            ParametrosIntegracao.ExportacaoUnica = False
            ParametrosIntegracao.IntegracaoWebService = False
            ParametrosIntegracao.AtualizaProdutoSaida = atualizaProdutoSaida
            ParametrosIntegracao.SaidaProdutoReferencia = saidaProdutoReferencia


            frm_Chamou = Me.Name

            t_inicioArquivo = Now

            Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)

            Loading_Inicia()

            ' Clears only this user's earlier snapshot, so a rerun does not add to old rows and
            ' other users' rows are left alone.
            CnBanco.Execute("DELETE FROM DBO.TMP_INVENTARIO_K200 WHERE CD_USUARIO  = " & Codigo_Usuario)

            Dim ds_insert_estoque As String

            ' Copies stock rows for the branch and company with a positive material code and
            ' CD_TIPO_ITEM up to 6, moved up to the final date. NR_ESTOQUE_DISPONIVEL fills
            ' NR_ESTOQUE_ATUAL. NR_ESTOQUE_POSICAO takes the kardex NR_SALDO with the highest
            ' CD_CONTADOR dated on or before the final date, or 0 when the material has no such
            ' entry. Every row is tagged with Codigo_Usuario.
            ds_insert_estoque = "INSERT INTO DBO.TMP_INVENTARIO_K200 " & _
                                     "(CD_USUARIO,         " & _
                                             "CD_EMPRESA, " & _
                                             "CD_MATERIAL, " & _
                                             "CD_FILIAL, " & _
                                             "CD_MARCA, " & _
                                             "DS_MARCA, " & _
                                             "DS_MATERIAL, " & _
                                             "DS_UNIDADE, " & _
                                             "DS_EMPRESA, " & _
                                             "CD_GRUPO, " & _
                                             "DS_GRUPO, " & _
                                             "CD_SUBGRUPO, " & _
                                             "DS_SUBGRUPO, " & _
                                             "NR_CNPJ_EMPRESA, " & _
                                             "NR_IE_EMPRESA, " & _
                                             "DS_FILIAL, " & _
                                             "NR_CNPJ_FILIAL, " & _
                                             "NR_IE_FILIAL, " & _
                                             "NR_ESTOQUE_ATUAL,         " & _
                                             "VL_CUSTO_MEDIO, " & _
                                             "NR_ESTOQUE_POSICAO)" & _
                                     "SELECT " & _
                                     "                                " & Codigo_Usuario & ", " & _
                                             "CD_EMPRESA, " & _
                                             "CD_MATERIAL, " & _
                                             "CD_FILIAL, " & _
                                             "CD_MARCA, " & _
                                             "DS_MARCA, " & _
                                             "DS_MATERIAL, " & _
                                             "DS_UNIDADE, " & _
                                             "DS_EMPRESA, " & _
                                             "CD_GRUPO, " & _
                                             "DS_GRUPO, " & _
                                             "CD_SUBGRUPO, " & _
                                             "DS_SUBGRUPO, " & _
                                             "NR_CNPJ_EMPRESA, " & _
                                             "NR_IE_EMPRESA, " & _
                                             "DS_FILIAL, " & _
                                             "NR_CNPJ_FILIAL, " & _
                                             "NR_IE_FILIAL, " & _
                                             "NR_ESTOQUE_DISPONIVEL, " & _
                                             " VL_CUSTO_MEDIO, " & _
                                             "ISNULL((SELECT TOP 1 NR_SALDO" & _
                                             "            FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE " & _
                                             "  WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) " & _
                                             "AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) " & _
                                             "AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) " & _
                                             "AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) " & _
                                             "AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0) " & _
                                             String.Format("FROM DBO.SEL_MATERIAIS_ESTOQUE_SPEDFISCAL WHERE CD_FILIAL = ? " &
                                                           "AND CD_EMPRESA = ? " &
                                                           "AND CD_MATERIAL > 0 " &
                                                           "AND CD_TIPO_ITEM <= 6 " &
                                                           "AND DT_MOVKARDEX <= CONVERT(DATETIME, '{0}', 102)",
                                             Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd"))

            ' The markers in this INSERT come in the order branch, then company, so the arguments
            ' are passed in that order, unlike the other two integrations.
            Comando_Parametrizado(ds_insert_estoque.ToString, txt_Filial.Text, txt_Empresa.Text).Execute()


            rs = New ADODB.Recordset
            Dim ds_comando As String

            With rs
                ' A plain SQL string is opened here, not a Command, so the recordset must be given
                ' the connection itself.
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' Reads back only rows for this user's code, up to the final date. They are ordered by
            ' company, branch and material so progress moves through materials in a stable order.
            ds_comando = String.Format("SELECT CD_MATERIAL, NR_ESTOQUE_DISPONIVEL, DT_MOVKARDEX FROM DBO.SEL_EXPORTA_SPED_FISCAL_K200 WHERE CD_USUARIO = {0} AND DT_MOVKARDEX <= CONVERT(DATETIME, '{1}', 102) ORDER BY CD_EMPRESA, CD_FILIAL, CD_MATERIAL ", Codigo_Usuario, Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd"))


            rs.Open(ds_comando, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            ds_comando = String.Empty

            If rs.RecordCount > 0 Then

                Dim IntegracaoConsumoEspecifico As New IntegracaoBlocoKConsumo

                Nr_Registro = rs.RecordCount
                Nr_Registro_Atual = 1
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = rs.RecordCount
                Application.DoEvents()

                Dim Dataset_Sped As New Mivorio_Tributario

                rs.MoveFirst()

                Do While Not rs.EOF

                    Me.Text = "Gerando: - " & Format(CDbl(Nr_Registro_Atual) / CDbl(Nr_Registro) * 100, "Standard") & "% Concluído"
                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Produto: " & rs.Fields("CD_MATERIAL").Value
                    Application.DoEvents()

                    ' Each material is sent as Cod_Material_Produzir with Consumo and Perda at 0.
                    ' Dt_Lacto is the final date for every row, marking the position date.
                    IntegracaoConsumoEspecifico.Cod_Material_Produzir = rs.Fields("CD_MATERIAL").Value
                    IntegracaoConsumoEspecifico.Cod_Material_Consumo = 0
                    IntegracaoConsumoEspecifico.Nr_Quantidade = rs.Fields("NR_ESTOQUE_DISPONIVEL").Value
                    IntegracaoConsumoEspecifico.Pr_Perda = 0
                    IntegracaoConsumoEspecifico.Dt_Lacto = CDate(txt_DtFinal.Text)

                    ParametrosIntegracao.IntegracaoConsumo = IntegracaoConsumoEspecifico

                    ' Called once per material row with the shared parameter object.
                    Dataset_Sped.BlocoK_Estoque_Escriturado(ParametrosIntegracao)

                    ProgressBar.Value = ProgressBar.Value + 1
                    Nr_Registro_Atual = Nr_Registro_Atual + 1
                    Application.DoEvents()

                    rs.MoveNext()
                Loop
                ' Shown only when every row was sent without an exception.
                MsgBox("Integração - Estoque Escriturado com Sucesso!", vbInformation, My.Application.Info.Title)
            Else
                MsgBox("Nenhum Registro Localizado para Integração!", vbExclamation, My.Application.Info.Title)
            End If

            rs.Close()
            rs = Nothing

            Loading_Fim()

        Catch ex As Exception
            If rs IsNot Nothing Then
                If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
                rs = Nothing
                Loading_Fim()
            End If
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim tempoExecucaoArquivo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") + " minutos e " + t_diferencaArquivo.TotalSeconds.ToString("0.000000") + " segundos"

            Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString + "  Fim: " & t_fimArquivo.ToString + " Tempo Decorido: " & tempoExecucaoArquivo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Sends each splitting or internal movement in the period, from an origin item to a
    ''' destination item, to Mivorio_Tributario.BlocoK_Fracionamento_Mov_Interna. The flow and error
    ''' handling are the same as in the consumption integration.
    ''' </summary>
    Private Sub BlocoK_Fracionamento_Mov_Interna()

        Ds_Nome_Arquivo_Log = "Bloco_k_" & Replace(TimeString, ":", "") & "_.txt"

        Dim rs As ADODB.Recordset = Nothing

        Try
            If MsgBox("Confirma Integração Fracionamento/Mov.Interna ?", vbYesNo + vbQuestion, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            'Verifica o preechimento dos Campos
            If Not IsDate(txt_DtInicial.Text) Then Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            If Not IsNumeric(txt_Empresa.Text) Then Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If Not IsNumeric(txt_Filial.Text) Then Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

            'Se Existe Campos não OK
            If Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If


            Dim ParametrosIntegracao As New ParametrosBlocoKConsumo
            ParametrosIntegracao.CodigoFilialMivorioTributario = CInt(Codigo_Filial_Mivorio_Tributario)
            ParametrosIntegracao.CodigoEmpresaMivorioTributario = CodigoEmpresaMivorioTributario
            ParametrosIntegracao.ExportacaoUnica = False
            ParametrosIntegracao.IntegracaoWebService = False
            ParametrosIntegracao.AtualizaProdutoSaida = atualizaProdutoSaida
            ParametrosIntegracao.SaidaProdutoReferencia = saidaProdutoReferencia

            frm_Chamou = Me.Name

            t_inicioArquivo = Now

            Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)

            Loading_Inicia()

            rs = New ADODB.Recordset
            Dim ds_comando As String

            With rs
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' Rows are not grouped here; each movement is sent on its own. Ordering by origin item
            ' and then date keeps one item's movements together and in date order.
            ds_comando = " SELECT CD_EMPRESA, CD_FILIAL, DT_MOV, COD_ITEM_ORI, COD_ITEM_DEST, QTD " &
                         " FROM DBO.SEL_EXPORTA_SPED_FISCAL_K220" &
                         " WHERE CD_EMPRESA = ?" &
                        " AND CD_FILIAL = ?" &
                        " AND  (" &
                            "(DT_MOV >= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) " &
                            "AND (DT_MOV <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) " &
                        " ORDER BY COD_ITEM_ORI, DT_MOV"


            ' Company binds to the first ? and branch to the second, as in the consumption query.
            rs.Open(Comando_Parametrizado(ds_comando, txt_Empresa.Text, txt_Filial.Text), , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            ds_comando = String.Empty

            If rs.RecordCount > 0 Then

                Dim IntegracaoConsumoEspecifico As New IntegracaoBlocoKConsumo

                Nr_Registro = rs.RecordCount
                Nr_Registro_Atual = 1
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = rs.RecordCount
                Application.DoEvents()

                Dim Dataset_Sped As New Mivorio_Tributario

                rs.MoveFirst()

                Do While Not rs.EOF

                    Me.Text = "Gerando: - " & Format(CDbl(Nr_Registro_Atual) / CDbl(Nr_Registro) * 100, "Standard") & "% Concluído"
                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Produto: " & rs.Fields("COD_ITEM_ORI").Value
                    Application.DoEvents()

                    ' The origin item goes to Cod_Material_Produzir and the destination to
                    ' Cod_Material_Consumo. Unlike the other two integrations, Dt_Lacto takes each
                    ' row's own movement date.
                    IntegracaoConsumoEspecifico.Cod_Material_Produzir = rs.Fields("COD_ITEM_ORI").Value
                    IntegracaoConsumoEspecifico.Cod_Material_Consumo = rs.Fields("COD_ITEM_DEST").Value
                    IntegracaoConsumoEspecifico.Nr_Quantidade = rs.Fields("QTD").Value
                    IntegracaoConsumoEspecifico.Pr_Perda = 0
                    IntegracaoConsumoEspecifico.Dt_Lacto = rs.Fields("DT_MOV").Value


                    ParametrosIntegracao.IntegracaoConsumo = IntegracaoConsumoEspecifico

                    ' Called once per movement row; the shared IntegracaoConsumo holds this row's
                    ' values during the call.
                    Dataset_Sped.BlocoK_Fracionamento_Mov_Interna(ParametrosIntegracao)


                    ProgressBar.Value = ProgressBar.Value + 1
                    Nr_Registro_Atual = Nr_Registro_Atual + 1
                    Application.DoEvents()

                    rs.MoveNext()
                Loop
                MsgBox("Integração - Fracionamento/Mov.Interna com Sucesso!", vbInformation, My.Application.Info.Title)
            Else
                MsgBox("Nenhum Registro Localizado para Integração!", vbExclamation, My.Application.Info.Title)
            End If

            rs.Close()
            rs = Nothing

            Loading_Fim()

        Catch ex As Exception
            ' Same cleanup as the other integrations: close only if still open, then time and log
            ' the error.
            If rs IsNot Nothing Then
                If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
                rs = Nothing
                Loading_Fim()
            End If
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim tempoExecucaoArquivo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") + " minutos e " + t_diferencaArquivo.TotalSeconds.ToString("0.000000") + " segundos"

            Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString + "  Fim: " & t_fimArquivo.ToString + " Tempo Decorido: " & tempoExecucaoArquivo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Builds an unexecuted text Command on CnBanco with one input parameter per value. Values bind
    ''' positionally, so the ParamArray order must match the order of the ? markers in ds_sql.
    ''' Callers either pass the result to Recordset.Open or call Execute on it.
    ''' </summary>
    Private Function Comando_Parametrizado(ByVal ds_sql As String, ByVal ParamArray valores() As String) As ADODB.Command
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = CnBanco
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        cmd.CommandText = ds_sql
        For Each valor As String In valores
            ' Each value is sent as adVarChar sized to its length, so "12" gets size 2. Math.Max
            ' keeps an empty string at size 1 rather than 0.
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(Len(valor), 1), valor))
        Next
        Return cmd
    End Function


End Class

' Two routines integrate complementary values for E111 and E113: each builds a SQL query from the
' form's filter fields, opens a client-side read-only ADODB recordset on Variaveis.CnBanco, walks
' it row by row while updating the progress controls, and passes each row to a Mivorio_Tributario
' instance. For E111, MontaConsultaComplementaresE111 merges complementary items from three note
' sources, then sums them per company, branch and operation, and for MG also per rate. Both
' routines share form state: the log file name in Variaveis.Ds_Nome_Arquivo_Log, the
' t_inicioArquivo/t_fimArquivo timer and the Nr_Registro counters. Any exception is logged through
' Gravar_Log_Exportacao with the elapsed time and is not rethrown.
Imports System.Text
Imports ADODB
Imports System.Security.Cryptography
Imports nMivorio_NFe
Imports System.Data.SqlClient
Imports Mivorio.Empresaria.DBO
Imports MRG.Controls.UI
Imports Mivorio.Empresarial
Imports System.Drawing.Printing
Imports FirebirdSql.Data.FirebirdClient
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Entidades
Imports Mivorio.Empresarial.Entidades
Imports nMivorio.IntegradorSicca
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Entidades.Enumeradores
Imports nMivorio.Tools
Imports nMivorio.Utils
Imports CrystalDecisions.Shared
Imports Mivorio.GeradorArquivoTexto


Partial Public Class frm_Integracao_Mivorio_Tributario
    Inherits System.Windows.Forms.Form

#Region "E111"

    ''' <summary>
    ''' Runs the whole E111 flow. The query must be built before the recordset is opened, and
    ''' Loading_Inicia is paired with Loading_Fim on both the success path and the error path.
    ''' </summary>
    Private Sub IntegrarComplementaresE111()

        ' The log name comes from the current time with the colons removed, so 14:05:09 gives
        ' "Complementares_E111_140509_.txt". Two runs in the same second share one file name.
        Variaveis.Ds_Nome_Arquivo_Log = "Complementares_E111_" & Replace(TimeString, ":", "") & "_.txt"

        ' RC is declared outside the Try so that the Catch block can still close it.
        Dim RC As ADODB.RecordSet = Nothing

        Try

            Dim Sql As String
            Variaveis.frm_Chamou = Me.Name
            ' The start time is read only by the Catch block, to report how long the run took
            ' before failing.
            t_inicioArquivo = Now

            Call Gravar_Log_Exportacao(False, Variaveis.Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)

            Variaveis.st_Status.Text = "Aguarde... Pesquisando os dados complementares do E111"
            Application.DoEvents()

            Sql = MontaConsultaComplementaresE111()

            Call Loading_Inicia()

            RC = New ADODB.RecordSet
            RC.ActiveConnection = Variaveis.CnBanco
            ' The value 3 is adUseClient. A client-side cursor makes RecordCount return the real
            ' row count, which the check and the progress bar below depend on.
            RC.CursorLocation = 3
            RC.Open(Sql.ToString, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            If RC.RecordCount > 0 Then

                Nr_Registro = RC.RecordCount

                ' The counter starts at 1 so the first status line reads "Registro: 1 de N".
                Nr_Registro_Atual = 1

                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = Rc.RecordCount
                Application.DoEvents()

                Dim Mivorio_Tributaria As New Mivorio_Tributario()
                RC.MoveFirst()

                Dim ordemE111 As Integer = 1
                Dim codigOperacao As Integer = 0

                Do While Not RC.EOF

                    ' The percentage is the current row over the total; for example, row 3 of 8
                    ' gives 37.5, which "Standard" formats with two decimals.
                    Text = "Gerando: - " & Strings.Format((Nr_Registro_Atual / Nr_Registro) * 100, "Standard") & "% Concluído"
                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro
                    Application.DoEvents()

                    ' ordemE111 restarts at 1 whenever the operation code changes. This relies on
                    ' the query's ORDER BY keeping rows of one operation adjacent. For the
                    ' operation sequence 5, 5, 7, the orders are 1, 2, 1. The MG case can produce
                    ' several rows per operation, one per rate.
                    If RC.Fields("CD_OPERACAO").Value <> codigOperacao Then
                        ordemE111 = 1
                        codigOperacao = RC.Fields("CD_OPERACAO").Value
                    End If

                    ' Every row is posted with the final date of the filter as its reference date.
                    Mivorio_Tributaria.IntegrarComplementaresE111(RC.Fields("CD_EMPRESA_MIVORIO").Value,
                                                                  RC.Fields("CD_FILIAL_MIVORIO").Value,
                                                                  txt_DtFinal.Text,
                                                                  RC.Fields("CD_OPERACAO").Value,
                                                                  ordemE111,
                                                                  RC.Fields("VL_COMPLEMENTAR").Value,
                                                                  RC.Fields("AL_COMPLEMENTAR").Value)

                    ProgressBar.Value = ProgressBar.Value + 1
                    Nr_Registro_Atual = Nr_Registro_Atual + 1
                    Application.DoEvents()

                    ordemE111 += 1
                    RC.MoveNext()

                Loop
                MsgBox("Integração - Complementares E111 Gerados com Sucesso!", vbInformation, My.Application.Info.Title)
            Else

                MsgBox("Nenhum Registro Localizado para Integração - Complementares E111!", vbExclamation, My.Application.Info.Title)

            End If

            RC.Close()
            Call Loading_Fim()

        Catch ex As Exception
            ' TotalMinutes and TotalSeconds each express the whole span, so 90 seconds is logged
            ' as "1.500000 minutos e 90.000000 segundos".
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim Tempo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") + " minutos e " + t_diferencaArquivo.TotalSeconds.ToString("0.000000") + " segundos"
            Call Gravar_Log_Exportacao(True, Variaveis.Ds_Nome_Arquivo_Log, TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, "Inicio: " + t_inicioArquivo.ToString + "  Fim: " + t_fimArquivo.ToString + " Tempo Decorido: " + Tempo, False)
            ' RC is assigned right after Loading_Inicia, so Loading_Fim runs here only when
            ' Loading_Inicia already ran; an error during query building skips both.
            If RC IsNot Nothing Then
                ' State is a bitmask, so the close happens only when the open flag is set. This
                ' covers failures after Open succeeded and avoids closing a recordset that never
                ' opened.
                If (RC.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then RC.Close()
                Call Loading_Fim()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Builds the E111 SQL by inserting text-box values into the string. CLng and CDate throw on
    ''' invalid input, and the caller's Catch handles that.
    ''' </summary>
    Private Function MontaConsultaComplementaresE111() As String

        Dim FiltroBase As New StringBuilder()
        ' FiltroBase is shared by all three UNION branches, so status, branch, company, date and
        ' document filters apply equally to billing, issued and purchase-entry notes.
        FiltroBase.Append(" AND NOTA.CD_STATUS = 2 ")

        FiltroBase.Append(String.Format(" AND NOTA.CD_FILIAL = {0} AND NOTA.CD_EMPRESA = {1} ", CLng(txt_Filial.Text), CLng(txt_Empresa.Text)))
        ' A date typed without a time becomes 00:00:00, so BETWEEN includes the final day only up
        ' to midnight.
        FiltroBase.Append(String.Format(" AND NOTA.DT_EMISSAO BETWEEN '{0}' AND '{1}' ", Format(CDate(txt_DtInicial.Text), "yyyyMMdd HH:mm:ss"), Format(CDate(txt_DtFinal.Text), "yyyyMMdd HH:mm:ss")))

        ' The document range is added only when both bounds are numeric. Invariant culture keeps a
        ' dot as the decimal separator regardless of the machine's regional settings.
        If IsNumeric(txt_NrDocumento_Inicial.Text) And
           IsNumeric(txt_NrDocumento_Final.Text) Then

            FiltroBase.Append(String.Format(" AND NR_DOCUMENTO >= {0} AND NR_DOCUMENTO <= {1} ", CDbl(txt_NrDocumento_Inicial.Text).ToString(System.Globalization.CultureInfo.InvariantCulture), CDbl(txt_NrDocumento_Final.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)))

        End If

        Dim sql As New StringBuilder()

        sql.Append(" SELECT COMPLEMENTARES.CD_EMPRESA_MIVORIO, COMPLEMENTARES.CD_FILIAL_MIVORIO, COMPLEMENTARES.CD_OPERACAO, SUM(COMPLEMENTARES.VL_COMPLEMENTAR) AS VL_COMPLEMENTAR ")

        ' For MG, the rate is selected and also grouped (see the GROUP BY below), giving one row
        ' per operation and rate. Otherwise a constant 0 is returned and rows collapse to one per
        ' operation.
        If frm_Principal.st_UF.Text.ToUpper = "MG" Then
            sql.Append(" , COMPLEMENTARES.AL_COMPLEMENTAR ")
        Else
            sql.Append(" , 0 AS AL_COMPLEMENTAR ")
        End If

        sql.Append(" FROM ( ")
        sql.Append(" SELECT FILIAL.CD_EMPRESA_MIVORIO, FILIAL.CD_FILIAL_MIVORIO, COMPLEMENTARES.CD_OPERACAO, COMPLEMENTARES.CD_ITEM, COMPLEMENTARES.VL_COMPLEMENTAR, COMPLEMENTARES.DS_DESCRICAO_COMPLEMENTAR, COMPLEMENTARES.AL_COMPLEMENTAR ")
        sql.Append(" FROM TBL_NOTAS_FATURAMENTO_COMPLEMENTARES AS COMPLEMENTARES ")
        sql.Append(" INNER JOIN TBL_NOTAS_FATURAMENTO NOTA ON NOTA.CD_LANCAMENTO = COMPLEMENTARES.CD_LANCAMENTO ")
        sql.Append(" INNER JOIN TBL_EMPRESAS_FILIAIS FILIAL ON NOTA.CD_FILIAL = FILIAL.CD_FILIAL ")
        ' The alias NOTA is reused in every branch, so the shared filter text resolves against
        ' each branch's own note table.
        sql.Append(String.Format(" WHERE NOTA.CD_LANCAMENTO > 0 {0} ", FiltroBase.ToString))
        ' The series filter is appended to the billing and issued branches only; the
        ' purchase-entry branch below has none.
        If IsNumeric(txt_SerieNF.Text) Then
            sql.Append(String.Format(" AND NOTA.CD_SERIE_NF = {0} ", txt_SerieNF.Text))
        End If
        ' UNION ALL keeps duplicate item rows, so identical values from different notes are all
        ' added into the SUM.
        sql.Append(" UNION ALL ")
        sql.Append(" SELECT FILIAL.CD_EMPRESA_MIVORIO, FILIAL.CD_FILIAL_MIVORIO, COMPLEMENTARES.CD_OPERACAO, COMPLEMENTARES.CD_ITEM, COMPLEMENTARES.VL_COMPLEMENTAR, COMPLEMENTARES.DS_DESCRICAO_COMPLEMENTAR, COMPLEMENTARES.AL_COMPLEMENTAR ")
        sql.Append(" FROM TBL_NOTAS_EMITIDAS_COMPLEMENTARES AS COMPLEMENTARES ")
        sql.Append(" INNER JOIN TBL_NOTAS_EMITIDAS NOTA ON NOTA.CD_NOTA = COMPLEMENTARES.CD_NOTA ")
        sql.Append(" INNER JOIN TBL_EMPRESAS_FILIAIS FILIAL ON NOTA.CD_FILIAL = FILIAL.CD_FILIAL ")
        sql.Append(String.Format(" WHERE NOTA.CD_NOTA > 0 {0} ", FiltroBase.ToString))
        If IsNumeric(txt_SerieNF.Text) Then
            sql.Append(String.Format(" AND NOTA.CD_SERIE_NF = {0} ", txt_SerieNF.Text))
        End If
        sql.Append(" UNION ALL ")
        sql.Append(" SELECT FILIAL.CD_EMPRESA_MIVORIO, FILIAL.CD_FILIAL_MIVORIO, COMPLEMENTARES.CD_OPERACAO, COMPLEMENTARES.CD_ITEM, COMPLEMENTARES.VL_COMPLEMENTAR, COMPLEMENTARES.DS_DESCRICAO_COMPLEMENTAR, COMPLEMENTARES.AL_COMPLEMENTAR ")
        sql.Append(" FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA_COMPLEMENTARES AS COMPLEMENTARES ")
        sql.Append(" INNER JOIN TBL_COMPRAS_NOTAFISCAL_ENTRADA NOTA ON NOTA.CD_ENTRADA = COMPLEMENTARES.CD_ENTRADA ")
        sql.Append(" INNER JOIN TBL_EMPRESAS_FILIAIS FILIAL ON NOTA.CD_FILIAL = FILIAL.CD_FILIAL ")
        sql.Append(String.Format(" WHERE NOTA.CD_ENTRADA > 0 {0} ", FiltroBase.ToString))
        sql.Append(" ) AS COMPLEMENTARES ")

        sql.Append(" GROUP BY COMPLEMENTARES.CD_EMPRESA_MIVORIO, COMPLEMENTARES.CD_FILIAL_MIVORIO, COMPLEMENTARES.CD_OPERACAO ")

        If frm_Principal.st_UF.Text.ToUpper = "MG" Then
            sql.Append(" , COMPLEMENTARES.AL_COMPLEMENTAR ")
        End If

        ' This ordering is what lets the E111 loop reset ordemE111 when CD_OPERACAO changes.
        sql.Append(" ORDER BY COMPLEMENTARES.CD_EMPRESA_MIVORIO, COMPLEMENTARES.CD_FILIAL_MIVORIO, COMPLEMENTARES.CD_OPERACAO ")

        Return sql.ToString

    End Function

#End Region

#Region "E113"

    ''' <summary>
    ''' Runs the E113 flow with the same logging, loading and progress handling as E111, passing
    ''' per-document and per-person fields for each row.
    ''' </summary>
    Private Sub IntegrarComplementaresE113()

        ' Same time-based naming as E111, with the E113 prefix.
        Variaveis.Ds_Nome_Arquivo_Log = "Complementares_E113_" & Replace(TimeString, ":", "") & "_.txt"

        Dim RC As ADODB.RecordSet = Nothing

        Try

            Dim Sql As String
            Variaveis.frm_Chamou = Me.Name
            t_inicioArquivo = Now

            Call Gravar_Log_Exportacao(False, Variaveis.Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)

            Variaveis.st_Status.Text = "Aguarde... Pesquisando os dados complementares do E113"
            Application.DoEvents()

            Sql = MontaConsultaComplementaresE113()

            Call Loading_Inicia()

            RC = New ADODB.RecordSet
            RC.ActiveConnection = Variaveis.CnBanco
            RC.CursorLocation = 3
            RC.Open(Sql.ToString, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            If RC.RecordCount > 0 Then

                Nr_Registro = RC.RecordCount

                Nr_Registro_Atual = 1

                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = Rc.RecordCount
                Application.DoEvents()

                Dim Mivorio_Tributaria As New Mivorio_Tributario()
                RC.MoveFirst()

                ' ordemE113 is never changed inside the loop, so every call receives 1.
                Dim ordemE113 As Integer = 1
                ' codigoItemComplementarE113 increases across the whole run and is never reset, so
                ' with three rows the items are numbered 1, 2, 3.
                Dim codigoItemComplementarE113 As Integer = 1

                Do While Not RC.EOF

                    Text = "Gerando: - " & Strings.Format((Nr_Registro_Atual / Nr_Registro) * 100, "Standard") & "% Concluído"
                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro
                    Application.DoEvents()

                    ' Person identifiers, document series, number, NF-e key, issue date and
                    ' reference code come straight from the recordset fields of the E113 query.
                    Mivorio_Tributaria.IntegrarComplementaresE113(RC.Fields("CD_EMPRESA_MIVORIO").Value,
                                                                  RC.Fields("CD_FILIAL_MIVORIO").Value,
                                                                  txt_DtFinal.Text,
                                                                  RC.Fields("CD_OPERACAO").Value,
                                                                  ordemE113,
                                                                  codigoItemComplementarE113,
                                                                  RC.Fields("CD_PESSOA").Value,
                                                                  RC.Fields("CD_SINTEGRA").Value,
                                                                  RC.Fields("SERIE").Value,
                                                                  RC.Fields("SUBSERIE").Value,
                                                                  RC.Fields("NR_DOCUMENTO").Value,
                                                                  RC.Fields("NR_CHAVE_NFE").Value,
                                                                  RC.Fields("DT_EMISSAO").Value,
                                                                  RC.Fields("CD_REFERENCIA").Value,
                                                                  RC.Fields("VL_COMPLEMENTAR").Value,
                                                                  RC.Fields("NR_CPFCNPJ_PESSOA").Value,
                                                                  RC.Fields("NR_SEQUENCIAL_PESSOA").Value,
                                                                  RC.Fields("CD_PAIS_BACEN_PESSOA").Value,
                                                                  RC.Fields("DS_UF_PESSOA").Value)


                    ProgressBar.Value = ProgressBar.Value + 1
                    Nr_Registro_Atual = Nr_Registro_Atual + 1
                    Application.DoEvents()

                    ' This is the only per-row counter in this loop that advances.
                    codigoItemComplementarE113 = codigoItemComplementarE113 + 1
                    RC.MoveNext()

                Loop
                MsgBox("Integração - Complementares E113 Gerados com Sucesso!", vbInformation, My.Application.Info.Title)
            Else

                MsgBox("Nenhum Registro Localizado para Integração - Complementares E113!", vbExclamation, My.Application.Info.Title)

            End If

            ' On the normal path the recordset is closed and the loading indicator ended here,
            ' after the message box has been dismissed.
            RC.Close()
            Call Loading_Fim()

        Catch ex As Exception
            ' Same elapsed-time logging as the E111 error path, with the method name taken through
            ' reflection.
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim Tempo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") + " minutos e " + t_diferencaArquivo.TotalSeconds.ToString("0.000000") + " segundos"
            Call Gravar_Log_Exportacao(True, Variaveis.Ds_Nome_Arquivo_Log, TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, "Inicio: " + t_inicioArquivo.ToString + "  Fim: " + t_fimArquivo.ToString + " Tempo Decorido: " + Tempo, False)
            ' Loading_Fim runs only when RC exists, which matches whether Loading_Inicia has
            ' already run.
            If RC IsNot Nothing Then
                If (RC.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then RC.Close()
                Call Loading_Fim()
            End If
        End Try

    End Sub

#End Region

End Class

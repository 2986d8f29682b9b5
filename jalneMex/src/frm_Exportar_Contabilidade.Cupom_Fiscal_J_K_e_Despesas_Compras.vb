' Exports accounting data from the database to semicolon-delimited text files in the folder typed
' into txt_Caminho_Arquivo. Each export first checks the date range, company and branch fields
' through the form's ErrorProvider and stops if any are marked. It then builds a SQL filter from
' those fields, opens an ADODB recordset on Variaveis.CnBanco and writes one line per row. For
' each parent row it runs a second query that writes child lines: "K" lines under each "J" line,
' or "XX" lines under each "C" line. ProgressBar, st_Status and a TreeView summary report
' progress, and Loading_Inicia/Loading_Fim bracket the work on both the success and error paths.
Imports ADODB
Imports System.IO
Partial Public Class frm_Exportar_Contabilidade
    Inherits System.Windows.Forms.Form

#Region " Saídas "

#Region " Saídas Cupom Fiscal - J K "

    ''' <summary>
    ''' Writes Saidas_Cupons_Fiscais_J_K.txt: one "J" line for each reduction Z row in the period,
    ''' each followed by the "K" lines of its totals by tax rate.
    ''' </summary>
    Private Sub Gerar_Arquivo_Saidas_Cupom_Fiscal_J_K()
        Dim st_Tipo_Arquivo As String = "Saidas_Cupons_Fiscais_J_K"
        ' The folder is created here, before the field checks, so it already exists even when
        ' validation stops the export below.
        Dim st_File_Name As String = txt_Caminho_Arquivo.Text & "\" & st_Tipo_Arquivo & ".txt"
        If Directory.Exists(txt_Caminho_Arquivo.Text) = False Then
            Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If

        ' The checks do not return early, so every invalid field is marked in one pass, and
        ' Verifica_ErrorProvider below decides whether to go on.
        If IsDate(txt_DtInicial.Text) = False Then
            Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If
        If IsDate(txt_DtFinal.Text) = False Then
            Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        End If
        If IsNumeric(txt_Empresa.Text) = False Then
            Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If
        If IsNumeric(txt_Filial.Text) = False Then
            Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If
        ' CDate is only reached when both texts parse as dates, so it cannot throw here. Equal
        ' dates pass, because only a final date strictly earlier than the initial one is flagged.
        If IsDate(txt_DtInicial.Text) And IsDate(txt_DtFinal.Text) Then
            If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
            End If
        End If

        ' If any control still carries an error, the user is warned, focus is moved by
        ' Seta_Foco_Erro and the method returns before the file is opened or the database is
        ' queried.
        If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        ' Loading_Inicia is matched by a Loading_Fim call at the end of the Try and again in the
        ' Catch, so both paths close it.
        Loading_Inicia()

        ' The writer and recordsets are declared outside the Try so the Catch can close whatever
        ' was opened before an error.
        Dim ts_Texto_Arquivo As StreamWriter = Nothing
        Dim rs_Saidas_Cupom_Fiscal As New ADODB.Recordset
        Dim rs_Saidas_Cupom_Fiscal_Totais_Aliquota As New ADODB.Recordset
        Try
            ' The False argument overwrites any existing file. Encoding.Default writes text in the
            ' system's ANSI code page.
            ts_Texto_Arquivo = New StreamWriter(st_File_Name, False, System.Text.Encoding.Default)

            Dim st_sql As String = ""
            Dim st_Filtro As String = ""

            Dim it_Inicio As DateTime = Now
            Dim it_Tempo_Total As TimeSpan
            Static it_Final As DateTime

            with rs_Saidas_Cupom_Fiscal
                .ActiveConnection = Variaveis.CnBanco
                ' CursorLocation 3 is adUseClient. A client cursor lets RecordCount return the
                ' real row count, which the progress bar and the summary depend on. With it, ADO
                ' gives a static cursor even though adOpenDynamic is requested.
                .CursorLocation = 3
            end with

            with rs_Saidas_Cupom_Fiscal_Totais_Aliquota
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = 3
            end with

            ' Company and branch go into the SQL as bare numbers after passing IsNumeric. The
            ' dates are sent as yyyy-MM-dd and converted with SQL Server style 102. BETWEEN
            ' includes both end dates.
            st_Filtro = "(CD_EMPRESA = " & txt_Empresa.Text & ")"
            st_Filtro &= " AND (CD_FILIAL = " & txt_Filial.Text & ")"
            st_Filtro &= " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            with rs_Saidas_Cupom_Fiscal
                ' State 1 is adStateOpen; an open recordset is closed first so the same object can
                ' be opened again.
                If .State = 1 Then .Close()
                st_sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_REDUCAO_Z WHERE (" & st_Filtro & ")"
                .Open(st_sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                st_sql = String.Empty
                ' With no rows, nothing is written and the file stays empty, but the summary is
                ' still added and shows a count of 0.
                If .RecordCount > 0 Then

                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ' The maximum equals the number of J rows, and the value moves one step per J
                    ' row after its K lines are written.
                    ProgressBar.Maximum = .RecordCount

                    while .EOF = False
                        st_Status.Text = "Aguarde... Cupom Fiscal - Redução Z."
                        Application.DoEvents()

                        'Registro REGISTRO "J"
                        ts_texto_arquivo.Write("J")
                        ' Fields of the J line in order: J, printer, first and last document,
                        ' reduction Z counter, restart counter, gross total, grand total, then
                        ' ICMS substitution, exempt, non-incidence, cancelled and discount values.
                        ' The two final semicolons leave an empty last field. Write(Object) writes
                        ' each value's ToString, so DBNull gives an empty field and decimals use
                        ' the current culture's separator.
                        ts_texto_arquivo.Write(";")
                        ts_texto_arquivo.Write(.Fields("CD_IMPRESSORA").Value)
                        ts_texto_arquivo.Write(";")
                        ts_texto_arquivo.Write(.Fields("NR_DOCUMENTO_INICIAL").Value)
                        ts_texto_arquivo.Write(";")
                        ts_texto_arquivo.Write(.Fields("NR_DOCUMENTO_FINAL").Value)
                        ts_texto_arquivo.Write(";")
                        ts_texto_arquivo.Write(.Fields("NR_CONTADOR_REDUCAO_Z").Value)
                        ts_texto_arquivo.Write(";")
                        ts_texto_arquivo.Write(.Fields("NR_CONTADOR_REINICIO").Value)
                        ts_texto_arquivo.Write(";")
                        ts_texto_arquivo.Write(.Fields("VL_TOTAL_BRUTO").Value)
                        ts_texto_arquivo.Write(";")
                        ts_texto_arquivo.Write(.Fields("VL_TOTAL_GERAL").Value)
                        ts_texto_arquivo.Write(";")
                        ts_texto_arquivo.Write(.Fields("VL_ICMS_SUBSTITUICAO_TRIBUTARIA").Value)
                        ts_texto_arquivo.Write(";")
                        ts_texto_arquivo.Write(.Fields("VL_ICMS_ISENTO").Value)
                        ts_texto_arquivo.Write(";")
                        ts_texto_arquivo.Write(.Fields("VL_ICMS_NAO_INCIDENCIA").Value)
                        ts_texto_arquivo.Write(";")
                        ts_texto_arquivo.Write(.Fields("VL_ICMS_CANCELADO").Value)
                        ts_texto_arquivo.Write(";")
                        ts_texto_arquivo.Write(.Fields("VL_ICMS_DESCONTO").Value)
                        ts_texto_arquivo.Write(";")
                        ts_texto_arquivo.Write(";")
                        ts_texto_arquivo.WriteLine()

                        with rs_Saidas_Cupom_Fiscal_Totais_Aliquota
                            If .State = 1 Then .Close()
                            ' The child query is keyed by the current J row's CD_LANCAMENTO. The
                            ' single child recordset is closed and reopened for every parent row.
                            st_sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_REDUCAO_Z_TOTAIS WHERE (CD_LANCAMENTO = " & rs_Saidas_Cupom_Fiscal.Fields("CD_LANCAMENTO").Value & ")"
                            .Open(st_sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                            If .RecordCount > 0 Then

                                ProgressBar.Visible = True
                                ' Only the maximum is set here, to the same parent count as
                                ' before, so the bar still counts J rows and not K rows.
                                ProgressBar.Maximum = rs_Saidas_Cupom_Fiscal.RecordCount

                                while .EOF = False
                                    st_Status.Text = "Aguarde... Cupom Fiscal Totais Aliquotas."
                                    Application.DoEvents()

                                    'REGISTRO "K"
                                    ts_texto_arquivo.Write("K")
                                    ts_texto_arquivo.Write(";")
                                    ' Fields of the K line: K, ICMS base, rate, ICMS value. Unlike
                                    ' the J line, it has no trailing semicolon.
                                    ts_texto_arquivo.Write(.Fields("VL_BASE_ICMS").Value)
                                    ts_texto_arquivo.Write(";")
                                    ts_texto_arquivo.Write(.Fields("NR_ALIQUOTA").Value)
                                    ts_texto_arquivo.Write(";")
                                    ts_texto_arquivo.Write(.Fields("VL_ICMS").Value)
                                    ts_texto_arquivo.WriteLine()


                                    ' Moves through the child rows; the outer MoveNext below then
                                    ' moves to the next J row.
                                    .MoveNext()
                                end while
                            End If
                        end with

                        ' One progress step per J row, taken after all of its K lines are written.
                        ProgressBar.Value += 1
                        .MoveNext()
                    end while
                end if
            end with

            ' Elapsed time covers the run from the start of the Try through the end of the loop.
            it_Final = Now
            it_Tempo_Total = (it_Final.Subtract(it_Inicio))

            TreeView.Nodes.Add("Informações Arquivo Saída Cupons Fiscais Redução Z.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & st_Tipo_Arquivo & ".txt")
            ' TotalMinutes and TotalSeconds each give the whole elapsed time in their own unit.
            ' For example, a 90-second run shows "1.500000 minutos e 90.000000 segundos".
            TreeView.Nodes.Add("Tempo decorrido: " & (it_Tempo_Total.TotalMinutes.ToString("0.000000")) & " minutos e " & (it_Tempo_Total.TotalSeconds.ToString("0.000000")) & " segundos")
            ' Read after the loop. The client cursor still reports the full count, which equals
            ' the number of J lines written.
            TreeView.Nodes.Add("Número de Cupons Gerados: " & rs_Saidas_Cupom_Fiscal.RecordCount)
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            it_Inicio = Now
            it_Tempo_Total = it_Inicio.Subtract(it_Inicio)
            it_Tempo_Total = Nothing
            st_Tipo_Arquivo = String.Empty
            st_File_Name = String.Empty
            ' Closing the writer flushes its buffered text to disk. The recordsets are then closed
            ' if still open and released.
            ts_Texto_Arquivo.Close()
            If rs_Saidas_Cupom_Fiscal.State = 1 Then rs_Saidas_Cupom_Fiscal.Close()
            rs_Saidas_Cupom_Fiscal = Nothing
            If rs_Saidas_Cupom_Fiscal_Totais_Aliquota.State = 1 Then rs_Saidas_Cupom_Fiscal_Totais_Aliquota.Close()
            rs_Saidas_Cupom_Fiscal_Totais_Aliquota = Nothing
            ProgressBar.Visible = False
            Loading_Fim()
            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' On any error the writer is closed, keeping the lines already written in the file.
            ' Open recordsets are closed, loading ends, and Trata_Erros gets the message together
            ' with this method's name.
            If ts_Texto_Arquivo IsNot Nothing Then ts_Texto_Arquivo.Close()
            If rs_Saidas_Cupom_Fiscal IsNot Nothing AndAlso rs_Saidas_Cupom_Fiscal.State = 1 Then rs_Saidas_Cupom_Fiscal.Close()
            If rs_Saidas_Cupom_Fiscal_Totais_Aliquota IsNot Nothing AndAlso rs_Saidas_Cupom_Fiscal_Totais_Aliquota.State = 1 Then rs_Saidas_Cupom_Fiscal_Totais_Aliquota.Close()
            Loading_Fim()
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#End Region

#Region " Lançamentos Contábeis "

#Region " Lançamentos Contábeis Despesas nas Compras. "

    ''' <summary>
    ''' Writes Lanc_CTB_Desp.txt: one "C" line for each purchase-expense accounting entry in the
    ''' period. When the company's export setting is on, each "C" line is followed by "XX"
    ''' cost-center lines.
    ''' </summary>
    Private Sub Gerar_Arquivo_Lancamentos_CTB_Despesas_Compras()
        Dim st_Tipo_Arquivo As String = "Lanc_CTB_Desp"
        Dim st_File_Name As String = txt_Caminho_Arquivo.Text & "\" & st_Tipo_Arquivo & ".txt"

        ' The folder is created before validation, as in the J/K export.
        If Directory.Exists(txt_Caminho_Arquivo.Text) = False Then
            Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If

        If IsDate(txt_DtInicial.Text) = False Then
            Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If
        If IsDate(txt_DtFinal.Text) = False Then
            Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        End If
        If IsNumeric(txt_Empresa.Text) = False Then
            Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If
        If IsNumeric(txt_Filial.Text) = False Then
            Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If
        ' Runs only when both texts are dates, so CDate cannot throw; equal dates are accepted.
        If IsDate(txt_DtInicial.Text) And IsDate(txt_DtFinal.Text) Then
            If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
            End If
        End If

        ' Any marked field stops the export here, before the settings lookup and before the file
        ' is opened.
        If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        Loading_Inicia()

        ' Reads X_REGISTRO_O from the company's export settings, and the result turns the XX lines
        ' on or off. This call sits before the Try, so an error in it is not handled by the Catch
        ' below.
        Dim b_Desdobrar_Cto_Custos As Boolean = Busca_Campo_Tabela(Me.Name, "X_REGISTRO_O", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "")
        Dim ts_Texto_Arquivo As StreamWriter = Nothing
        Dim rs_Lancamentos_CTB As New ADODB.Recordset
        Dim rs_Lancamentos_CTB_Desdobramento_Cto As New ADODB.Recordset
        Try
            ts_Texto_Arquivo = New StreamWriter(st_File_Name, False, System.Text.Encoding.Default)
            Dim st_sql As String = ""
            Dim st_Filtro As String = ""

            Dim it_Inicio As DateTime = Now
            Dim it_Tempo_Total As TimeSpan
            Static it_Final As DateTime
            Dim il_Historico_Contabil As Long
            Dim st_Complemento_Historico As String = ""
            ' Holds the number of main rows for the summary, so XX lines are not counted in it.
            Dim il_Total_Registros_Lancamentos_CTB_Compras As Long = 0

            with rs_Lancamentos_CTB
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = 3
            end with

            with rs_Lancamentos_CTB_Desdobramento_Cto
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = 3
            end with

            with rs_Lancamentos_CTB
                if .State = 1 Then .Close()

                ' Only entries with a positive CD_LANCAMENTO are exported. Company and branch are
                ' then added as numeric filters.
                st_Filtro = "(CD_LANCAMENTO > 0)"
                st_Filtro &= " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                st_Filtro &= " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                ' Validation above guarantees both dates here, so the DT_LANCAMENTO range is
                ' always added. BETWEEN includes both end dates.
                If IsDate(txt_DtInicial.Text) Then
                    st_Filtro &= " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                End If

                st_sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_DESPESAS_COMPRAS WHERE (" & st_Filtro & ")"
                .Open(st_sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                st_sql = String.Empty
                If .RecordCount > 0 Then

                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ' The bar counts C lines only; XX lines do not move it.
                    ProgressBar.Maximum = .RecordCount
                    il_Total_Registros_Lancamentos_CTB_Compras += .RecordCount

                    while .EOF = False
                        st_Status.Text = "Aguarde... Gerando Histórico Contábil."
                        Application.DoEvents()

                        ' Reset for each row so a complement built for one entry never carries
                        ' over to the next.
                        st_Complemento_Historico = String.Empty
                        ' With a numeric history code, the flags decide which pieces make up the
                        ' complement, in this order: reference text, document, installment,
                        ' cheque, joined by single spaces. For example, with X_COMPLEMENTO and
                        ' X_PARCELA set, DS_REFERENTE "ALUGUEL", NR_PARCELA 2 and NR_PARCELAS 5,
                        ' the complement is "ALUGUEL PARC.2 / 5".
                        If IsNumeric(.Fields("CD_HISTORICO").Value) = True Then

                            il_Historico_Contabil = CLng(.Fields("CD_HISTORICO").Value)

                            If .Fields("X_COMPLEMENTO").Value = True Then
                                If IsDBNull(.Fields("DS_REFERENTE").Value) = False Then
                                    st_Complemento_Historico = Trim(.Fields("DS_REFERENTE").Value)
                                End If
                            End If
                            If .Fields("X_DOCUMENTO").Value = True Then
                                ' The document number is added only when it is numeric; otherwise
                                ' this piece is skipped.
                                If IsNumeric(.Fields("NR_DOCUMENTO").Value) = True Then
                                    If st_Complemento_Historico = "" Then
                                        st_Complemento_Historico = .Fields("NR_DOCUMENTO").Value
                                    Else
                                        st_Complemento_Historico &= " " & .Fields("NR_DOCUMENTO").Value
                                    End If
                                End If
                            End If
                            If .Fields("X_PARCELA").Value = True Then
                                ' Only NR_PARCELA is checked here; NR_PARCELAS is written after
                                ' the slash as it comes.
                                If IsNumeric(.Fields("NR_PARCELA").Value) = True Then
                                    If st_Complemento_Historico = "" Then
                                        st_Complemento_Historico = "PARC." & .Fields("NR_PARCELA").Value & " / " & .Fields("NR_PARCELAS").Value
                                    Else
                                        st_Complemento_Historico &= " PARC." & .Fields("NR_PARCELA").Value & " / " & .Fields("NR_PARCELAS").Value
                                    End If
                                End If
                            End If
                            If .Fields("X_CHEQUE").Value = True Then
                                ' The cheque number is trimmed and added only when it is not
                                ' DBNull.
                                If IsDBNull(.Fields("NR_CHEQUE").Value) = False Then
                                    If st_Complemento_Historico = "" Then
                                        st_Complemento_Historico = Trim(.Fields("NR_CHEQUE").Value)
                                    Else
                                        st_Complemento_Historico &= " " & Trim(.Fields("NR_CHEQUE").Value)
                                    End If
                                End If
                            End If
                        Else
                            ' Without a numeric history code, the flags are ignored. The code is
                            ' written as 0 and the complement is just the trimmed DS_REFERENTE, or
                            ' empty if that field is DBNull.
                            il_Historico_Contabil = 0
                            If IsDBNull(.Fields("DS_REFERENTE").Value) = False Then
                                st_Complemento_Historico = Trim(.Fields("DS_REFERENTE").Value)
                            End If
                        End If

                        ' Fields of the C line: C, company code, entry date, document, debit
                        ' account, credit account, value, history code, complement, then a
                        ' trailing semicolon.
                        ts_Texto_Arquivo.Write("C")
                        ts_Texto_Arquivo.Write(";")
                        ts_Texto_Arquivo.Write(.Fields("CD_EMPRESA_MIVORIO").Value)
                        ts_Texto_Arquivo.Write(";")
                        ' The date is reformatted as dd/MM/yyyy. CDate throws on a DBNull date,
                        ' which sends the run to the Catch.
                        ts_Texto_Arquivo.Write(Format(Cdate(.Fields("DT_LANCAMENTO").Value), "dd/MM/yyyy"))
                        ts_Texto_Arquivo.Write(";")
                        ts_Texto_Arquivo.Write(.Fields("NR_DOCUMENTO").Value)
                        ts_Texto_Arquivo.Write(";")
                        ts_Texto_Arquivo.Write(.Fields("CD_CONTA_DEBITO").Value)
                        ts_Texto_Arquivo.Write(";")
                        ts_Texto_Arquivo.Write(.Fields("CD_CONTA_CREDITO").Value)
                        ts_Texto_Arquivo.Write(";")
                        ts_Texto_Arquivo.Write(.Fields("VL_LANCAMENTO").Value)
                        ts_Texto_Arquivo.Write(";")
                        ts_Texto_Arquivo.Write(il_Historico_Contabil)
                        ts_Texto_Arquivo.Write(";")
                        ' Left keeps at most 300 characters and returns shorter text unchanged. A
                        ' 350-character complement keeps its first 300 characters.
                        ts_Texto_Arquivo.Write(Microsoft.VisualBasic.Left(st_Complemento_Historico, 300))
                        ts_Texto_Arquivo.Write(";")
                        ts_Texto_Arquivo.WriteLine()

                        '# Registros Complementares - Inicio #

                        If b_Desdobrar_Cto_Custos = True Then
                            ' The query groups by CD_CENTRO_CUSTO and sums VL_CUSTO, so each cost
                            ' center appears once per entry. For example, rows of 30 and 20 for
                            ' the same center give one XX line with 50.
                            with rs_Lancamentos_CTB_Desdobramento_Cto
                                If .State = 1 Then .Close()
                                st_sql = "SELECT CD_CENTRO_CUSTO, SUM(VL_CUSTO) AS VL_CUSTO FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_DESPESAS_COMPRAS_CENTRO_CUSTOS WHERE (CD_LANCAMENTO = " & rs_Lancamentos_CTB.Fields("CD_LANCAMENTO").Value & ") GROUP BY CD_CENTRO_CUSTO"
                                .Open(st_sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                                st_sql = String.Empty
                                If .RecordCount > 0 Then

                                    while .EOF = False
                                        st_Status.Text = "Aguarde... Gerando Desdobramento de Custos."
                                        Application.DoEvents()

                                        ' Fields of the XX line: XX, the constant 1, cost center,
                                        ' summed cost, then a trailing semicolon.
                                        ts_Texto_Arquivo.Write("XX")
                                        ts_Texto_Arquivo.Write(";")
                                        ts_Texto_Arquivo.Write("1")
                                        ts_Texto_Arquivo.Write(";")
                                        ts_Texto_Arquivo.Write(.Fields("CD_CENTRO_CUSTO").Value)
                                        ts_Texto_Arquivo.Write(";")
                                        ts_Texto_Arquivo.Write(.Fields("VL_CUSTO").Value)
                                        ts_Texto_Arquivo.Write(";")
                                        ts_Texto_Arquivo.WriteLine()

                                        .MoveNext()
                                    end while
                                End If
                                ' Closed after every entry, so the next entry reopens it from a
                                ' closed state.
                                .Close()
                            end with
                        End If

                        '# Registros Complementares - Fim #

                        ProgressBar.Value +=1
                        ' Moves to the next entry only after that entry's C line and all its XX
                        ' lines are written.
                        .MoveNext()
                    end while

                end if

            end with

            ' Closed here so the file is complete before the summary. The later Close call on the
            ' same writer has no further effect.
            ts_texto_arquivo.Close()

            it_Final = Now
            it_Tempo_Total = (it_Final.Subtract(it_Inicio))

            TreeView.Nodes.Add("Informações Arquivo Lançamentos Contábeis Despesas.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & st_Tipo_Arquivo & ".txt")
            TreeView.Nodes.Add("Tempo decorrido: " & (it_Tempo_Total.TotalMinutes.ToString("0.000000")) & " minutos e " & (it_Tempo_Total.TotalSeconds.ToString("0.000000")) & " segundos")
            ' Reports the count of C lines, taken from the main query's RecordCount.
            TreeView.Nodes.Add("Número de Lançamentos Contábeis de Despesas nas Compras Gerados: " & il_Total_Registros_Lancamentos_CTB_Compras)
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            it_Inicio = Now
            it_Tempo_Total = it_Inicio.Subtract(it_Inicio)
            ' Closes and releases the recordsets, then clears the progress bar and local values,
            ' before signalling the end of loading.
            If rs_Lancamentos_CTB.State = 1 Then rs_Lancamentos_CTB.Close()
            rs_Lancamentos_CTB = Nothing
            If rs_Lancamentos_CTB_Desdobramento_Cto.State = 1 Then rs_Lancamentos_CTB_Desdobramento_Cto.Close()
            rs_Lancamentos_CTB_Desdobramento_Cto = Nothing
            st_File_Name = String.Empty
            ts_Texto_Arquivo.Close()
            ProgressBar.Visible = False

            st_Complemento_Historico = String.Empty
            il_Historico_Contabil = 0

            Loading_Fim()
            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' On error the partial file is closed and any open recordsets are closed. The bar is
            ' hidden, loading ends, and Trata_Erros gets the message with this method's name.
            If ts_Texto_Arquivo IsNot Nothing Then ts_Texto_Arquivo.Close()
            If rs_Lancamentos_CTB IsNot Nothing AndAlso rs_Lancamentos_CTB.State = 1 Then rs_Lancamentos_CTB.Close()
            If rs_Lancamentos_CTB_Desdobramento_Cto IsNot Nothing AndAlso rs_Lancamentos_CTB_Desdobramento_Cto.State = 1 Then rs_Lancamentos_CTB_Desdobramento_Cto.Close()
            ProgressBar.Visible = False
            Loading_Fim()
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' ComFocus on entry and SemFocus on exit are paired for each document-number box, with the
    ''' arguments passed as shown.
    ''' </summary>
    Private Sub txt_NrDocumento_Inicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Inicial.GotFocus
        ComFocus(Me.txt_NrDocumento_Inicial, "Número do Documento Inicial.", 0)
    End Sub
    Private Sub txt_NrDocumento_Inicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDocumento_Inicial.KeyPress
        ' Each typed character's code is passed through NumerosP, and the key is replaced by the
        ' character whose code it returns.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_NrDocumento_Inicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Inicial.LostFocus
        SemFocus(Me.txt_NrDocumento_Inicial, 1)
    End Sub

    Private Sub txt_NrDocumento_Final_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Final.GotFocus
        ComFocus(Me.txt_NrDocumento_Final, "Número do Documento Final.", 0)
    End Sub
    Private Sub txt_NrDocumento_Final_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDocumento_Final.KeyPress
        ' Same keystroke filtering as the initial document box, applied to the final document box.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_NrDocumento_Final_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Final.LostFocus
        SemFocus(Me.txt_NrDocumento_Final, 1)
    End Sub

End Class

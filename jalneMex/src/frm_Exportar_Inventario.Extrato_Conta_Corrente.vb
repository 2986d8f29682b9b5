' Builds a bank-account statement text file for a date range, a company and one or all of its
' branches. It first stages rows in a per-user table on the database, then writes them out grouped
' by account and by day. The single method prepares WHERE fragments from the form fields. It
' copies receipts, payments, transfers, daily entries, cheque movements and their interest,
' discount and adjustment parts into TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE, then fills balances
' and history text with stored procedures and UPDATE statements. Finally it reads
' SRE_TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE account by account and writes pipe-delimited records
' numbered 1 to 5 and 9. Every staged row carries CD_USUARIO, and the deletes, updates and
' per-account read are scoped by it, so the steps only work in the order written.
Imports ADODB
Imports Microsoft.VisualBasic.FileIO

Imports System.IO
Imports System.IO.File


Partial Public Class frm_Exportar_Inventario

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set to Now when a run starts and subtracted from the end time to give the elapsed seconds
    ''' logged in the TreeView.
    ''' </summary>
    Private Dt_Inicio_Extrato As DateTime

    ''' <summary>
    ''' Runs the whole export in one pass on the UI thread: stage rows, enrich them on the server,
    ''' then stream them to a text file. It reads txt_DtInicial, txt_DtFinal, txt_Empresa and
    ''' txt_Filial, and blank filial text means every branch of the company. It returns early with
    ''' no file when the staging table holds no rows for the user, and with a message when the
    ''' account query comes back empty. Any exception, including a failed conversion of the text
    ''' boxes, lands in the Catch, which closes what is open and reports through Trata_Erros.
    ''' </summary>
    Public Sub Extrato_Conta_Corrente()

        ' Output writer for the statement file; it stays Nothing until the file is created, which
        ' the Catch checks before closing it.
        Dim Pasta As System.IO.StreamWriter
        ' Outer recordset with one row per account, driving the loop that writes each account's
        ' block.
        Dim rs As ADODB.Recordset
        Dim ts As TimeSpan
        ' Reused for the balance procedure call and for the two SELECTs that read the staged rows.
        Dim str_SQL As String
        ' Builds the header block written once at the top of the file.
        Dim str_Campos As String
        ' Holds one output line at a time; cleared after each movement line is written.
        Dim str_Linha As String
        ' Decimal keeps money sums exact; this holds the signed amount of one row, VL_ENTRADA
        ' minus VL_SAIDA.
        Dim dbl_Operacao As Decimal
        ' Sum of the signed amounts of the day being written; it restarts at 0 for each day.
        Dim dbl_Saldo_Dia As Decimal
        ' Running balance carried from day to day within one account, seeded from VL_SALDO_INICIAL
        ' of the account's first row.
        Dim dbl_Saldo_Total As Decimal
        ' Text of the DT_PAGAMENTO value that opened the current day; its first ten characters are
        ' compared to group rows into days.
        Dim str_Dia As String
        ' Counts the days already written for the current account; 0 marks the first day, the only
        ' one that reads VL_SALDO_INICIAL.
        Dim int_Contador As Integer
        ' Inner recordset, reopened for each account with that account's movement rows and closed
        ' before the next account is read.
        Dim mySQL As ADODB.Recordset
        ' Semicolon-joined branch codes, later rewritten into an OR chain of
        ' CD_FILIAL_CONTA_CORRENTE conditions.
        Dim str_Filiais As String
        Dim str_DsFiliais As String
        ' Date-time text used to stamp the file name.
        Dim st_Data_Hora_Inicio_Geracao_Arquivo As String

        ' WHERE fragments, one per source query. Each starts as a date-range condition on that
        ' table's date column and then gets branch and company conditions appended. The padding
        ' spaces inside them have no effect on the SQL.
        Dim str1 As String
        Dim str2 As String
        Dim str3 As String
        Dim str4 As String
        Dim str5 As String
        Dim str6 As String
        Dim str7 As String
        Dim str8 As String
        Dim str9 As String
        Dim str10 As String
        Dim str11 As String
        Dim str12 As String
        Dim str13 As String
        Dim str14 As String
        Dim str15 As String
        Dim str16 As String
        Dim str25 As String
        Dim str26 As String
        Dim str27 As String
        Dim str28 As String


        ' Everything from here to the file close runs inside one Try, so a failure at any step
        ' goes straight to the Catch.
        Try

            '*******************************************************************************************
            '** APRESENTA MENSAGEM DE LOADING PARA O USUARIO
            Call Loading_Inicia()
            'localiza hora inicio geracao arquivo
            Dt_Inicio_Extrato = Now()
            ' Static keeps Dt_Fim_Extrato between calls. It is assigned at the end before it is used, so the
            ' carried value never affects the elapsed time.
            Static Dt_Fim_Extrato As Date = Date.MinValue
            ts = Nothing
            ' The progress bar restarts at 0 here; its Maximum is only set once the account count
            ' is known.
            Progress_Bar.Minimum = 0
            Progress_Bar.Value = 0
            str_Campos = String.Empty
            str_SQL = String.Empty
            str_Linha = String.Empty
            str_Dia = String.Empty
            ' Assigning Nothing to a Decimal or Integer yields 0, so every balance starts at zero
            ' for this run.
            dbl_Operacao = Nothing
            dbl_Saldo_Dia = Nothing
            dbl_Saldo_Total = Nothing
            int_Contador = Nothing

            '*******************************************************************************************
            'Desabilita gatilho da tabela temporária do extrato de conta corrente
            frm_Principal.st_Status.Text = "Aguarde... Desabilitando Gatilho."
            ' DoEvents lets the status label repaint before the blocking Execute below; because
            ' all of this runs on the UI thread, the text would otherwise not show while the
            ' statement runs.
            Application.DoEvents()
            ' The trigger is disabled before the bulk INSERT ... SELECT statements below, so it
            ' does not fire for the rows they add.
            CnBanco.Execute("ALTER TABLE dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE DISABLE TRIGGER TRG_TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE_REG_INSERIR")

            '******************************************************************************************
            ' LIMPA TABELAS TEMPORÁRIAS
            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()
            ' Only rows of the current CD_USUARIO are removed, so staged balances of other users
            ' stay untouched.
            CnBanco.Execute("DELETE FROM DBO.TMP_SALDO_CONTA_CORRENTE WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            ' CDate parses the text box with the current culture and Format rewrites it as
            ' yyyy-MM-dd, so the SQL literal no longer depends on how the user typed it. Text that
            ' is not a date throws here and ends the run in the Catch. BETWEEN includes both
            ' bounds.
            str1 = "(SRE_FINANCEIRO_TITULOS_ARECEBER_PDV.DT_EMISSAO                                 BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str2 = "(SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER.DT_RECEBIMENTO                   BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str3 = "(SRE_FINANCEIRO_TITULOS_ARECEBER_PDV.DT_EMISSAO                              BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str4 = "(SRE_FINANCEIRO_RECEBIMENTOS_TRANSFERENCIAS.DT_TRANSFERENCIA                   BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str5 = "(SRE_FINANCEIRO_RECEBIMENTOS_LANCAMENTOS_DIARIOS.DT_RECEBIMENTO               BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str6 = "(SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER.DT_RECEBIMENTO             BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str7 = "(SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER.DT_RECEBIMENTO         BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str8 = "(SRE_FINANCEIRO_CHEQUES_RECEBIDOS_MOVIMENTACAO_ENTRADA.DT_LANCAMENTO          BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str9 = "(SRE_FINANCEIRO_CHEQUES_EMITIDOS_MOVIMENTACAO_ENTRADA.DT_LANCAMENTO           BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str25 = "(SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER.DT_RECEBIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str26 = "(SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER.DT_RECEBIMENTO   BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            ' The payment-side fragments follow the same pattern on the payment, transfer and
            ' daily-entry tables; str27 and str28 repeat str10's date condition for the adjustment
            ' queries.
            str10 = "(SRE_FINANCEIRO_PAGAMENTOS_TITULOS_APAGAR.DT_PAGAMENTO                   BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str11 = "(SRE_FINANCEIRO_PAGAMENTOS_TRANSFERENCIAS.DT_TRANSFERENCIA               BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str12 = "(SRE_FINANCEIRO_PAGAMENTOS_LANCAMENTOS_DIARIOS.DT_PAGAMENTO             BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str13 = "(SRE_FINANCEIRO_PAGAMENTOS_TITULOS_APAGAR.DT_PAGAMENTO             BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str14 = "(SRE_FINANCEIRO_PAGAMENTOS_TITULOS_APAGAR.DT_PAGAMENTO         BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str15 = "(SRE_FINANCEIRO_CHEQUES_RECEBIDOS_MOVIMENTACAO_SAIDA.DT_LANCAMENTO      BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str16 = "(SRE_FINANCEIRO_CHEQUES_EMITIDOS_MOVIMENTACAO_SAIDA.DT_LANCAMENTO       BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str27 = "(SRE_FINANCEIRO_PAGAMENTOS_TITULOS_APAGAR.DT_PAGAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            str28 = "(SRE_FINANCEIRO_PAGAMENTOS_TITULOS_APAGAR.DT_PAGAMENTO   BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            ' A blank branch box selects every branch of the company listed in
            ' TBL_EMPRESAS_FILIAIS; otherwise only the typed branch is used.
            If Trim(txt_Filial.Text) = "" Then

                Dim rs_Filiais As New ADODB.Recordset
                With rs_Filiais
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount hold the real row count, which the
                    ' branch-count test below depends on.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    'BUSCO TODAS AS FILIAIS DA EMPRESA
                    str_DsFiliais = "SELECT CD_FILIAL, DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_EMPRESA = " & CLng(Me.txt_Empresa.Text)
                    ' Abrir_RecordSet is given the recordset and the query; the code below reads
                    ' RecordCount and Fields from it straight after.
                    Call Abrir_RecordSet(rs_Filiais, str_DsFiliais)

                    str_DsFiliais = String.Empty

                    ' With more than one branch the codes are joined with ';'; with a single
                    ' branch, the current row's code is taken directly without looping.
                    If .RecordCount > 1 Then

                        str_Filiais = ""
                        ' Appends each branch code followed by ';', so branches 1, 2 and 3 give
                        ' '1;2;3;'.
                        While Not (.EOF)

                            'busco a filial
                            str_Filiais = str_Filiais & .Fields("CD_FILIAL").Value & ";"
                            .MoveNext()

                        End While

                        ' Drops the trailing ';', so '1;2;3;' becomes '1;2;3'; without this the
                        ' Replace below would leave a dangling OR with no value.
                        str_Filiais = Mid(str_Filiais, 1, Len(str_Filiais) - 1)

                    Else

                        'busco a filial
                        str_Filiais = .Fields("CD_FILIAL").Value

                    End If

                    ' The branch list is already copied into str_Filiais, so the recordset is
                    ' closed before the fragments are built.
                    .Close()
                    rs_Filiais = Nothing

                    'preparo os itens a serem processados
                    str_Filiais = Strings.Replace(str_Filiais, ";", " OR CD_FILIAL_CONTA_CORRENTE = ") & ")"

                    ' After the Replace, '1;2;3' has become '1 OR CD_FILIAL_CONTA_CORRENTE = 2 OR
                    ' CD_FILIAL_CONTA_CORRENTE = 3)'. Each append therefore yields AND
                    ' (CD_FILIAL_CONTA_CORRENTE = 1 OR ... = 3) with balanced brackets, and a
                    ' single branch 5 becomes AND (CD_FILIAL_CONTA_CORRENTE = 5).
                    str10 = str10 & "                                     AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str11 = str11 & "                                     AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str12 = str12 & "                                   AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str13 = str13 & "                         AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str14 = str14 & "                 AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str2 = str2 & "                                     AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str3 = str3 & "                                 AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str4 = str4 & "                                     AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str5 = str5 & "                                   AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str6 = str6 & "                         AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str7 = str7 & "                 AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str8 = str8 & "                                   AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str15 = str15 & "                                   AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str9 = str9 & "                                   AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str16 = str16 & "                                   AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    ' str25 to str28 get the same branch condition; only the spacing differs.
                    str25 = str25 & " AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str26 = str26 & "     AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str27 = str27 & " AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais
                    str28 = str28 & "   AND (CD_FILIAL_CONTA_CORRENTE = " & str_Filiais

                End With

            Else

                ' CLng turns the typed branch into a number before it enters the SQL, so
                ' non-numeric text throws and ends the run in the Catch. The closing bracket is
                ' added here because no Replace step supplies it on this path.
                str10 = str10 & "                                       AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str11 = str11 & "                                       AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str12 = str12 & "                                     AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str13 = str13 & "                           AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str14 = str14 & "                   AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str2 = str2 & "                                       AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str3 = str3 & "                                   AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str4 = str4 & "                                       AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str5 = str5 & "                                     AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str6 = str6 & "                           AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str7 = str7 & "                   AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str8 = str8 & "                                     AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str15 = str15 & "                                     AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str9 = str9 & "                                     AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str16 = str16 & "                                     AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str25 = str25 & "   AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str26 = str26 & "       AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str27 = str27 & "   AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"
                str28 = str28 & "     AND (CD_FILIAL_CONTA_CORRENTE = " & CLng(txt_Filial.Text) & ")"

            End If

            ' The company condition is appended after the branch condition on both paths, so each
            ' fragment ends as date AND branch AND company.
            str2 = str2 & "                                     AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str3 = str3 & "                                 AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str4 = str4 & "                                     AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str5 = str5 & "                                   AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str6 = str6 & "                         AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str7 = str7 & "                 AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str10 = str10 & "                                     AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str11 = str11 & "                                     AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str12 = str12 & "                                   AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str13 = str13 & "                         AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str14 = str14 & "                 AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str8 = str8 & "                                   AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str15 = str15 & "                                   AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str9 = str9 & "                                   AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str16 = str16 & "                                   AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str25 = str25 & " AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str26 = str26 & "     AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str27 = str27 & " AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            str28 = str28 & "   AND (CD_EMPRESA_CONTA_CORRENTE = " & CLng(txt_Empresa.Text) & ")"
            '*******************************************************************************************
            ' LIMPA TABELAS TEMPORÁRIAS
            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()
            ' This user's staged rows are cleared after the fragments are ready and before any
            ' insert, so the statement is built only from this run's rows.
            CnBanco.Execute("DELETE FROM DBO.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE WHERE (CD_USUARIO = " & Codigo_Usuario & ")")


            '*******************************************************************************************
            ' ABRE RECEBIMENTOS
            '*******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Baixas do Contas a Receber."
            ' Each block below sets the status text, yields to the UI and runs one INSERT ...
            ' SELECT. Every statement writes Codigo_Usuario into CD_USUARIO, so the later per-user
            ' deletes, updates and reads find these rows.
            Application.DoEvents()
            ' Receipts of receivable titles enter as credits in VL_ENTRADA tagged 'CRB', with the
            ' client code stored as the entity. The file writer below computes each row's amount
            ' from VL_ENTRADA and VL_SAIDA only, so VL_JURO and VL_DESCONTO on this row do not
            ' change the printed balance.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,      CD_LANCAMENTO, DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_PAGAMENTO,   DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_ENTRADA,   VL_JURO, VL_DESCONTO, CD_MOEDA, DS_MOEDA, DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS) SELECT										   " & Codigo_Usuario & " ,	CD_LANCAMENTO, 'CRB',     CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE,  CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_RECEBIMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_PAGAMENTO, VL_JURO, VL_DESCONTO, CD_MOEDA, DS_MOEDA, DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS  FROM DBO.SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER WHERE (" & str2 & ")")

            '******************************************************************************************
            ' Juros ABRE JUROS DO RECEBIMENTOS
            '******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Baixas do Contas a Receber Juros."
            Application.DoEvents()
            ' Interest received gets its own credit row 'CRJ', with VL_JURO in VL_ENTRADA and the
            ' interest account and history; VL_JURO and VL_DESCONTO are written as 0. Only
            ' receipts with VL_JURO above 0 produce a row, so VL_PAGAMENTO 100 with VL_JURO 5
            ' yields a 'CRB' row of 100 and a 'CRJ' row of 5.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,      CD_LANCAMENTO, DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL,     CD_HISTORICO,          DT_PAGAMENTO,   DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_ENTRADA,   VL_JURO, VL_DESCONTO, CD_MOEDA, DS_MOEDA, DS_HISTORICO,          DS_ENTIDADE, DT_VENCIMENTO, DS_OBS) SELECT										   " & Codigo_Usuario & " ,	CD_LANCAMENTO, 'CRJ',     CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE,  CD_CONTA_CORRENTE, CD_CONTA_CTB_JURO_REC, CD_HISTORICO_JURO_REC, DT_RECEBIMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_JURO,      0,       0,           CD_MOEDA, DS_MOEDA, DS_HISTORICO_JURO_REC, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS FROM DBO.SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER WHERE (" & str6 & " AND (VL_JURO > 0))")

            '******************************************************************************************
            ' Desconto ABRE DESCONTOS DO RECEBIMENTOS
            '******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Baixas do Contas a Receber Descontos."
            Application.DoEvents()
            ' Discounts on receipts are the mirror case: a 'CRD' row with VL_DESCONTO in VL_SAIDA,
            ' so it lowers the balance, and only where VL_DESCONTO is above 0.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,      CD_LANCAMENTO, DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL,         CD_HISTORICO,               DT_PAGAMENTO,   DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_SAIDA,    VL_JURO, VL_DESCONTO, CD_MOEDA, DS_MOEDA, DS_HISTORICO,               DS_ENTIDADE, DT_VENCIMENTO, DS_OBS) SELECT										   " & Codigo_Usuario & " ,	CD_LANCAMENTO, 'CRD',     CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE,  CD_CONTA_CORRENTE, CD_CONTA_CTB_DESCONTO_REC, CD_HISTORICO_DESCONTOS_REC, DT_RECEBIMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_DESCONTO, 0,       0,           CD_MOEDA, DS_MOEDA, DS_HISTORICO_DESCONTOS_REC, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS FROM DBO.SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER WHERE (" & str7 & ") AND (VL_DESCONTO > 0)")


            '*******************************************************************************************
            ' ABRE TRANSFERÊNCIAS
            '******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Entradas Transferências."
            Application.DoEvents()
            ' Incoming transfers are split on CD_OPERACAO. Rows other than 7 are credits here, and
            ' the next statement books the rows equal to 7 in VL_SAIDA. Both use -1 for carteira
            ' and forma and record the other account in CD_CONTA_CORRENTE_ORIGEM and, as 'code -
            ' description' text, in DS_OBSERVACAO_ORIGEM.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,    CD_LANCAMENTO, DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA,                           CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO,                   CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_PAGAMENTO,     DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_ENTRADA,       DS_HISTORICO, DS_ENTIDADE, CD_CONTA_CORRENTE_ORIGEM, DS_OBSERVACAO_ORIGEM,                                                       DS_OBS ) SELECT										" & Codigo_Usuario & " ,  CD_LANCAMENTO, 'TRe',    -1,          'TRANFERENCIA ENTRE CONTAS CORRENTES', -1,                 'TRANFERENCIA ENTRE CONTAS CORRENTES', CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_TRANSFERENCIA, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_TRANSFERENCIA, DS_HISTORICO, DS_ENTIDADE, CD_CONTA_CORRENTE_SAIDA,  CAST(CD_CONTA_CORRENTE_SAIDA AS VARCHAR) + ' - ' + DS_CONTA_CORRENTE_SAIDA, DS_OBS FROM DBO.SRE_FINANCEIRO_RECEBIMENTOS_TRANSFERENCIAS WHERE (" & str4 & ") AND (CD_OPERACAO <> 7)")

            '******************************************************************************************
            ' ABRE TRANSFERÊNCIAS DE CRÉDITO
            '******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Entradas Transferências - Transferências de Crédito."
            Application.DoEvents()
            ' Same source and same 'TRe' tag as the statement above, but the amount goes to
            ' VL_SAIDA. Between the = 7 and <> 7 conditions, every row whose CD_OPERACAO is not
            ' NULL is copied exactly once.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,    CD_LANCAMENTO, DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA,                           CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO,                   CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_PAGAMENTO,     DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_SAIDA,       DS_HISTORICO, DS_ENTIDADE, CD_CONTA_CORRENTE_ORIGEM, DS_OBSERVACAO_ORIGEM,                                                          DS_OBS) SELECT										" & Codigo_Usuario & " ,  CD_LANCAMENTO, 'TRe',    -1,          'TRANFERENCIA ENTRE CONTAS CORRENTES', -1,                 'TRANFERENCIA ENTRE CONTAS CORRENTES', CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_TRANSFERENCIA, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_TRANSFERENCIA, DS_HISTORICO, DS_ENTIDADE, CD_CONTA_CORRENTE_SAIDA,  CAST(CD_CONTA_CORRENTE_SAIDA AS VARCHAR) + ' - ' + DS_CONTA_CORRENTE_SAIDA,  DS_OBS FROM DBO.SRE_FINANCEIRO_RECEBIMENTOS_TRANSFERENCIAS WHERE (" & str4 & ") AND (CD_OPERACAO = 7)")

            '*******************************************************************************************
            ' ABRE LANCAMENTOS DIARIOS
            '*******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Entradas Lancamentos Diarios."
            Application.DoEvents()
            ' Incoming daily entries are credits tagged 'LDe' with 0 as carteira and forma.
            ' DT_RECEBIMENTO fills DT_PAGAMENTO, the one date column the file is sorted and
            ' grouped on.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,       CD_LANCAMENTO, DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA,         CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO,  CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_PAGAMENTO,   DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_ENTRADA,   DS_HISTORICO, DS_ENTIDADE, DS_OBS) SELECT											" & Codigo_Usuario & " , CD_LANCAMENTO, 'LDe',     0,          'LANCAMENTO DIARIOS', 0,                 'LANCAMENTO DIARIOS', CD_EMPRESA, CD_FILIAL, CD_CLIENTE,  CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_RECEBIMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_PAGAMENTO, DS_HISTORICO, DS_ENTIDADE, DS_OBS FROM DBO.SRE_FINANCEIRO_RECEBIMENTOS_LANCAMENTOS_DIARIOS WHERE (" & str5 & ")")

            '******************************************************************************************
            'Saída Outros Acréscimos
            '******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Baixas do Contas a Receber Outros Acréscimos."
            Application.DoEvents()
            ' Other additions on receipts ('CROA') are credits of VL_OUTROS_ACRESCIMOS_CR booked
            ' to their own accounting account, only when that amount is above 0.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,      CD_LANCAMENTO, DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL,                      CD_HISTORICO, DT_PAGAMENTO,   DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_ENTRADA,             VL_JURO, VL_DESCONTO, CD_MOEDA, DS_MOEDA, DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS) SELECT										   " & Codigo_Usuario & " ,	CD_LANCAMENTO, 'CROA',    CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE,  CD_CONTA_CORRENTE, CD_CONTA_CONTABIL_OUTROS_ACRESCIMOS_CR, CD_HISTORICO, DT_RECEBIMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_OUTROS_ACRESCIMOS_CR,      0,       0,     CD_MOEDA, DS_MOEDA, DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS FROM DBO.SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER WHERE (" & str25 & " AND (VL_OUTROS_ACRESCIMOS_CR > 0))")

            '******************************************************************************************
            'Saída Outras Deduções
            '******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Baixas do Contas a Receber Outras Deduções."
            Application.DoEvents()
            ' Other deductions on receipts ('CROD') are debits of VL_OUTRAS_DEDUCOES_CR, only when
            ' that amount is above 0.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,      CD_LANCAMENTO, DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL,                    CD_HISTORICO, DT_PAGAMENTO,   DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_SAIDA,        VL_JURO, VL_DESCONTO, CD_MOEDA, DS_MOEDA, DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS) SELECT										   " & Codigo_Usuario & " ,	CD_LANCAMENTO, 'CROD',    CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE,  CD_CONTA_CORRENTE, CD_CONTA_CONTABIL_OUTRAS_DEDUCOES_CR, CD_HISTORICO, DT_RECEBIMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_OUTRAS_DEDUCOES_CR, 0,           0, CD_MOEDA, DS_MOEDA, DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS FROM DBO.SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER WHERE (" & str26 & ") AND (VL_OUTRAS_DEDUCOES_CR > 0)")

            '*******************************************************************************************
            ' ABRE CHEQUES RECEBIDOS - ENTRADAS
            '*******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Cheques Recebidos - Entrada."
            Application.DoEvents()
            ' Received cheques moved in are credits 'CHQe' of VL_CHEQUE dated by DT_LANCAMENTO.
            ' DS_OBS fills both DS_REFERENTE and DS_OBS, and NR_CHEQUE is not in the column list.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,       CD_LANCAMENTO,  DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA,      CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, DT_PAGAMENTO,  DS_REFERENTE, NR_DOCUMENTO, NR_PARCELA, NR_PARCELAS, VL_ENTRADA, CD_HISTORICO, DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, CD_CONTA_CORRENTE_ORIGEM, DS_OBSERVACAO_ORIGEM,                                                       DS_OBS) SELECT											" & Codigo_Usuario & " , CD_LANCAMENTO, 'CHQe',     0,          'CHEQUE RECEBIDO', 0,                 'CHEQUE RECEBIDO',   CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, DT_LANCAMENTO, DS_OBS,       NR_DOCUMENTO, NR_PARCELA, NR_PARCELAS, VL_CHEQUE,  CD_HISTORICO, DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, CD_CONTA_CORRENTE_SAIDA,  CAST(CD_CONTA_CORRENTE_SAIDA AS VARCHAR) + ' - ' + DS_CONTA_CORRENTE_SAIDA, DS_OBS FROM DBO.SRE_FINANCEIRO_CHEQUES_RECEBIDOS_MOVIMENTACAO_ENTRADA WHERE (" & str8 & ")")


            '******************************************************************************************
            ' ABRE BAIXAS DO CONTAS A PAGAR
            '******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Saídas Contas a Pagar."
            Application.DoEvents()
            ' Payments of payable titles are debits 'CPB' of VL_PAGAMENTO, with the supplier code
            ' stored as the entity.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,   CD_LANCAMENTO, DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE,    CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_PAGAMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_SAIDA,     DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS) SELECT									    " & Codigo_Usuario & ",	 CD_LANCAMENTO, 'CPB',     CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR,  CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_PAGAMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_PAGAMENTO, DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS FROM DBO.SRE_FINANCEIRO_PAGAMENTOS_TITULOS_APAGAR WHERE (" & str10 & ")")

            '******************************************************************************************
            ' ABRE Juros DO CONTAS A PAGAR
            '******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Saídas Contas a Pagar Juro"
            Application.DoEvents()
            ' Interest paid ('CPJ') is a further debit of VL_JURO on the paid-interest account,
            ' only when above 0. A payment of 200 with interest 10 thus lowers the balance by 210
            ' across its 'CPB' and 'CPJ' rows.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,   CD_LANCAMENTO, DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE,    CD_CONTA_CORRENTE, CD_CONTA_CONTABIL,     CD_HISTORICO,           DT_PAGAMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_SAIDA,    DS_HISTORICO,           DS_ENTIDADE, DT_VENCIMENTO, DS_OBS) SELECT									    " & Codigo_Usuario & ",	 CD_LANCAMENTO, 'CPJ',     CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR,  CD_CONTA_CORRENTE, CD_CONTA_CTB_JURO_PAG, CD_HISTORICO_JURO_PAGO, DT_PAGAMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_JURO,     DS_HISTORICO_JURO_PAGO, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS FROM DBO.SRE_FINANCEIRO_PAGAMENTOS_TITULOS_APAGAR WHERE (" & str13 & " AND (VL_JURO > 0))")

            '******************************************************************************************
            ' ABRE Desconto DO CONTAS A PAGAR
            '******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Saídas Contas a Pagar Descontos"
            Application.DoEvents()
            ' Discounts obtained on payments ('CPD') are credits of VL_DESCONTO, the reverse of
            ' the receivable discount rows.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,   CD_LANCAMENTO, DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE,    CD_CONTA_CORRENTE, CD_CONTA_CONTABIL,         CD_HISTORICO,                DT_PAGAMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_ENTRADA,  DS_HISTORICO,                DS_ENTIDADE, DT_VENCIMENTO, DS_OBS) SELECT									    " & Codigo_Usuario & ",	 CD_LANCAMENTO, 'CPD',     CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR,  CD_CONTA_CORRENTE, CD_CONTA_CTB_DESCONTO_PAG, CD_HISTORICO_DESCONTOS_PAGO, DT_PAGAMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_DESCONTO, DS_HISTORICO_DESCONTOS_PAGO, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS FROM DBO.SRE_FINANCEIRO_PAGAMENTOS_TITULOS_APAGAR WHERE (" & str14 & " AND (VL_DESCONTO > 0))")

            '*******************************************************************************************
            ' ABRE TRANSFERÊNCIAS
            '*******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Saídas Transferências."
            Application.DoEvents()
            ' Outgoing transfers mirror the incoming pair: CD_OPERACAO other than 7 is a debit
            ' here, and 7 is a credit in the next statement. Both are tagged 'TRs', with the
            ' receiving account recorded as origin.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,  CD_LANCAMENTO, DS_ORIGEM,  CD_CARTEIRA, DS_CARTEIRA,                           CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO,                   CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_PAGAMENTO,     DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_SAIDA,         DS_HISTORICO, DS_ENTIDADE, CD_CONTA_CORRENTE_ORIGEM,  DS_OBSERVACAO_ORIGEM,                                                           DS_OBS) SELECT					                    " & Codigo_Usuario & ", CD_LANCAMENTO, 'TRs',     -1,          'TRANFERENCIA ENTRE CONTAS CORRENTES', -1,                 'TRANFERENCIA ENTRE CONTAS CORRENTES', CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_TRANSFERENCIA, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_TRANSFERENCIA, DS_HISTORICO, DS_ENTIDADE, CD_CONTA_CORRENTE_ENTRADA, CAST(CD_CONTA_CORRENTE_ENTRADA AS VARCHAR) + ' - ' + DS_CONTA_CORRENTE_ENTRADA, DS_OBS FROM DBO.SRE_FINANCEIRO_PAGAMENTOS_TRANSFERENCIAS WHERE (" & str11 & ") AND (CD_OPERACAO <> 7)")

            '*******************************************************************************************
            ' ABRE TRANSFERÊNCIAS DE CRÉDITO
            '*******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Saídas Transferências. - Transferências de Crédito"
            Application.DoEvents()
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,  CD_LANCAMENTO, DS_ORIGEM,  CD_CARTEIRA, DS_CARTEIRA,                           CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO,                   CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_PAGAMENTO,     DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_ENTRADA,         DS_HISTORICO, DS_ENTIDADE, CD_CONTA_CORRENTE_ORIGEM,  DS_OBSERVACAO_ORIGEM,                                                         DS_OBS) SELECT					                    " & Codigo_Usuario & ", CD_LANCAMENTO, 'TRs',     -1,          'TRANFERENCIA ENTRE CONTAS CORRENTES', -1,                 'TRANFERENCIA ENTRE CONTAS CORRENTES', CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_TRANSFERENCIA, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_TRANSFERENCIA, DS_HISTORICO, DS_ENTIDADE, CD_CONTA_CORRENTE_ENTRADA, CAST(CD_CONTA_CORRENTE_ENTRADA AS VARCHAR) + ' - ' + DS_CONTA_CORRENTE_ENTRADA, DS_OBS FROM DBO.SRE_FINANCEIRO_PAGAMENTOS_TRANSFERENCIAS WHERE (" & str11 & ") AND (CD_OPERACAO = 7)")

            '*******************************************************************************************
            ' ABRE Lancamentos DIARIOS
            '*******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Saídas Lancamentos Diarios."
            Application.DoEvents()
            ' Outgoing daily entries are debits 'LDs', with the supplier code as the entity.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,   CD_LANCAMENTO, DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA,         CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO,  CD_EMPRESA, CD_FILIAL, CD_ENTIDADE,    CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_PAGAMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_SAIDA,     DS_HISTORICO, DS_ENTIDADE, DS_OBS) SELECT								        " & Codigo_Usuario & " , CD_LANCAMENTO, 'LDs',     0,          'LANCAMENTO DIARIOS', 0,                 'LANCAMENTO DIARIOS', CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR,  CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, CD_HISTORICO, DT_PAGAMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_PAGAMENTO, DS_HISTORICO, DS_ENTIDADE, DS_OBS FROM DBO.SRE_FINANCEIRO_PAGAMENTOS_LANCAMENTOS_DIARIOS  WHERE (" & str12 & ")")

            '******************************************************************************************
            ' Contas A Pagar Outros Acréscimos
            '******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Saídas Contas a Pagar Outros Acréscimos"
            Application.DoEvents()
            ' Other additions on payments ('CPOA') are debits, and other deductions ('CPOD') in
            ' the next statement are credits; each is copied only when its amount is above 0.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,   CD_LANCAMENTO, DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE,    CD_CONTA_CORRENTE, CD_CONTA_CONTABIL,                      CD_HISTORICO, DT_PAGAMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_SAIDA,                DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS) SELECT									    " & Codigo_Usuario & ",	 CD_LANCAMENTO, 'CPOA',    CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR,  CD_CONTA_CORRENTE, CD_CONTA_CONTABIL_OUTROS_ACRESCIMOS_CP, CD_HISTORICO, DT_PAGAMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_OUTROS_ACRESCIMOS_CP, DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS FROM DBO.SRE_FINANCEIRO_PAGAMENTOS_TITULOS_APAGAR WHERE (" & str27 & " AND (VL_OUTROS_ACRESCIMOS_CP > 0))")

            '******************************************************************************************
            ' Contas A Pagar Outras Deduções
            '******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Saídas Contas a Pagar Outras Deduções"
            Application.DoEvents()
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,   CD_LANCAMENTO, DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE,    CD_CONTA_CORRENTE, CD_CONTA_CONTABIL,                    CD_HISTORICO, DT_PAGAMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_ENTRADA,            DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS) SELECT									    " & Codigo_Usuario & ",	 CD_LANCAMENTO, 'CPOD',    CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR,  CD_CONTA_CORRENTE, CD_CONTA_CONTABIL_OUTRAS_DEDUCOES_CP, CD_HISTORICO, DT_PAGAMENTO, DS_REFERENTE, NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, VL_OUTRAS_DEDUCOES_CP, DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, DS_OBS FROM DBO.SRE_FINANCEIRO_PAGAMENTOS_TITULOS_APAGAR WHERE (" & str28 & " AND (VL_OUTRAS_DEDUCOES_CP > 0))")

            '*******************************************************************************************
            ' ABRE CHEQUES RECEBIDOS - SAÍDA
            '*******************************************************************************************
            frm_Principal.st_Status.Text = "Aguarde... Gerando Cheques Recebidos - Saída."
            Application.DoEvents()
            ' Received cheques moved out are debits 'CHQs', carrying the destination account as
            ' origin data.
            CnBanco.Execute("INSERT INTO dbo.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE(CD_USUARIO,       CD_LANCAMENTO,  DS_ORIGEM, CD_CARTEIRA, DS_CARTEIRA,      CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, DT_PAGAMENTO,  DS_REFERENTE, NR_DOCUMENTO, NR_PARCELA, NR_PARCELAS, VL_SAIDA,  CD_HISTORICO, DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, CD_CONTA_CORRENTE_ORIGEM,  DS_OBSERVACAO_ORIGEM,                                                           DS_OBS) SELECT											" & Codigo_Usuario & " , CD_LANCAMENTO, 'CHQs',     0,          'CHEQUE RECEBIDO', 0,                 'CHEQUE RECEBIDO',   CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_CONTA_CORRENTE, CD_CONTA_CONTABIL, DT_LANCAMENTO, DS_OBS,       NR_DOCUMENTO, NR_PARCELA, NR_PARCELAS, VL_CHEQUE, CD_HISTORICO, DS_HISTORICO, DS_ENTIDADE, DT_VENCIMENTO, CD_CONTA_CORRENTE_ENTRADA, CAST(CD_CONTA_CORRENTE_ENTRADA AS VARCHAR) + ' - ' + DS_CONTA_CORRENTE_ENTRADA, DS_OBS FROM DBO.SRE_FINANCEIRO_CHEQUES_RECEBIDOS_MOVIMENTACAO_SAIDA WHERE (" & str15 & ")")

            'recalculo os saldos do extrato
            frm_Principal.st_Status.Text = "Aguarde... Calculando Saldos Extrato."
            Application.DoEvents()
            ' This procedure runs here after all inserts and again after
            ' SP_CALCULA_SALDO_CONTA_CORRENTE below, so whatever it writes is recomputed on the
            ' final staged data.
            CnBanco.Execute("EXEC SP_SALDO_EXTRATO_CONTA_CORRENTE " & Codigo_Usuario)

            'Verificação para continuar a geração do arquivo,
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existem Dados."
            Application.DoEvents()
            ' With no staged row for this user, the run stops here with no message and no file.
            ' Exit Sub inside the Try skips the Loading_Fim call at the end, so it is made here.
            If (Busca_RecordCount("TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE", "CD_USUARIO = " & Codigo_Usuario) = False) Then

                Call Loading_Fim()
                Exit Sub

            End If

            frm_Principal.st_Status.Text = "Aguarde... Montando Histórico Contábil."
            Application.DoEvents()
            ' Rows without a history code take DS_REFERENTE as their whole history text. For coded
            ' rows, the statements that follow append the reference, document number, cheque
            ' number, parcel and entity in that order, each only when the matching X_ flag of
            ' TBL_CONTABIL_HISTORICO is 1.
            CnBanco.Execute("UPDATE DBO.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE SET DS_HISTORICO = DS_REFERENTE WHERE (CD_USUARIO = " & Codigo_Usuario & ") AND (CD_HISTORICO IS NULL)")
            ' The correlated subquery finds the flag through the row's own CD_HISTORICO; the
            ' reference is appended only when DS_REFERENTE exists.
            CnBanco.Execute("UPDATE DBO.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE SET DS_HISTORICO = DS_HISTORICO + ' ' + DS_REFERENTE                                                              WHERE (CD_USUARIO = " & Codigo_Usuario & ") AND (CD_HISTORICO IS NOT NULL) AND (DS_REFERENTE IS NOT NULL) AND ((SELECT X_COMPLEMENTO  FROM DBO.TBL_CONTABIL_HISTORICO WHERE (CD_HISTORICO = DBO.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE.CD_HISTORICO)) = 1)")
            ' CONVERT to CHAR(9) pads the number with trailing spaces, so document 123 adds '123'
            ' plus six spaces, and any later piece follows that padding.
            CnBanco.Execute("UPDATE DBO.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE SET DS_HISTORICO = DS_HISTORICO + ' ' + CONVERT(CHAR(9), NR_DOCUMENTO)                                            WHERE (CD_USUARIO = " & Codigo_Usuario & ") AND (CD_HISTORICO IS NOT NULL) AND (NR_DOCUMENTO IS NOT NULL) AND ((SELECT X_DOCUMENTO    FROM DBO.TBL_CONTABIL_HISTORICO WHERE (CD_HISTORICO = DBO.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE.CD_HISTORICO)) = 1)")
            ' Cheque numbers get the same CHAR(9) padding and depend on the X_CHEQUE flag.
            CnBanco.Execute("UPDATE DBO.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE SET DS_HISTORICO = DS_HISTORICO + ' ' + CONVERT(CHAR(9), NR_CHEQUE)                                               WHERE (CD_USUARIO = " & Codigo_Usuario & ") AND (CD_HISTORICO IS NOT NULL) AND (NR_CHEQUE    IS NOT NULL) AND ((SELECT X_CHEQUE       FROM DBO.TBL_CONTABIL_HISTORICO WHERE (CD_HISTORICO = DBO.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE.CD_HISTORICO)) = 1)")
            ' Each parcel part is converted to CHAR(2), so parcel 2 of 12 appends ' PARC. 2 /12'.
            ' This step also requires NR_DOCUMENTO to be present, not only the parcel numbers.
            CnBanco.Execute("UPDATE DBO.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE SET DS_HISTORICO = DS_HISTORICO + ' PARC. ' + CONVERT(CHAR(2), NR_PARCELA) + '/' + CONVERT(CHAR(2), NR_PARCELAS)  WHERE (CD_USUARIO = " & Codigo_Usuario & ") AND (CD_HISTORICO IS NOT NULL) AND (NR_DOCUMENTO IS NOT NULL) AND (NR_PARCELA IS NOT NULL) AND (NR_PARCELAS IS NOT NULL) AND ((SELECT X_PARCELA      FROM DBO.TBL_CONTABIL_HISTORICO WHERE (CD_HISTORICO = DBO.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE.CD_HISTORICO)) = 1)")
            ' The entity name is appended to every coded row whose history has X_ENTIDADE set to
            ' 1.
            CnBanco.Execute("UPDATE DBO.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE SET DS_HISTORICO = DS_HISTORICO + ' ' + DS_ENTIDADE                                                               WHERE (CD_USUARIO = " & Codigo_Usuario & ") AND (CD_HISTORICO IS NOT NULL)                                AND ((SELECT X_ENTIDADE     FROM DBO.TBL_CONTABIL_HISTORICO WHERE (CD_HISTORICO = DBO.TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE.CD_HISTORICO)) = 1)")

            '*******************************************************************************************
            ' CALCULO OS SALDOS PARA AS CONTAS CORRENTES NA TABELA TEMPORARIA
            '*******************************************************************************************
            str_SQL = "EXEC SP_CALCULA_SALDO_CONTA_CORRENTE " & Codigo_Usuario & ", '" & Format(Convert.ToDateTime(Me.txt_DtInicial.Text), "yyyyMMdd") & "', 1 , 0 , 0 "
            ' The start date goes to the procedure as yyyyMMdd text after the user code; the three
            ' remaining arguments are fixed values.
            CnBanco.Execute(str_SQL)

            '*******************************************************************************************
            ' RECALCULA SALDOS DO EXETRATO
            '*******************************************************************************************
            CnBanco.Execute("EXEC SP_SALDO_EXTRATO_CONTA_CORRENTE " & Codigo_Usuario)

            ' The text returned by Busca_DataHora_Servidor stamps the file name, so repeated runs
            ' over the same range produce distinct files.
            st_Data_Hora_Inicio_Geracao_Arquivo = Busca_DataHora_Servidor(1)
            ' Slashes become underscores because '/' cannot appear in a Windows file name.
            st_Data_Hora_Inicio_Geracao_Arquivo = Strings.Replace(st_Data_Hora_Inicio_Geracao_Arquivo, "/", "_")

            ' The path joins Ds_Caminho_Padrao, the range values Dt_Inicial and Dt_Final, and the
            ' stamp. Ds_Nome_Arquivo keeps it for the log written after the run.
            Ds_Nome_Arquivo = Ds_Caminho_Padrao & "Extrato_Conta_Corrente__" & Dt_Inicial & "--" & Dt_Final & "___" & st_Data_Hora_Inicio_Geracao_Arquivo & ".txt"

            'elimina arquivo se o mesmo já existir
            If System.IO.File.Exists(Ds_Nome_Arquivo) Then
                ' An existing file with the same name is removed so the output starts empty.
                System.IO.File.Delete(Ds_Nome_Arquivo)
            End If

            'crio aquivo texto
            Pasta = System.IO.File.CreateText(Ds_Nome_Arquivo)

            'resumo um novo recordset para consultar os dados
            rs = New ADODB.Recordset
            ' Both recordsets share the connection and use client-side cursors so that RecordCount
            ' is available before the loops read them.
            rs.ActiveConnection = CnBanco
            rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            mySQL = New ADODB.Recordset
            mySQL.ActiveConnection = CnBanco
            mySQL.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            With rs
                ' Returns one row per account code and description pair, ordered by code; each row
                ' produces that account's block in the file.
                str_SQL = "SELECT DS_CONTA_CORRENTE, CD_CONTA_CORRENTE " &
                          " FROM  SRE_TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE " &
                          " GROUP BY CD_CONTA_CORRENTE, DS_CONTA_CORRENTE " &
                          "ORDER BY CD_CONTA_CORRENTE "

                ' The dynamic cursor requested here is combined with the client-side location set
                ' above, where ADO supplies a static cursor, so RecordCount is a true count.
                .Open(str_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                'caso tenha dados gero o cabeçalho do arquivo com o nome das colunas
                If .RecordCount > 0 Then


                    'atualio a progress bar com a quantidade de registros retornados
                    Progress_Bar.Maximum = .RecordCount

                    ' The header describes once per file the field layout of each record type: 1
                    ' account, 2 balance at start of day, 3 movement, 4 day total, 5 balance at
                    ' end of day, 9 closing balance of the account.
                    str_Campos = "|0|1|NUMERO_CONTA_CORRENTE|DESCRICAO_CONTA_CORRENTE|"
                    str_Campos = str_Campos & vbCrLf & "|0|2|SALDO_INICIAL_DO_DIA|"
                    str_Campos = str_Campos & vbCrLf & "|0|3|CODIGO_FILIAL|CODIGO_CONTA_CONTABIL|ORIGEM|CD_LANCAMENTO|DATA_MOVIMENTO|HISTORICO_CONTABIL|"
                    str_Campos = str_Campos & vbCrLf & "|0|4|MOVIMENTO_DO_DIA|"
                    str_Campos = str_Campos & vbCrLf & "|0|5|SALDO_TOTAL_NO_FIM_DO_DIA|"
                    str_Campos = str_Campos & vbCrLf & "|0|9|SALDO_FINAL_CONTA_CORRENTE|"

                    ' WriteLine ends the header with a line break, so the first record 1 starts on
                    ' its own line.
                    Pasta.WriteLine(str_Campos)

                Else

                    ' With no accounts the recordset is closed and the user is told the period has
                    ' no data; the run ends here.
                    .Close()

                    Call Loading_Fim()

                    'informo o usuario
                    MsgBox("Não Foram Encontrados Dados no Período Informado.", MsgBoxStyle.Information, "Mivorio Empresarial")
                    Exit Sub

                End If

                .MoveFirst()

                ' Each pass writes one account's block: record 1, then for each day a record 2, a
                ' record 3 per row, and records 4 and 5, with record 9 at the end.
                While Not (.EOF)

                    'exibe barra de progresso
                    Progress_Bar.Value += 1

                    ' Reset for each account so that the first day of every account reads its own
                    ' VL_SALDO_INICIAL.
                    int_Contador = 0

                    '*********************************************************
                    'CARREGO RECORDSET DO MOVIMENTO
                    With mySQL
                        ' Rows of one account for this user in date order. The day grouping below
                        ' relies on this order, since rows of one day must be adjacent.
                        str_SQL = "SELECT * FROM SRE_TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_CONTA_CORRENTE = " & rs.Fields("CD_CONTA_CORRENTE").Value & " ORDER BY DT_PAGAMENTO ASC "
                        .Open(str_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                        ' An account with no rows for this user writes nothing, not even its
                        ' record 1.
                        If .RecordCount > 0 Then


                            ' Record 1 carries the account code and description; unlike the other
                            ' records it has no trailing pipe.
                            str_Linha = "|1|" & rs.Fields("CD_CONTA_CORRENTE").Value & "|" & rs.Fields("DS_CONTA_CORRENTE").Value & ""

                            Pasta.WriteLine(str_Linha)

                            .MoveFirst()

                            ' Day loop: each pass writes one day. The inner loop consumes all rows
                            ' of that day and leaves the cursor on the next day's first row or at
                            ' EOF.
                            While Not (.EOF)

                                ' Only the account's first day takes VL_SALDO_INICIAL from its
                                ' first row. Later days start from the running total, so a day's
                                ' record 2 always equals the previous day's record 5.
                                If int_Contador = 0 Then

                                    dbl_Saldo_Total = CDec(.Fields("VL_SALDO_INICIAL").Value)
                                    str_Linha = "|2|" & CStr(dbl_Saldo_Total) & "|"

                                Else

                                    str_Linha = "|2|" & CStr(dbl_Saldo_Total) & "|"

                                End If

                                ' Record 2 is written before the day's movements and holds the
                                ' balance at the start of that day.
                                Pasta.WriteLine(str_Linha)

                                ' The day sum restarts so that each record 4 covers that day
                                ' alone.
                                dbl_Saldo_Dia = 0

                                ' Rows are grouped by the first ten characters of the DT_PAGAMENTO
                                ' text, so rows of the same day at different times fall into one
                                ' block when that text begins with the date.
                                str_Dia = .Fields("DT_PAGAMENTO").Value.ToString
                                'verifico se o proximo registro entra, alegendo que o principal deu EOF
                                While .Fields("DT_PAGAMENTO").Value.ToString.Substring(0, 10) = str_Dia.Substring(0, 10)

                                    dbl_Operacao = 0

                                    'movimento padrao serão sempre ENTRADAS - SAIDAS
                                    str_Linha = "|3|"
                                    ' Record 3 holds branch, accounting account, origin tag, entry
                                    ' code, date and history, each followed by a pipe, and then
                                    ' the signed amount.
                                    str_Linha = str_Linha & .Fields("CD_FILIAL").Value
                                    str_Linha = str_Linha & "|"
                                    str_Linha = str_Linha & .Fields("CD_CONTA_CONTABIL").Value
                                    str_Linha = str_Linha & "|"
                                    str_Linha = str_Linha & .Fields("DS_ORIGEM").Value
                                    str_Linha = str_Linha & "|"
                                    str_Linha = str_Linha & .Fields("CD_LANCAMENTO").Value
                                    str_Linha = str_Linha & "|"
                                    str_Linha = str_Linha & .Fields("DT_PAGAMENTO").Value
                                    str_Linha = str_Linha & "|"
                                    str_Linha = str_Linha & .Fields("DS_HISTORICO").Value
                                    str_Linha = str_Linha & "|"

                                    'somo o saldo do dia
                                    dbl_Operacao = CDec(.Fields("VL_ENTRADA").Value - .Fields("VL_SAIDA").Value)
                                    ' The amount is VL_ENTRADA minus VL_SAIDA, so a 'CRB' row of
                                    ' 50 prints 50 and a 'CPB' row of 20 prints -20.
                                    str_Linha = str_Linha & dbl_Operacao

                                    'somo o saldo geral
                                    If dbl_Operacao > 0 Then

                                        ' A positive amount gets '|+|' and a negative one '|-|'; a
                                        ' zero amount gets no marker, so that line ends right
                                        ' after the number.
                                        str_Linha = str_Linha & "|+|"

                                    ElseIf dbl_Operacao < 0 Then

                                        str_Linha = str_Linha & "|-|"

                                    End If

                                    'seto saldo final do dia
                                    dbl_Saldo_Dia = dbl_Saldo_Dia + dbl_Operacao

                                    Pasta.WriteLine(str_Linha)

                                    str_Linha = String.Empty

                                    ' Refreshed from the current row; because the loop stays
                                    ' within one day, its first ten characters do not change.
                                    str_Dia = .Fields("DT_PAGAMENTO").Value

                                    'se o proximo registro alterou o dia ele já não executa o movenext no principal
                                    .MoveNext()

                                    ' ADO raises an error when Fields is read at EOF, so the loop
                                    ' must leave here before its condition reads DT_PAGAMENTO
                                    ' again; the day loop then sees EOF and the account ends.
                                    If .EOF Then Exit While

                                End While

                                'seto saldo ao final do dia
                                dbl_Saldo_Total = dbl_Saldo_Total + dbl_Saldo_Dia

                                'inicia movimentacao do dia
                                str_Linha = "|4|" & CStr(dbl_Saldo_Dia) & "|"

                                'seto saldo final do dia
                                str_Linha = str_Linha & "|5|" & CStr(dbl_Saldo_Total) & "|"

                                ' Records 4 and 5 share one line. For example, with an opening
                                ' balance of 100 and a day of +50 and -20, the day sum is 30 and
                                ' the line is '|4|30||5|130|'; the next day's record 2 then shows
                                ' 130.
                                Pasta.WriteLine(str_Linha)

                                ' Marks the first day as done, so later days keep the running
                                ' total instead of rereading the opening balance.
                                int_Contador = int_Contador + 1

                            End While

                            ' Record 9 holds the balance after the last day, the same value as
                            ' that day's record 5, with no trailing pipe.
                            str_Linha = "|9|" & CStr(dbl_Saldo_Total)
                            Pasta.WriteLine(str_Linha)

                        End If

                    End With

                    'LIMPO OBJETO
                    mySQL.Close()

                    ' Moves to the next account; mySQL was closed just above, so it can be
                    ' reopened for that account.
                    .MoveNext()


                End While

            End With

            ' The end time is taken after the whole file has been written and before the log is
            ' built.
            Dt_Fim_Extrato = Now()
            ts = Dt_Fim_Extrato.Subtract(Dt_Inicio_Extrato)

            'fecho o recordset
            rs.Close()

            ' The success message is modal, so the log nodes are added and the file closed only
            ' after the user dismisses it.
            MsgBox("Processo Concluído Com Sucesso.", MsgBoxStyle.Information, "Mivorio Empresarial")

            '***** LOG ******
            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            ' Log entries are added as root nodes of TreeView, one per line, ending with an empty
            ' node as a separator.
            TreeView.Nodes.Add("Arquivo Gerado: " & Ds_Nome_Arquivo & "")
            ' The elapsed time runs from Dt_Inicio_Extrato, set at the start, to Dt_Fim_Extrato, and is shown with six
            ' decimal places.
            TreeView.Nodes.Add("Tempo decorrido: " & ts.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            '*******************************************************************************************
            ' FECHA PASTA TEXTO
            '*******************************************************************************************
            Pasta.Close()

        Catch ex As Exception

            ' Pasta, mySQL and rs may still be Nothing if the failure came before they were
            ' created. The State checks skip recordsets already closed, since ADO raises an error
            ' when Close is called on a closed recordset.
            If Pasta IsNot Nothing Then Pasta.Close()
            If mySQL IsNot Nothing AndAlso mySQL.State <> ADODB.ObjectStateEnum.adStateClosed Then mySQL.Close()
            If rs IsNot Nothing AndAlso rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()

            ' Clears the loading display before the error is shown to the user.
            Call Loading_Fim()

            'mensagem de erro
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try

        ' Reached after a normal finish and after a handled error; the early Exit Sub paths call
        ' Loading_Fim themselves.
        Call Loading_Fim()

    End Sub



End Class

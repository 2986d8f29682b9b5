' Builds one fixed-width text file of accounting data for the company, branch and date range typed
' on the form, in three passes over ADODB recordsets on the shared connection.
' Gerar_Arquivo_Lancamentos_CTB first checks the form fields through the shared ErrorProvider and
' only then creates the folder and a StreamWriter on a file named from the global company code. It
' then writes CTA account records, TRC third-party records and LC1 posting records. Each pass
' builds the same date, company and branch filter and picks its views from the checked items of
' ckd_Opcoes_LctoContabil, so the checklist order is part of the contract. Progress, status text
' and a TreeView summary are updated along the way, and on an error the writer and all thirteen
' recordsets are closed before the error is reported.
Imports System.IO
Imports ADODB
Imports Core = jalneMex

Partial Public Class frm_Exportar_Contabilidade_Layout_Fixo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the file in three passes: CTA account records, then TRC third-party records, then LC1
    ''' posting records for each checked option. Checklist indexes: 0 transfers, 1 daily outflows, 2
    ''' payables with settlements, interest and discounts, 3 receivables with settlements, interest,
    ''' grouped interest and discounts, 4 daily inflows, 5 cheques. The CTA and TRC passes gather
    ''' accounts and entities from the same views the LC1 pass later reads, so a new posting view
    ''' needs a branch in all three places.
    ''' </summary>
    Private Sub Gerar_Arquivo_Lancamentos_CTB()

        ' Holds the base name without the extension. It is used twice: to build the path the
        ' writer opens, and again at the end to rebuild the same path for the summary node that
        ' TreeView_DoubleClick later splits and opens with its associated program.
        Dim NomeArquivo As String

        ' The file name uses Variaveis.Codigo_Empresa, not the company typed in txt_Empresa. For
        ' example, code 7 gives CTBLCTOS0007.txt. A code longer than four digits is written in
        ' full.
        NomeArquivo = "CTBLCTOS" & Variaveis.Codigo_Empresa.ToString.PadLeft(4, "0")

        ' The path is the raw folder text with a backslash and the name appended, e.g. C:\Exp with
        ' company 7 gives C:\Exp\CTBLCTOS0007.txt. The summary node at the end rebuilds this
        ' string from the text box instead of reusing this variable.
        Dim Caminho_Arquivo = (txt_Caminho_Arquivo.Text & "\" & NomeArquivo & ".txt")

        ' Each failed check passes its control and message to Provider_Erro with the shared
        ' ErrorProvider. Nothing exits here, so all four field checks and the date-order check run
        ' before the single decision below, and several fields can be flagged in one click.
        If Not IsDate(txt_DtInicial.Text) Then Core.Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        ' IsDate accepts the text under the current culture's date formats, the same rules CDate
        ' uses later when the SQL dates are built. A value that passes here therefore converts
        ' without error in every filter below.
        If Not IsDate(txt_DtFinal.Text) Then Core.Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        ' The company code has to be numeric because txt_Empresa.Text goes unquoted into every
        ' WHERE clause and into the linked-account lookups of the LC1 pass.
        If Not IsNumeric(txt_Empresa.Text) Then Core.Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        ' The branch code is used only in the CD_FILIAL condition of each filter. Like the company
        ' code, it goes into the SQL text unquoted, so it has to be numeric.
        If Not IsNumeric(txt_Filial.Text) Then Core.Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

        ' The order check runs only when both dates parse, so an invalid date reports just its own
        ' error.
        If IsDate(txt_DtInicial.Text) And IsDate(txt_DtFinal.Text) Then
            ' Equal dates pass this check, so a single day is a valid range. The message is set on
            ' txt_DtInicial, although it is the end date being compared against the start.
            If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then Core.Procedures.Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
        End If

        ' The run stops here before the writer is created, so a rejected run does not truncate an
        ' existing export file.
        If Core.Funcoes.Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) Then
            ' Verifica_ErrorProvider returning True is taken here to mean that at least one
            ' control on the form carries an error, so the user is told to fix the fields before
            ' anything is written.
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Core.Procedures.Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
            ' This exit comes before Loading_Inicia and before any recordset or writer exists, so
            ' there is no loading state to end and nothing to close on this path.
            Exit Sub
        End If

        ' Loading_Inicia is paired with Loading_Fim, which is called both at the end of the Try
        ' block and in the Catch, so the loading state begun here is ended whether the export
        ' finishes or fails.
        Core.Procedures.Loading_Inicia()

        ' Declared as Nothing outside the Try so the Catch can test whether the writer was ever
        ' created before it closes it. An error before the StreamWriter is constructed leaves it
        ' Nothing.
        Dim file As IO.StreamWriter = Nothing
        ' All recordsets are created before the Try so the Catch can reach every one of them.
        ' Several are reused for more than one view later, so each Open is preceded by a close of
        ' any earlier result. lng_Quantidade_Lancamentos is a local Long and so starts at 0 on
        ' each call.
        Dim rst_Lancamentos_Diarios_Saidas As New Recordset,
            rst_Lancamentos_Diarios_Entradas As New Recordset,
            rst_Cheques_Recebidos_Movimentacao As New Recordset,
            rst_Lancamentos_Diarios As New Recordset,
            rst_Contas_APagar_Baixas As New Recordset,
            rst_Contas_AReceber_Baixas_Juros As New Recordset,
            rst_Contas_APagar As New Recordset,
            rst_Contas_AReceber As New Recordset,
            rst_Empresa As New Recordset,
            rst_Plano_Contas As New Recordset,
            rst_Conta As New Recordset,
            rst_Terceiros As New Recordset,
            rst_Entidades As New Recordset,
            str_SQL As String,
            str_Complemento_SQL As String,
            str_Codigo_Historico As String = String.Empty,
            lng_Codigo_Historico As Long,
            lng_Quantidade_Lancamentos As Long,
            sp_Tempo As TimeSpan

        ' Everything from creating the folder to writing the summary sits in one Try. A failure in
        ' any pass stops all later passes and goes straight to the single Catch, and the summary
        ' nodes are then never added.
        Try
            ' The folder is created only after the fields are validated, so a rejected run does
            ' not leave the directory behind.
            If System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) = False Then
                ' CreateDirectory creates every missing folder along the path, not only the last
                ' one, so a nested path that does not exist yet still works.
                System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            End If

            ' False overwrites any file of the same name, so a run that fails part way leaves only
            ' what was written before the failure. Encoding.UTF8 puts a byte order mark at the start
            ' of the file. Field widths below are counted in characters; an accented letter takes two
            ' bytes in UTF-8, so a line's byte length can be larger than its character width.
            file = New IO.StreamWriter(Caminho_Arquivo, False, System.Text.Encoding.UTF8)

            ' lng_Sequencial is the running record number written after each record tag; it is set
            ' back to 1 at the start of the TRC and LC1 passes. str_CPFCNPJ and valor are scratch
            ' strings reused field by field, which is why valor is cleared after most uses.
            Dim lng_Sequencial As Long = 1, str_CPFCNPJ As String = String.Empty, valor As String = String.Empty

            ' Start time of the run, taken after the file is opened, so the elapsed time shown in
            ' the summary leaves out validation and folder creation.
            Dim cm As DateTime = Now
            ' Static keeps cm_Final between calls to this method. It is assigned Now before it is
            ' read at the end, so a value left from an earlier run never reaches the summary.
            Static cm_Final As DateTime

            ' Client-side cursors make RecordCount return the real row count. The `.RecordCount >
            ' 0` tests and ProgressBar.Maximum below depend on that count.
            rst_Lancamentos_Diarios_Entradas.ActiveConnection = Variaveis.cnBanco : rst_Lancamentos_Diarios_Entradas.CursorLocation = CursorLocationEnum.adUseClient
            ' Every recordset shares Variaveis.cnBanco, so the whole export runs on the
            ' application's single connection and needs that connection to be open before the
            ' first Open below.
            rst_Lancamentos_Diarios_Saidas.ActiveConnection = Variaveis.cnBanco : rst_Lancamentos_Diarios_Saidas.CursorLocation = CursorLocationEnum.adUseClient
            ' The cheques recordset is prepared here with the others, though it is opened only
            ' when option 5 is checked.
            rst_Cheques_Recebidos_Movimentacao.ActiveConnection = Variaveis.cnBanco : rst_Cheques_Recebidos_Movimentacao.CursorLocation = CursorLocationEnum.adUseClient
            rst_Lancamentos_Diarios.ActiveConnection = Variaveis.cnBanco : rst_Lancamentos_Diarios.CursorLocation = CursorLocationEnum.adUseClient
            rst_Contas_APagar_Baixas.ActiveConnection = Variaveis.cnBanco : rst_Contas_APagar_Baixas.CursorLocation = CursorLocationEnum.adUseClient
            rst_Contas_AReceber_Baixas_Juros.ActiveConnection = Variaveis.cnBanco : rst_Contas_AReceber_Baixas_Juros.CursorLocation = CursorLocationEnum.adUseClient
            ' rst_Empresa gets the same connection and cursor setup as the rest and is included in
            ' both cleanup paths.
            rst_Empresa.ActiveConnection = Variaveis.cnBanco : rst_Empresa.CursorLocation = CursorLocationEnum.adUseClient
            rst_Contas_APagar.ActiveConnection = Variaveis.cnBanco : rst_Contas_APagar.CursorLocation = CursorLocationEnum.adUseClient
            rst_Contas_AReceber.ActiveConnection = Variaveis.cnBanco : rst_Contas_AReceber.CursorLocation = CursorLocationEnum.adUseClient
            ' rst_Plano_Contas holds the distinct account codes, and rst_Conta is reopened once
            ' per code to read that account's plan row. They must be separate recordsets because
            ' the outer one is still being walked while the inner one is reopened.
            rst_Plano_Contas.ActiveConnection = Variaveis.cnBanco : rst_Plano_Contas.CursorLocation = CursorLocationEnum.adUseClient
            rst_Conta.ActiveConnection = Variaveis.cnBanco : rst_Conta.CursorLocation = CursorLocationEnum.adUseClient
            ' rst_Terceiros and rst_Entidades follow the same outer and inner pattern for third
            ' parties: the outer holds distinct entity codes, the inner one entity row at a time.
            rst_Terceiros.ActiveConnection = Variaveis.cnBanco : rst_Terceiros.CursorLocation = CursorLocationEnum.adUseClient
            rst_Entidades.ActiveConnection = Variaveis.cnBanco : rst_Entidades.CursorLocation = CursorLocationEnum.adUseClient

            ' First pass: one CTA record for each distinct account used by any checked posting
            ' type. It runs before the TRC and LC1 passes, so the file starts with all CTA lines.
            With rst_Plano_Contas
                ' State 1 means the recordset is open; Open on an open recordset raises, so it is
                ' closed first. This matters where a recordset is reused for a second view.
                If .State = 1 Then .Close()

                ' Every query in this method uses the same filter: positive CD_LANCAMENTO, the
                ' typed company and branch, and DT_CONTABIL between the two dates inclusive. Both
                ' bounds are midnight of their day.
                str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                ' With company 3 and branch 1 the filter so far reads (CD_LANCAMENTO > 0) AND
                ' (CD_EMPRESA = 3) AND (CD_FILIAL = 1); the date range is appended next.
                str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                ' Each condition is wrapped in its own parentheses, so the filter keeps its
                ' meaning when it is placed after WHERE in each UNION branch and, in the LC1 pass,
                ' wrapped once more.
                str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                ' CDate reads the text boxes with the current culture. The dates are then sent as
                ' yyyy-MM-dd so the server reads them the same way whatever the client's culture.
                ' The IsDate test is already known true here because of the validation above.
                If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                ' str_SQL starts empty so option 0 can assign directly. Every later option appends
                ' UNION only when something is already there, so the query never starts with a
                ' bare UNION.
                str_SQL = String.Empty
                ' UNION, not UNION ALL, removes duplicates, so an account used by several postings
                ' or sides gets exactly one CTA record. Each checked option adds the credit and
                ' debit columns of its views.
                If ckd_Opcoes_LctoContabil.GetItemChecked(0) Then str_SQL = "SELECT CD_CONTA_CREDITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_TRANSFERENCIAS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_DEBITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_TRANSFERENCIAS WHERE " & str_Complemento_SQL
                ' Options 1 to 5 each prefix UNION only if an earlier option already produced SQL.
                ' For example, with only options 1 and 4 checked the query is the two outflow
                ' selects, then UNION, then the two inflow selects.
                If ckd_Opcoes_LctoContabil.GetItemChecked(1) Then
                    If Trim(str_SQL) <> "" Then str_SQL = str_SQL & " UNION "
                    ' The daily-flow views name their account columns CD_CONTA_CTB_CREDITO and
                    ' CD_CONTA_CTB_DEBITO, unlike the transfer and title views. Each is aliased to
                    ' CONTA so every UNION branch returns the same single column the loop reads.
                    str_SQL = str_SQL & "SELECT CD_CONTA_CTB_CREDITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_SAIDAS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_CTB_DEBITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_SAIDAS WHERE " & str_Complemento_SQL
                End If
                ' Option 2 draws from four payables views: the titles, their settlements,
                ' settlement interest and settlement discounts. These are the same four views the
                ' LC1 pass later writes for this option.
                If ckd_Opcoes_LctoContabil.GetItemChecked(2) Then
                    If Trim(str_SQL) <> "" Then str_SQL = str_SQL & " UNION "
                    str_SQL = str_SQL & "SELECT CD_CONTA_CREDITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_DEBITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_CREDITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_DEBITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_CREDITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS_JUROS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_DEBITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS_JUROS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_CREDITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS_DESCONTOS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_DEBITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS_DESCONTOS WHERE " & str_Complemento_SQL
                End If
                ' Option 3 draws from five receivables views, including the grouped-titles
                ' interest view, matching the five receivable sections written in the LC1 pass.
                If ckd_Opcoes_LctoContabil.GetItemChecked(3) Then
                    If Trim(str_SQL) <> "" Then str_SQL = str_SQL & " UNION "
                    str_SQL = str_SQL & "SELECT CD_CONTA_CREDITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_DEBITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_CREDITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_DEBITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_CREDITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_JUROS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_DEBITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_JUROS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_CREDITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_JUROS_TITULOS_AGRUPADOS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_DEBITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_JUROS_TITULOS_AGRUPADOS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_CREDITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_DESCONTOS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_DEBITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_DESCONTOS WHERE " & str_Complemento_SQL
                End If
                ' Option 4 adds the daily inflows view, using its CTB account columns like option
                ' 1.
                If ckd_Opcoes_LctoContabil.GetItemChecked(4) Then
                    If Trim(str_SQL) <> "" Then str_SQL = str_SQL & " UNION "
                    str_SQL = str_SQL & "SELECT CD_CONTA_CTB_CREDITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_ENTRADAS WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_CTB_DEBITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_ENTRADAS WHERE " & str_Complemento_SQL
                End If
                ' Option 5 adds the received-cheques movement view; its LC1 section later reads
                ' the same CTB credit and debit columns.
                If ckd_Opcoes_LctoContabil.GetItemChecked(5) Then
                    If Trim(str_SQL) <> "" Then str_SQL = str_SQL & " UNION "
                    str_SQL = str_SQL & "SELECT CD_CONTA_CTB_CREDITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CHEQUES_RECEBIDOS_MOVIMENTACAO WHERE " & str_Complemento_SQL & " UNION SELECT CD_CONTA_CTB_DEBITO AS CONTA FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CHEQUES_RECEBIDOS_MOVIMENTACAO WHERE " & str_Complemento_SQL
                End If

                ' With no option checked, str_SQL is still empty here, Open raises, and the Catch
                ' closes the file with nothing in it. CursorType 2 with a client cursor is served
                ' as a static cursor; LockType 1 makes it read-only.
                .Open(str_SQL, , 2, 1)
                ' str_SQL is cleared right after each Open so the next query is built from
                ' scratch; the inner loop below reuses the same variable for each account lookup.
                str_SQL = String.Empty
                ' An empty result writes no CTA records and leaves the progress bar as it was; the
                ' method goes on to the TRC pass.
                If .RecordCount > 0 Then
                    ' DoEvents lets the status text repaint. It also handles any pending user
                    ' input while the export is still running.
                    Variaveis.st_Status.Text = "Aguarde... Contas Contábeis."
                    Application.DoEvents()

                    ' The same progress bar serves every pass and every LC1 section. It is made
                    ' visible and reset to 0 before each one.
                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ' Value is raised once per row, including rows skipped for a null or zero
                    ' code, so it ends exactly at Maximum and never goes past it.
                    ProgressBar.Maximum = .RecordCount

                    ' The outer loop walks the distinct codes, and the inner rst_Conta query runs
                    ' once per positive code, so this pass costs one database round trip per
                    ' account.
                    Do While Not .EOF
                        ' Null and non-positive account codes are skipped, so a view row with no
                        ' credit or no debit account adds nothing here.
                        If Not IsDBNull(rst_Plano_Contas.Fields("CONTA").Value) Then
                            ' Value is an Object, and the comparison with 0 is made at run time on
                            ' its numeric value. The null test is done first, in its own If,
                            ' because a DBNull cannot be compared with a number.
                            If rst_Plano_Contas.Fields("CONTA").Value > 0 Then
                                With rst_Conta
                                    If .State = 1 Then .Close()

                                    ' The plan row is read for the typed company only. An account
                                    ' code from the views with no row for that company fails the
                                    ' RecordCount test below and is left out.
                                    str_SQL = String.Format("SELECT * FROM dbo.SEL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}",
                                                            rst_Plano_Contas.Fields("CONTA").Value, txt_Empresa.Text)

                                    .Open(str_SQL, , 2, 1)
                                    str_SQL = String.Empty
                                    ' An account missing from the plan for this company writes no
                                    ' CTA line and does not advance the sequence, so CTA numbers
                                    ' stay contiguous.
                                    If .RecordCount > 0 Then
                                        ' CTA layout: "CTA", sequence (5), 3 spaces, account code
                                        ' (5), classification (15), name (30), "1", "0", 20
                                        ' spaces, 80 spaces, "0", 44 spaces. That is 208
                                        ' characters when the code fits in 5 digits.
                                        file.Write("CTA")
                                        ' The sequence is zero-filled to five digits, e.g. 7
                                        ' becomes 00007. From 100000 on it has six digits and
                                        ' every following column moves one place to the right.
                                        file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                                        ' The three spaces after the sequence sit in the same
                                        ' place in CTA, TRC and LC1 records.
                                        file.Write(Space(3)) 'conta
                                        ' The linked account code replaces the account's own code
                                        ' when it is present, which keeps CTA records on the same
                                        ' codes the LC1 lines use.
                                        file.Write((IIf(IsDBNull(rst_Conta.Fields("CD_CONTA_VINCULADA").Value), rst_Conta.Fields("CD_CONTA").Value, rst_Conta.Fields("CD_CONTA_VINCULADA").Value)).ToString.PadLeft(5, "0"))
                                        ' DS_CLASSIFICACAO is assigned straight to a String, so a
                                        ' null classification raises here and sends the run to the
                                        ' Catch.
                                        valor = rst_Conta.Fields("DS_CLASSIFICACAO").Value
                                        valor = valor.Replace(".", "")
                                        valor = valor.Replace(",", "")
                                        valor = valor.Replace("/", "")
                                        valor = valor.Replace("-", "")
                                        ' A classification longer than 15 characters keeps only
                                        ' its first 15; shorter ones are padded with spaces on the
                                        ' right.
                                        If Trim(valor).Length > 15 Then valor = valor.Substring(0, 15)
                                        file.Write(valor.PadRight(15, " "))
                                        valor = String.Empty

                                        valor = rst_Conta.Fields("DS_CONTA").Value
                                        ' Account names are cut to 30 characters, so a
                                        ' 35-character name loses its last five. Like the
                                        ' classification, DS_CONTA is assigned to a String without
                                        ' a null test.
                                        If Trim(valor).Length > 30 Then valor = valor.Substring(0, 30)
                                        file.Write(valor.PadRight(30, " "))
                                        valor = String.Empty

                                        ' The flags and blank areas that follow carry no account
                                        ' data. They are written as constants so every CTA record
                                        ' ends with the same 147-character tail.
                                        file.Write("1")
                                        file.Write("0")
                                        file.Write(Space(20))
                                        file.Write(Space(80))
                                        file.Write("0")
                                        file.Write(Space(44))

                                        ' WriteLine ends each record with the writer's NewLine, CR
                                        ' LF by default, so each record is one line.
                                        file.WriteLine()

                                        ' The sequence advances only after a full record is
                                        ' written.
                                        lng_Sequencial += 1
                                    End If
                                End With
                            End If
                        End If

                        ' This increment sits outside both If blocks, which is what keeps the bar
                        ' in step with the row count even for skipped rows.
                        ProgressBar.Value += 1

                        ' MoveNext comes after the progress update so each row is counted once
                        ' before the cursor advances. Without it the loop would stay on the first
                        ' row for ever.
                        .MoveNext()
                    Loop
                End If
            End With

            ' TRC numbering restarts at 1, independent of the CTA sequence.
            lng_Sequencial = 1
            ' Second pass: one TRC record for each distinct entity that appears in any checked
            ' posting view.
            With rst_Terceiros
                If .State = 1 Then .Close()

                ' The filter is rebuilt here with the same four conditions as in the CTA pass, so
                ' both passes select from the same postings.
                str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                str_SQL = String.Empty
                ' UNION removes duplicate entity codes, so each third party gets one TRC record
                ' however many postings name it.
                If ckd_Opcoes_LctoContabil.GetItemChecked(0) Then str_SQL = "SELECT CD_ENTIDADE FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_TRANSFERENCIAS WHERE " & str_Complemento_SQL
                ' Unlike the CTA query, each view contributes a single column already named
                ' CD_ENTIDADE, so the UNION branches line up without an alias.
                If ckd_Opcoes_LctoContabil.GetItemChecked(1) Then
                    If Trim(str_SQL) <> "" Then str_SQL = str_SQL & " UNION "
                    str_SQL = str_SQL & "SELECT CD_ENTIDADE FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_SAIDAS WHERE " & str_Complemento_SQL
                End If
                If ckd_Opcoes_LctoContabil.GetItemChecked(2) Then
                    If Trim(str_SQL) <> "" Then str_SQL = str_SQL & " UNION "
                    ' All four payables views add their entity codes, so a party that appears only
                    ' in a discount row still gets a TRC record.
                    str_SQL = str_SQL & "SELECT CD_ENTIDADE FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR WHERE " & str_Complemento_SQL & " UNION SELECT CD_ENTIDADE FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS WHERE " & str_Complemento_SQL & " UNION SELECT CD_ENTIDADE FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS_JUROS WHERE " & str_Complemento_SQL & " UNION SELECT CD_ENTIDADE FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS_DESCONTOS WHERE " & str_Complemento_SQL
                End If
                If ckd_Opcoes_LctoContabil.GetItemChecked(3) Then
                    If Trim(str_SQL) <> "" Then str_SQL = str_SQL & " UNION "
                    ' The grouped-titles interest view is included here too, so its parties are
                    ' described even though that view's LC1 rows never write a CPF/CNPJ.
                    str_SQL = str_SQL & "SELECT CD_ENTIDADE FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER WHERE " & str_Complemento_SQL & " UNION SELECT CD_ENTIDADE FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS WHERE " & str_Complemento_SQL & " UNION SELECT CD_ENTIDADE FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_JUROS WHERE " & str_Complemento_SQL & " UNION SELECT CD_ENTIDADE FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_JUROS_TITULOS_AGRUPADOS WHERE " & str_Complemento_SQL & " UNION SELECT CD_ENTIDADE FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_DESCONTOS WHERE " & str_Complemento_SQL
                End If
                If ckd_Opcoes_LctoContabil.GetItemChecked(4) Then
                    If Trim(str_SQL) <> "" Then str_SQL = str_SQL & " UNION "
                    str_SQL = str_SQL & "SELECT CD_ENTIDADE FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_ENTRADAS WHERE " & str_Complemento_SQL
                End If
                If ckd_Opcoes_LctoContabil.GetItemChecked(5) Then
                    If Trim(str_SQL) <> "" Then str_SQL = str_SQL & " UNION "
                    str_SQL = str_SQL & "SELECT CD_ENTIDADE FROM SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CHEQUES_RECEBIDOS_MOVIMENTACAO WHERE " & str_Complemento_SQL
                End If

                ' With no option checked this query would also be empty, but the CTA Open fails
                ' first and jumps to the Catch, so this point is reached only with at least one
                ' option.
                .Open(str_SQL, , 2, 1)
                str_SQL = String.Empty
                ' No entities means no TRC lines; the LC1 pass still runs.
                If .RecordCount > 0 Then
                    Variaveis.st_Status.Text = "Aguarde... Terceiros."
                    Application.DoEvents()

                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ProgressBar.Maximum = .RecordCount

                    ' Each distinct entity costs one TBL_ENTIDADES query plus up to two city
                    ' lookups and one activity lookup, so this pass can be the slowest for large
                    ' entity lists.
                    Do While Not .EOF
                        ' Null and non-positive entity codes are skipped without writing or
                        ' advancing the TRC sequence.
                        If Not IsDBNull(rst_Terceiros.Fields("CD_ENTIDADE").Value) Then
                            ' The positive test is nested inside the null test because VB's plain
                            ' And would evaluate both sides and try to compare a DBNull with 0.
                            If rst_Terceiros.Fields("CD_ENTIDADE").Value > 0 Then
                                With rst_Entidades
                                    If .State = 1 Then .Close()

                                    ' Entity rows come from the base table with no company or
                                    ' branch condition, so the same entity data is written
                                    ' whichever company is being exported.
                                    str_SQL = "SELECT * FROM dbo.TBL_ENTIDADES WHERE CD_ENTIDADE = " & rst_Terceiros.Fields("CD_ENTIDADE").Value

                                    .Open(str_SQL, , 2, 1)
                                    str_SQL = String.Empty
                                    ' An entity code with no table row writes nothing and does not
                                    ' advance the TRC sequence.
                                    If .RecordCount > 0 Then
                                        ' TRC layout widths in order: 3, 5, 3, 1, 14, 60, 20, 10,
                                        ' 60, 10, 20, 9, 30, 30, 2, 8, 5, 10, 5, 10, 50, 60, 20,
                                        ' 20, 10, 18, 5, 2, 8, 1, 1, 92. That is 602 characters.
                                        ' Address, number, postal code, DDD, RG, issuer, RG state,
                                        ' CNAE and the two-letter state are padded but not cut, so
                                        ' the total holds only when those values fit.
                                        file.Write("TRC")
                                        ' After the reset the TRC numbers run 00001, 00002 and so
                                        ' on again, separate from the CTA numbers already written.
                                        file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                                        file.Write(Space(3)) 'conta
                                        ' Punctuation is removed before the type is chosen.
                                        ' "11.222.333/0001-44" becomes 14 digits and gives "J";
                                        ' "123.456.789-09" becomes 11 digits and gives "F". An
                                        ' empty value also gives "F".
                                        str_CPFCNPJ = rst_Entidades.Fields("NR_CPFCNPJ").Value.ToString
                                        str_CPFCNPJ = Replace(str_CPFCNPJ, ".", "")
                                        str_CPFCNPJ = Replace(str_CPFCNPJ, "-", "")
                                        str_CPFCNPJ = Replace(str_CPFCNPJ, "/", "")
                                        file.Write((IIf(Trim(str_CPFCNPJ).Length > 11, "J", "F")))
                                        ' Padded to 14 but not cut, so a longer stored value
                                        ' widens the record.
                                        file.Write(str_CPFCNPJ.PadRight(14, " "))
                                        ' DS_ENTIDADE, DS_FANTASIA, DS_BAIRRO and NR_IE are
                                        ' assigned straight to a String and so must not be null.
                                        ' Fields read through IIf with IsDBNull become empty
                                        ' instead.
                                        valor = rst_Entidades.Fields("DS_ENTIDADE").Value
                                        ' Names longer than 60 characters are cut to their first
                                        ' 60; shorter ones are padded with spaces to 60.
                                        If Trim(valor).Length > 60 Then valor = valor.Substring(0, 60)
                                        file.Write(valor.PadRight(60, " "))
                                        valor = String.Empty

                                        ' The trade name has only 20 characters in this layout, so
                                        ' a 25-character trade name keeps its first 20.
                                        valor = rst_Entidades.Fields("DS_FANTASIA").Value
                                        If Trim(valor).Length > 20 Then valor = valor.Substring(0, 20)
                                        file.Write(valor.PadRight(20, " "))
                                        valor = String.Empty

                                        ' No contact name is written; ten spaces hold its place.
                                        file.Write(Space(10)) 'NM Contato
                                        ' The address goes through ToString, which turns a null
                                        ' into an empty string, so a missing address becomes 60
                                        ' spaces instead of raising.
                                        file.Write(rst_Entidades.Fields("DS_ENDERECO").Value.ToString.PadRight(60, " "))  'Endereco
                                        ' IIf evaluates both branches before choosing, which does
                                        ' no harm here because reading Value twice has no side
                                        ' effect; a null number becomes an empty string and then
                                        ' ten spaces.
                                        valor = (IIf(Not IsDBNull(rst_Entidades.Fields("NR_NUMERO").Value), rst_Entidades.Fields("NR_NUMERO").Value, String.Empty))  'Numero do endereco
                                        file.Write(valor.PadRight(10, " "))
                                        file.Write(Space(20))  'Complemento
                                        ' The postal code is written as stored, via ToString, so a
                                        ' null gives nine spaces and a formatted value keeps its
                                        ' separator.
                                        file.Write(rst_Entidades.Fields("NR_CEP").Value.ToString.PadRight(9, " "))  'Codigo Postal
                                        ' The neighbourhood is read without a null test and cut to
                                        ' 30 characters.
                                        valor = rst_Entidades.Fields("DS_BAIRRO").Value
                                        If Trim(valor).Length > 30 Then valor = valor.Substring(0, 30)
                                        file.Write(valor.PadRight(30, " "))
                                        valor = String.Empty

                                        ' valor was reset just above, so it stays empty unless the
                                        ' entity has a positive city code. The city field is then
                                        ' 30 blank characters.
                                        If Not IsDBNull(rst_Entidades.Fields("CD_CIDADE").Value) Then
                                            ' CDbl lets the positive test work whatever numeric
                                            ' type the column comes back as.
                                            If CDbl(rst_Entidades.Fields("CD_CIDADE").Value) > 0 Then
                                                valor = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "CD_CIDADE", "TBL_ENDERECO_CIDADES", "CD_CIDADE = " & rst_Entidades.Fields("CD_CIDADE").Value, "")
                                            End If
                                        End If
                                        If Trim(valor).Length > 30 Then valor = valor.Substring(0, 30)
                                        file.Write(valor.PadRight(30, " "))

                                        ' The state is looked up only when the city field was
                                        ' filled; otherwise two spaces keep the record width.
                                        If valor <> "" Then
                                            ' The state is written exactly as returned, with no
                                            ' padding or cut, so it fills its two positions only
                                            ' when DS_UF holds two characters.
                                            file.Write(Core.Funcoes.Busca_Campo_Tabela(Me.Name, "DS_UF", "TBL_ENDERECO_CIDADES", "CD_CIDADE = " & rst_Entidades.Fields("CD_CIDADE").Value, ""))
                                        Else
                                            file.Write(Space(2))
                                        End If
                                        valor = String.Empty
                                        ' DT_CADASTRO has no null test, and CDate of a null value
                                        ' raises, so every exported entity needs a registration
                                        ' date.
                                        file.Write(Format(CDate(rst_Entidades.Fields("DT_CADASTRO").Value), "ddMMyyyy"))

                                        ' A null area code becomes an empty string and then five
                                        ' spaces.
                                        valor = (IIf(Not IsDBNull(rst_Entidades.Fields("NR_DDD").Value), rst_Entidades.Fields("NR_DDD").Value, String.Empty))
                                        file.Write(valor.PadRight(5, " "))
                                        valor = String.Empty
                                        ' Phone numbers are cut to 10 characters, so an
                                        ' 11-character number loses its last character.
                                        valor = (IIf(Not IsDBNull(rst_Entidades.Fields("NR_TELEFONE").Value), rst_Entidades.Fields("NR_TELEFONE").Value, String.Empty))
                                        If Trim(valor).Length > 10 Then valor = valor.Substring(0, 10)
                                        file.Write(valor.PadRight(10, " "))
                                        valor = String.Empty
                                        ' This five-space field and the ten-space one after it
                                        ' carry no entity data; they only keep the later columns
                                        ' at their offsets.
                                        file.Write(Space(5))
                                        file.Write(Space(10))
                                        ' The e-mail is cut to 50 characters; the home page below
                                        ' is cut to 60.
                                        valor = (IIf(Not IsDBNull(rst_Entidades.Fields("DS_EMAIL").Value), rst_Entidades.Fields("DS_EMAIL").Value, String.Empty))
                                        If Trim(valor).Length > 50 Then valor = valor.Substring(0, 50)
                                        file.Write(valor.PadRight(50, " "))
                                        valor = String.Empty
                                        valor = (IIf(Not IsDBNull(rst_Entidades.Fields("DS_HOME_PAGE").Value), rst_Entidades.Fields("DS_HOME_PAGE").Value, String.Empty))
                                        If Trim(valor).Length > 60 Then valor = valor.Substring(0, 60)
                                        file.Write(valor.PadRight(60, " "))
                                        valor = String.Empty
                                        ' The state registration is stripped of separators and cut
                                        ' to 20. Like DS_ENTIDADE, it is assigned without a null
                                        ' test.
                                        valor = rst_Entidades.Fields("NR_IE").Value
                                        valor = valor.Replace(".", "")
                                        valor = valor.Replace(",", "")
                                        valor = valor.Replace("/", "")
                                        valor = valor.Replace("-", "")
                                        If Trim(valor).Length > 20 Then valor = valor.Substring(0, 20)
                                        file.Write(valor.PadRight(20, " "))
                                        valor = String.Empty
                                        ' The municipal registration gets the same separator
                                        ' removal and 20-character cut, but a null becomes empty
                                        ' here instead of raising.
                                        valor = (IIf(Not IsDBNull(rst_Entidades.Fields("NR_INSCMUNICIPAL").Value), rst_Entidades.Fields("NR_INSCMUNICIPAL").Value, String.Empty))
                                        valor = valor.Replace(".", "")
                                        valor = valor.Replace(",", "")
                                        valor = valor.Replace("/", "")
                                        valor = valor.Replace("-", "")
                                        If Trim(valor).Length > 20 Then valor = valor.Substring(0, 20)
                                        file.Write(valor.PadRight(20, " "))
                                        valor = String.Empty

                                        ' The CNAE is fetched only for a positive activity code
                                        ' and has its separators removed, e.g. "6201-5/01" becomes
                                        ' "6201501". It is padded to 10 and not cut.
                                        If Not IsDBNull(rst_Entidades.Fields("CD_ATIVIDADE_FEDERAL").Value) Then
                                            ' The activity code is compared with 0 only after the
                                            ' null test, for the same reason as the entity code
                                            ' above.
                                            If rst_Entidades.Fields("CD_ATIVIDADE_FEDERAL").Value > 0 Then
                                                valor = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "NR_CNAE", "TBL_ATIVIDADE_FEDERAL", "CD_ATIVIDADE_FEDERAL = " & rst_Entidades.Fields("CD_ATIVIDADE_FEDERAL").Value, "")
                                            End If
                                        End If
                                        ' The separator removal runs even when no lookup took
                                        ' place; on an empty value it leaves it empty, and the
                                        ' CNAE field is ten spaces.
                                        valor = valor.Replace(".", "")
                                        valor = valor.Replace(",", "")
                                        valor = valor.Replace("/", "")
                                        valor = valor.Replace("-", "")
                                        file.Write(valor.PadRight(10, " "))
                                        valor = String.Empty

                                        ' The RG number is padded to 18 and written in full if
                                        ' longer.
                                        valor = (IIf(Not IsDBNull(rst_Entidades.Fields("NR_RG").Value), rst_Entidades.Fields("NR_RG").Value, String.Empty))
                                        file.Write(valor.PadRight(18, " "))
                                        valor = String.Empty
                                        ' The issuing body is padded to 5, and the RG state after
                                        ' it to 2.
                                        valor = (IIf(Not IsDBNull(rst_Entidades.Fields("DS_RG_ORGAO_EMISSOR").Value), rst_Entidades.Fields("DS_RG_ORGAO_EMISSOR").Value, String.Empty))
                                        file.Write(valor.PadRight(5, " "))
                                        valor = String.Empty
                                        valor = (IIf(Not IsDBNull(rst_Entidades.Fields("DS_UF_RG").Value), rst_Entidades.Fields("DS_UF_RG").Value, String.Empty))
                                        file.Write(valor.PadRight(2, " "))
                                        valor = String.Empty
                                        ' The RG issue date is either 8 digits or 8 spaces, so the
                                        ' column width does not depend on whether the date exists.
                                        If Not IsDBNull(rst_Entidades.Fields("DT_EMISSAO_RG").Value) Then
                                            ' ddMMyyyy writes day, month and four-digit year with
                                            ' no separators.
                                            file.Write(Format(CDate(rst_Entidades.Fields("DT_EMISSAO_RG").Value), "ddMMyyyy"))
                                        Else
                                            file.Write(Space(8))
                                        End If
                                        ' Two single-character blank flags and a 92-space filler
                                        ' close the TRC record.
                                        file.Write(Space(1))
                                        file.Write(Space(1))
                                        file.Write(Space(92))

                                        file.WriteLine()

                                        lng_Sequencial += 1
                                    End If
                                End With
                            End If
                        End If

                        ' Progress counts every distinct entity row, whether or not a record was
                        ' written for it.
                        ProgressBar.Value += 1

                        .MoveNext()
                    Loop
                End If
            End With

            ' LC1 numbering starts at 1 here and is not reset between posting sections, so
            ' transfers, outflows, payables, receivables, inflows and cheques share one running
            ' sequence. Skipped or empty sections leave no gap, because the number advances only
            ' when a line is written.
            lng_Sequencial = 1
            ' Third pass: LC1 sections are written in checklist order 0 to 5, and options 2 and 3
            ' each in a fixed sub-order, so transfers come before outflows, payables, receivables,
            ' inflows and cheques in the file.
            If ckd_Opcoes_LctoContabil.GetItemChecked(0) Then
                ' rst_Lancamentos_Diarios is used only for the transfers view.
                With rst_Lancamentos_Diarios
                    If .State = 1 Then .Close()

                    str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                    If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    ' Here the filter is wrapped once more in parentheses after WHERE; the extra
                    ' pair does not change which rows are selected.
                    str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_TRANSFERENCIAS WHERE (" & str_Complemento_SQL & ")"

                    .Open(str_SQL, , 2, 1)
                    str_SQL = String.Empty
                    ' An empty transfers result skips the whole block, including the count, so
                    ' lng_Quantidade_Lancamentos only grows for sections that returned rows.
                    If .RecordCount > 0 Then
                        Variaveis.st_Status.Text = "Aguarde... Lançamentos Diários - Transferências."
                        Application.DoEvents()

                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount
                        ' Declared inside each section's If so every section has its own pair of
                        ' account variables.
                        Dim lng_CodContaC As Long, lng_CodContaD As Long
                        ' The LC1 total is increased by the section's RecordCount before the loop.
                        ' Every row of these loops writes one line, so the total matches the lines
                        ' written. CTA and TRC records are not counted.
                        lng_Quantidade_Lancamentos += rst_Lancamentos_Diarios.RecordCount
                        ' Every row writes a line; there is no skip test, so a null DT_CONTABIL
                        ' raises in CDate and ends the whole run.
                        Do While Not .EOF
                            ' Two lookups per posting, one database round trip each. The record's
                            ' own account field is passed as the second argument. Both calls use
                            ' the typed company code.
                            lng_CodContaC = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Lancamentos_Diarios.Fields("CD_CONTA_CREDITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Lancamentos_Diarios.Fields("CD_CONTA_CREDITO"), 0), False)

                            ' The debit lookup mirrors the credit one. Both results are Longs, so
                            ' the codes written below are plain integers without separators.
                            lng_CodContaD = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Lancamentos_Diarios.Fields("CD_CONTA_DEBITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Lancamentos_Diarios.Fields("CD_CONTA_DEBITO"), 0), False)

                            ' LC1 layout: "LC1", sequence (5), 3 spaces, "1", date ddMMyyyy (8),
                            ' document (10), 5 spaces, 30 spaces, "002", debit slot (5+14), 5
                            ' spaces, credit slot (5+14), 5 spaces, amount (16), history (240),
                            ' "C", "C", 74 spaces. That is 448 characters when every field fits
                            ' its width. Each posting section repeats this layout and must keep it
                            ' column for column.
                            file.Write("LC1")
                            file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                            file.Write(Space(3)) 'conta
                            ' The constant 1 follows the three-space block in every LC1 line.
                            file.Write("1")
                            file.Write(Format(CDate(rst_Lancamentos_Diarios.Fields("DT_CONTABIL").Value), "ddMMyyyy"))
                            ' The document number goes through ToString, so a null becomes ten
                            ' spaces and a longer number is written in full.
                            file.Write(rst_Lancamentos_Diarios.Fields("NR_DOCUMENTO").Value.ToString.PadRight(10, " "))
                            file.Write(Space(5))
                            file.Write(Space(30)) 'NM Contato
                            ' The constant 002 precedes the debit slot in every LC1 line.
                            file.Write("002")
                            ' Account codes are zero-filled to 5 characters, e.g. 42 becomes
                            ' "00042". Codes with more than five digits are written in full and
                            ' push later columns right.
                            file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                            ' In transfers the debit slot is always the account code followed by
                            ' 14 spaces; this section has no CPF/CNPJ form of the slot.
                            file.Write(Space(14))
                            file.Write(Space(5))
                            ' The credit slot follows a five-space gap and has the same
                            ' five-plus-fourteen shape.
                            file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            ' The amount is the field's ToString under the current culture,
                            ' left-filled with zeros to 16. For example, 1234.50 under a
                            ' comma-decimal culture gives "1234,50", which becomes
                            ' "0000000001234,50". PadLeft never shortens, so a longer value widens
                            ' the line.
                            file.Write(rst_Lancamentos_Diarios.Fields("VL_TRANSFERENCIA").Value.ToString.PadLeft(16, "0")) 'Valor
                            ' The history text fills 240 characters. PadRight does not cut, so
                            ' longer text widens the line.
                            str_Codigo_Historico = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "DS_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO = " & lng_Codigo_Historico, "")
                            ' The history lookup runs once per posting, so each transfer line
                            ' costs three database queries: credit account, debit account and
                            ' history.
                            file.Write(str_Codigo_Historico.PadRight(240, " "))
                            ' Two constant C flags follow the history text in every LC1 line.
                            file.Write("C")
                            file.Write("C")
                            ' A 74-space filler ends each LC1 line before WriteLine.
                            file.Write(Space(74))

                            file.WriteLine()

                            lng_Sequencial += 1
                            ProgressBar.Value += 1
                            .MoveNext()
                        Loop
                    End If
                End With
            End If

            ' Outflows section. It adds to the same running LC1 sequence and count as the
            ' transfers before it.
            If ckd_Opcoes_LctoContabil.GetItemChecked(1) Then
                With rst_Lancamentos_Diarios_Saidas
                    If .State = 1 Then .Close()

                    str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                    If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    ' The outflows view is read whole with SELECT *; this block uses DT_CONTABIL,
                    ' NR_DOCUMENTO, VL_SAIDA, NR_CPFCNPJ_ENTIDADE,
                    ' X_PLANO_PADRAO_INTEGRACAO_CONTABIL and the two CTB account columns.
                    str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_SAIDAS WHERE (" & str_Complemento_SQL & ")"

                    .Open(str_SQL, , 2, 1)
                    str_SQL = String.Empty
                    ' Because this section sets its status text inside the loop, nothing is shown
                    ' for it when the view returns no rows.
                    If .RecordCount > 0 Then

                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount
                        Dim lng_CodContaC As Long, lng_CodContaD As Long
                        lng_Quantidade_Lancamentos += rst_Lancamentos_Diarios_Saidas.RecordCount

                        Do While Not .EOF
                            ' The status text is set and the UI pumped on every row, not once per
                            ' section as in the transfers block.
                            Variaveis.st_Status.Text = "Aguarde... Lançamentos Diários - Saídas."
                            Application.DoEvents()
                            ' Outflows look up their linked accounts from the CTB columns, the
                            ' same columns the CTA query read for option 1.
                            lng_CodContaC = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Lancamentos_Diarios_Saidas.Fields("CD_CONTA_CTB_CREDITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Lancamentos_Diarios_Saidas.Fields("CD_CONTA_CTB_CREDITO"), 0), False)

                            lng_CodContaD = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Lancamentos_Diarios_Saidas.Fields("CD_CONTA_CTB_DEBITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Lancamentos_Diarios_Saidas.Fields("CD_CONTA_CTB_DEBITO"), 0), False)

                            file.Write("LC1")
                            file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                            file.Write(Space(3)) 'conta
                            file.Write("1")
                            file.Write(Format(CDate(rst_Lancamentos_Diarios_Saidas.Fields("DT_CONTABIL").Value), "ddMMyyyy"))
                            file.Write(rst_Lancamentos_Diarios_Saidas.Fields("NR_DOCUMENTO").Value.ToString.PadRight(10, " "))
                            file.Write(Space(5))
                            file.Write(Space(30)) 'NM Contato
                            file.Write("002")

                            ' When the posting uses the standard integration plan, the X_ATRIBUTO
                            ' of the debit account decides the debit slot. A value of 2 writes
                            ' five spaces and then the entity's CPF/CNPJ in 14 characters in place
                            ' of the account code. Any other value, or no numeric value, writes
                            ' the account code and 14 spaces. Both forms are 19 characters wide,
                            ' so later columns keep their offsets. Payables check the credit
                            ' account for 2, receivables the debit account for 1, receivable
                            ' settlements and daily inflows the credit account for 1.
                            If rst_Lancamentos_Diarios_Saidas.Fields("X_PLANO_PADRAO_INTEGRACAO_CONTABIL").Value = True Then
                                Dim str_Valor As String
                                ' X_ATRIBUTO is looked up by account code alone, with no company
                                ' condition, and on the raw debit account of the posting, not on
                                ' the linked code that would be written in the slot.
                                str_Valor = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "X_ATRIBUTO", "TBL_CONTABIL_PLANO_CONTAS", "CD_CONTA = " & rst_Lancamentos_Diarios_Saidas.Fields("CD_CONTA_CTB_DEBITO").Value, "")

                                If IsNumeric(str_Valor) Then
                                    ' str_Valor is a string compared with an integer, so it is
                                    ' converted to a number for the comparison. The IsNumeric test
                                    ' above keeps that conversion from raising on a blank or text
                                    ' value.
                                    If str_Valor = 2 Then
                                        file.Write(Space(5))
                                        ' NR_CPFCNPJ_ENTIDADE is assigned straight to a String, so
                                        ' a null raises here. It is written as stored, without the
                                        ' separator removal the TRC pass applies.
                                        str_CPFCNPJ = rst_Lancamentos_Diarios_Saidas.Fields("NR_CPFCNPJ_ENTIDADE").Value
                                        ' Padded to 14 but not cut, so an 18-character formatted
                                        ' CNPJ makes the slot 23 characters wide instead of 19.
                                        file.Write(str_CPFCNPJ.PadRight(14, " "))
                                    Else
                                        ' A numeric attribute other than 2 writes the debit
                                        ' account code.
                                        file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                                        file.Write(Space(14))
                                    End If
                                Else
                                    ' An empty or non-numeric attribute also falls back to the
                                    ' account code.
                                    file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                                    file.Write(Space(14))
                                End If
                            Else
                                ' A posting not on the standard plan writes the account code with
                                ' no attribute lookup at all.
                                file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                                file.Write(Space(14))
                            End If
                            file.Write(Space(5))
                            file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            ' VL_SAIDA is the outflow amount, formatted the same way as the
                            ' transfer amount.
                            file.Write(rst_Lancamentos_Diarios_Saidas.Fields("VL_SAIDA").Value.ToString.PadLeft(16, "0")) 'Valor
                            ' Each outflow line costs up to four queries: two linked accounts, the
                            ' attribute when the standard-plan flag is set, and the history.
                            str_Codigo_Historico = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "DS_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO = " & lng_Codigo_Historico, "")
                            file.Write(str_Codigo_Historico.PadRight(240, " "))
                            file.Write("C")
                            file.Write("C")
                            file.Write(Space(74))

                            file.WriteLine()

                            lng_Sequencial += 1
                            ProgressBar.Value += 1
                            .MoveNext()
                        Loop
                    End If
                End With
            End If

            ' Option 2 writes four sections in turn: titles, settlements, settlement interest and
            ' settlement discounts, all on the same running LC1 sequence.
            If ckd_Opcoes_LctoContabil.GetItemChecked(2) Then
                With rst_Contas_APagar
                    If .State = 1 Then .Close()

                    str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                    If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR WHERE (" & str_Complemento_SQL & ")"

                    .Open(str_SQL, , 2, 1)
                    str_SQL = String.Empty
                    If .RecordCount > 0 Then
                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount

                        Dim lng_CodContaC As Long, lng_CodContaD As Long
                        lng_Quantidade_Lancamentos += rst_Contas_APagar.RecordCount
                        Do While Not .EOF
                            Variaveis.st_Status.Text = "Aguarde... Contas a Pagar."
                            Application.DoEvents()
                            lng_CodContaC = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_APagar.Fields("CD_CONTA_CREDITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_APagar.Fields("CD_CONTA_CREDITO"), 0), False)

                            lng_CodContaD = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_APagar.Fields("CD_CONTA_DEBITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_APagar.Fields("CD_CONTA_DEBITO"), 0), False)

                            file.Write("LC1")
                            file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                            file.Write(Space(3)) 'conta
                            file.Write("1")
                            file.Write(Format(CDate(rst_Contas_APagar.Fields("DT_CONTABIL").Value), "ddMMyyyy"))
                            file.Write(rst_Contas_APagar.Fields("NR_DOCUMENTO").Value.ToString.PadRight(10, " "))
                            file.Write(Space(5))
                            file.Write(Space(30)) 'NM Contato
                            file.Write("002")
                            file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            If rst_Contas_APagar.Fields("X_PLANO_PADRAO_INTEGRACAO_CONTABIL").Value = True Then
                                Dim str_Valor As String
                                ' The attribute lookup uses the raw CD_CONTA_CREDITO of the title,
                                ' again with no company condition.
                                str_Valor = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "X_ATRIBUTO", "TBL_CONTABIL_PLANO_CONTAS", "CD_CONTA = " & rst_Contas_APagar.Fields("CD_CONTA_CREDITO").Value, "")

                                If IsNumeric(str_Valor) Then
                                    If str_Valor = 2 Then
                                        file.Write(Space(5))
                                        str_CPFCNPJ = rst_Contas_APagar.Fields("NR_CPFCNPJ_ENTIDADE").Value
                                        file.Write(str_CPFCNPJ.PadRight(14, " "))
                                    Else
                                        file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                                        file.Write(Space(14))
                                    End If
                                Else
                                    file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                                    file.Write(Space(14))
                                End If
                            Else
                                file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                                file.Write(Space(14))
                            End If

                            file.Write(Space(5))
                            ' VL_TITULO is the payable title amount.
                            file.Write(rst_Contas_APagar.Fields("VL_TITULO").Value.ToString.PadLeft(16, "0")) 'Valor
                            str_Codigo_Historico = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "DS_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO = " & lng_Codigo_Historico, "")
                            file.Write(str_Codigo_Historico.PadRight(240, " "))
                            file.Write("C")
                            file.Write("C")
                            file.Write(Space(74))

                            file.WriteLine()

                            lng_Sequencial += 1
                            ProgressBar.Value += 1
                            .MoveNext()
                        Loop
                    End If
                End With

                ' Payable settlements: here the debit slot carries the attribute test, with 2 as
                ' the trigger, as in outflows, and the credit slot is always the code.
                With rst_Contas_APagar_Baixas
                    If .State = 1 Then .Close()

                    str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                    If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS WHERE (" & str_Complemento_SQL & ")"

                    .Open(str_SQL, , 2, 1)
                    str_SQL = String.Empty
                    If .RecordCount > 0 Then
                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount
                        Dim lng_CodContaC As Long, lng_CodContaD As Long
                        lng_Quantidade_Lancamentos += rst_Contas_APagar_Baixas.RecordCount

                        Do While Not .EOF
                            Variaveis.st_Status.Text = "Aguarde... Contas a Pagar Baixas."
                            Application.DoEvents()
                            lng_CodContaC = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_APagar_Baixas.Fields("CD_CONTA_CREDITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_APagar_Baixas.Fields("CD_CONTA_CREDITO"), 0), False)

                            lng_CodContaD = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_APagar_Baixas.Fields("CD_CONTA_DEBITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_APagar_Baixas.Fields("CD_CONTA_DEBITO"), 0), False)

                            file.Write("LC1")
                            file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                            file.Write(Space(3)) 'conta
                            file.Write("1")
                            file.Write(Format(CDate(rst_Contas_APagar_Baixas.Fields("DT_CONTABIL").Value), "ddMMyyyy"))
                            file.Write(rst_Contas_APagar_Baixas.Fields("NR_DOCUMENTO").Value.ToString.PadRight(10, " "))
                            file.Write(Space(5))
                            file.Write(Space(30)) 'NM Contato
                            file.Write("002")

                            If rst_Contas_APagar_Baixas.Fields("X_PLANO_PADRAO_INTEGRACAO_CONTABIL").Value = True Then
                                Dim str_Valor As String
                                ' The raw CD_CONTA_DEBITO of the settlement is used for the
                                ' attribute lookup.
                                str_Valor = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "X_ATRIBUTO", "TBL_CONTABIL_PLANO_CONTAS", "CD_CONTA = " & rst_Contas_APagar_Baixas.Fields("CD_CONTA_DEBITO").Value, "")

                                If IsNumeric(str_Valor) Then
                                    If str_Valor = 2 Then
                                        file.Write(Space(5))
                                        str_CPFCNPJ = rst_Contas_APagar_Baixas.Fields("NR_CPFCNPJ_ENTIDADE").Value
                                        file.Write(str_CPFCNPJ.PadRight(14, " "))
                                    Else
                                        file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                                        file.Write(Space(14))
                                    End If
                                Else
                                    file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                                    file.Write(Space(14))
                                End If
                            Else
                                file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                                file.Write(Space(14))
                            End If
                            file.Write(Space(5))
                            file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            ' VL_PAGAMENTO is the amount paid on the settlement.
                            file.Write(rst_Contas_APagar_Baixas.Fields("VL_PAGAMENTO").Value.ToString.PadLeft(16, "0")) 'Valor
                            str_Codigo_Historico = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "DS_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO = " & lng_Codigo_Historico, "")
                            file.Write(str_Codigo_Historico.PadRight(240, " "))
                            file.Write("C")
                            file.Write("C")
                            file.Write(Space(74))

                            file.WriteLine()

                            lng_Sequencial += 1
                            ProgressBar.Value += 1
                            .MoveNext()
                        Loop
                    End If
                End With

                ' This recordset was used for payable settlements in the block above; closing it
                ' first lets it reopen on the interest view. All reads in this block come from the
                ' interest view.
                With rst_Contas_APagar_Baixas
                    If .State = 1 Then .Close()

                    str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                    If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS_JUROS WHERE (" & str_Complemento_SQL & ")"

                    .Open(str_SQL, , 2, 1)
                    str_SQL = String.Empty
                    If .RecordCount > 0 Then
                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount
                        Dim lng_CodContaC As Long, lng_CodContaD As Long
                        ' At this point rst_Contas_APagar_Baixas holds the interest view, so this
                        ' adds the number of interest rows.
                        lng_Quantidade_Lancamentos += rst_Contas_APagar_Baixas.RecordCount

                        Do While Not .EOF
                            Variaveis.st_Status.Text = "Aguarde... Contas a Pagar Baixa [Juros]."
                            Application.DoEvents()

                            lng_CodContaC = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_APagar_Baixas.Fields("CD_CONTA_CREDITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_APagar_Baixas.Fields("CD_CONTA_CREDITO"), 0), False)

                            lng_CodContaD = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_APagar_Baixas.Fields("CD_CONTA_DEBITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_APagar_Baixas.Fields("CD_CONTA_DEBITO"), 0), False)

                            file.Write("LC1")
                            file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                            file.Write(Space(3)) 'conta
                            file.Write("1")
                            file.Write(Format(CDate(rst_Contas_APagar_Baixas.Fields("DT_CONTABIL").Value), "ddMMyyyy"))
                            file.Write(rst_Contas_APagar_Baixas.Fields("NR_DOCUMENTO").Value.ToString.PadRight(10, " "))
                            file.Write(Space(5))
                            file.Write(Space(30)) 'NM Contato
                            file.Write("002")
                            ' Interest rows have no attribute test; both slots are plain account
                            ' codes.
                            file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            ' VL_JURO is the interest amount.
                            file.Write(rst_Contas_APagar_Baixas.Fields("VL_JURO").Value.ToString.PadLeft(16, "0")) 'Valor
                            str_Codigo_Historico = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "DS_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO = " & lng_Codigo_Historico, "")
                            file.Write(str_Codigo_Historico.PadRight(240, " "))
                            file.Write("C")
                            file.Write("C")
                            file.Write(Space(74))

                            file.WriteLine()

                            lng_Sequencial += 1
                            ProgressBar.Value += 1
                            .MoveNext()
                        Loop
                    End If
                End With

                ' The payables recordset is closed and reopened here on the payables discounts
                ' view; every field read in this block comes from that view.
                With rst_Contas_APagar
                    If .State = 1 Then .Close()

                    str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                    If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS_DESCONTOS WHERE (" & str_Complemento_SQL & ")"

                    .Open(str_SQL, , 2, 1)
                    str_SQL = String.Empty
                    If .RecordCount > 0 Then
                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount
                        Dim lng_CodContaC As Long, lng_CodContaD As Long
                        ' rst_Contas_APagar now holds the discounts view, so this adds the
                        ' discount row count.
                        lng_Quantidade_Lancamentos += rst_Contas_APagar.RecordCount

                        Do While Not .EOF
                            Variaveis.st_Status.Text = "Aguarde... Contas a Pagar Baixas [Descontos]."
                            Application.DoEvents()

                            lng_CodContaC = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_APagar.Fields("CD_CONTA_CREDITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_APagar.Fields("CD_CONTA_CREDITO"), 0), False)

                            lng_CodContaD = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_APagar.Fields("CD_CONTA_DEBITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_APagar.Fields("CD_CONTA_DEBITO"), 0), False)

                            file.Write("LC1")
                            file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                            file.Write(Space(3)) 'conta
                            file.Write("1")
                            file.Write(Format(CDate(rst_Contas_APagar.Fields("DT_CONTABIL").Value), "ddMMyyyy"))
                            file.Write(rst_Contas_APagar.Fields("NR_DOCUMENTO").Value.ToString.PadRight(10, " "))
                            file.Write(Space(5))
                            file.Write(Space(30)) 'NM Contato
                            file.Write("002")
                            ' Discount rows also write plain account codes in both slots.
                            file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            ' VL_DESCONTO is the payable discount amount.
                            file.Write(rst_Contas_APagar.Fields("VL_DESCONTO").Value.ToString.PadLeft(16, "0")) 'Valor
                            str_Codigo_Historico = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "DS_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO = " & lng_Codigo_Historico, "")
                            file.Write(str_Codigo_Historico.PadRight(240, " "))
                            file.Write("C")
                            file.Write("C")
                            file.Write(Space(74))

                            file.WriteLine()

                            lng_Sequencial += 1
                            ProgressBar.Value += 1
                            .MoveNext()
                        Loop
                    End If
                End With
            End If

            ' Option 3 writes five sections: titles, settlements, settlement interest,
            ' grouped-titles interest and settlement discounts.
            If ckd_Opcoes_LctoContabil.GetItemChecked(3) Then
                With rst_Contas_AReceber
                    If .State = 1 Then .Close()

                    str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                    If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER WHERE (" & str_Complemento_SQL & ")"

                    .Open(str_SQL, , 2, 1)
                    str_SQL = String.Empty
                    If .RecordCount > 0 Then
                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount
                        Dim lng_CodContaC As Long, lng_CodContaD As Long
                        lng_Quantidade_Lancamentos += rst_Contas_AReceber.RecordCount

                        Do While Not .EOF
                            Variaveis.st_Status.Text = "Aguarde... Contas a Receber."

                            Application.DoEvents()
                            lng_CodContaC = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_AReceber.Fields("CD_CONTA_CREDITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_AReceber.Fields("CD_CONTA_CREDITO"), 0), False)

                            lng_CodContaD = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_AReceber.Fields("CD_CONTA_DEBITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_AReceber.Fields("CD_CONTA_DEBITO"), 0), False)

                            file.Write("LC1")
                            file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                            file.Write(Space(3)) 'conta
                            file.Write("1")
                            file.Write(Format(CDate(rst_Contas_AReceber.Fields("DT_CONTABIL").Value), "ddMMyyyy"))
                            valor = String.Empty
                            ' The NFSE number takes precedence over the document number. When both
                            ' are null the field is 10 blanks. It is padded but not cut, so a
                            ' longer number widens the line.
                            If Not IsDBNull(rst_Contas_AReceber.Fields("NR_NUMERO_NFSE").Value) Then
                                valor = rst_Contas_AReceber.Fields("NR_NUMERO_NFSE").Value

                            ElseIf Not IsDBNull(rst_Contas_AReceber.Fields("NR_DOCUMENTO").Value) Then
                                valor = rst_Contas_AReceber.Fields("NR_DOCUMENTO").Value
                            Else
                                valor = String.Empty
                            End If
                            file.Write(valor.PadRight(10, " "))
                            valor = String.Empty
                            file.Write(Space(5))
                            file.Write(Space(30)) 'NM Contato
                            file.Write("002")

                            If rst_Contas_AReceber.Fields("X_PLANO_PADRAO_INTEGRACAO_CONTABIL").Value = True Then
                                Dim str_Valor As String
                                str_Valor = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "X_ATRIBUTO", "TBL_CONTABIL_PLANO_CONTAS", "CD_CONTA = " & rst_Contas_AReceber.Fields("CD_CONTA_DEBITO").Value, "")

                                If IsNumeric(str_Valor) Then
                                    ' A numeric attribute other than 1, including 2, writes the
                                    ' debit account code here.
                                    If str_Valor = 1 Then
                                        file.Write(Space(5))
                                        str_CPFCNPJ = rst_Contas_AReceber.Fields("NR_CPFCNPJ_ENTIDADE").Value
                                        file.Write(str_CPFCNPJ.PadRight(14, " "))
                                    Else
                                        file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                                        file.Write(Space(14))
                                    End If
                                Else
                                    file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                                    file.Write(Space(14))
                                End If
                            Else
                                file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                                file.Write(Space(14))
                            End If
                            file.Write(Space(5))
                            file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            ' VL_TITULO is the receivable title amount.
                            file.Write(rst_Contas_AReceber.Fields("VL_TITULO").Value.ToString.PadLeft(16, "0")) 'Valor
                            str_Codigo_Historico = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "DS_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO = " & lng_Codigo_Historico, "")
                            file.Write(str_Codigo_Historico.PadRight(240, " "))
                            file.Write("C")
                            file.Write("C")
                            file.Write(Space(74))

                            file.WriteLine()

                            lng_Sequencial += 1
                            ProgressBar.Value += 1
                            .MoveNext()
                        Loop
                    End If
                End With

                ' The receivables recordset is reopened on the receivable settlements view.
                ' VL_RECEBIMENTO and the other fields below are read from that view.
                With rst_Contas_AReceber
                    If .State = 1 Then .Close()

                    str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                    If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS WHERE (" & str_Complemento_SQL & ")"

                    .Open(str_SQL, , 2, 1)
                    str_SQL = String.Empty
                    If .RecordCount > 0 Then
                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount
                        Dim lng_CodContaC As Long, lng_CodContaD As Long
                        ' rst_Contas_AReceber now holds the settlements view, so this adds the
                        ' settlement row count.
                        lng_Quantidade_Lancamentos += rst_Contas_AReceber.RecordCount

                        Do While Not .EOF
                            Variaveis.st_Status.Text = "Aguarde... Contas a Receber Baixas."

                            Application.DoEvents()
                            lng_CodContaC = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_AReceber.Fields("CD_CONTA_CREDITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_AReceber.Fields("CD_CONTA_CREDITO"), 0), False)

                            lng_CodContaD = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_AReceber.Fields("CD_CONTA_DEBITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_AReceber.Fields("CD_CONTA_DEBITO"), 0), False)

                            file.Write("LC1")
                            file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                            file.Write(Space(3)) 'conta
                            file.Write("1")
                            file.Write(Format(CDate(rst_Contas_AReceber.Fields("DT_CONTABIL").Value), "ddMMyyyy"))
                            valor = String.Empty
                            If Not IsDBNull(rst_Contas_AReceber.Fields("NR_NUMERO_NFSE").Value) Then
                                valor = rst_Contas_AReceber.Fields("NR_NUMERO_NFSE").Value

                            ElseIf Not IsDBNull(rst_Contas_AReceber.Fields("NR_DOCUMENTO").Value) Then
                                valor = rst_Contas_AReceber.Fields("NR_DOCUMENTO").Value
                            Else
                                valor = String.Empty
                            End If
                            file.Write(valor.PadRight(10, " "))
                            valor = String.Empty

                            file.Write(Space(5))
                            file.Write(Space(30)) 'NM Contato
                            file.Write("002")
                            ' Settlements write the debit code unconditionally and test the credit
                            ' account's attribute for 1.
                            file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))

                            If rst_Contas_AReceber.Fields("X_PLANO_PADRAO_INTEGRACAO_CONTABIL").Value = True Then
                                Dim str_Valor As String
                                str_Valor = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "X_ATRIBUTO", "TBL_CONTABIL_PLANO_CONTAS", "CD_CONTA = " & rst_Contas_AReceber.Fields("CD_CONTA_CREDITO").Value, "")

                                If IsNumeric(str_Valor) Then
                                    If str_Valor = 1 Then
                                        file.Write(Space(5))
                                        str_CPFCNPJ = rst_Contas_AReceber.Fields("NR_CPFCNPJ_ENTIDADE").Value
                                        file.Write(str_CPFCNPJ.PadRight(14, " "))
                                    Else
                                        file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                                        file.Write(Space(14))
                                    End If
                                Else
                                    file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                                    file.Write(Space(14))
                                End If
                            Else
                                file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                                file.Write(Space(14))
                            End If

                            file.Write(Space(5))
                            ' VL_RECEBIMENTO is the amount received.
                            file.Write(rst_Contas_AReceber.Fields("VL_RECEBIMENTO").Value.ToString.PadLeft(16, "0")) 'Valor
                            str_Codigo_Historico = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "DS_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO = " & lng_Codigo_Historico, "")
                            file.Write(str_Codigo_Historico.PadRight(240, " "))
                            file.Write("C")
                            file.Write("C")
                            file.Write(Space(74))

                            file.WriteLine()

                            lng_Sequencial += 1
                            ProgressBar.Value += 1
                            .MoveNext()
                        Loop
                    End If
                End With

                ' rst_Contas_AReceber_Baixas_Juros is first opened on ordinary settlement interest
                ' and then reopened below on the grouped-titles view.
                With rst_Contas_AReceber_Baixas_Juros
                    If .State = 1 Then .Close()

                    str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                    If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_JUROS WHERE (" & str_Complemento_SQL & ")"

                    .Open(str_SQL, , 2, 1)
                    str_SQL = String.Empty
                    If .RecordCount > 0 Then
                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount
                        Dim lng_CodContaC As Long, lng_CodContaD As Long
                        lng_Quantidade_Lancamentos += rst_Contas_AReceber_Baixas_Juros.RecordCount

                        Do While Not .EOF
                            Variaveis.st_Status.Text = "Aguarde... Contas a Receber Baixas [Juros]."
                            Application.DoEvents()
                            lng_CodContaC = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_AReceber_Baixas_Juros.Fields("CD_CONTA_CREDITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_AReceber_Baixas_Juros.Fields("CD_CONTA_CREDITO"), 0), False)

                            lng_CodContaD = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_AReceber_Baixas_Juros.Fields("CD_CONTA_DEBITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_AReceber_Baixas_Juros.Fields("CD_CONTA_DEBITO"), 0), False)

                            file.Write("LC1")
                            file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                            file.Write(Space(3)) 'conta
                            file.Write("1")
                            file.Write(Format(CDate(rst_Contas_AReceber_Baixas_Juros.Fields("DT_CONTABIL").Value), "ddMMyyyy"))
                            valor = String.Empty
                            If Not IsDBNull(rst_Contas_AReceber_Baixas_Juros.Fields("NR_NUMERO_NFSE").Value) Then
                                valor = rst_Contas_AReceber_Baixas_Juros.Fields("NR_NUMERO_NFSE").Value

                            ElseIf Not IsDBNull(rst_Contas_AReceber_Baixas_Juros.Fields("NR_DOCUMENTO").Value) Then
                                valor = rst_Contas_AReceber_Baixas_Juros.Fields("NR_DOCUMENTO").Value
                            Else
                                valor = String.Empty
                            End If
                            file.Write(valor.PadRight(10, " "))
                            valor = String.Empty
                            file.Write(Space(5))
                            file.Write(Space(30)) 'NM Contato
                            file.Write("002")
                            ' Interest rows have no attribute test; both slots are plain codes.
                            file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            ' VL_JURO is the receivable interest amount.
                            file.Write(rst_Contas_AReceber_Baixas_Juros.Fields("VL_JURO").Value.ToString.PadLeft(16, "0")) 'Valor
                            str_Codigo_Historico = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "DS_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO = " & lng_Codigo_Historico, "")
                            file.Write(str_Codigo_Historico.PadRight(240, " "))
                            file.Write("C")
                            file.Write("C")
                            file.Write(Space(74))

                            file.WriteLine()

                            lng_Sequencial += 1
                            ProgressBar.Value += 1
                            .MoveNext()
                        Loop
                    End If
                End With

                ' The interest recordset is reopened on the grouped-titles interest view. This
                ' block writes NR_DOCUMENTO and VL_LANCAMENTO from that view.
                With rst_Contas_AReceber_Baixas_Juros
                    If .State = 1 Then .Close()

                    str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                    If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_JUROS_TITULOS_AGRUPADOS WHERE (" & str_Complemento_SQL & ")"

                    .Open(str_SQL, , 2, 1)
                    str_SQL = String.Empty
                    If .RecordCount > 0 Then
                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount
                        Dim lng_CodContaC As Long, lng_CodContaD As Long
                        lng_Quantidade_Lancamentos += rst_Contas_AReceber_Baixas_Juros.RecordCount

                        Do While Not .EOF
                            Variaveis.st_Status.Text = "Aguarde... Contas a Receber Baixas [Juros]."
                            Application.DoEvents()
                            lng_CodContaC = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_AReceber_Baixas_Juros.Fields("CD_CONTA_CREDITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_AReceber_Baixas_Juros.Fields("CD_CONTA_CREDITO"), 0), False)

                            lng_CodContaD = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_AReceber_Baixas_Juros.Fields("CD_CONTA_DEBITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_AReceber_Baixas_Juros.Fields("CD_CONTA_DEBITO"), 0), False)

                            file.Write("LC1")
                            file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                            file.Write(Space(3)) 'conta
                            file.Write("1")
                            file.Write(Format(CDate(rst_Contas_AReceber_Baixas_Juros.Fields("DT_CONTABIL").Value), "ddMMyyyy"))
                            ' This block has no NFSE choice, and a null document becomes ten
                            ' spaces through ToString.
                            file.Write(rst_Contas_AReceber_Baixas_Juros.Fields("NR_DOCUMENTO").Value.ToString.PadRight(10, " "))
                            file.Write(Space(5))
                            file.Write(Space(30)) 'NM Contato
                            file.Write("002")
                            file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            file.Write(rst_Contas_AReceber_Baixas_Juros.Fields("VL_LANCAMENTO").Value.ToString.PadLeft(16, "0")) 'Valor
                            str_Codigo_Historico = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "DS_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO = " & lng_Codigo_Historico, "")
                            file.Write(str_Codigo_Historico.PadRight(240, " "))
                            file.Write("C")
                            file.Write("C")
                            file.Write(Space(74))

                            file.WriteLine()

                            lng_Sequencial += 1
                            ProgressBar.Value += 1
                            .MoveNext()
                        Loop
                    End If
                End With

                ' The payables recordset variable is closed and reopened here on the receivables
                ' discounts view. All fields in this block, including NR_NUMERO_NFSE, come from
                ' that view.
                With rst_Contas_APagar
                    If .State = 1 Then .Close()

                    str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                    If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_DESCONTOS WHERE (" & str_Complemento_SQL & ")"

                    .Open(str_SQL, , 2, 1)
                    str_SQL = String.Empty
                    If .RecordCount > 0 Then

                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount
                        Dim lng_CodContaC As Long, lng_CodContaD As Long
                        ' rst_Contas_APagar now holds the receivable discounts view, so this adds
                        ' that view's row count.
                        lng_Quantidade_Lancamentos += rst_Contas_APagar.RecordCount

                        Do While Not .EOF
                            Variaveis.st_Status.Text = "Aguarde... Contas a Receber Baixas [Descontos]."

                            Application.DoEvents()
                            lng_CodContaC = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_APagar.Fields("CD_CONTA_CREDITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_APagar.Fields("CD_CONTA_CREDITO"), 0), False)

                            lng_CodContaD = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Contas_APagar.Fields("CD_CONTA_DEBITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Contas_APagar.Fields("CD_CONTA_DEBITO"), 0), False)

                            file.Write("LC1")
                            file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                            file.Write(Space(3)) 'conta
                            file.Write("1")
                            file.Write(Format(CDate(rst_Contas_APagar.Fields("DT_CONTABIL").Value), "ddMMyyyy"))
                            valor = String.Empty
                            If Not IsDBNull(rst_Contas_APagar.Fields("NR_NUMERO_NFSE").Value) Then
                                valor = rst_Contas_APagar.Fields("NR_NUMERO_NFSE").Value

                            ElseIf Not IsDBNull(rst_Contas_APagar.Fields("NR_DOCUMENTO").Value) Then
                                valor = rst_Contas_APagar.Fields("NR_DOCUMENTO").Value
                            Else
                                valor = String.Empty
                            End If
                            file.Write(valor.PadRight(10, " "))
                            valor = String.Empty
                            file.Write(Space(5))
                            file.Write(Space(30)) 'NM Contato
                            file.Write("002")
                            ' Receivable discount rows write plain account codes in both slots.
                            file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            ' VL_DESCONTO here is the receivable discount amount.
                            file.Write(rst_Contas_APagar.Fields("VL_DESCONTO").Value.ToString.PadLeft(16, "0")) 'Valor
                            str_Codigo_Historico = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "DS_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO = " & lng_Codigo_Historico, "")
                            file.Write(str_Codigo_Historico.PadRight(240, " "))
                            file.Write("C")
                            file.Write("C")
                            file.Write(Space(74))

                            file.WriteLine()

                            lng_Sequencial += 1
                            ProgressBar.Value += 1
                            .MoveNext()
                        Loop
                    End If
                End With
            End If

            ' Daily inflows section, continuing the same LC1 sequence.
            If ckd_Opcoes_LctoContabil.GetItemChecked(4) Then
                With rst_Lancamentos_Diarios_Entradas
                    If .State = 1 Then .Close()

                    str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                    If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_ENTRADAS WHERE (" & str_Complemento_SQL & ")"

                    .Open(str_SQL, , 2, 1)
                    str_SQL = String.Empty
                    If .RecordCount > 0 Then

                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount
                        Dim lng_CodContaC As Long, lng_CodContaD As Long
                        lng_Quantidade_Lancamentos += rst_Lancamentos_Diarios_Entradas.RecordCount

                        Do While Not .EOF
                            Variaveis.st_Status.Text = "Aguarde... Lançamentos Diários - Entradas."
                            Application.DoEvents()
                            lng_CodContaC = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Lancamentos_Diarios_Entradas.Fields("CD_CONTA_CTB_CREDITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Lancamentos_Diarios_Entradas.Fields("CD_CONTA_CTB_CREDITO"), 0), False)

                            lng_CodContaD = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Lancamentos_Diarios_Entradas.Fields("CD_CONTA_CTB_DEBITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Lancamentos_Diarios_Entradas.Fields("CD_CONTA_CTB_DEBITO"), 0), False)

                            file.Write("LC1")
                            file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                            file.Write(Space(3)) 'conta
                            file.Write("1")
                            file.Write(Format(CDate(rst_Lancamentos_Diarios_Entradas.Fields("DT_CONTABIL").Value), "ddMMyyyy"))
                            file.Write(rst_Lancamentos_Diarios_Entradas.Fields("NR_DOCUMENTO").Value.ToString.PadRight(10, " "))
                            file.Write(Space(5))
                            file.Write(Space(30)) 'NM Contato
                            file.Write("002")
                            file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))

                            If rst_Lancamentos_Diarios_Entradas.Fields("X_PLANO_PADRAO_INTEGRACAO_CONTABIL").Value = True Then
                                Dim str_Valor As String
                                ' The attribute lookup uses the raw CTB credit account of the
                                ' inflow.
                                str_Valor = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "X_ATRIBUTO", "TBL_CONTABIL_PLANO_CONTAS", "CD_CONTA = " & rst_Lancamentos_Diarios_Entradas.Fields("CD_CONTA_CTB_CREDITO").Value, "")

                                If IsNumeric(str_Valor) Then
                                    If str_Valor = 1 Then
                                        file.Write(Space(5))
                                        str_CPFCNPJ = rst_Lancamentos_Diarios_Entradas.Fields("NR_CPFCNPJ_ENTIDADE").Value
                                        file.Write(str_CPFCNPJ.PadRight(14, " "))
                                    Else
                                        file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                                        file.Write(Space(14))
                                    End If
                                Else
                                    file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                                    file.Write(Space(14))
                                End If
                            Else
                                file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                                file.Write(Space(14))
                            End If
                            file.Write(Space(5))
                            ' VL_ENTRADA is the inflow amount.
                            file.Write(rst_Lancamentos_Diarios_Entradas.Fields("VL_ENTRADA").Value.ToString.PadLeft(16, "0")) 'Valor
                            str_Codigo_Historico = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "DS_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO = " & lng_Codigo_Historico, "")
                            file.Write(str_Codigo_Historico.PadRight(240, " "))
                            file.Write("C")
                            file.Write("C")
                            file.Write(Space(74))

                            file.WriteLine()

                            lng_Sequencial += 1
                            ProgressBar.Value += 1
                            .MoveNext()
                        Loop
                    End If
                End With
            End If

            ' Received-cheque movements section, the last one written.
            If ckd_Opcoes_LctoContabil.GetItemChecked(5) Then
                With rst_Cheques_Recebidos_Movimentacao
                    If .State = 1 Then .Close()

                    str_Complemento_SQL = "(CD_LANCAMENTO > 0)"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    str_Complemento_SQL = str_Complemento_SQL & " AND (CD_FILIAL = " & txt_Filial.Text & ")"

                    If IsDate(txt_DtInicial.Text) Then str_Complemento_SQL = str_Complemento_SQL & " AND (DT_CONTABIL BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    str_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CHEQUES_RECEBIDOS_MOVIMENTACAO WHERE (" & str_Complemento_SQL & ")"

                    .Open(str_SQL, , 2, 1)
                    str_SQL = String.Empty
                    If .RecordCount > 0 Then

                        ProgressBar.Visible = True
                        ProgressBar.Value = 0
                        ProgressBar.Maximum = .RecordCount
                        Dim lng_CodContaC As Long, lng_CodContaD As Long
                        lng_Quantidade_Lancamentos += rst_Cheques_Recebidos_Movimentacao.RecordCount

                        Do While Not .EOF
                            ' This section shows the same status text as the daily inflows block.
                            Variaveis.st_Status.Text = "Aguarde... Lançamentos Diários - Entradas."
                            Application.DoEvents()
                            lng_CodContaC = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Cheques_Recebidos_Movimentacao.Fields("CD_CONTA_CTB_CREDITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Cheques_Recebidos_Movimentacao.Fields("CD_CONTA_CTB_CREDITO"), 0), False)

                            lng_CodContaD = Core.Funcoes.retornarValorConsulta(Of Long)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", rst_Cheques_Recebidos_Movimentacao.Fields("CD_CONTA_CTB_DEBITO").Value, txt_Empresa.Text), Core.Funcoes.LongValue(rst_Cheques_Recebidos_Movimentacao.Fields("CD_CONTA_CTB_DEBITO"), 0), False)

                            file.Write("LC1")
                            file.Write(lng_Sequencial.ToString.PadLeft(5, "0"))
                            file.Write(Space(3)) 'conta
                            file.Write("1")
                            file.Write(Format(CDate(rst_Cheques_Recebidos_Movimentacao.Fields("DT_CONTABIL").Value), "ddMMyyyy"))
                            file.Write(rst_Cheques_Recebidos_Movimentacao.Fields("NR_DOCUMENTO").Value.ToString.PadRight(10, " "))
                            file.Write(Space(5))
                            file.Write(Space(30)) 'NM Contato
                            file.Write("002")
                            ' Cheques have no attribute test; both slots are plain account codes.
                            file.Write(lng_CodContaD.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            file.Write(lng_CodContaC.ToString.PadLeft(5, "0"))
                            file.Write(Space(14))
                            file.Write(Space(5))
                            ' VL_LANCAMENTO is the cheque movement amount.
                            file.Write(rst_Cheques_Recebidos_Movimentacao.Fields("VL_LANCAMENTO").Value.ToString.PadLeft(16, "0")) 'Valor
                            str_Codigo_Historico = Core.Funcoes.Busca_Campo_Tabela(Me.Name, "DS_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO = " & lng_Codigo_Historico, "")
                            file.Write(str_Codigo_Historico.PadRight(240, " "))
                            file.Write("C")
                            file.Write("C")
                            file.Write(Space(74))

                            file.WriteLine()

                            lng_Sequencial += 1
                            ProgressBar.Value += 1
                            .MoveNext()
                        Loop
                    End If
                End With
            End If

            ' Closing here flushes the buffered records before the summary reports the file as
            ' generated.
            file.Close()

            ' The elapsed time runs from just after the file was opened to just after it was
            ' closed.
            cm_Final = Now
            ' Subtract gives a TimeSpan, from which both totals below are read.
            sp_Tempo = (cm_Final.Subtract(cm))
            ' The summary nodes are added only after the file is closed, so they appear only when
            ' every pass finished.
            TreeView.Nodes.Add("Informações Arquivo Plano de Contas.")
            ' This text starts with the prefix that btn_Executar_Click highlights and that
            ' TreeView_DoubleClick splits on, so everything after the prefix must stay a usable
            ' file path.
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & NomeArquivo & ".txt")
            ' Both figures are totals of the same span, not minutes plus leftover seconds. For
            ' example, 90 seconds shows as 1.500000 minutes and 90.000000 seconds.
            TreeView.Nodes.Add("Tempo decorrido: " & sp_Tempo.TotalMinutes.ToString("0.000000") & " minutos e " & sp_Tempo.TotalSeconds.ToString("0.000000") & " segundos")

            ' The count covers LC1 postings only.
            TreeView.Nodes.Add("Número de Lançamentos Contábeis Gerados: " & lng_Quantidade_Lancamentos)
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            cm = Now
            sp_Tempo = (cm.Subtract(cm))

            ' Each recordset is closed only if open and then released; closing first frees its
            ' cursor at this point.
            If rst_Lancamentos_Diarios_Entradas.State = 1 Then rst_Lancamentos_Diarios_Entradas.Close()
            rst_Lancamentos_Diarios_Entradas = Nothing

            If rst_Lancamentos_Diarios_Saidas.State = 1 Then rst_Lancamentos_Diarios_Saidas.Close()
            rst_Lancamentos_Diarios_Saidas = Nothing

            If rst_Lancamentos_Diarios.State = 1 Then rst_Lancamentos_Diarios.Close()
            rst_Lancamentos_Diarios = Nothing

            If rst_Contas_APagar_Baixas.State = 1 Then rst_Contas_APagar_Baixas.Close()
            rst_Contas_APagar_Baixas = Nothing

            If rst_Contas_AReceber_Baixas_Juros.State = 1 Then rst_Contas_AReceber_Baixas_Juros.Close()
            rst_Contas_AReceber_Baixas_Juros = Nothing

            If rst_Empresa.State = 1 Then rst_Empresa.Close()
            rst_Empresa = Nothing

            If rst_Contas_APagar.State = 1 Then rst_Contas_APagar.Close()
            rst_Contas_APagar = Nothing

            If rst_Contas_AReceber.State = 1 Then rst_Contas_AReceber.Close()
            rst_Contas_AReceber = Nothing

            If rst_Cheques_Recebidos_Movimentacao.State = 1 Then rst_Cheques_Recebidos_Movimentacao.Close()
            rst_Cheques_Recebidos_Movimentacao = Nothing

            If rst_Plano_Contas.State = 1 Then rst_Plano_Contas.Close()
            rst_Plano_Contas = Nothing

            If rst_Conta.State = 1 Then rst_Conta.Close()
            rst_Conta = Nothing

            If rst_Terceiros.State = 1 Then rst_Terceiros.Close()
            rst_Terceiros = Nothing

            If rst_Entidades.State = 1 Then rst_Entidades.Close()
            rst_Entidades = Nothing

            Caminho_Arquivo = String.Empty

            ' The writer is already closed above; calling Close again on a closed StreamWriter has
            ' no effect.
            file.Close()

            ' The bar is hidden only after all passes, so the last section's progress stays
            ' visible until here.
            ProgressBar.Visible = False

            lng_Codigo_Historico = 0

            ' Loading_Fim ends the loading state begun by Loading_Inicia.
            Core.Procedures.Loading_Fim()

            ' The status bar returns to Pronto on success, the same text the Catch sets on
            ' failure.
            Variaveis.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Closing releases the file handle, and the lines written before the error stay in the
            ' file.
            If file IsNot Nothing Then file.Close()
            ' The array lists all thirteen recordsets declared above, including those reused for
            ' several views, so the Catch closes whatever the failing pass left open.
            For Each rst As Recordset In New Recordset() {rst_Lancamentos_Diarios_Saidas, rst_Lancamentos_Diarios_Entradas, rst_Cheques_Recebidos_Movimentacao, rst_Lancamentos_Diarios, rst_Contas_APagar_Baixas, rst_Contas_AReceber_Baixas_Juros, rst_Contas_APagar, rst_Contas_AReceber, rst_Empresa, rst_Plano_Contas, rst_Conta, rst_Terceiros, rst_Entidades}
                ' The Nothing test covers an error raised after the Try had already released some
                ' references.
                If rst IsNot Nothing AndAlso rst.State = 1 Then rst.Close()
            Next
            ' The progress bar, loading state and status text are put back to idle before
            ' Trata_Erros is called.
            ProgressBar.Visible = False
            Core.Procedures.Loading_Fim()
            Variaveis.st_Status.Text = "Pronto."
            ' The method name is added to the message so the error handler shows where it came
            ' from.
            Core.Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class

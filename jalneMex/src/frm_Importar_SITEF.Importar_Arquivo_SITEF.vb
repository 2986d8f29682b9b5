' Imports a semicolon-separated card-transaction file into the receivables tables inside one
' database transaction, all driven by Importar_Arquivo_SITEF. After the form fields are validated
' and the user confirms, the file is read line by line. Each type 1 line is written at once as a
' receivable title, its installment and, optionally, a cash-diary fee entry. In grouped mode the
' line is instead staged in TMP_FINANCEIRO_SITEF, and one title, installment and fee entry is
' later written per aggregated group. Each insert is preceded by a lookup on identifying columns,
' so rows that already exist are not written again. Any exception rolls everything back, and the
' four recordsets are closed through Fecha_Recordset in the Finally block.
Imports nMivorio.Componentes
Imports System.Drawing
Imports System.IO
Imports System.Globalization
Imports jalneMex.Enumeradores

Imports ADODB

Partial Public Class frm_Importar_SITEF
    Inherits Form

#Region "Declarações Privadas"

#Region "Declaração de Variáveis"

    ''' <summary>
    ''' Runs the whole import from the form's current field values. The order of steps matters:
    ''' validation and both confirmations come before any database work. BeginTrans precedes the
    ''' temporary-table delete, so that delete is undone too on failure. CommitTrans is reached only
    ''' after the line loop and the grouping pass both finish.
    ''' </summary>
    Private Sub Importar_Arquivo_SITEF()

        'Limpando os Error Providers
        Provider_Erro(ErrorProvider, txt_DtInicial, "")
        Provider_Erro(ErrorProvider, txt_DtFinal, "")

        ' Each required code must be numeric. A failing field gets its message through
        ' Provider_Erro, and every field is checked before the decision below, so the user sees
        ' all problems at once rather than one per attempt.
        If Not IsNumeric(txt_Empresa.Text) Then
            Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        If Not IsNumeric(txt_Filial.Text) Then
            Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        ' The path is only tested for being non-empty here. Whether the file actually exists is
        ' checked after the error-provider test, so an empty path shows as a field error and not
        ' as a missing file.
        If txt_Caminho_Arquivo.Text = "" Then
            Provider_Erro(ErrorProvider, txt_Caminho_Arquivo, "O Caminho do arquivo é obrigatório.")
        End If

        If Not IsNumeric(txt_Carteira.Text) Then
            Provider_Erro(ErrorProvider, txt_Carteira, "O Código da Carteira Créditos é Obrigatório.")
        End If

        If Not IsNumeric(txt_FormaPagamento.Text) Then
            Provider_Erro(ErrorProvider, txt_FormaPagamento, "O Código da Forma de Pagamento Créditos é Obrigatório.")
        End If

        If Not IsNumeric(txt_Carteira_Diversos.Text) Then
            Provider_Erro(ErrorProvider, txt_Carteira_Diversos, "O Código da Carteira Débitos é Obrigatório.")
        End If

        If Not IsNumeric(txt_Forma_Pagamento_Diversos.Text) Then
            Provider_Erro(ErrorProvider, txt_Forma_Pagamento_Diversos, "O Código da Forma de Pagamento Débitos é Obrigatório.")
        End If


        If Not IsNumeric(txt_Carteira_Debito.Text) Then
            Provider_Erro(ErrorProvider, txt_Carteira_Debito, "O Código da Carteira Diversos é Obrigatório.")
        End If

        If Not IsNumeric(txt_Forma_Pagamento_Debito.Text) Then
            Provider_Erro(ErrorProvider, txt_Forma_Pagamento_Debito, "O Código da Forma de Pagamento Diversos é Obrigatório.")
        End If

        ' Index 0 of cmb_GeraTaxasCaixaDiario turns on the cash-diary fee entries. Those entries
        ' need the accounting history, the accounting account and the three current-account codes.
        ' With any other index these five fields are not required and are never read.
        If cmb_GeraTaxasCaixaDiario.SelectedIndex = 0 Then

            If Not IsNumeric(txt_Historico_Contabil.Text) Then
                Provider_Erro(ErrorProvider, txt_Historico_Contabil, "O Código do Histórico Contábil é Obrigatório.")
            End If

            If Not IsNumeric(txt_Conta_Contabil.Text) Then
                Provider_Erro(ErrorProvider, txt_Conta_Contabil, "O Código da Conta Contábil é Obrigatório.")
            End If

            If Not IsNumeric(txt_Conta_Corrente.Text) Then
                Provider_Erro(ErrorProvider, txt_Conta_Corrente, "O Código da Conta Corrente de Crédito é Obrigatório.")
            End If

            If Not IsNumeric(txt_Conta_Corrente_Debito.Text) Then
                Provider_Erro(ErrorProvider, txt_Conta_Corrente_Debito, "O Código da Conta Corrente de Débito é Obrigatório.")
            End If

            If Not IsNumeric(txt_Conta_Corrente_Diversos.Text) Then
                Provider_Erro(ErrorProvider, txt_Conta_Corrente_Diversos, "O Código da Conta Corrente Diversos é Obrigatório.")
            End If

        End If


        ' Verifica_ErrorProvider is consulted once, after all checks. When it reports True the
        ' method stops before opening the file or touching the database, and Seta_Foco_Erro moves
        ' focus to a field in error.
        If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        If Not System.IO.File.Exists(txt_Caminho_Arquivo.Text) Then
            MsgBox("Arquivo não existe! Favor informe o caminho correto e tente novamente", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            txt_Caminho_Arquivo.Focus()
            Exit Sub
        End If

        ' Answering No leaves the database untouched, because the transaction has not been started
        ' yet.
        If MsgBox("Confirma Importar Dados? ", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
            Exit Sub
        End If

        ' Index 1 means no fee entries will be written to the cash diary, so the user confirms
        ' that choice separately before anything runs.
        If cmb_GeraTaxasCaixaDiario.SelectedIndex = 1 Then
            If MsgBox("As Taxas não serão Importadas para as Saídas dos Lançamentos Diários! " & vbCrLf & "Confirma a Operação?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, My.Application.Info.Title) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        ' Loading_Inicia is paired with Loading_Fim, which is called both after a successful
        ' commit and in the Catch block.
        Call Loading_Inicia()

        Dim Str As String = 1

        ' The whole file is read once only to count its lines, and the count plus one becomes the
        ' progress bar maximum. For a 50-line file the bar runs to 51. The value is kept in a
        ' String and converted when it is assigned to Maximum and at the end of the loop.
        Str = System.IO.File.ReadAllLines(txt_Caminho_Arquivo.Text).Length + 1

        ProgressBar.Value = 0
        ProgressBar.Maximum = Str

        ' Four recordsets are reused for every line: titles, title installments, cash-diary
        ' entries and the staging table. Before each new query, the recordset is closed if open
        ' (state 1) and then reopened.
        Dim RsDocumentoRecebimento As New ADODB.Recordset
        Dim RsDocumentoRecebimentoParcelas As New ADODB.Recordset
        Dim RsDocumentoRecebimentoCaixaDiario As New ADODB.Recordset
        Dim RsTabelasTemporarias As New ADODB.Recordset

        RsDocumentoRecebimento.ActiveConnection = CnBanco
        ' Client-side cursors give an accurate RecordCount. Every "does this row already exist"
        ' test below relies on RecordCount <= 0.
        RsDocumentoRecebimento.CursorLocation = CursorLocationEnum.adUseClient

        RsDocumentoRecebimentoParcelas.ActiveConnection = CnBanco
        RsDocumentoRecebimentoParcelas.CursorLocation = CursorLocationEnum.adUseClient

        RsDocumentoRecebimentoCaixaDiario.ActiveConnection = CnBanco
        RsDocumentoRecebimentoCaixaDiario.CursorLocation = CursorLocationEnum.adUseClient

        RsTabelasTemporarias.ActiveConnection = CnBanco
        RsTabelasTemporarias.CursorLocation = CursorLocationEnum.adUseClient


        Dim dDataHoj As String = ""
        Dim Cod_Identity_Recebimento As String = ""
        Dim Vl_total As String = ""
        Dim Vl_Operacao As String = ""
        Dim dVl_Credito As String = ""
        Dim dVl_Credito_00 As String = ""
        Dim dVl_Debito_00 As String = ""
        Dim dVl_Saida_Caixa_Diario As String = ""
        Dim vData_Lcto As String = ""
        Dim vData_Lcto_Contab As String = ""

        Dim Vl_Liquido_Tef As String = ""
        Dim Historico_Contabil As String = ""
        Dim dVl_Taxa As String = ""
        Dim dVl_Sangria As String = ""
        Dim vDif_sangria As String = ""
        Dim Vl_dinheiro As String


        ' The server time is taken once, so every row written by this import shares the same
        ' registration and update timestamp.
        Dim dDataHoje_TES As String = Busca_DataHora_Servidor(4)
        Dim dDataHoje_Caixa As String = ""
        Dim dDataLancamento_Caixa As String = ""

        Dim CodigoSeq As String = ""

        Dim Novo_Codigo_Identity As String = ""
        Dim Cod_Identity_Recebimento_Parcelas As String = ""

        Dim Exportando_Arquivos As String = String.Empty

        ' This second reader over the same file is what the loop consumes. It is closed on the
        ' type 9 record, again after the loop, and in the Catch block.
        Dim arquivo As New StreamReader(txt_Caminho_Arquivo.Text)
        Dim array() As String
        Dim Historico As String = ""

        Dim Vl_Complemento_SITEF As String = ""

        Dim Lote As String = ""

        ' This comes from the same server-time call and is used as DT_CADASTRO for staged rows and
        ' for the grouped titles and cash entries.
        dDataHoje_Caixa = Busca_DataHora_Servidor(4)
        Dim Complemento_Historico As String = ""
        Dim dDS_Operacao As String = ""

        ' These counters and totals are not local to this method, so they are reset before each
        ' import. They feed the summary message at the end. In grouped mode they are reset again
        ' and recounted per group.
        QtdLinhasCredito = 0
        QtdLinhasDebito = 0
        QtdLinhasTicket = 0
        Vl_Credito = "0"
        Vl_Debito = "0"
        Vl_Ticket = "0"

        ' Double quotes are stripped and the line is split on semicolons, so "1";"A";"B" becomes
        ' the fields 1, A and B. The first line is read here, before the loop, and handled by the
        ' Select below like any other line.
        array = Split(Replace(arquivo.ReadLine, Chr(34), ""), ";")

        ProgressBar.Value = ProgressBar.Value + 1

        ' The transaction starts before the Try, so any failure inside the Try can be rolled back.
        ' Every write below joins it, including the staging delete, the inserts and the accounting
        ' procedure call.
        CnBanco.BeginTrans()

        Try

            'Muda o Status
            st_Status.Text = "Aguarde... Limpando dados temporários."

            'Aguarda Enquanto Visual Basic Executa todos Eventos
            Application.DoEvents()

            ' Staging rows are scoped by CD_USUARIO. Clearing only this user's rows leaves other
            ' users' rows intact, and the grouping query later sees only lines from this file.
            CnBanco.Execute("DELETE FROM DBO.TMP_FINANCEIRO_SITEF " & _
                            " WHERE CD_USUARIO = " & Codigo_Usuario)


            ' The reader is never set to Nothing, so this condition stays true. The loop ends only
            ' through Exit Do, either on a type 9 record or on a line whose first field is empty.
            Do While arquivo Is Nothing = False

                ' Field 0 is the record type. Type 0 is ignored, type 1 is a transaction detail
                ' and type 9 ends the file. Any other value matches no case and the line is
                ' skipped.
                Select Case Trim(array(0))

                    Case "0"

                    Case "1"

                        ' Index 0 writes each detail straight into the final tables. Any other
                        ' index stages the line for the grouping pass that runs after the loop.
                        If cmb_AgruparLcto.SelectedIndex = 0 Then 'Não Agrupar Lançamentos

                            With RsDocumentoRecebimento

                                If .State = 1 Then .Close()

                                ' A title counts as already imported when document, company,
                                ' branch, client, NSU and launch date all match. Field 11 holds
                                ' the date as year, month and day. Mid rearranges it to
                                ' day/month/year, CDate parses that, and Format returns yyyyMMdd
                                ' for CONVERT. Quotes in the text fields are doubled so they stay
                                ' inside the SQL literals.
                                SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER " & _
                                          "WHERE (NR_DOCUMENTO = '" & Replace(Trim(array(6)), "'", "''") & "') " & _
                                          "AND (CD_EMPRESA = " & txt_Empresa.Text & " ) " & _
                                          "AND (CD_FILIAL = " & txt_Filial.Text & " ) " & _
                                          "AND (CD_CLIENTE =" & txt_Cliente.Text & ") " & _
                                          "AND (NR_SITEF_NSU ='" & Replace(array(7), "'", "''") & "') " & _
                                          "AND (DT_LANCAMENTO = CONVERT(DATETIME,'" & Format(CDate(Mid(array(11), 7, 2) & "/" & Mid(array(11), 5, 2) & "/" & Mid(array(11), 1, 4)), "yyyyMMdd") & "', 103))"

                                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                SqlPesq = String.Empty

                                'Muda o Status
                                st_Status.Text = "Aguarde... Gravando Contas à Receber do Documento - " & Trim(array(6))

                                'Aguarda Enquanto Visual Basic Executa todos Eventos
                                Application.DoEvents()

                                ' A title is inserted only when no match is found. When one
                                ' already exists, both the title and its installment are skipped,
                                ' but the cash-diary step further down still runs and does its own
                                ' lookup.
                                If .RecordCount <= 0 Then

                                    .AddNew()

                                    ' Company, branch and client come from the form, so every
                                    ' title of one import shares them.
                                    .Fields("CD_EMPRESA").Value = txt_Empresa.Text
                                    .Fields("CD_FILIAL").Value = txt_Filial.Text
                                    .Fields("CD_CLIENTE").Value = txt_Cliente.Text

                                    'Zerando a Variável Interna
                                    Vl_Linha = ""

                                    ' Field 13 selects the card type. C is credit, D is debit, and
                                    ' anything else falls into the miscellaneous group. Each type
                                    ' has its own wallet, payment form, line counter and running
                                    ' total.
                                    Select Case Trim(array(13))
                                        Case "C"

                                            .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                                            .Fields("CD_FORMA_PAGAMENTO").Value = txt_FormaPagamento.Text

                                            QtdLinhasCredito = QtdLinhasCredito + 1

                                            Vl_Complemento_SITEF = Len(array(10))

                                            ' Field 10 carries the amount in cents with no
                                            ' separator. For 12345, Vl_Complemento_SITEF is 5: the
                                            ' first three characters give 123 and the last two
                                            ' give 45. CDbl reads 123,45 for the running total
                                            ' under the current culture, while the column below
                                            ' receives the text 123.45.
                                            Vl_Linha = CDbl(Mid(array(10), 1, Vl_Complemento_SITEF - 2) & "," & Mid(array(10), Vl_Complemento_SITEF - 1, 2))

                                            Vl_Credito = Vl_Credito + CDbl(Vl_Linha)

                                            .Fields("NR_TIPO_TRANSACAO_TEF").Value = "02"
                                            Vl_Complemento_SITEF = Len(array(10))
                                            ' The length is taken again from the same field before
                                            ' the second split, so both splits of field 10 agree.
                                            .Fields("VL_CARTAO_CREDITO").Value = (Mid(array(10), 1, Vl_Complemento_SITEF - 2)) & "." & (Mid(array(10), Vl_Complemento_SITEF - 1, 2))

                                        Case "D"


                                            .Fields("CD_CARTEIRA").Value = txt_Carteira_Debito.Text
                                            .Fields("CD_FORMA_PAGAMENTO").Value = txt_Forma_Pagamento_Debito.Text

                                            QtdLinhasDebito = QtdLinhasDebito + 1

                                            Vl_Complemento_SITEF = Len(array(10))

                                            Vl_Linha = CDbl(Mid(array(10), 1, Vl_Complemento_SITEF - 2) & "," & Mid(array(10), Vl_Complemento_SITEF - 1, 2))

                                            Vl_Debito = Vl_Debito + CDbl(Vl_Linha)

                                            .Fields("NR_TIPO_TRANSACAO_TEF").Value = "01"
                                            Vl_Complemento_SITEF = Len(array(10))
                                            .Fields("VL_CARTAO_DEBITO").Value = (Mid(array(10), 1, Vl_Complemento_SITEF - 2)) & "." & (Mid(array(10), Vl_Complemento_SITEF - 1, 2))


                                        Case Else

                                            .Fields("CD_CARTEIRA").Value = txt_Carteira_Diversos.Text
                                            .Fields("CD_FORMA_PAGAMENTO").Value = txt_Forma_Pagamento_Diversos.Text

                                            QtdLinhasTicket = QtdLinhasTicket + 1

                                            Vl_Complemento_SITEF = Len(array(10))

                                            Vl_Linha = CDbl(Mid(array(10), 1, Vl_Complemento_SITEF - 2) & "," & Mid(array(10), Vl_Complemento_SITEF - 1, 2))

                                            Vl_Ticket = Vl_Ticket + CDbl(Vl_Linha)

                                            .Fields("NR_TIPO_TRANSACAO_TEF").Value = "01"
                                            Vl_Complemento_SITEF = Len(array(10))
                                            ' Miscellaneous lines are stored in VL_CARTAO_DEBITO,
                                            ' the same column as debit, but keep their own wallet,
                                            ' payment form and total.
                                            .Fields("VL_CARTAO_DEBITO").Value = (Mid(array(10), 1, Vl_Complemento_SITEF - 2)) & "." & (Mid(array(10), Vl_Complemento_SITEF - 1, 2))

                                    End Select

                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                                    ' DT_EMISSAO comes from field 3 and DT_LANCAMENTO from field
                                    ' 11. Both are rearranged from year-month-day into
                                    ' day/month/year text.
                                    .Fields("DT_EMISSAO").Value = Mid(array(3), 7, 2) & "/" & Mid(array(3), 5, 2) & "/" & Mid(array(3), 1, 4)

                                    .Fields("DT_CADASTRO").Value = dDataHoje_TES
                                    .Fields("DT_ATUALIZACAO").Value = dDataHoje_TES

                                    Vl_Complemento_SITEF = Len(array(20))
                                    ' Field 20 is turned into dot-decimal text only so it can be
                                    ' quoted in DS_OBS as the operator fee. No numeric column
                                    ' receives it here.
                                    Vl_Liquido_Tef = (Mid(array(20), 1, Vl_Complemento_SITEF - 2)) & "." & (Mid(array(20), Vl_Complemento_SITEF - 1, 2))

                                    Vl_Complemento_SITEF = Len(array(8))
                                    ' DS_OBS records the file path, the gross value from field 8
                                    ' and the fee from field 20, so a stored title can be traced
                                    ' back to its source line.
                                    .Fields("DS_OBS").Value = "Importacao Dados Via Arquivo SITEF (" & Trim(txt_Caminho_Arquivo.Text) & ") Valor Bruto: " & (Mid(array(8), 1, Vl_Complemento_SITEF - 2)) & "." & (Mid(array(8), Vl_Complemento_SITEF - 1, 2)) & " Taxa da operadora: " & Vl_Liquido_Tef & "."
                                    .Fields("DS_REFERENTE").Value = "SITEF Resumo: " & Trim(array(4)) & " Comprovante: " & Trim(array(6))

                                    .Fields("NR_SITEF_NSU").Value = array(7)


                                    ' Zero installments in field 9 is stored as 1, so a title
                                    ' never reports fewer than one installment.
                                    If CDbl(array(9)) = 0 Then
                                        .Fields("NR_PARCELAS").Value = 1
                                    Else
                                        .Fields("NR_PARCELAS").Value = array(9)
                                    End If

                                    Vl_Complemento_SITEF = Len(array(10))
                                    .Fields("VL_TITULO").Value = (Mid(array(10), 1, Vl_Complemento_SITEF - 2)) & "." & (Mid(array(10), Vl_Complemento_SITEF - 1, 2))
                                    .Fields("DT_LANCAMENTO").Value = Mid(array(11), 7, 2) & "/" & Mid(array(11), 5, 2) & "/" & Mid(array(11), 1, 4)
                                    .Fields("NR_DOCUMENTO").Value = array(6)

                                    .Fields("X_GEROU_PARCELAS").Value = 0
                                    .Fields("X_MOVIMENTA_LIMITE_CREDITO").Value = 0
                                    .Fields("VL_COTACAO").Value = 0
                                    .Fields("VL_TITULO_MOEDA").Value = 0
                                    .Fields("X_BOLETO_AGRUPADO").Value = 0
                                    .Fields("DS_ESPECIE").Value = "PDV"

                                    ' QtdLinhaSalvo counts inserted titles. It is incremented only
                                    ' here, is not reset in this method and does not appear in the
                                    ' summary message.
                                    QtdLinhaSalvo = QtdLinhaSalvo + 1

                                    .Update()

                                    ' The key read back after Update links the installment to this
                                    ' title through CD_LANCAMENTO. It has to be read right after
                                    ' this Update and before the next insert into the same table.
                                    Cod_Identity_Recebimento = Busca_Identity("TBL_FINANCEIRO_TITULOS_ARECEBER")

                                    'Muda o Status
                                    st_Status.Text = "Aguarde... Pesquisando Parcelas do Contas à Receber - " & Trim(array(6))

                                    'Aguarda Enquanto Visual Basic Executa todos Eventos
                                    Application.DoEvents()

                                    With RsDocumentoRecebimentoParcelas

                                        If .State = 1 Then .Close()

                                        ' The lookup uses the new title's key, so normally nothing
                                        ' is found and exactly one installment is added.
                                        SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS " & _
                                                   "WHERE (CD_LANCAMENTO = '" & Cod_Identity_Recebimento & "')"

                                        .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)


                                        'Muda o Status
                                        st_Status.Text = "Aguarde... Gravando Parcelas do Contas à Receber do Documento - " & Trim(array(6))

                                        'Aguarda Enquanto Visual Basic Executa todos Eventos
                                        Application.DoEvents()

                                        If .RecordCount <= 0 Then

                                            .AddNew()

                                            .Fields("CD_LANCAMENTO").Value = Cod_Identity_Recebimento
                                            ' An installment number of zero in field 12 is stored
                                            ' as 1.
                                            If CDbl(array(12)) > 0 Then
                                                .Fields("NR_PARCELA").Value = array(12)
                                            Else
                                                .Fields("NR_PARCELA").Value = 1
                                            End If


                                            .Fields("CD_USUARIO").Value = Codigo_Usuario
                                            .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                                            ' The installment falls due on the transaction date
                                            ' from field 11, for the full amount of field 10, with
                                            ' zero balance and zero delay.
                                            .Fields("DT_VENCIMENTO").Value = Mid(array(11), 7, 2) & "/" & Mid(array(11), 5, 2) & "/" & Mid(array(11), 1, 4)


                                            Vl_Complemento_SITEF = Len(array(10))

                                            .Fields("VL_PARCELA").Value = (Mid(array(10), 1, Vl_Complemento_SITEF - 2)) & "." & (Mid(array(10), Vl_Complemento_SITEF - 1, 2))

                                            .Fields("VL_SALDO").Value = 0
                                            .Fields("NR_ATRASO").Value = 0

                                            .Fields("DT_CADASTRO").Value = dDataHoje_TES
                                            .Fields("DT_ATUALIZACAO").Value = dDataHoje_TES

                                            .Fields("VL_PARCELA_MOEDA").Value = 0


                                            .Update()

                                        End If

                                    End With

                                End If

                                'Gerando Taxas Caixa Diário
                                If cmb_GeraTaxasCaixaDiario.SelectedIndex = 0 Then

                                    'Muda o Status
                                    st_Status.Text = "Aguarde... Pesquisando Lançamentos do Caixa Diário do Documento - " & Trim(array(6))

                                    'Aguarda Enquanto Visual Basic Executa todos Eventos
                                    Application.DoEvents()

                                    ' The fee entry is checked and written for every type 1 line,
                                    ' whether or not the title was new in this run.
                                    With RsDocumentoRecebimentoCaixaDiario

                                        If .State = 1 Then .Close()

                                        Vl_Complemento_SITEF = Len(array(20))
                                        ' The fee text from field 20 is built before the lookup
                                        ' because DS_OBS embeds both the file path and this fee.
                                        ' That text is what identifies an entry left by an earlier
                                        ' import of the same line.
                                        Vl_Liquido_Tef = (Mid(array(20), 1, Vl_Complemento_SITEF - 2)) & "." & (Mid(array(20), Vl_Complemento_SITEF - 1, 2))

                                        ' A match requires document, company, branch, client and
                                        ' the exact DS_OBS text. That text must stay identical to
                                        ' the value written further down, or re-importing the file
                                        ' would add duplicate cash entries.
                                        SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS " & _
                                                 "WHERE (NR_DOCUMENTO = '" & Replace(Trim(array(6)), "'", "''") & "') " & _
                                                 "AND (CD_EMPRESA = " & txt_Empresa.Text & " ) " & _
                                                 "AND (CD_FILIAL = " & txt_Filial.Text & " ) " & _
                                                 "AND (CD_ENTIDADE = " & txt_Cliente.Text & ") " & _
                                                 "AND (DS_OBS = 'Importacao Dados Via Arquivo SITEF (" & Replace(Trim(txt_Caminho_Arquivo.Text), "'", "''") & "). Taxa da Operadora: " & Replace(Vl_Liquido_Tef, "'", "''") & ".')"

                                        .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                        ' A new entry is written only when the lookup finds
                                        ' nothing. The accounting procedure runs only for that new
                                        ' entry.
                                        If .RecordCount <= 0 Then

                                            'Muda o Status
                                            st_Status.Text = "Aguarde... Gravando Caixa Diário do Documento - " & Trim(array(6))

                                            'Aguarda Enquanto Visual Basic Executa todos Eventos
                                            Application.DoEvents()

                                            .AddNew()

                                            .Fields("CD_ENTIDADE").Value = txt_Cliente.Text
                                            ' CD_CONTA_SAIDA takes the accounting account.
                                            ' CD_CONTA_CORRENTE depends on the card type and uses
                                            ' one of the three account codes validated earlier.
                                            .Fields("CD_CONTA_SAIDA").Value = txt_Conta_Contabil.Text
                                            .Fields("CD_EMPRESA").Value = txt_Empresa.Text
                                            .Fields("CD_FILIAL").Value = txt_Filial.Text

                                            Select Case Trim(array(13))

                                                Case "C"

                                                    .Fields("CD_CONTA_CORRENTE").Value = txt_Conta_Corrente.Text

                                                Case "D"

                                                    .Fields("CD_CONTA_CORRENTE").Value = txt_Conta_Corrente_Debito.Text

                                                Case Else

                                                    .Fields("CD_CONTA_CORRENTE").Value = txt_Conta_Corrente_Diversos.Text

                                            End Select

                                            .Fields("CD_USUARIO").Value = Codigo_Usuario
                                            .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                            .Fields("CD_HISTORICO").Value = txt_Historico_Contabil.Text

                                            ' Both the cash date and the accounting date come from
                                            ' field 3, the emission date, not from the transaction
                                            ' date that the title uses.
                                            .Fields("DT_LANCAMENTO").Value = Mid(array(3), 7, 2) & "/" & Mid(array(3), 5, 2) & "/" & Mid(array(3), 1, 4)
                                            .Fields("DT_CONTABIL").Value = Mid(array(3), 7, 2) & "/" & Mid(array(3), 5, 2) & "/" & Mid(array(3), 1, 4)
                                            .Fields("DT_CADASTRO").Value = dDataHoje_TES
                                            .Fields("DT_ATUALIZACAO").Value = dDataHoje_TES

                                            .Fields("DS_REFERENTE").Value = "SITEF Resumo: " & Trim(array(4)) & " Comprovante: " & Trim(array(6))

                                            Vl_Complemento_SITEF = Len(array(20))
                                            Vl_Liquido_Tef = (Mid(array(20), 1, Vl_Complemento_SITEF - 2)) & "." & (Mid(array(20), Vl_Complemento_SITEF - 1, 2))

                                            .Fields("DS_OBS").Value = "Importacao Dados Via Arquivo SITEF (" & Trim(txt_Caminho_Arquivo.Text) & "). Taxa da Operadora: " & Vl_Liquido_Tef & "."

                                            .Fields("NR_DOCUMENTO").Value = array(6)
                                            .Fields("VL_ENTRADA").Value = 0

                                            Vl_Complemento_SITEF = Len(array(8))
                                            ' Gross from field 8 and net from field 10 are both
                                            ' built with a comma decimal for CDbl. The outflow is
                                            ' gross minus net. For 10000 and 9750 that is 100,00
                                            ' minus 97,50, which gives 2,5 after rounding to two
                                            ' places.
                                            Vl_dinheiro = (Mid(array(8), 1, Vl_Complemento_SITEF - 2)) & "," & (Mid(array(8), Vl_Complemento_SITEF - 1, 2))

                                            'Pegando o Valor Total para calcular a Taxa

                                            'PEGAR O LOTE DE LIQUIDO 
                                            Vl_Complemento_SITEF = Len(array(10))
                                            dVl_Sangria = (Mid(array(10), 1, Vl_Complemento_SITEF - 2)) & "," & (Mid(array(10), Vl_Complemento_SITEF - 1, 2))


                                            vDif_sangria = CDbl(Vl_dinheiro) - CDbl(dVl_Sangria)

                                            'Formatando Para poder Salvar
                                            vDif_sangria = Math.Round(CDbl(vDif_sangria), 2)

                                            ' The rounded Double is kept as text in the current
                                            ' culture. Replacing the comma turns 2,5 into 2.5
                                            ' before it reaches the field.
                                            .Fields("VL_SAIDA").Value = Replace(vDif_sangria, ",", ".")

                                            .Fields("DS_ESPECIE").Value = "Dinheiro"

                                            .Fields("CD_STATUS_INTEGRACAO_MIVORIO").Value = 0

                                            .Update()


                                            'Muda o Status
                                            st_Status.Text = "Aguarde... Contabilidando Lançamento do Documento - " & Trim(array(6))

                                            'Aguarda Enquanto Visual Basic Executa todos Eventos
                                            Application.DoEvents()

                                            'Chamando a Controladora de Negocios
                                            Exportando_Arquivos = Busca_Identity("TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS")

                                            ' SP_CONTABIL_CONTABILIZAR is called only when the key
                                            ' read back is numeric. It receives that cash-diary
                                            ' key, the branch and fixed arguments, and runs inside
                                            ' the same transaction.
                                            If IsNumeric(Exportando_Arquivos) = True Then

                                                CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & _
                                                                 Exportando_Arquivos & ", 2, " & _
                                                                 txt_Filial.Text & ", 1, 1")

                                            End If

                                        End If

                                    End With
                                End If

                            End With

                        Else

                            'Muda o Status
                            st_Status.Text = "Aguarde... Pesquisando Tabelas Temporárias do Documento - " & Trim(array(6))

                            'Aguarda Enquanto Visual Basic Executa todos Eventos
                            Application.DoEvents()


                            ' In grouped mode field 10 is split only when it has at least two
                            ' characters, because the split takes the last two characters as
                            ' cents. A one-character value such as 0 is used as it is.
                            Vl_Complemento_SITEF = Len(array(10))

                            If CDbl(Vl_Complemento_SITEF) > 1 Then

                                Vl_total = (Mid(array(10), 1, Vl_Complemento_SITEF - 2)) & "." & (Mid(array(10), Vl_Complemento_SITEF - 1, 2))

                            Else

                                Vl_total = array(10)

                            End If

                            With RsTabelasTemporarias

                                If .State = 1 Then .Close()


                                ' A staged line counts as a duplicate when document, company,
                                ' branch, client and amount match. Decimal.Parse with the
                                ' invariant culture reads 123.45 regardless of regional settings
                                ' and writes it back the same way, so the SQL number keeps a dot.
                                SqlPesq = "SELECT * FROM DBO.TMP_FINANCEIRO_SITEF " & _
                                          "WHERE (NR_DOCUMENTO = '" & Replace(Trim(array(6)), "'", "''") & "') " & _
                                          "AND (CD_EMPRESA = " & txt_Empresa.Text & " ) " & _
                                          "AND (CD_FILIAL = " & txt_Filial.Text & " ) " & _
                                          "AND CD_CLIENTE = (" & txt_Cliente.Text & ") " & _
                                          "AND  (VL_TITULO = " & Decimal.Parse(Vl_total, NumberStyles.Number, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture) & ")"

                                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                SqlPesq = String.Empty


                                'Muda o Status
                                st_Status.Text = "Aguarde... Gravando Tabelas Temporárias do Documento - " & Trim(array(6))

                                'Aguarda Enquanto Visual Basic Executa todos Eventos
                                Application.DoEvents()

                                ' Staged rows store the wallet, payment form and transaction type
                                ' resolved from field 13, so the grouping query can sum by them.
                                If .RecordCount <= 0 Then

                                    .AddNew()


                                    .Fields("CD_EMPRESA").Value = txt_Empresa.Text
                                    .Fields("CD_FILIAL").Value = txt_Filial.Text
                                    .Fields("CD_CLIENTE").Value = txt_Cliente.Text


                                    Select Case Trim(array(13))
                                        Case "C"

                                            .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                                            .Fields("CD_FORMA_PAGAMENTO").Value = txt_FormaPagamento.Text
                                            .Fields("NR_TIPO_TRANSACAO_TEF").Value = "02"

                                        Case "D"

                                            .Fields("CD_CARTEIRA").Value = txt_Carteira_Debito.Text
                                            .Fields("CD_FORMA_PAGAMENTO").Value = txt_Forma_Pagamento_Debito.Text
                                            .Fields("NR_TIPO_TRANSACAO_TEF").Value = "01"

                                        Case Else

                                            .Fields("CD_CARTEIRA").Value = txt_Carteira_Diversos.Text
                                            .Fields("CD_FORMA_PAGAMENTO").Value = txt_Forma_Pagamento_Diversos.Text
                                            .Fields("NR_TIPO_TRANSACAO_TEF").Value = "01"

                                    End Select

                                    ' CD_USUARIO ties the row to the current user. This matches
                                    ' the delete before the loop and the WHERE clause of the
                                    ' grouping query.
                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                    'Pegando a Data de Emissão do Lote
                                    .Fields("DT_EMISSAO").Value = Mid(array(3), 7, 2) & "/" & Mid(array(3), 5, 2) & "/" & Mid(array(3), 1, 4)

                                    'Data Lançamento
                                    .Fields("DT_LANCAMENTO").Value = Mid(array(11), 7, 2) & "/" & Mid(array(11), 5, 2) & "/" & Mid(array(11), 1, 4)
                                    .Fields("DT_CADASTRO").Value = dDataHoje_Caixa

                                    Vl_Complemento_SITEF = Len(array(10))

                                    ' VL_TITULO and VL_LIQUIDO both take field 10, and VL_BRUTO
                                    ' takes field 8. The grouping query later derives the fee from
                                    ' the difference of their sums.
                                    .Fields("VL_TITULO").Value = (Mid(array(10), 1, Vl_Complemento_SITEF - 2)) & "." & (Mid(array(10), Vl_Complemento_SITEF - 1, 2))
                                    .Fields("VL_LIQUIDO").Value = (Mid(array(10), 1, Vl_Complemento_SITEF - 2)) & "." & (Mid(array(10), Vl_Complemento_SITEF - 1, 2))

                                    Vl_Complemento_SITEF = Len(array(8))
                                    .Fields("VL_BRUTO").Value = (Mid(array(8), 1, Vl_Complemento_SITEF - 2)) & "." & (Mid(array(8), Vl_Complemento_SITEF - 1, 2))


                                    .Fields("NR_DOCUMENTO").Value = array(6)
                                    ' The trimmed operation letter is kept so the grouping pass
                                    ' can choose the counters, card column and current account
                                    ' again. That is why the grouped title can compare it without
                                    ' Trim.
                                    .Fields("DS_OPERACAO").Value = Trim(array(13))

                                    If CDbl(array(12)) > 0 Then
                                        .Fields("NR_PARCELA").Value = array(12)
                                    Else
                                        .Fields("NR_PARCELA").Value = 1
                                    End If

                                    .Update()

                                End If

                            End With

                        End If


                    ' Type 9 closes the reader and leaves the loop before any further ReadLine is
                    ' attempted.
                    Case "9"
                        arquivo.Close()

                        'Saindo do Loop
                        Exit Do

                End Select

                ' The next line is read at the bottom of the loop, so the line read before the
                ' loop is processed first. A blank line splits into a single empty field, and the
                ' check below ends the loop.
                array = Split(Replace(arquivo.ReadLine, Chr(34), ""), ";")

                'Verifica se a Variável está vazia
                If (String.IsNullOrEmpty(array(0)) = True) Then
                    'Saindo do Loop
                    Exit Do
                End If

                ' The bar advances once per line read after the first.
                With ProgressBar
                    .Value += 1
                End With

            Loop

            arquivo.Close()

            ' The bar is set to its maximum, since lines that end the loop early can leave it
            ' short.
            ProgressBar.Value = Str

            ' The grouping pass runs only when lines were staged instead of written directly.
            If cmb_AgruparLcto.SelectedIndex = 1 Then

                'Muda o Status
                st_Status.Text = "Aguarde... Agrupando Dados das Tabelas Temporárias"

                'Aguarda Enquanto Visual Basic Executa todos Eventos
                Application.DoEvents()

                ' Counters and totals are reset because in this mode they describe the groups
                ' written, not the file lines. The type 1 branch does not touch them while
                ' staging.
                QtdLinhasCredito = "0"
                QtdLinhasDebito = "0"
                QtdLinhasTicket = "0"
                Vl_Debito = "0"
                Vl_Credito = "0"
                Vl_Ticket = "0"

                With RsTabelasTemporarias

                    If .State = 1 Then .Close()

                    ' Lines are summed per company, branch, client, emission date, launch date,
                    ' wallet, payment form, operation, installment number and transaction type.
                    ' Two credit lines sharing all of these collapse into one row. VL_SAIDA is the
                    ' gross sum minus the net sum, so gross 100.00 against net 97.50 gives 2.50.
                    SqlPesq = "SELECT CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DT_EMISSAO, DT_LANCAMENTO, " & _
                                " SUM(VL_TITULO) AS VL_TITULO, " & _
                                "SUM(VL_LIQUIDO) AS VL_LIQUIDO, " & _
                                "SUM(VL_BRUTO) AS VL_BRUTO, " & _
                                "SUM(VL_BRUTO) - SUM(VL_LIQUIDO) AS VL_SAIDA, " & _
                                "DS_OPERACAO, " & _
                                "NR_PARCELA, " & _
                                "NR_TIPO_TRANSACAO_TEF " & _
                                "FROM DBO.TMP_FINANCEIRO_SITEF " & _
                                " WHERE CD_USUARIO = " & Codigo_Usuario & _
                                " GROUP BY CD_EMPRESA, CD_FILIAL, CD_CLIENTE, DT_EMISSAO, " & _
                                "DT_LANCAMENTO, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_OPERACAO, NR_PARCELA,NR_TIPO_TRANSACAO_TEF"

                    .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    SqlPesq = String.Empty

                    ' With no staged rows for this user, nothing further is written and the commit
                    ' follows.
                    If .RecordCount > 0 Then

                        'Muda o Status
                        st_Status.Text = "Aguarde... Gravando Movimento Agrupado - " & .Fields("DT_LANCAMENTO").Value

                        'Aguarda Enquanto Visual Basic Executa todos Eventos
                        Application.DoEvents()

                        ' The bar is reused to count groups rather than file lines.
                        ProgressBar.Maximum = .RecordCount

                        ProgressBar.Value = 0

                        Do While .EOF = False

                            With RsDocumentoRecebimento

                                If .State = 1 Then .Close()

                                ' A grouped title is matched by company, branch, summed amount,
                                ' client and emission date. The comma in the summed amount is
                                ' replaced so the SQL literal uses a dot.
                                SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER " & _
                                           "WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") " & _
                                           "AND ( CD_FILIAL = " & txt_Filial.Text & ") " & _
                                           "AND (VL_TITULO = " & Replace(RsTabelasTemporarias.Fields("VL_TITULO").Value, ",", ".") & ") " & _
                                           "AND (CD_CLIENTE =" & txt_Cliente.Text & ") " & _
                                           "AND (DT_EMISSAO = CONVERT(DATETIME,'" & Format(CDate(RsTabelasTemporarias.Fields("DT_EMISSAO").Value), "yyyyMMdd") & "', 103))"

                                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                SqlPesq = String.Empty

                                'Muda o Status
                                st_Status.Text = "Aguarde... Gravando Contas à Receber do Documento"

                                'Aguarda Enquanto Visual Basic Executa todos Eventos
                                Application.DoEvents()

                                ' A group that already has a matching title gets neither a title
                                ' nor an installment, but its cash-diary step below still runs.
                                If .RecordCount <= 0 Then

                                    .AddNew()

                                    .Fields("CD_EMPRESA").Value = txt_Empresa.Text
                                    .Fields("CD_FILIAL").Value = txt_Filial.Text
                                    .Fields("CD_CLIENTE").Value = txt_Cliente.Text
                                    .Fields("CD_CARTEIRA").Value = RsTabelasTemporarias.Fields("CD_CARTEIRA").Value
                                    .Fields("CD_FORMA_PAGAMENTO").Value = RsTabelasTemporarias.Fields("CD_FORMA_PAGAMENTO").Value
                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                                    .Fields("DT_EMISSAO").Value = RsTabelasTemporarias.Fields("DT_EMISSAO").Value
                                    .Fields("DT_LANCAMENTO").Value = RsTabelasTemporarias.Fields("DT_LANCAMENTO").Value
                                    .Fields("DT_CADASTRO").Value = dDataHoje_Caixa
                                    .Fields("DT_ATUALIZACAO").Value = dDataHoje_TES

                                    ' DS_OBS quotes the group's summed gross value, so the stored
                                    ' title shows the amount before fees.
                                    .Fields("DS_OBS").Value = "Importacao Dados Via Arquivo SITEF (" & Trim(txt_Caminho_Arquivo.Text) & ") Valor Bruto: " & RsTabelasTemporarias.Fields("VL_BRUTO").Value & "."

                                    .Fields("DS_REFERENTE").Value = "SITEF Resumo: Lançamento AGRUPADO."
                                    ' Grouped titles have no single source line, so they carry NSU
                                    ' 0 and the fixed document number 999999999 set below.
                                    .Fields("NR_SITEF_NSU").Value = 0


                                    ' An installment number of zero in the group is stored as 1,
                                    ' as in the direct path.
                                    If RsTabelasTemporarias.Fields("NR_PARCELA").Value = 0 Then
                                        .Fields("NR_PARCELAS").Value = 1

                                    Else
                                        .Fields("NR_PARCELAS").Value = RsTabelasTemporarias.Fields("NR_PARCELA").Value
                                    End If

                                    ' The counters and totals grow per group here, and the summed
                                    ' VL_TITULO goes to the credit column for C and to the debit
                                    ' column for D and anything else.
                                    Select Case RsTabelasTemporarias.Fields("DS_OPERACAO").Value
                                        Case "D"

                                            QtdLinhasDebito = QtdLinhasDebito + 1
                                            Vl_Debito = Vl_Debito + CDbl(RsTabelasTemporarias.Fields("VL_TITULO").Value)
                                            .Fields("VL_CARTAO_DEBITO").Value = RsTabelasTemporarias.Fields("VL_TITULO").Value

                                        Case "C"
                                            QtdLinhasCredito = QtdLinhasCredito + 1
                                            Vl_Credito = Vl_Credito + CDbl(RsTabelasTemporarias.Fields("VL_TITULO").Value)
                                            .Fields("VL_CARTAO_CREDITO").Value = RsTabelasTemporarias.Fields("VL_TITULO").Value

                                        Case Else

                                            QtdLinhasTicket = QtdLinhasTicket + 1
                                            Vl_Ticket = Vl_Ticket + CDbl(RsTabelasTemporarias.Fields("VL_TITULO").Value)
                                            .Fields("VL_CARTAO_DEBITO").Value = RsTabelasTemporarias.Fields("VL_TITULO").Value

                                    End Select

                                    .Fields("NR_TIPO_TRANSACAO_TEF").Value = RsTabelasTemporarias.Fields("NR_TIPO_TRANSACAO_TEF").Value

                                    .Fields("VL_TITULO").Value = RsTabelasTemporarias.Fields("VL_TITULO").Value
                                    .Fields("NR_DOCUMENTO").Value = "999999999"

                                    .Fields("X_GEROU_PARCELAS").Value = 0
                                    .Fields("X_MOVIMENTA_LIMITE_CREDITO").Value = 0
                                    .Fields("VL_COTACAO").Value = 0
                                    .Fields("VL_TITULO_MOEDA").Value = 0
                                    .Fields("X_BOLETO_AGRUPADO").Value = 0
                                    .Fields("DS_ESPECIE").Value = "PDV"

                                    .Update()

                                    ' The new title's key links the installment through
                                    ' CD_LANCAMENTO. It must be read right after this Update.
                                    Cod_Identity_Recebimento = Busca_Identity("TBL_FINANCEIRO_TITULOS_ARECEBER")

                                    'Muda o Status
                                    st_Status.Text = "Aguarde... Pesquisando Parcelas do Contas à Receber"

                                    'Aguarda Enquanto Visual Basic Executa todos Eventos
                                    Application.DoEvents()

                                    With RsDocumentoRecebimentoParcelas

                                        If .State = 1 Then .Close()

                                        SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS " & _
                                                   "WHERE (CD_LANCAMENTO = '" & Cod_Identity_Recebimento & "')"

                                        .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                        SqlPesq = String.Empty

                                        'Muda o Status
                                        st_Status.Text = "Aguarde... Gravando Parcelas do Contas à Receber do Lançamento - " & Cod_Identity_Recebimento

                                        'Aguarda Enquanto Visual Basic Executa todos Eventos
                                        Application.DoEvents()

                                        If .RecordCount <= 0 Then

                                            .AddNew()

                                            .Fields("CD_LANCAMENTO").Value = Cod_Identity_Recebimento

                                            If RsTabelasTemporarias.Fields("NR_PARCELA").Value = 0 Then
                                                .Fields("NR_PARCELA").Value = 1

                                            Else
                                                .Fields("NR_PARCELA").Value = RsTabelasTemporarias.Fields("NR_PARCELA").Value
                                            End If

                                            .Fields("CD_USUARIO").Value = Codigo_Usuario
                                            .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                                            ' The due date is the group's launch date, and the
                                            ' amount is the group's summed VL_TITULO with zero
                                            ' balance.
                                            .Fields("DT_VENCIMENTO").Value = RsTabelasTemporarias.Fields("DT_LANCAMENTO").Value

                                            .Fields("VL_PARCELA").Value = RsTabelasTemporarias.Fields("VL_TITULO").Value
                                            .Fields("VL_SALDO").Value = 0

                                            .Fields("NR_ATRASO").Value = 0

                                            .Fields("DT_CADASTRO").Value = dDataHoje_TES
                                            .Fields("DT_ATUALIZACAO").Value = dDataHoje_TES

                                            .Fields("VL_PARCELA_MOEDA").Value = 0

                                            .Update()

                                        End If

                                    End With

                                End If

                            End With

                            'Gerando Taxas Caixa Diário
                            If cmb_GeraTaxasCaixaDiario.SelectedIndex = 0 Then

                                ' The history suffix is computed before the lookup because it is
                                ' part of the DS_OBS text that identifies an earlier grouped
                                ' entry. The same three texts are set again when writing, so the
                                ' lookup and the stored value stay in step.
                                Select Case Trim(RsTabelasTemporarias.Fields("DS_OPERACAO").Value)
                                    Case "C"

                                        Complemento_Historico = "Lançamento relativo ao Cartão de Crédito."

                                    Case "D"

                                        Complemento_Historico = "Lançamento relativo ao Cartão de Débito."

                                    Case Else

                                        Complemento_Historico = "Lançamento relativo aos Diversos (Ticket Eletrônico)."

                                End Select

                                With RsDocumentoRecebimentoCaixaDiario

                                    'Muda o Status
                                    st_Status.Text = "Aguarde... Pesquisando Lançamentos do Caixa Diário do Documento "

                                    'Aguarda Enquanto Visual Basic Executa todos Eventos
                                    Application.DoEvents()

                                    If .State = 1 Then .Close()

                                    ' A match requires company, branch, summed outflow, client,
                                    ' the emission date as DT_LANCAMENTO and the exact DS_OBS text
                                    ' built from the path and the suffix.
                                    SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS " & _
                                               "WHERE (CD_EMPRESA = " & txt_Empresa.Text & ") " & _
                                               "AND (CD_FILIAL = " & txt_Filial.Text & ") " & _
                                               "AND (VL_SAIDA = " & Replace(RsTabelasTemporarias.Fields("VL_SAIDA").Value, ",", ".") & ") " & _
                                               "AND (CD_ENTIDADE =" & txt_Cliente.Text & ") " & _
                                               "AND (DT_LANCAMENTO = CONVERT(DATETIME,'" & Format(CDate(RsTabelasTemporarias.Fields("DT_EMISSAO").Value), "yyyyMMdd") & "',103)) " & _
                                               "AND (DS_OBS = 'Importacao Dados Via Arquivo SITEF (" & Replace(Trim(txt_Caminho_Arquivo.Text), "'", "''") & "). " & _
                                                                "LANÇAMENTOS SITEF AGRUPADOS. " & Complemento_Historico & "')"

                                    .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                    SqlPesq = String.Empty

                                    ' An entry is written and sent to accounting only when no
                                    ' matching grouped entry exists yet.
                                    If .RecordCount <= 0 Then

                                        'Muda o Status
                                        st_Status.Text = "Aguarde... Gravando Caixa Diário"

                                        'Aguarda Enquanto Visual Basic Executa todos Eventos
                                        Application.DoEvents()

                                        .AddNew()

                                        .Fields("CD_ENTIDADE").Value = txt_Cliente.Text
                                        .Fields("CD_CONTA_SAIDA").Value = txt_Conta_Contabil.Text
                                        .Fields("CD_EMPRESA").Value = txt_Empresa.Text
                                        .Fields("CD_FILIAL").Value = txt_Filial.Text

                                        Complemento_Historico = ""

                                        Select Case Trim(RsTabelasTemporarias.Fields("DS_OPERACAO").Value)

                                            Case "C"

                                                .Fields("CD_CONTA_CORRENTE").Value = txt_Conta_Corrente.Text
                                                Complemento_Historico = "Lançamento relativo ao Cartão de Crédito."

                                            Case "D"

                                                .Fields("CD_CONTA_CORRENTE").Value = txt_Conta_Corrente_Debito.Text
                                                Complemento_Historico = "Lançamento relativo ao Cartão de Débito."

                                            Case Else

                                                .Fields("CD_CONTA_CORRENTE").Value = txt_Conta_Corrente_Diversos.Text
                                                Complemento_Historico = "Lançamento relativo aos Diversos (Ticket Eletrônico)."

                                        End Select

                                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                        .Fields("CD_HISTORICO").Value = txt_Historico_Contabil.Text

                                        ' Both cash and accounting dates take the group's emission
                                        ' date, which is the same date the lookup compares against
                                        ' DT_LANCAMENTO.
                                        .Fields("DT_LANCAMENTO").Value = RsTabelasTemporarias.Fields("DT_EMISSAO").Value
                                        .Fields("DT_CONTABIL").Value = RsTabelasTemporarias.Fields("DT_EMISSAO").Value

                                        .Fields("DT_CADASTRO").Value = dDataHoje_Caixa
                                        .Fields("DT_ATUALIZACAO").Value = dDataHoje_TES

                                        .Fields("DS_REFERENTE").Value = "SITEF Resumo: Agrupado. " & Complemento_Historico

                                        .Fields("DS_OBS").Value = "Importacao Dados Via Arquivo SITEF (" & Trim(txt_Caminho_Arquivo.Text) & "). " & _
                                                                  "LANÇAMENTOS SITEF AGRUPADOS. " & Complemento_Historico

                                        .Fields("NR_DOCUMENTO").Value = "999999999"

                                        .Fields("VL_ENTRADA").Value = 0
                                        ' The outflow comes from the aggregate query, gross sum
                                        ' minus net sum, and is stored without further rounding.
                                        .Fields("VL_SAIDA").Value = RsTabelasTemporarias.Fields("VL_SAIDA").Value

                                        .Fields("DS_ESPECIE").Value = "Dinheiro"

                                        .Fields("CD_STATUS_INTEGRACAO_MIVORIO").Value = 0

                                        .Update()

                                        'Muda o Status
                                        st_Status.Text = "Aguarde... Contabilidando Lançamento do Documento Agrupado."

                                        'Aguarda Enquanto Visual Basic Executa todos Eventos
                                        Application.DoEvents()

                                        'Chamando a Controladora de Negocios
                                        Exportando_Arquivos = Busca_Identity("TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS")

                                        ' As in the direct path, accounting runs only when the key
                                        ' read back is numeric, and it stays inside the
                                        ' transaction.
                                        If IsNumeric(Exportando_Arquivos) = True Then

                                            CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & _
                                                             Exportando_Arquivos & ", 2, " & _
                                                             txt_Filial.Text & ", 1, 1")

                                        End If

                                    End If

                                End With

                            End If

                            ProgressBar.Value = ProgressBar.Value + 1

                            ' Advances to the next group so the loop eventually reaches EOF.
                            .MoveNext()

                        Loop

                    End If

                End With

            End If

            ' The commit is reached only after every line and every group has been written without
            ' an exception.
            CnBanco.CommitTrans()

            Call Loading_Fim()

            ' The summary counts file lines in direct mode and groups in grouped mode, since the
            ' counters were recounted after grouping.
            MsgBox("Importação Concluída com sucesso!" & vbCrLf & vbCrLf & _
                    "Quantidade Linhas Crédito: " & QtdLinhasCredito & vbCrLf & _
                    "Valor dos Lançamentos de Crédito: " & Vl_Credito & vbCrLf & _
                    "Quantidade Linhas Débito: " & QtdLinhasDebito & vbCrLf & _
                    "Valor dos Lançamentos de Débito: " & Vl_Debito & vbCrLf & _
                     "Quantidade Linhas Diversos: " & QtdLinhasTicket & vbCrLf & _
                     "Valor dos Lançamentos Diversos: " & Vl_Ticket, MsgBoxStyle.Information, My.Application.Info.Title)


        Catch ex As Exception
            ' On failure the reader is closed, the loading indicator is ended and everything since
            ' BeginTrans is undone, including the staging delete. Trata_Erros receives the message
            ' and this method's name.
            arquivo.Close()
            Call Loading_Fim()
            CnBanco.RollbackTrans()
            Trata_Erros(ex.Message & vbCrLf & _
                 "Natureza do Evento: " & _
                  System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        Finally
            ' Runs on both paths. Each recordset may be open or closed at this point, and
            ' Fecha_Recordset checks which.
            Fecha_Recordset(RsDocumentoRecebimento)
            Fecha_Recordset(RsDocumentoRecebimentoParcelas)
            Fecha_Recordset(RsDocumentoRecebimentoCaixaDiario)
            Fecha_Recordset(RsTabelasTemporarias)
        End Try

    End Sub

    ''' <summary>
    ''' Closes a recordset only when its state is 1 (open). A pending edit or AddNew is cancelled
    ''' first, but only when the cursor is on a record, because at BOF or EOF there is no current
    ''' record to cancel.
    ''' </summary>
    Private Sub Fecha_Recordset(ByVal Rs As ADODB.Recordset)
        If Rs.State = 1 Then
            If Not (Rs.BOF Or Rs.EOF) AndAlso Rs.EditMode <> EditModeEnum.adEditNone Then Rs.CancelUpdate()
            Rs.Close()
        End If
    End Sub

#End Region

#End Region

End Class

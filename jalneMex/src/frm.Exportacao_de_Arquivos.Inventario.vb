' Exports a supplier accounts-payable report to a pipe-delimited text file, driven by the company,
' branch and due-date fields on the form. The method works in two phases against the shared
' connection `Variaveis.CnBanco`. First it clears and refills `TMP_FINANCEIRO_CONTAS_APAGAR` for
' the current user with payable installments and with advance balances. Then it reads that table
' back one supplier at a time and writes layout header rows (type 0), a supplier row (1),
' installment rows (2), supplier totals (3) and a grand total (9). The progress bar, the main
' form's status text and the TreeView summary report progress, and `Loading_Inicia` is paired with
' `Loading_Fim` on every exit path.
Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form

    Public Sub Contas_a_Pagar_Fornecedor()
        ' Declared outside the Try so the Catch block can close a half-written file.
        Dim DestinoArquivo As System.IO.StreamWriter = Nothing

        Try

            Call Procedures.Loading_Inicia()

            ' Start time for the elapsed-seconds figure shown in the TreeView after the export.
            Dim dt_Inicio As DateTime = Now()
            Static dt_Fim As DateTime = Nothing
            Dim dt_Dados As TimeSpan

            Progress_Bar.Minimum = 0
            Progress_Bar.Value = 0

            'Declara e Define as Variáveis Locais
            Dim qt_Segundos() As String

            ' Grand-total accumulators: despite their names, "Credito" sums installment values,
            ' "Debito" sums payments and `vl_Total_Saldo` sums balances across all suppliers.
            Dim vl_Total_Movimento_Credito As Decimal = 0
            Dim vl_Total_Movimento_Debito As Decimal = 0
            Dim vl_Total_Saldo As Decimal = 0
            Dim vl_Total_Movimento_Credito_Saldo As Decimal = 0
            Dim vl_Total_Movimento_Debito_Saldo As Decimal = 0
            Dim vl_Total_Movimento_Geral_Saldo_Final As Decimal = 0
            Dim Nm_Sql As String = String.Empty
            Dim Ds_Sql As String = String.Empty
            Dim Ds_Inicio As String = String.Empty
            ' Captured once and used for the file-name stamp, the advance rows' dates and every
            ' days-overdue calculation.
            Dim DtInicial As DateTime = Now
            Dim DtFinal As DateTime = Nothing
            Dim Ds_DtInicial As String
            Dim Ds_DtFinal As String
            Dim Rst_Cursor As ADODB.Recordset
            Dim Rst_Dados As ADODB.Recordset

            Ds_DtInicial = Funcoes.Busca_DataHora_Servidor(1)
            ' Implicitly converts the DateTime to text and keeps the first 11 characters, so with
            ' a day/month/year culture "25/03/2024 10:15:00" becomes "25_03_2024 " (trailing space
            ' included) in the file name.
            Ds_DtInicial = Replace(DtInicial, "/", "_").Substring(0, 11)
            Ds_DtFinal = String.Empty

            ' The file name combines the base folder, the period stored in `Variaveis` and the
            ' run-date stamp; an existing file with the same name is deleted so the export always
            ' starts empty.
            Ds_DtFinal = Ds_Caminho_Padrao & "Contas_a_Pagar__" & Variaveis.Dt_Inicial & "--" & Variaveis.Dt_Final & "___" & Ds_DtInicial & ".txt"
            If System.IO.File.Exists(Ds_DtFinal) = True Then
                System.IO.File.Delete(Ds_DtFinal)
            End If

            DestinoArquivo = System.IO.File.CreateText(Ds_DtFinal)

            Dim Rst_Dados_Filiais As ADODB.Recordset
            Dim Rst_Cursor_Filiais As ADODB.Recordset
            Dim Ds_Filial As String

            ' With no branch typed, every branch of the company is included, so a branch list is
            ' built from `TBL_EMPRESAS_FILIAIS`.
            If Trim(txt_Filial.Text) = "" Then
                Rst_Cursor_Filiais = New ADODB.Recordset
                Rst_Dados_Filiais = Rst_Cursor_Filiais
                With Rst_Dados_Filiais
                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With
                Ds_Sql = "SELECT CD_FILIAL, DS_FILIAL " & _
                  "FROM DBO.TBL_EMPRESAS_FILIAIS " & _
                  "WHERE CD_EMPRESA = " & CLng(txt_Empresa.Text) & ""
                Call Funcoes.Abrir_RecordSet(Rst_Cursor_Filiais, Ds_Sql)
                Ds_Sql = String.Empty
                ' Several branches are joined as "1;2;3" and the trailing semicolon is cut off;
                ' with a single row its code is used directly.
                If Rst_Dados_Filiais.RecordCount > 1 Then
                    Ds_Filial = ""
                    Do While Rst_Dados_Filiais.EOF = False
                        Ds_Filial = Ds_Filial & Rst_Dados_Filiais.Fields("CD_FILIAL").Value & ";"
                        Rst_Dados_Filiais.MoveNext()
                    Loop
                    Ds_Filial = Mid(Ds_Filial, 1, (Len(Ds_Filial) - 1))
                Else
                    Ds_Filial = Rst_Dados_Filiais.Fields("CD_FILIAL").Value
                End If
                Rst_Dados_Filiais.Close()
                Rst_Cursor_Filiais = Nothing
                ' Turns the list into an OR chain: "1;2;3" becomes "(CD_FILIAL = 1 OR CD_FILIAL =
                ' 2 OR CD_FILIAL = 3) AND (CD_EMPRESA = n)".
                Nm_Sql = "(CD_FILIAL = " & Replace(Ds_Filial, ";", " OR CD_FILIAL = ") & ") AND " & _
                        "(CD_EMPRESA = " & CLng(txt_Empresa.Text) & ")"
                Rst_Dados_Filiais = Nothing
            Else
                Nm_Sql = " (CD_FILIAL = " & CLng(txt_Filial.Text) & ") AND " & _
                        "(CD_EMPRESA =  " & CLng(txt_Empresa.Text) & ")"
                ' Keeps `Ds_Filial` in the same format as the multi-branch case so the advances
                ' filter below can reuse it.
                Ds_Filial = CLng(txt_Filial.Text).ToString
            End If

            'Where Conta a Pagar - Fornecedor.
            Nm_Sql = Nm_Sql & " AND (CD_LANCAMENTO > 0)"
            ' The form dates are reformatted as yyyy-MM-dd and passed to CONVERT with style 102,
            ' so the due-date range does not depend on the client's date format.
            Nm_Sql = Nm_Sql & " AND (DT_VENCIMENTO BETWEEN " & _
                     "CONVERT(DATETIME, '" & Format(CType(txt_DtInicial.Text, Date), "yyyy-MM-dd") & "', 102) AND " & _
                     "CONVERT(DATETIME, '" & Format(CType(txt_DtFinal.Text, Date), "yyyy-MM-dd") & "', 102))"

            'Limpa a Tabela Temporaria
            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            ' Lets the status-bar text repaint before the long-running SQL statements block the UI
            ' thread.
            Application.DoEvents()

            ' Rows are keyed by `CD_USUARIO`, so only this user's previous output is removed and
            ' concurrent users do not overwrite each other.
            Variaveis.CnBanco.Execute("DELETE FROM DBO.TMP_FINANCEIRO_CONTAS_APAGAR " & _
                                "WHERE (CD_USUARIO = " & Variaveis.Codigo_Usuario & ")")

            'Inclui os Dados na Tabela Temporaria
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados do Contas a Pagar."
            Application.DoEvents()

            Dim NmSql1 As String
            ' Copies the filtered payable installments into the temp table, tagging them with
            ' origin 'CR' and leaving the currency columns NULL.
            NmSql1 = "INSERT INTO DBO.TMP_FINANCEIRO_CONTAS_APAGAR(" & _
                      "CD_USUARIO, " & _
                      "            CD_LANCAMENTO, CD_CARTEIRA, CD_FORMA_PAGAMENTO, NR_PARCELA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, " & _
                      "CD_REGIAO, DT_EMISSAO, DT_VENCIMENTO, DT_LANCAMENTO, " & _
                      "DS_REFERENTE, DS_ORIGEM, NR_DOCUMENTO, NR_PARCELAS, VL_PARCELA, VL_PAGAMENTO, VL_SALDO, " & _
                      "CD_MOEDA,   DS_MOEDA,       VL_COTACAO) " & _
                      "SELECT " & _
                      vbTab & "                      " & vbTab & vbTab & "      " & Variaveis.Codigo_Usuario & ", " & _
                      "CD_LANCAMENTO, CD_CARTEIRA, CD_FORMA_PAGAMENTO, NR_PARCELA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, " & _
                      "CD_REGIAO, DT_EMISSAO, DT_VENCIMENTO, DT_LANCAMENTO, " & _
                      "DS_REFERENTE, 'CR',      NR_DOCUMENTO, NR_PARCELAS, VL_PARCELA, VL_PAGAMENTO, VL_SALDO, " & _
                      "NULL, NULL, NULL " & _
                      "FROM DBO.SRE_FINANCEIRO_TITULOS_APAGAR " & _
                      "WHERE " & Nm_Sql

            Variaveis.CnBanco.Execute(NmSql1)

            'Gera dados de Adiantamentos
            Nm_Sql = "(CD_ID > 0) AND (X_ADTO_FORNECEDOR = 1) AND (CD_EMPRESA = " & CLng(txt_Empresa.Text) & ")"
            ' Advances are filtered by company and branch only, not by due date, so every open
            ' advance balance appears in the report.
            Nm_Sql = Nm_Sql & " AND " & _
                     "( CD_FILIAL = " & Replace(Ds_Filial, ";", " OR CD_FILIAL = ") & ")"

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados de Adiantamentos."
            Application.DoEvents()

            ' Inserts one row per company, branch and entity with launch code 0, installment 1 of
            ' 1, document '0' and both dates set to the run date. The balance is the negated net:
            ' entries of 500 and exits of 200 give a `VL_SALDO` of -300.
            Variaveis.CnBanco.Execute("INSERT INTO DBO.TMP_FINANCEIRO_CONTAS_APAGAR(" & _
                                      "CD_USUARIO, " & _
                                      "         CD_LANCAMENTO, NR_PARCELA, CD_EMPRESA, CD_FILIAL, " & _
                                      "CD_FORNECEDOR, " & _
                                      "DT_EMISSAO,                                                              " & _
                                      "DT_VENCIMENTO,                                                            " & _
                                      "DS_REFERENTE,                 " & _
                                      "DS_ORIGEM,  NR_DOCUMENTO, NR_PARCELAS, VL_SALDO) " & _
                                      "SELECT " & _
                                      vbTab & "                      " & vbTab & "      " & _
                                      Variaveis.Codigo_Usuario & " , 0,             1,          CD_EMPRESA, CD_FILIAL, CD_ENTIDADE,   " & _
                                      "CONVERT(DATETIME, '" & Format(CType(DtInicial, Date), "yyyy-MM-dd") & "', 102), " & _
                                      "CONVERT(DATETIME, '" & Format(CType(DtInicial, Date), "yyyy-MM-dd") & "', 102), " & _
                                      "'Adiantamento de Fornecedor', 'ADT',      '0',           1,           " & _
                                      "SUM(VL_ENTRADA - VL_SAIDA) * -1 " & _
                                      "FROM DBO.SRE_REL_ENTIDADES_ADIANTAMENTOS " & _
                                      "WHERE (" & Nm_Sql & ") " & _
                                      "GROUP BY CD_EMPRESA, CD_FILIAL, CD_ENTIDADE")

            ' If the user has no rows after both inserts, the method closes the empty file and
            ' returns without any message.
            If Funcoes.Busca_RecordCount("TMP_FINANCEIRO_CONTAS_APAGAR", "CD_USUARIO = " & Variaveis.Codigo_Usuario) = False Then
                DestinoArquivo.Close()
                Call Procedures.Loading_Fim()
                Exit Sub
            End If

            Rst_Dados = New ADODB.Recordset
            Rst_Cursor = Rst_Dados
            With Rst_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Rst_Parcela As ADODB.Recordset

            ' A second client-side recordset, opened and closed once per supplier to read that
            ' supplier's installments.
            Rst_Parcela = New ADODB.Recordset
            With Rst_Parcela
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' Yields one row per distinct supplier in the temp table, ordered by name, and this
            ' order drives the order of the blocks in the file.
            Ds_Sql = "SELECT DS_ENTIDADE AS DS_FORNECEDOR, CD_FORNECEDOR FROM " & _
                     "TBL_ENTIDADES AS ENT INNER JOIN TMP_FINANCEIRO_CONTAS_APAGAR AS CP " & _
                     "ON CP.CD_FORNECEDOR = ENT.CD_ENTIDADE " & _
                     "WHERE CP.CD_USUARIO = " & Variaveis.Codigo_Usuario & " " & _
                     "GROUP BY DS_ENTIDADE, CD_FORNECEDOR " & _
                     "ORDER BY DS_ENTIDADE"

            Rst_Dados.Open(Ds_Sql)

            If Rst_Dados.RecordCount > 0 Then

                Progress_Bar.Maximum = Rst_Dados.RecordCount

                ' Type-0 rows describe the layout: the third field names the record type (1, 2, 3
                ' or 9) and the rest list its column titles.
                Ds_Inicio = "|" & "0" & "|" & "1" & "|" & "CODIGO_DA_ENTIDADE" & "|" & _
                                             "NOME_ENTIDADE" & "|"

                Ds_Inicio = Ds_Inicio & vbNewLine & "|" & "0" & "|" & "2" & "|" & "FILIAL" & "|" & _
                                             "CD LANCAMENTO" & "|" & "NR DOCUMENTO" & "|" & "NUMERO_PARCELA" & "|" & "REFERENTE" & "|" & _
                                             "DATA_EMISSAO" & "|" & "DIAS ATRASADOS" & "|" & "DATA_VENCIMENTO" & "|" & "VALOR_PARCELA" & "|" & _
                                             "VALOR_PAGAMENTO" & "|" & "VALOR_SALDO" & "|"

                Ds_Inicio = Ds_Inicio & vbNewLine & "|" & "0" & "|" & "3" & "|" & "TOTAL_PARCELAS_ENTIDADE" & "|" & _
                                             "TOTAL_PAGAMENTOS_ENTIDADE" & "|" & "SALDO_TOTAL_ENTIDADE" & "|"

                Ds_Inicio = Ds_Inicio & vbNewLine & "|" & "0" & "|" & "9" & "|" & "VALOR_MONTANTE_TODAS_PARCELAS" & "|" & _
                                             "VALOR_MONTANTE_TODOS_PAGAMENTOS" & "|" & "SALDO_FINAL" & "|"

                ' The added vbNewLine leaves one blank line between the layout rows and the data.
                DestinoArquivo.WriteLine((Ds_Inicio & vbNewLine))


            Else
                Call Procedures.Loading_Fim()
                ' Reached when installments exist but none of their suppliers match
                ' `TBL_ENTIDADES` through the join.
                MsgBox("Nenhuma Conta a Pagar Localizada No Período Especificado", MsgBoxStyle.Information, "Mivorio Empresarial")
                Rst_Dados.Close()
                DestinoArquivo.Close()
                Exit Sub

            End If

            Rst_Dados.MoveFirst()

            Do While Not Rst_Dados.EOF

                Ds_Inicio = "|" & "1" & "|" & Rst_Dados.Fields("CD_FORNECEDOR").Value & "|" & _
                            Rst_Dados.Fields("DS_FORNECEDOR").Value & "|"

                DestinoArquivo.WriteLine((Ds_Inicio))

                ' The recordset must be closed at the end of each pass before it can be opened
                ' again for the next supplier.
                Rst_Cursor_Filiais = Rst_Parcela
                Ds_Sql = "SELECT * FROM TMP_FINANCEIRO_CONTAS_APAGAR WHERE CD_FORNECEDOR = " & Rst_Dados.Fields("CD_FORNECEDOR").Value & _
                         " AND CD_USUARIO = " & Variaveis.Codigo_Usuario & ""

                Rst_Parcela.Open(Ds_Sql)

                ' Subtotals are declared inside the loop so each supplier starts from zero.
                Dim VL_Total_Parcela_Entidade As Decimal = 0
                Dim VL_Total_Pagamento_Entidade As Decimal = 0
                Dim VL_Saldo_Total_Entidade As Decimal = 0

                Rst_Parcela.MoveFirst()

                Do While Rst_Parcela.EOF = False

                    Ds_Inicio = "|" & "2" & "|"
                    Ds_Inicio = Ds_Inicio & Rst_Parcela.Fields("CD_FILIAL").Value
                    Ds_Inicio = Ds_Inicio & "|"
                    Ds_Inicio = Ds_Inicio & Rst_Parcela.Fields("CD_LANCAMENTO").Value
                    Ds_Inicio = Ds_Inicio & "|"
                    Ds_Inicio = Ds_Inicio & Rst_Parcela.Fields("NR_DOCUMENTO").Value
                    Ds_Inicio = Ds_Inicio & "|"
                    ' `Ds_Filial` is reused here as scratch text for the "installment/total"
                    ' field, for example "2/5".
                    Ds_Filial = Rst_Parcela.Fields("NR_PARCELA").Value.ToString & "/" & Rst_Parcela.Fields("NR_PARCELAS").Value.ToString
                    Ds_Inicio = Ds_Inicio & Ds_Filial
                    Ds_Inicio = Ds_Inicio & "|"
                    Ds_Inicio = Ds_Inicio & Rst_Parcela.Fields("DS_REFERENTE").Value
                    Ds_Inicio = Ds_Inicio & "|"
                    ' Keeps the first 11 characters of the date's text form, for example
                    ' "25/03/2024 " in a day/month/year culture.
                    Ds_Inicio = Ds_Inicio & Rst_Parcela.Fields("DT_EMISSAO").Value.ToString.Substring(0, 11)
                    Ds_Inicio = Ds_Inicio & "|"

                    DtFinal = Rst_Parcela.Fields("DT_VENCIMENTO").Value

                    ' Days overdue are written only when the due date is before the run time;
                    ' otherwise the field stays empty.
                    If DtInicial > DtFinal Then
                        Ds_Filial = (DtInicial - DtFinal).ToString
                        ' TimeSpan text is "d.hh:mm:ss.fffffff" once at least a day has passed, so
                        ' the part before the first dot is the day count: 12 days 3 hours gives
                        ' "12.03:00:00.0000000" and writes 12.
                        qt_Segundos = Split(Ds_Filial, ".")
                        ' Under one day the text begins "hh:mm:ss", whose first part is longer
                        ' than three characters, so 0 is written; more than 999 days also produce
                        ' 0.
                        If qt_Segundos(0).ToString.Length > 3 Then
                            Ds_Inicio = Ds_Inicio & "0"
                        Else
                            Ds_Inicio = Ds_Inicio & qt_Segundos(0)
                        End If
                    End If

                    Ds_Inicio = Ds_Inicio & "|"
                    Ds_Inicio = Ds_Inicio & Rst_Parcela.Fields("DT_VENCIMENTO").Value.ToString.Substring(0, 11)
                    Ds_Inicio = Ds_Inicio & "|"
                    Ds_Inicio = Ds_Inicio & Rst_Parcela.Fields("VL_PARCELA").Value
                    Ds_Inicio = Ds_Inicio & "|"
                    Ds_Inicio = Ds_Inicio & Rst_Parcela.Fields("VL_PAGAMENTO").Value
                    Ds_Inicio = Ds_Inicio & "|"
                    Ds_Inicio = Ds_Inicio & Rst_Parcela.Fields("VL_SALDO").Value
                    Ds_Inicio = Ds_Inicio & "|"

                    ' Advance rows have no installment or payment values, so DBNull counts as zero
                    ' and those rows add only to the balance subtotal.
                    VL_Total_Parcela_Entidade = VL_Total_Parcela_Entidade + If(IsDBNull(Rst_Parcela.Fields("VL_PARCELA").Value), 0D, CDec(Rst_Parcela.Fields("VL_PARCELA").Value))
                    VL_Total_Pagamento_Entidade = VL_Total_Pagamento_Entidade + If(IsDBNull(Rst_Parcela.Fields("VL_PAGAMENTO").Value), 0D, CDec(Rst_Parcela.Fields("VL_PAGAMENTO").Value))
                    VL_Saldo_Total_Entidade = VL_Saldo_Total_Entidade + Rst_Parcela.Fields("VL_SALDO").Value


                    DestinoArquivo.WriteLine((Ds_Inicio))

                    Ds_Inicio = String.Empty

                    Rst_Parcela.MoveNext()

                Loop

                ' Supplier total row (type 3): sums of installment value, payment and balance over
                ' the rows just written.
                Ds_Inicio = "|" & "3" & "|"
                Ds_Inicio = Ds_Inicio & VL_Total_Parcela_Entidade
                Ds_Inicio = Ds_Inicio & "|"
                Ds_Inicio = Ds_Inicio & VL_Total_Pagamento_Entidade
                Ds_Inicio = Ds_Inicio & "|"
                Ds_Inicio = Ds_Inicio & VL_Saldo_Total_Entidade
                Ds_Inicio = Ds_Inicio & "|"

                DestinoArquivo.WriteLine((Ds_Inicio))
                Ds_Inicio = String.Empty

                ' Adds the supplier subtotals to the report-wide totals used in the type-9 row and
                ' in the TreeView summary.
                vl_Total_Movimento_Credito = vl_Total_Movimento_Credito + VL_Total_Parcela_Entidade
                vl_Total_Movimento_Debito = vl_Total_Movimento_Debito + VL_Total_Pagamento_Entidade
                vl_Total_Saldo = vl_Total_Saldo + VL_Saldo_Total_Entidade

                Rst_Cursor_Filiais = Nothing
                Rst_Parcela.Close()

                ' The bar's maximum equals the supplier count, so it advances one step per
                ' supplier block.
                Progress_Bar.Value += 1
                Rst_Dados.MoveNext()

            Loop

            '---------------------------------------------------------------------------------
            'Grava Total Geral do Relatório. 
            Ds_Inicio = "|" & "9" & "|" & vl_Total_Movimento_Credito & "|" & _
                                             vl_Total_Movimento_Debito & "|" & _
                                             vl_Total_Saldo & "|"

            ' Type-9 row: grand totals of installments, payments and final balance.
            DestinoArquivo.WriteLine((Ds_Inicio))
            Ds_Inicio = String.Empty

            'Encerra o Cronômetro. 
            dt_Fim = Now()
            dt_Dados = dt_Fim.Subtract(dt_Inicio)

            Rst_Dados.Close()
            Rst_Cursor = Nothing

            Call MsgBox("Processo Concluído Com Sucesso.", MsgBoxStyle.Information, "Mivorio Empresarial")

            ' Summary shown on the form: output path, elapsed time with six decimals and the final
            ' balance.
            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            TreeView.Nodes.Add("Arquivo Gerado: " & Ds_DtFinal & "")
            TreeView.Nodes.Add("Tempo decorrido: " & dt_Dados.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Balanço Saldo Final: R$ " & vl_Total_Saldo & "")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            ' The file is closed only after all rows are written; until then the StreamWriter may
            ' still hold buffered data.
            DestinoArquivo.Close()

        Catch ex As Exception
            ' Closes whatever was written so far, releasing the file, before the error is reported
            ' along with this method's name.
            If DestinoArquivo IsNot Nothing Then DestinoArquivo.Close()
            Call Procedures.Loading_Fim()
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

        ' Runs after a normal finish or a handled error; the early returns above have already
        ' called `Loading_Fim` themselves.
        Call Procedures.Loading_Fim()

    End Sub

End Class

' Builds a pipe-delimited cost-center text file for a date range. It first deletes the current
' user's rows in TMP_CUSTOS and refills that table with one INSERT…SELECT per cost source view.
' Each source block puts the view's VL_CUSTO into either VL_ENTRADA or VL_SAIDA and tags the row
' with a short DS_ORIGEM code. Every row carries CD_USUARIO, and every query here filters on it. A
' totals pass then writes rolled-up sums onto the staged rows, and the write pass walks cost
' centers in code order, emitting a heading, the detail lines and the totals for each center, then
' one grand-total line. Filters come from the form's date, company and branch boxes. Any exception
' closes the file, ends the run through the shared error handler and returns normally.
Imports ADODB
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.IO
Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole export synchronously on the UI thread and returns nothing. It reports an
    ''' empty result or success by message box and adds a summary to TreeView. The order matters:
    ''' staging must finish before the totals update and the write pass, because both read only the
    ''' rows stamped with Codigo_Usuario. If the staging step were skipped, the previous run's rows
    ''' would be exported again. Bad text in the date, company or branch boxes fails inside the Try
    ''' and ends up in the single Catch at the bottom.
    ''' </summary>
    Public Sub Centro_de_Custos()

        ' Declared outside the Try so the Catch can reach it. It stays Nothing until CreateText
        ' runs, which is why the Catch tests it before closing. A failure during staging or totals
        ' therefore has no file to close.
        Dim TextFile As StreamWriter
        ' One Try covers staging, totals and file writing, with no transaction around them. An
        ' error midway leaves this user's partial rows in TMP_CUSTOS until the next run deletes
        ' them.
        Try
            ' Paired with Loading_Fim. The empty-result exit, the success path and the Catch each
            ' call Loading_Fim, so any new return path added below needs the same call.
            Call Loading_Inicia()

            ' Static keeps the variable alive between calls, but the next line overwrites it with
            ' Now on every run, so the elapsed time measured at the end always starts from the
            ' current call.
            Static dt_InicioTime As Date
            Dt_InicioTime = Now
            ' Because the variable is Static, its Nothing initializer runs only on the first call.
            ' Later runs still hold the previous run's end time here, but Now is assigned to it
            ' after the write pass and before it is read, so the old value is never used.
            Static dt_FimTime As Date = Nothing
            Dim Tempo_Decorrido As TimeSpan           'Variável de Tempo de Decorrido
            ' Nothing on a TimeSpan gives TimeSpan.Zero, so the interval stays zero until the
            ' subtraction after the write pass.
            Tempo_Decorrido = Nothing
            ' Minimum and Value are reset here. Maximum is set only once the number of cost
            ' centers is known, and Value then rises by one per center, so a rerun starts from an
            ' empty bar.
            Progress_Bar.Minimum = 0
            Progress_Bar.Value = 0


            ' SQL holds each query text as it is built. Campos is reused three times: first as the
            ' grouping column name, then as the header block, then as each output line.
            Dim SQL As String = String.Empty
            Dim Campos = String.Empty
            ' The two fragments differ only in the date column. They receive the same optional
            ' company and branch filters, so settlement blocks and the other blocks always see the
            ' same company, branch and range.
            Dim Campos_Pesquisa_02 = String.Empty
            Dim Campos_Pesquisa_03 = String.Empty

            ' Nothing gives 0D for a Decimal. Despite the names, the two TOTAL_ variables hold the
            ' running sums of a single cost center and are reset for each center. The two SALDO_
            ' variables accumulate across all centers for the closing line.
            Dim TOTAL_ENTRADA_GERAL As Decimal = Nothing
            Dim TOTAL_SAIDA_GERAL As Decimal = Nothing
            Dim SALDO_ENTRADA_GERAL As Decimal = Nothing
            Dim SALDO_SAIDA_GERAL As Decimal = Nothing


            ' This is the DT_LANCAMENTO filter, used by every source except the two settlement
            ' blocks. CDate parses the text boxes with the current culture and throws on
            ' unreadable text, which reaches the Catch before any table is touched. Format
            ' rewrites each date as year-month-day, so the SQL text does not depend on how the
            ' user typed it. BETWEEN includes both ends, and the bounds carry no time of day, so
            ' they stand for midnight of each date. CD_LANCAMENTO > 0 drops rows with zero or
            ' negative launch codes.
            Campos_Pesquisa_02 = "(CD_LANCAMENTO > 0) AND" & " " & "(DT_LANCAMENTO BETWEEN " & "CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND " & "CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) "
            ' Same bounds and the same company and branch filters, but on DT_PAGAMENTO. Only the
            ' two BAIXAS blocks use it, so those rows are picked by payment date, not by launch
            ' date.
            Campos_Pesquisa_03 = "(CD_LANCAMENTO > 0) AND" & " " & "(DT_PAGAMENTO BETWEEN " & "CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND " & "CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) "

            ' A blank or whitespace-only box leaves the company filter off, so every company is
            ' included. Otherwise CLng must succeed: non-numeric text throws, and a fractional
            ' value is rounded to a whole number.
            If Trim(txt_Empresa.Text).Length > 0 Then
                ' The comparison uses the converted number, not the raw text, so spaces or leading
                ' zeros in the box do not change which rows match. The same value goes into both
                ' fragments so they stay aligned.
                Campos_Pesquisa_02 = Campos_Pesquisa_02 & " " & "AND " & "(CD_EMPRESA =  " & CLng(txt_Empresa.Text) & ")"
                Campos_Pesquisa_03 = Campos_Pesquisa_03 & " " & "AND " & "(CD_EMPRESA =  " & CLng(txt_Empresa.Text) & ")"
            End If

            ' Same rule for the branch: blank means every branch, and anything else must convert
            ' with CLng. The result is added to both date fragments.
            If Trim(txt_Filial.Text).Length > 0 Then
                Campos_Pesquisa_02 = Campos_Pesquisa_02 & " " & "AND " & "(CD_FILIAL = " & CLng(txt_Filial.Text) & ")"
                Campos_Pesquisa_03 = Campos_Pesquisa_03 & " " & "AND " & "(CD_FILIAL = " & CLng(txt_Filial.Text) & ")"
            End If

            'LIMPA DADOS TEMPORÁRIOS DE CUSTOS
            CnBanco.Execute("DELETE FROM DBO.TMP_CUSTOS WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            '##################################################################################################################
            'NOTAS DE ENTRADA - VALORES DE CUSTOS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Notas de Entrada."
            ' DoEvents lets the status bar repaint before the blocking INSERT below; without it,
            ' the text set just above would not show until the run ended. It also processes queued
            ' clicks, so the form responds between statements but not during one. Every later
            ' block repeats this status, DoEvents, INSERT sequence.
            Application.DoEvents()
            ' First staging block. The user's old rows were deleted just before, so each run
            ' starts from an empty slice of TMP_CUSTOS and a rerun does not double the figures.
            ' VL_CUSTO goes into VL_SAIDA with origin 'NFE'. VL_ENTRADA is not in the column list,
            ' so it takes whatever default TMP_CUSTOS defines. The column list and the SELECT list
            ' must stay in the same order, so adding a column means editing both lists in every
            ' block.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'NFE',     " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO, " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_COMPRAS_NOTAFISCAL_ENTRADA " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'FIM NOTAS DE ENTRADA - VALORES DE CUSTOS
            '##################################################################################################################

            '##################################################################################################################
            'NOTAS DE SAÍDA - VALORES DE CUSTOS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Notas de Venda."
            Application.DoEvents()
            ' Sales-invoice costs are split by sign across two inserts on
            ' SRE_CUSTOS_NOTAS_FATURAMENTO. This one takes only VL_CUSTO > 0 and stores it as
            ' VL_ENTRADA with origin 'NFV'. A row whose VL_CUSTO is exactly zero passes neither
            ' this filter nor the next block's, so it never reaches the staging table. A NULL
            ' VL_CUSTO is dropped the same way, since both comparisons are unknown.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'NFV',     " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO  , " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_NOTAS_FATURAMENTO " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ") AND " & "(VL_CUSTO > 0)")

            ' The second half of the sales-invoice split gets its own status text, so the user can
            ' tell the two passes over the same view apart.
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Notas de Venda [Retenções]."
            Application.DoEvents()
            ' Negative sales-invoice costs become positive outflows: VL_CUSTO * -1 goes into
            ' VL_SAIDA, still tagged 'NFV'. For example, a row with VL_CUSTO -150 is staged with
            ' VL_SAIDA 150, which lowers the saldo by 150 just as the negative amount would have.
            ' Both halves use the launch-date fragment, so together they cover every non-zero row
            ' of the view in the range.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA,      DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                              "SELECT " &
                                                  "				 " & Codigo_Usuario & " , " &
                                                  "CD_LANCAMENTO, " &
                                                  "CD_OBRA, " &
                                                  "CD_ORIGEM, " &
                                                  "'NFV',     " &
                                                  "CD_ITEM, " &
                                                  "CD_EMPRESA, " &
                                                  "CD_FILIAL, " &
                                                  "CD_ENTIDADE, " &
                                                  "CD_VEICULO, " &
                                                  "DS_VEICULO, " &
                                                  "CD_CENTRO_CUSTO, " &
                                                  "DS_CENTRO_CUSTO, " &
                                                  "DS_ENTIDADE, " &
                                                  "DT_COMPETENCIA, " &
                                                  "DT_LANCAMENTO, " &
                                                  "NR_DOCUMENTO, " &
                                                  "NR_PERCENTUAL, " &
                                                  "VL_CUSTO * -1, " &
                                                  "DT_PAGAMENTO, " &
                                                  "CD_CONTA_GERENCIAL, " &
                                                  "DS_CONTA_GERENCIAL, " &
                                                  "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                                  "DS_CLASSIFICACAO, " &
                                                  "DT_EMISSAO, " &
                                                  "DT_VENCIMENTO, " &
                                                  "CD_CONTA_CORRENTE, " &
                                                  "NR_PARCELAS, " &
                                                  "NR_PARCELA, " &
                                                  "CD_ITEM_PARCELA, " &
                                                  "DS_OBS, " &
                                                  "DS_REFERENTE " &
                                              "FROM DBO.SRE_CUSTOS_NOTAS_FATURAMENTO " &
                                              "WHERE" & " " & "(" & Campos_Pesquisa_02 & ") AND " & "(VL_CUSTO < 0)")

            'FIM NOTAS DE SAÍDA - VALORES DE CUSTOS
            '##################################################################################################################

            '##################################################################################################################
            'TITULOS A PAGAR - VALORES DE CUSTOS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Titulos a Pagar - Parcelas."
            Application.DoEvents()
            ' Payable installments are tagged 'CPP', with VL_CUSTO in VL_SAIDA. This block and the
            ' receivable-installment block are the only ones whose column and SELECT lists leave
            ' out CD_ITEM_PARCELA, so their rows take the table default for it, and their source
            ' views need not supply that column.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'CPP',      " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO, " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_COMPRAS_TITULOS_APAGAR_PARCELAS " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'FIM TITULOS A PAGAR - VALORES DE CUSTOS
            '##################################################################################################################

            '##################################################################################################################
            'TITULOS A RECEBER - VALORES DE CUSTOS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Títulos a Receber - Parcelas."
            Application.DoEvents()
            ' Receivable installments are tagged 'CRP', with VL_CUSTO in VL_ENTRADA. Like the
            ' payable installments, they omit CD_ITEM_PARCELA and are filtered by launch date.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'CRP',      " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO  , " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_TITULOS_ARECEBER_PARCELAS " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'FIM TITULOS A RECEBER - VALORES DE CUSTOS
            '##################################################################################################################

            '##################################################################################################################
            'LANÇAMENTOS DIARIOS DE SAIDAS - VALORES DE CUSTOS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Lançamentos Diários Saídas."
            Application.DoEvents()
            ' Daily outflow entries are tagged 'CDS' and recorded as VL_SAIDA, with the
            ' launch-date filter.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'CDS',     " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO, " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_LANCAMENTOS_DIARIOS_SAIDA " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'FIM LANÇAMENTOS DIARIOS DE SAIDAS - VALORES DE CUSTOS
            '##################################################################################################################

            '##################################################################################################################
            'LANÇAMENTOS DIARIOS DE ENTRADAS - VALORES DE CUSTOS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Lançamentos Diários Entradas."
            Application.DoEvents()
            ' Daily inflow entries mirror the previous block: tag 'CDE', value in VL_ENTRADA, same
            ' launch-date filter.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'CDE',     " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO  , " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_LANCAMENTOS_DIARIOS_ENTRADA " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'FIM LANÇAMENTOS DIARIOS DE ENTRADAS - VALORES DE CUSTOS
            '##################################################################################################################

            '##################################################################################################################
            'TRANSFERENCIAS ENTRE CONTAS CORRENTES - VALORES DE CUSTOS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Transferências entre Contas Correntes."
            Application.DoEvents()
            ' Transfers between bank accounts are all staged as VL_ENTRADA with tag 'TF'. No block
            ' here writes a VL_SAIDA row for them, so the direction of each transfer in the totals
            ' comes only from the sign of VL_CUSTO as SRE_CUSTOS_TRANSFERENCIAS returns it.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'TF',      " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO  , " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_TRANSFERENCIAS " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'TRANSFERENCIAS ENTRE CONTAS CORRENTES - VALORES DE CUSTOS
            '##################################################################################################################

            '##################################################################################################################
            'NOTAS EMITIDAS PELAS EMPRESAS - VALORES DE CUSTOS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Notas Emitidas."
            Application.DoEvents()
            ' Invoices issued by the companies go to VL_ENTRADA as 'NFO' without a sign split,
            ' unlike the sales-invoice view above. A negative VL_CUSTO from this view therefore
            ' stays negative inside VL_ENTRADA.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'NFO',      " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO  , " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_NOTAS_EMITIDAS " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'FIM NOTAS EMITIDAS PELAS EMPRESAS - VALORES DE CUSTOS
            '##################################################################################################################

            '##################################################################################################################
            'ORDEM DE SERVIÇO - VALORES DE CUSTOS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Ordem de Serviço."
            Application.DoEvents()
            ' Service-order costs are tagged 'OS' and placed in VL_ENTRADA. The service-order item
            ' block further down uses VL_SAIDA instead.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'OS',      " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO  , " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_ORDEM_SERVICO " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'ORDEM DE SERVIÇO - VALORES DE CUSTOS
            '##################################################################################################################

            '##################################################################################################################
            'CTe - VALORES DE CUSTOS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - CTe."
            Application.DoEvents()
            ' Rows from SRE_CUSTOS_CTE are tagged 'CTE' and placed in VL_ENTRADA, with the
            ' launch-date filter.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'CTE',     " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO  , " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_CTE " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'CTe - VALORES DE CUSTOS
            '##################################################################################################################

            '##################################################################################################################
            'PDV - VALORES DE CUSTOS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - PDV."
            Application.DoEvents()
            ' PDV costs are tagged 'PDV' and placed in VL_ENTRADA, with no sign split.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'PDV',      " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO  , " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_PDV " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'PDV - VALORES DE CUSTOS
            '##################################################################################################################

            '##################################################################################################################
            'NOTAS DE ENTRADAS DE PRODUTOS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - NF Entrada Produtos."
            Application.DoEvents()
            ' Item-level purchase invoices from SRE_CUSTOS_COMPRAS_NOTAFISCAL_ENTRADA_ITENS go to
            ' VL_SAIDA. They share the 'NFE' tag with the header-level invoice block at the top,
            ' so DS_ORIGEM alone cannot tell the two sources apart in TMP_CUSTOS.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'NFE',      " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO, " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'FIM NOTAS DE ENTRADAS DE PRODUTOS
            '##################################################################################################################

            '##################################################################################################################
            'REQUISICAO DE ENTRADAS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Requisição Entrada."
            Application.DoEvents()
            ' Entry requisitions are tagged 'RQE' and staged as VL_SAIDA, while the
            ' exit-requisition block right after puts its values in VL_ENTRADA. The target column,
            ' not the block's title, decides which side of the saldo a source lands on.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'RQE',      " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO, " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_REQUISICAO_ENTRADAS " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'FIM REQUISICAO DE ENTRADAS
            '##################################################################################################################

            '##################################################################################################################
            'REQUISICAO DAS SÁIDAS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Requisição Saída."
            Application.DoEvents()
            ' Exit requisitions from SRE_CUSTOS_REQUISICAO are tagged 'RQS' and placed in
            ' VL_ENTRADA.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'RQS',      " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO,   " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_REQUISICAO " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'FIM REQUISICAO SAÍDAS
            '##################################################################################################################

            '##################################################################################################################
            'ORDEM DE PRODUÇÃO DE CONSUMO
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Ordem Produção Consumo."
            Application.DoEvents()
            ' Production-order consumption is tagged 'OPS' and placed in VL_SAIDA, with the
            ' launch-date filter.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'OPS',      " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO, " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_ORDEM_PRODUCAO_CONSUMO " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'FIM ORDEM DE PRODUÇÃO DE CONSUMO
            '##################################################################################################################

            '##################################################################################################################
            'ORDEM DE SERVIÇO DE PRODUTOS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Ordem Serviço Produots."
            Application.DoEvents()
            ' Service-order items are tagged 'OSP' and placed in VL_SAIDA. The service-order block
            ' above writes VL_ENTRADA, so the two service-order views land on opposite sides of
            ' the saldo.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'OSP',      " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO, " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_ORDEM_SERVICO_ITENS " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'FIM ORDEM DE SERVIÇO DE PRODUTOS
            '##################################################################################################################

            '##################################################################################################################
            'VEICULOS - HORAS TRABALHADAS
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Veículos Horas."
            Application.DoEvents()
            ' Vehicle working hours are tagged 'VEI' and placed in VL_ENTRADA, filtered by launch
            ' date like the other non-settlement blocks.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM, DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'VEI',     " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO  , " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_VEICULOS_HORAS_TRABALHADAS " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_02 & ")")
            'FIM VEICULOS - HORAS TRABALHADAS
            '##################################################################################################################

            '##################################################################################################################
            'TITULOS A PAGAR - VALORES DE CUSTOS - BAIXA
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Titulos a Pagar Baixas."
            Application.DoEvents()
            ' Payable BAIXAS use Campos_Pesquisa_03, so they are chosen by DT_PAGAMENTO. A row
            ' whose DT_LANCAMENTO lies outside the range but whose DT_PAGAMENTO lies inside is
            ' still staged here. Rows are tagged 'CPB' with the value in VL_SAIDA.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_SAIDA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'CPB',      " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO, " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_COMPRAS_TITULOS_APAGAR_BAIXAS " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_03 & ")")
            'FIM TITULOS A PAGAR - VALORES DE CUSTOS - BAIXA
            '##################################################################################################################

            '##################################################################################################################
            'TITULOS A RECEBER - VALORES DE CUSTOS - BAIXA
            '##################################################################################################################
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Custos - Títulos a Receber Baixas."
            Application.DoEvents()
            ' Receivable BAIXAS are tagged 'CRB', placed in VL_ENTRADA and selected by
            ' DT_PAGAMENTO like the payable ones. This is the last staging step; everything below
            ' reads only rows written since the delete at the top.
            CnBanco.Execute("INSERT INTO DBO.TMP_CUSTOS " &
                                      "(CD_USUARIO,          CD_LANCAMENTO, CD_OBRA, CD_ORIGEM,  DS_ORIGEM, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VEICULO, DS_VEICULO, CD_CENTRO_CUSTO, DS_CENTRO_CUSTO, DS_ENTIDADE, DT_COMPETENCIA, DT_LANCAMENTO, NR_DOCUMENTO, NR_PERCENTUAL, VL_ENTRADA, DT_PAGAMENTO, CD_CONTA_GERENCIAL, DS_CONTA_GERENCIAL, DS_CLASSIFICACAO_CENTRO_CUSTO, DS_CLASSIFICACAO, DT_EMISSAO, DT_VENCIMENTO, CD_CONTA_CORRENTE, NR_PARCELAS, NR_PARCELA, CD_ITEM_PARCELA, DS_OBS, DS_REFERENTE) " &
                                      "SELECT " &
                                          "				 " & Codigo_Usuario & " , " &
                                          "CD_LANCAMENTO, " &
                                          "CD_OBRA, " &
                                          "CD_ORIGEM, " &
                                          "'CRB',      " &
                                          "CD_ITEM, " &
                                          "CD_EMPRESA, " &
                                          "CD_FILIAL, " &
                                          "CD_ENTIDADE, " &
                                          "CD_VEICULO, " &
                                          "DS_VEICULO, " &
                                          "CD_CENTRO_CUSTO, " &
                                          "DS_CENTRO_CUSTO, " &
                                          "DS_ENTIDADE, " &
                                          "DT_COMPETENCIA, " &
                                          "DT_LANCAMENTO, " &
                                          "NR_DOCUMENTO, " &
                                          "NR_PERCENTUAL, " &
                                          "VL_CUSTO  , " &
                                          "DT_PAGAMENTO, " &
                                          "CD_CONTA_GERENCIAL, " &
                                          "DS_CONTA_GERENCIAL, " &
                                          "DS_CLASSIFICACAO_CENTRO_CUSTO, " &
                                          "DS_CLASSIFICACAO, " &
                                          "DT_EMISSAO, " &
                                          "DT_VENCIMENTO, " &
                                          "CD_CONTA_CORRENTE, " &
                                          "NR_PARCELAS, " &
                                          "NR_PARCELA, " &
                                          "CD_ITEM_PARCELA, " &
                                          "DS_OBS, " &
                                          "DS_REFERENTE " &
                                      "FROM DBO.SRE_CUSTOS_TITULOS_ARECEBER_BAIXAS " &
                                      "WHERE" & " " & "(" & Campos_Pesquisa_03 & ")")
            'FIM TITULOS A RECEBER - VALORES DE CUSTOS - BAIXA
            '##################################################################################################################

            '***************************************
            'ROTINA QUE ATUALIZA O SALDO DE CADA 
            '***************************************
            Dim Rst_SaldoTotal As New ADODB.Recordset
            ' Campos names the grouping column for the totals pass. It is overwritten with the
            ' file header text later, so the totals pass must finish before the header is built.
            Campos = "DS_CLASSIFICACAO_CENTRO_CUSTO"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados Gerados - Totais."
            Application.DoEvents()
            With Rst_SaldoTotal
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount a real count, which the If below relies
                ' on; a server-side forward-only cursor can report -1 instead.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Returns one row per distinct DS_CLASSIFICACAO_CENTRO_CUSTO among this user's
                ' staged rows. A NULL classification forms its own group.
                SQL = "SELECT " & Campos & " " &
                          "FROM DBO.TMP_CUSTOS " &
                          "WHERE CD_USUARIO = " & Codigo_Usuario & " " &
                          "GROUP BY " & Campos

                ' The recordset is opened through Abrir_RecordSet, using the connection and cursor
                ' location set just above. SQL is cleared afterwards because this text is not
                ' needed again.
                Call Abrir_RecordSet(Rst_SaldoTotal, SQL)
                SQL = String.Empty

                ' An empty staging slice skips the totals entirely; the write pass then finds no
                ' centers and reports that nothing was found.
                If .RecordCount > 0 Then
                    While Not .EOF

                        ' The status shows the classification being processed, and DoEvents lets
                        ' it paint before the UPDATE runs.
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Saldo Total - Centro de Custo " & .Fields(Campos).Value & "."
                        Application.DoEvents()

                        ' Single quotes are doubled so the value can sit inside the SQL string
                        ' literals below; for example, A'B becomes A''B. Appending an empty string
                        ' turns a DBNull into "". In that case LIKE '%' matches every non-null
                        ' classification of the user, while the equality test updates only rows
                        ' whose classification is an empty string.
                        Dim Ds_Classificacao As String = Replace(.Fields(Campos).Value & "", "'", "''")

                        ' Writes three aggregates onto every row whose classification equals the
                        ' current value exactly, while the sums cover every row whose
                        ' classification starts with it, so parents roll up their children. For
                        ' example, with classes 1 (entrada 0), 1.1 (entrada 100) and 1.2 (entrada
                        ' 50), rows of class 1 get VL_TOTAL_ENTRADA 150 and rows of 1.1 get 100.
                        ' The match is textual, so 1.1 also matches 1.10. VL_SALDO_MOVIMENTO is
                        ' the entrada sum minus the saida sum; if every matched row has NULL in
                        ' one column, that SUM is NULL and so is the saldo.
                        CnBanco.Execute("UPDATE DBO.TMP_CUSTOS " &
                                          "SET " & "VL_SALDO_MOVIMENTO" & " " &
                                              "= (SELECT SUM(VL_ENTRADA) - SUM(VL_SAIDA) FROM DBO.TMP_CUSTOS " &
                                                  "WHERE " & Campos & " LIKE '" & Ds_Classificacao & "%' " &
                                                  "AND CD_USUARIO = " & Codigo_Usuario & "), " &
                                              "VL_TOTAL_ENTRADA" & "   " &
                                              "= (SELECT SUM(VL_ENTRADA)                 " &
                                                    "FROM DBO.TMP_CUSTOS " &
                                                    "WHERE " & Campos & " LIKE '" & Ds_Classificacao & "%' " &
                                                  "AND CD_USUARIO = " & Codigo_Usuario & "), " &
                                              "VL_TOTAL_SAIDA     " &
                                              "= (SELECT SUM(VL_SAIDA)                   " &
                                                    "FROM DBO.TMP_CUSTOS " &
                                                    "WHERE " & Campos & " LIKE '" & Ds_Classificacao & "%' " &
                                                  "AND CD_USUARIO = " & Codigo_Usuario & ")" &
                                         "WHERE " & Campos & " = '" & Ds_Classificacao & "' " &
                                         "AND CD_USUARIO = " & Codigo_Usuario)

                        ' Each UPDATE changes only the three aggregate columns and reads
                        ' VL_ENTRADA and VL_SAIDA through SUM. Updating earlier groups therefore
                        ' does not change the sums computed for later ones, and the group order
                        ' does not affect the result.
                        .MoveNext()
                    End While
                End If

                ' Closed before the write pass opens its own recordsets on the same connection.
                .Close()
                Rst_SaldoTotal = Nothing
            End With
            'FIM ROTINA QUE ATUALIZA O SALDO DE CADA 

            'criando o arquivo - USANDO StreamWriter() 
            Dim Descricao_NomeArquivo As String
            Descricao_NomeArquivo = Busca_DataHora_Servidor(1)
            ' The timestamp part of the name comes from Busca_DataHora_Servidor(1). Any slash in
            ' that text becomes an underscore, because a slash would be read as a folder separator
            ' in the path.
            Descricao_NomeArquivo = Replace(Descricao_NomeArquivo, "/", "_")
            ' The full path is Ds_Caminho_Padrao, a fixed prefix, the Dt_Inicial and Dt_Final
            ' values, the timestamp and a .txt extension. Ds_Nome_Arquivo is not declared in this
            ' method and is shown again in the TreeView at the end.
            Ds_Nome_Arquivo = Ds_Caminho_Padrao & "Centro_de_Custos__" & Dt_Inicial & "--" & Dt_Final & "___" & Descricao_NomeArquivo & ".txt"
            ' Any file with the same name is removed first; CreateText would also overwrite it.
            If System.IO.File.Exists(Ds_Nome_Arquivo) = True Then System.IO.File.Delete(Ds_Nome_Arquivo)

            ' CreateText writes UTF-8 text. From here on the file exists on disk, so the
            ' empty-result path below closes it and leaves an empty file behind.
            TextFile = System.IO.File.CreateText(Ds_Nome_Arquivo)

            'CRIA OS RECORDSETS
            Dim Rst_TMP_Custos_Centro_custo As New ADODB.Recordset
            ' Two client-side recordsets are used. The outer one lists the cost centers; the inner
            ' one is reopened once per center for its detail rows and closed after each pass.
            Dim Rst_Custos_Mov_QTD_A_VL As New ADODB.Recordset

            With Rst_TMP_Custos_Centro_custo
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            With Rst_Custos_Mov_QTD_A_VL
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            With Rst_TMP_Custos_Centro_custo
                ' Grouping by code alone gives one row per center, and MAX picks one description
                ' when a code is stored with two different descriptions. The detail query filters
                ' by code alone, so each center's entries are written, and added to the grand
                ' totals, once.
                SQL = " SELECT CD_CENTRO_CUSTO, MAX(DS_CENTRO_CUSTO) AS DS_CENTRO_CUSTO FROM TMP_CUSTOS " &
                      "WHERE CD_USUARIO = " & Codigo_Usuario & " " &
                      "GROUP BY CD_CENTRO_CUSTO " &
                      "ORDER BY CD_CENTRO_CUSTO"

                ' The connection argument is left empty, so ActiveConnection is used. With a
                ' client cursor location, ADO supplies a static cursor whatever type is requested,
                ' so RecordCount below is the real number of centers.
                .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                If .RecordCount > 0 Then

                    ' One progress step per cost center, matching the single increment at the end
                    ' of each outer loop pass.
                    Progress_Bar.Maximum = .RecordCount

                    ' The header block describes the record layout. Every line starts and ends
                    ' with a pipe, and its first field is the record type. The |0| lines name the
                    ' fields of each type: 1 is a center heading, 2 a detail entry, 3 a center's
                    ' totals and 9 the grand totals.
                    Campos = "|0|1|CODIGO_CENTRO_CUSTOS|DESCRICAO_CENTRO_CUSTOS|"
                    ' Type 2 records below are built in exactly this field order, so any change to
                    ' one list must be matched in the other.
                    Campos = Campos & vbNewLine & "|0|2|FILIAL|NR_DOCUMENTO|DATA_LANCAMENTO|COMPETENCIA|ENTIDADE|% CUSTO|VL_ENTRADA|VL_SAIDA|"
                    Campos = Campos & vbNewLine & "|0|3|TOTAL_ENTRADA_CENTRO|TOTAL_SAIDA_CENTRO|"
                    Campos = Campos & vbNewLine & "|0|9|TOTAL_GERAL_ENTRADA|TOTAL_GERAL_SAIDA|"

                    ' Campos holds four lines joined by vbNewLine, so this single WriteLine emits
                    ' the whole header plus a final line break.
                    TextFile.WriteLine(Campos)
                Else
                    ' With nothing to export, the recordset, the file and the loading state are
                    ' released, and the method returns without touching the progress bar or
                    ' TreeView. Rst_Custos_Mov_QTD_A_VL was never opened on this path, so it needs
                    ' no Close.
                    .Close()
                    TextFile.Close()
                    Call Loading_Fim()
                    Call MsgBox("Não Foram Encontrados Dados no Período Informado.", vbInformation, "Mivorio Empresarial")
                    Exit Sub
                End If

                ' Positions the cursor on the first center before the loop; the RecordCount check
                ' above guarantees that one exists.
                .MoveFirst()

                While Not .EOF

                    ' Writes the center heading record, for example |1|12|OFICINA|. If a code is
                    ' stored with more than one description, only the one chosen by MAX appears
                    ' here.
                    Campos = "|1|" & .Fields("CD_CENTRO_CUSTO").Value & "|" & .Fields("DS_CENTRO_CUSTO").Value & "|"
                    TextFile.WriteLine(Campos)

                    ' The per-center totals restart at zero, so each |3| line reflects only this
                    ' center's entries.
                    TOTAL_ENTRADA_GERAL = Nothing
                    TOTAL_SAIDA_GERAL = Nothing

                    With Rst_Custos_Mov_QTD_A_VL
                        ' Selects every staged column for this user and center, in whatever order
                        ' the server returns them, since there is no ORDER BY. The code is
                        ' concatenated without quotes, which matches a numeric CD_CENTRO_CUSTO.
                        SQL = " SELECT * FROM DBO.TMP_CUSTOS " &
                                   "WHERE CD_USUARIO = " & Codigo_Usuario & " " &
                                   "AND CD_CENTRO_CUSTO = " & Rst_TMP_Custos_Centro_custo.Fields("CD_CENTRO_CUSTO").Value
                        ' The recordset is reopened for every center and closed after the detail
                        ' loop. Opening it while it is still open raises an error, so the Close
                        ' further down must stay paired with this Open.
                        .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        ' For a non-null code taken from the grouping above, at least one staged
                        ' row matches, so MoveFirst has a row to go to.
                        .MoveFirst()
                        While Not .EOF
                            ' Builds one type 2 record. Each value is turned into text with the
                            ' current culture, so dates and decimals in the file follow the user's
                            ' regional settings, for example a comma as the decimal separator.
                            Campos = "|2|"
                            Campos = Campos & .Fields("CD_FILIAL").Value
                            Campos = Campos & "|"
                            Campos = Campos & .Fields("NR_DOCUMENTO").Value
                            Campos = Campos & "|"
                            Campos = Campos & .Fields("DT_LANCAMENTO").Value
                            Campos = Campos & "|"
                            Campos = Campos & .Fields("DT_COMPETENCIA").Value
                            Campos = Campos & "|"
                            Campos = Campos & .Fields("DS_ENTIDADE").Value
                            Campos = Campos & "|"
                            ' NR_PERCENTUAL is written as stored. It does not scale VL_ENTRADA or
                            ' VL_SAIDA here, and the totals add the raw values.
                            Campos = Campos & .Fields("NR_PERCENTUAL").Value
                            Campos = Campos & "|"
                            Campos = Campos & .Fields("VL_ENTRADA").Value
                            Campos = Campos & "|"
                            Campos = Campos & .Fields("VL_SAIDA").Value
                            Campos = Campos & "|"

                            ' Adds the staged column values to the center totals, including the
                            ' sign flip already applied to negative sales-invoice costs.
                            TOTAL_ENTRADA_GERAL += .Fields("VL_ENTRADA").Value
                            TOTAL_SAIDA_GERAL += .Fields("VL_SAIDA").Value

                            TextFile.WriteLine(Campos)

                            .MoveNext()
                        End While

                        ' This center's totals are added to the grand totals once, after its
                        ' detail loop, so each entry counts exactly once in the |9| line.
                        SALDO_ENTRADA_GERAL += TOTAL_ENTRADA_GERAL
                        SALDO_SAIDA_GERAL += TOTAL_SAIDA_GERAL

                        ' Writes the center totals record. With entries of entrada 100 and 20 and
                        ' one saida of 40, this produces |3|120|40|.
                        Campos = "|3|" & TOTAL_ENTRADA_GERAL & "|" & TOTAL_SAIDA_GERAL & "|"
                        TextFile.WriteLine(Campos)
                    End With

                    ' Closed outside the inner With so the next center can reopen the same object
                    ' with a new query.
                    Rst_Custos_Mov_QTD_A_VL.Close()
                    ' Advances the bar by one center; since Maximum equals the center count, the
                    ' bar is full after the last pass.
                    Progress_Bar.Value += 1
                    Application.DoEvents()
                    ' The inner With has ended, so this moves the outer center recordset to the
                    ' next center.
                    .MoveNext()
                End While
            End With

            ' Writes the grand totals record, the sum of all |3| lines. For centers with
            ' |3|100|40| and |3|0|60|, this produces |9|100|100|.
            Campos = "|9|" & SALDO_ENTRADA_GERAL & "|" & SALDO_SAIDA_GERAL & "|"
            TextFile.WriteLine(Campos)

            Dt_FimTime = Now
            ' The elapsed time runs from the start of the method to the end of the write pass; it
            ' does not include the dialog that follows.
            Tempo_Decorrido = dt_FimTime.Subtract(dt_InicioTime)

            ' The success dialog is modal and appears before TextFile.Close below. Lines still in
            ' the StreamWriter buffer reach the disk only after the user dismisses it.
            Call Loading_Fim()
            Call MsgBox("Processo Concluído Com Sucesso.", vbInformation, "Mivorio Empresarial")

            ' Appends a summary to this form's TreeView after the dialog. Nodes from earlier runs
            ' are not cleared, so each run adds five more root nodes, the last one blank as a
            ' separator.
            With TreeView
                .Nodes.Add("Informações da Geração do Arquivo")
                .Nodes.Add("Arquivo Gerado: " + Ds_Nome_Arquivo + "")
                ' TotalSeconds is shown with six decimals, such as 12.345678, using the current
                ' culture's decimal separator.
                .Nodes.Add("Tempo decorrido: " & Tempo_Decorrido.TotalSeconds.ToString("0.000000") & " segundos")
                .Nodes.Add("Operação Concluída com Sucesso.")
                .Nodes.Add("")
            End With

            ' Flushes the StreamWriter's buffer and releases the file; until this call the file on
            ' disk can be incomplete.
            TextFile.Close()

        Catch ex As Exception
            ' TextFile is Nothing when the failure came before CreateText, hence the test. Closing
            ' flushes the lines already written, so a failed run leaves a partial file.
            If TextFile IsNot Nothing Then TextFile.Close()
            ' Matches the Loading_Inicia at the top so the loading state does not remain after an
            ' error.
            Call Loading_Fim()
            ' Passes the message, the current method's name obtained through reflection, and this
            ' form's name to Trata_Erros. The exception is not rethrown, so the caller sees a
            ' normal return.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

End Class

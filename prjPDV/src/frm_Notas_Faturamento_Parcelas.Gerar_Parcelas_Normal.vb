' Generates the instalment rows of a billing document in TBL_NOTAS_FATURAMENTO_PARCELAS from the
' header totals on Dados_Cabecalho and the day list of the chosen payment form.
' Gerar_Parcelas_Normal first reads entity, payment-form and service-order settings. It then
' adjusts the document value for retentions, surcharges, discounts and taxes held back for the
' first instalment, splits the rest over the day rows and inserts one row per day item inside a
' single transaction. Due dates come from the emission or delivery date plus each row's days,
' optionally moved to a best day through Monta_Data_Melhor_Dia. Codigo_Sql turns each code typed
' into a control into a numeric SQL literal, and any failure is passed to Trata_Erros after an
' open transaction is rolled back.
Partial Public Class frm_Notas_Faturamento_Parcelas
    Inherits System.Windows.Forms.Form

#Region "Gerar Parcelas"
    ''' <summary>
    ''' Works in three stages: it reads settings, reduces Vl_Documento to the amount to be split,
    ''' then loops over the payment-form day rows inserting instalments and finally patches
    ''' instalment 1. Several locals are inferred as String and mixed with Double through implicit
    ''' conversion, so text such as "0" or a Standard-formatted number is used directly in
    ''' arithmetic.
    ''' </summary>
    Private Sub Gerar_Parcelas_Normal()

        ' Vl_PisConfins holds the cents left over when the equal split is truncated, not a tax
        ' value; it is handed to CalcularValorAjusteParcela for each row.
        Dim Vl_Parcela, Vl_PisConfins As Double
        Dim Cd_Forma_Pagamento_Fim_Semana As String

        Try
            ' Instalments already shown in the grid stop the routine, so a second call cannot
            ' insert the same set again.
            If Me.dgv_Detalhamento.RowCount > 0 Then
                Exit Sub
            End If

            ' The payment form code must be numeric because it goes through Codigo_Sql in every
            ' query below.
            If Not (IsNumeric(ed_FrPagto.Text)) Then
                Exit Sub
            End If

            'Gera Parcelas.
            Dim Vl_Documento As Double = CDbl(Me.Dados_Cabecalho.Vl_Total.Text) + CDbl(Me.Dados_Cabecalho.Vl_Total_Materiais_Contrato.Text)

            ' Only an exact zero is rejected here; a negative total carries on, and later steps
            ' such as the retention deduction run only for positive values.
            If Vl_Documento = 0 Then
                MsgBox("Valor Total Igual a Zero.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Exit Sub
            End If

            ' These locals start as empty text and stay String; values read from the database are
            ' stored as text and converted back to numbers or Boolean where they are used.
            Dim Percentual_Entrada = ""
            Dim Vl_Adicional_Parcelas = ""
            Dim Pr_Adicional_Parcelas = ""
            Dim Pr_Entrada = ""
            Dim X_IPI_Primeira_Parcela As Boolean = False
            Dim X_Icms_Primeira_Parcela As Boolean = False
            Dim Vl_Retencoes = ""

            ' All flags default to False, so a payment form with no configuration row generates a
            ' plain split with no first-instalment adjustments.
            Dim X_Descontar_Retencoes As Boolean = False
            Dim X_Descontar_Retencoes_Pis_Cofins As Boolean = False
            Dim X_Frete_Primeira_Parcela As Boolean = False
            Dim X_Descontar_Primeira_Parcela As Boolean = False
            Dim X_Gerar_Diferenca_Primeira_Parcela As Boolean = False

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações da Entidade."
            Application.DoEvents()

            ' When this entity flag is True, retentions are treated as already taken from the note
            ' total, so both retention deduction blocks below are skipped.
            Dim X_Desconta_Retencao_Total_NF As Boolean = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name,
                                                                             Me.Name,
                                                                             "X_DESCONTA_RETENCAO_TOTAL_NF",
                                                                             "TBL_ENTIDADES",
                                                                             "CD_ENTIDADE = " + Codigo_Sql(Dados_Cabecalho.Cod_Entidade.Text),
                                                                             "",
                                                                             "",
                                                                             False)


            st_Status.Text = "Aguarde... Verificando Método Títulos Vencidos Fim Semana."
            Application.DoEvents()

            ' Weekend handling method of the payment form, passed later to
            ' Calcula_Vencimento_Titulo_Fim_Semana for every due date.
            Dim Nr_Metodo_Titulos_Vencidos_Sexta_Feira As String = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name,
                                                                         Me.Name,
                                                                         "NR_METODO_TITULOS_VENCIDO_FIM_SEMANA",
                                                                         "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                                                         "CD_FORMA_PAGAMENTO = " + Codigo_Sql(ed_FrPagto.Text),
                                                                         "",
                                                                         "",
                                                                         False)

            ' A missing or non-numeric setting is forced to "0" so the weekend routine always
            ' receives numeric text.
            If Not (IsNumeric(Nr_Metodo_Titulos_Vencidos_Sexta_Feira)) Then Nr_Metodo_Titulos_Vencidos_Sexta_Feira = "0"

            ' The service-order settings only apply when a numeric order code is linked; otherwise
            ' X_Gerar_Parcelas_DT_Entrega and Dt_Entrega keep whatever values they already had,
            ' and the date logic in the loop reads them as they are.
            If IsNumeric(Cod_OS_Vinculado) Then

                Dim Ds_Configuracoes_OS As System.Data.DataSet = New System.Data.DataSet

                Ds_Configuracoes_OS = Get_Configuracoes_OS()

                If Ds_Configuracoes_OS.Tables.Count > 0 Then
                    If Ds_Configuracoes_OS.Tables(0).Rows.Count > 0 Then
                        ' Only the first configuration row is read, and its text is converted with
                        ' CBool.
                        X_Gerar_Parcelas_DT_Entrega = CBool(Ds_Configuracoes_OS.Tables(0).Rows(0).Item("X_GERAR_PARCELAS_DT_ENTREGA").ToString())
                    End If
                End If

                ' In delivery-date mode the order's DT_ENTREGA replaces the emission date as the
                ' base for due dates, provided it parses as a date.
                If X_Gerar_Parcelas_DT_Entrega Then
                    Dt_Entrega = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name,
                                                     Me.Name,
                                                    "DT_ENTREGA",
                                                     "TBL_ORDEM_SERVICO",
                                                     "CD_ORDEM = " + Codigo_Sql(Cod_OS_Vinculado),
                                                     "",
                                                     "",
                                                     False)
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações da Forma de Pagamento."
            Application.DoEvents()

            Dim rst_Formas As New ADODB.Recordset
            Dim Tabela As String = ""

            ' Client-side cursor so RecordCount is available right after opening.
            With rst_Formas
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Tabela = "SELECT X_DESCONTA_RETENCOES_PRIMEIRA_PARCELA, X_DESCONTA_RETENCAO_PIS_COFINS_PARCELAS, X_DESCONTA_FRETE_PARCELAS, X_FRETE_PRIMEIRA_PARCELA, VL_ADICIONAL_PARCELAS, PR_ADICIONAL_PARCELAS, X_ICMSST_PRIMEIRA_PARCELA, X_IPI_PRIMEIRA_PARCELA, X_ENTRADA_PERCENTUAL, X_DESCONTA_RETENCAO_PARCELAS, X_GERAR_DIFERENCA_PRIMEIRA_PARCELA FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE (CD_FORMA_PAGAMENTO = " & Codigo_Sql(ed_FrPagto.Text) & ")"

                Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name,
                                     Me.Name,
                                     rst_Formas,
                                     Tabela)

                Tabela = String.Empty

                ' With no configuration row the flags keep their False defaults and the amount
                ' strings stay empty until they are defaulted to "0" further down.
                If .RecordCount > 0 Then
                    Vl_Adicional_Parcelas = .Fields("VL_ADICIONAL_PARCELAS").Value
                    Pr_Adicional_Parcelas = .Fields("PR_ADICIONAL_PARCELAS").Value

                    X_IPI_Primeira_Parcela = .Fields("X_IPI_PRIMEIRA_PARCELA").Value
                    X_Icms_Primeira_Parcela = .Fields("X_ICMSST_PRIMEIRA_PARCELA").Value
                    Pr_Entrada = .Fields("X_ENTRADA_PERCENTUAL").Value
                    X_Descontar_Retencoes = .Fields("X_DESCONTA_RETENCAO_PARCELAS").Value
                    X_Descontar_Retencoes_Pis_Cofins = .Fields("X_DESCONTA_RETENCAO_PIS_COFINS_PARCELAS").Value
                    X_Frete_Primeira_Parcela = .Fields("X_FRETE_PRIMEIRA_PARCELA").Value
                    X_Descontar_Primeira_Parcela = .Fields("X_DESCONTA_RETENCOES_PRIMEIRA_PARCELA").Value
                    X_Gerar_Diferenca_Primeira_Parcela = .Fields("X_GERAR_DIFERENCA_PRIMEIRA_PARCELA").Value
                End If
                .Close()
                ' The recordset variable is released here; only the local settings copied above
                ' are used from now on.
                rst_Formas = Nothing
            End With

            ' Retentions come off the split only when the entity does not already deduct them from
            ' the note total and the payment form asks for deduction over the instalments.
            If Not (X_Desconta_Retencao_Total_NF) And (X_Descontar_Retencoes) Then

                ' Adds up the cumulative PIS/COFINS/CSLL retention rows of this posting, e.g.
                ' header retentions 50 plus a sum of 46.50 gives 96.50 removed from the value.
                Dim Vl_PisConfins_Cofins = Sum_Campo_Tabela("VL_SOMATORIO_PIS_COFINS_CSLL",
                                                            "DBO.TBL_NOTAS_FATURAMENTO_RETENCAO_IMPOSTOS_CUMULATIVO",
                                                            "CD_LANCAMENTO = " + Codigo_Sql(Dados_Cabecalho.Cod_Lancamento.Text))

                If Not (IsNumeric(Vl_PisConfins_Cofins)) Then Vl_PisConfins_Cofins = 0

                Vl_Retencoes = CDbl(Me.Dados_Cabecalho.Vl_Retencoes.Text) + CDbl(Vl_PisConfins_Cofins)
            End If

            ' Vl_Retencoes stays empty when the block above did not run; "0" makes the subtraction
            ' below a no-op.
            If Not (IsNumeric(Vl_Retencoes)) Then Vl_Retencoes = "0"
            ' Retentions are subtracted only from a positive value, e.g. 1000 with 96.50 retained
            ' leaves 903.50 to split.
            If Vl_Documento > 0 Then
                Vl_Documento = Vl_Documento - Vl_Retencoes
            End If

            'Criado Condição onde Não É opção de Desconto de Retenção ( IMPOSTO PARCELA, CASO NÃO SEJA, CONSIDERAR AS DUAS OPÇÕES ABAIXO

            If (Not X_Desconta_Retencao_Total_NF = True) Then
                ' PIS and COFINS are considered only when the general retention deduction is off,
                ' so the two deductions are never applied together by this code.
                If (X_Descontar_Retencoes = False) Then

                    If X_Descontar_Retencoes_Pis_Cofins = True Then
                        Dim Vl_Pis As String

                        ' A positive product retention value on the header is used as is; only
                        ' when it is zero or less are the PIS and COFINS sums read from the note.
                        If (CDbl(Me.Dados_Cabecalho.Vl_Retencoes_Produtos.Text)) > 0 Then
                            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Pis/Cofins Retido."
                            Application.DoEvents()

                            ' The header text is converted implicitly to Double for the
                            ' subtraction.
                            Vl_Documento -= Me.Dados_Cabecalho.Vl_Retencoes_Produtos.Text

                        Else
                            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Pis Retido."
                            Application.DoEvents()


                            Vl_Pis = Sum_Campo_Tabela("VL_PIS",
                                                               "TBL_NOTAS_FATURAMENTO",
                                                               "CD_LANCAMENTO = " + Codigo_Sql(Dados_Cabecalho.Cod_Lancamento.Text))

                            ' An empty sum becomes "0", so a note without PIS leaves the value
                            ' unchanged.
                            If Not (IsNumeric(Vl_Pis)) Then Vl_Pis = "0"

                            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Cofins Retido."
                            Application.DoEvents()

                            Dim Vl_Cofins = Sum_Campo_Tabela("VL_COFINS",
                                                               "TBL_NOTAS_FATURAMENTO",
                                                               "CD_LANCAMENTO = " + Codigo_Sql(Dados_Cabecalho.Cod_Lancamento.Text))


                            If Not (IsNumeric(Vl_Cofins)) Then Vl_Cofins = "0"

                            ' Both sums are stored as text and converted implicitly, e.g. 1000
                            ' minus PIS 6.50 and COFINS 30 leaves 963.50.
                            Vl_Documento -= Vl_Pis
                            Vl_Documento -= Vl_Cofins
                        End If
                    End If
                End If
            End If


            ' Empty or non-numeric settings become "0"; the fixed additional amount is added to
            ' every instalment at insert time, not to the document value.
            If Not (IsNumeric(Vl_Adicional_Parcelas)) Then Vl_Adicional_Parcelas = "0"
            If Not (IsNumeric(Pr_Adicional_Parcelas)) Then Pr_Adicional_Parcelas = "0"

            ' The percentage surcharge is applied to the whole value before splitting, e.g. 1000
            ' with 10 becomes 1100.
            If Pr_Adicional_Parcelas > 0 Then
                Vl_Documento += (Vl_Documento * Pr_Adicional_Parcelas) / 100
            End If

            ' The financial discount is applied after the surcharge, e.g. 1100 with a 2 percent
            ' discount becomes 1078.
            If X_Deduzir_Desconto_Financeiro Then
                If Me.Dados_Cabecalho.Pr_Desconto_Financeiro.Text > 0 Then
                    Vl_Documento -= (Vl_Documento * Me.Dados_Cabecalho.Pr_Desconto_Financeiro.Text) / 100
                End If
            End If

            st_Status.Text = "Aguarde... Gerando Parcelas."
            Application.DoEvents()

            Dim rst_Dias As New ADODB.Recordset
            ' Tracks whether BeginTrans has run without a matching CommitTrans, so the Finally
            ' block rolls back only an open transaction.
            Dim Transacao_Aberta As Boolean = False

            Try
            With rst_Dias
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' The query has no ORDER BY, so rows are visited in the order the server returns
                ' them; the gap logic and the CD_ITEM = 2 test below work on that order.
                Tabela = "SELECT CD_ITEM, NR_DIAS FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS WHERE (CD_FORMA_PAGAMENTO = " & Codigo_Sql(ed_FrPagto.Text) & ")"

                Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name,
                                     Me.Name,
                                     rst_Dias,
                                     Tabela)

                Tabela = String.Empty

                ' A payment form without day rows inserts nothing and shows no message; only the
                ' totals are reloaded.
                If .RecordCount > 0 Then

                    ' Taxes and freight are held back only when there are at least two
                    ' instalments; they are removed from the split here and added to instalment 1
                    ' after the loop, while a single instalment keeps them in its value.
                    If .RecordCount > 1 Then

                        'Ajuste Impostos Primeira parcela...
                        'Descobre o Valor do IPI e Subtrai do Total
                        'Descobre o Valor do ICMS ST e Subtrai do Total

                        If X_IPI_Primeira_Parcela And CDbl(Me.Dados_Cabecalho.Vl_IPI.Text) > 0 Then
                            ' Example: with 1000 to split over 3 rows and IPI 100, the split works
                            ' on 900 and instalment 1 later receives the 100 back.
                            Vl_Documento -= Me.Dados_Cabecalho.Vl_IPI.Text
                        End If

                        If X_Icms_Primeira_Parcela And CDbl(Me.Dados_Cabecalho.Vl_ICMS_ST.Text) > 0 Then
                            Vl_Documento -= Me.Dados_Cabecalho.Vl_ICMS_ST.Text
                        End If

                        If X_Frete_Primeira_Parcela And CDbl(Me.Dados_Cabecalho.Vl_Frete.Text) > 0 Then
                            Vl_Documento -= Me.Dados_Cabecalho.Vl_Frete.Text
                        End If

                    End If

                    ' The X_ENTRADA_PERCENTUAL text is converted to Boolean; when True, the first
                    ' instalment is a down payment typed by the user instead of an equal share.
                    If Pr_Entrada Then
                        Percentual_Entrada = InputBox("Digite o Percentual de Entrada : ", "Percentual de Entrada: ")
                        ' Cancelling the prompt returns empty text, which fails IsNumeric; the
                        ' routine leaves before the transaction starts, so nothing has been
                        ' written.
                        If Not IsNumeric(Percentual_Entrada) Then
                            MsgBox("Percentual de Entrada Inválido!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If

                        ' The Standard format rounds the typed percentage to two decimals, e.g.
                        ' 33.333 becomes 33.33, and on a value of 1000 the down payment is 333.30.
                        Percentual_Entrada = Format(CDbl(Percentual_Entrada), "Standard")
                        Vl_Parcela = Vl_Documento * (Format(CDbl(Percentual_Entrada), "Standard") / 100)
                        Vl_Parcela = Format(Vl_Parcela, "Standard")

                    ElseIf Vl_Documento > 0 Then

                        ' Equal share of the value over all rows, cut to two decimals by Truncate.
                        Vl_Parcela = Truncate((Vl_Documento / .RecordCount), 2)

                        ' Cuts the text of the share at two places past the decimal comma found in
                        ' its Standard-formatted form; the result is assigned back to the Double.
                        Vl_Parcela = Strings.Left(Vl_Parcela, InStr(1, Format(Vl_Parcela, "Standard"), ",") + 2)
                        ' The cents lost to truncation are kept apart, e.g. if Truncate gives
                        ' 333.33 for 1000 over 3 rows, 1000 - 999.99 leaves 0.01.
                        Vl_PisConfins = CDbl(Format(Vl_Documento - (Vl_Parcela * .RecordCount), "0.00"))

                    End If

                    Dim Vl_Delta_Final As Double

                    ' A zero share, such as a value reduced to zero or less without a down
                    ' payment, skips the loop and shows the no-financial-value message instead.
                    If Vl_Parcela > 0 Then
                        Dim Num_Parcela As Integer = 0

                        Dim Ajuste_Parcela_Dias As Double = 0


                        ' Ultima_Dt carries the due date text from row to row; while it is blank,
                        ' the best-day path treats the current row as the first one.
                        Dim Ultima_Dt = ""
                        Dim Data_Parcela As String = "0"
                        ' Delta_Vencimento keeps the previous row's due date so that two rows
                        ' falling on the same date can be spread apart.
                        Dim Delta_Vencimento = ""

                        ' Formatting with "00" keeps the best day as two-digit text, which the
                        ' string comparison with the month length further down depends on; a
                        ' non-numeric client code makes CLng throw into the outer Catch.
                        Dim Dia_Melhor_Data As String = Format(CDbl(Calcula_Melhor_Dia(CLng(ed_Cliente.Text))), "00")

                        If X_Validar_Melhor_Forma_Pagamento Then
                            Calcula_Melhor_Dia_Forma_Pagamento(CLng(Me.Dados_Cabecalho.Cod_Forma_Pagamento.Text), Dia_Melhor_Data)
                        End If

                        If IsNumeric(Me.Dados_Cabecalho.Cd_Convenio.Text) Then
                            ' Only the convenio routine receives Data_Parcela; if it stays "0",
                            ' the best-day path uses plain day offsets without the first-row
                            ' cut-off logic.
                            Calcula_Melhor_Dia_Convenio(CLng(Me.Dados_Cabecalho.Cd_Convenio.Text), Dia_Melhor_Data, Data_Parcela)
                        End If

                        ' The transaction covers only the inserts and first-instalment updates;
                        ' the settings reads above run outside it.
                        ConexaoBd.CnBanco.BeginTrans()
                        Transacao_Aberta = True

                        While Not (.EOF)

                            'Gerar Diferença Primeira Parcela...
                            If (Pr_Entrada) Then
                                ' With a down payment, rows before item 2 use the down payment
                                ' value, and at item 2 the share is recomputed over the remaining
                                ' rows.
                                If .Fields("CD_ITEM").Value = 2 Then

                                    If Vl_Documento > 0 Then

                                        ' Example: 1000 with a 20 percent down payment over 4 rows
                                        ' leaves 800, split as 266.66 over 3 rows if Truncate cuts
                                        ' 266.666.
                                        Vl_Documento = Vl_Documento - Vl_Parcela

                                        Vl_Parcela = Truncate(Vl_Documento / (.RecordCount - 1), 2)

                                        Vl_Parcela = Strings.Left(Vl_Parcela, InStr(1, Format(Vl_Parcela, "Standard"), ",") + 2)

                                    End If

                                    ' The leftover goes only to item 2, e.g. 800 - 799.98 = 0.02,
                                    ' so item 2 is 266.68 and items 3 and 4 are 266.66, adding
                                    ' back to 1000.
                                    Vl_Delta_Final = CDbl(Format(Vl_Documento - (Vl_Parcela * (.RecordCount - 1)), "0.00"))
                                Else

                                    Vl_Delta_Final = 0

                                End If
                            Else

                                ' Without a down payment, the truncation leftover is passed with
                                ' the item code and the first-instalment flag to
                                ' CalcularValorAjusteParcela, which returns this row's adjustment.
                                Vl_Delta_Final = CalcularValorAjusteParcela(Vl_PisConfins, .Fields("CD_ITEM").Value, X_Gerar_Diferenca_Primeira_Parcela)

                            End If

                            'Calculo Melhor Dia...
                            'Carrega Melhor Data...

                            If IsNumeric(Dia_Melhor_Data) Then
                                ' Dia_Melhor_Data and Data_Parcela are text compared with numbers
                                ' through implicit numeric conversion.
                                If Dia_Melhor_Data > 0 Then
                                    If Data_Parcela > 0 Then

                                        If Trim(Ultima_Dt) = "" Then

                                            If X_Gerar_Parcelas_DT_Entrega Then

                                                If IsDate(Dt_Entrega) Then

                                                    ' The delivery date plus this row's days is the
                                                    ' starting point when delivery-date mode is on and
                                                    ' the order has a valid date.
                                                    Ultima_Dt = CDate(Dt_Entrega).AddDays(.Fields("Nr_Dias").Value)

                                                Else

                                                    Ultima_Dt = CDate(Dados_Cabecalho.Dt_Emissao.Text).AddDays(.Fields("Nr_Dias").Value)

                                                End If

                                            Else

                                                Ultima_Dt = CDate(Dados_Cabecalho.Dt_Emissao.Text).AddDays(.Fields("Nr_Dias").Value)

                                            End If

                                            ' The starting date is moved to the best day of its
                                            ' own month, limited to the month's last day.
                                            Ultima_Dt = Monta_Data_Melhor_Dia(Dia_Melhor_Data, CDate(Ultima_Dt))

                                            ' Example: emission on day 20 with Data_Parcela 15, 30
                                            ' days and best day 10 starts from a date in the next
                                            ' month, moves to day 10 of that month and then,
                                            ' because 20 is greater than 15, to day 10 of the
                                            ' month after.
                                            If DateAndTime.Day(CDate(Dados_Cabecalho.Dt_Emissao.Text)) > Convert.ToInt32(Data_Parcela) Then

                                                Ultima_Dt = Monta_Data_Melhor_Dia(Dia_Melhor_Data, CDate(Ultima_Dt).AddMonths(1))

                                            ElseIf (Year(CDate(Ultima_Dt)) * 12 + Month(CDate(Ultima_Dt))) <= (Year(CDate(Dados_Cabecalho.Dt_Emissao.Text)) * 12 + Month(CDate(Dados_Cabecalho.Dt_Emissao.Text))) Then

                                                ' A first due month not after the emission month is
                                                ' set to the best day of the emission month itself.
                                                Ultima_Dt = Monta_Data_Melhor_Dia(Dia_Melhor_Data, CDate(Dados_Cabecalho.Dt_Emissao.Text))

                                            End If

                                            ' The first row's days become the baseline from which
                                            ' the next row's gap is measured.
                                            Ajuste_Parcela_Dias = .Fields("Nr_Dias").Value

                                        Else
                                            ' In delivery-date mode later rows restart from the
                                            ' base date plus their own days; the best day is
                                            ' forced onto that date just below.
                                            If X_Gerar_Parcelas_DT_Entrega Then

                                                If IsDate(Dt_Entrega) Then

                                                    Ultima_Dt = CDate(Dt_Entrega).AddDays(.Fields("Nr_Dias").Value)
                                                Else

                                                    Ultima_Dt = CDate(Dados_Cabecalho.Dt_Emissao.Text).AddDays(.Fields("Nr_Dias").Value)

                                                End If

                                            Else

                                                ' Later instalments keep the best day and advance by
                                                ' the gap in days from the previous item. The month
                                                ' and the year both come from the previous due date
                                                ' plus that gap.
                                                ' Num_Parcela holds the day gap between items, not
                                                ' an instalment number. Example: items at 30 and 60
                                                ' days give a gap of 30.
                                                Num_Parcela = (.Fields("Nr_Dias").Value - Ajuste_Parcela_Dias)

                                                Ultima_Dt = Monta_Data_Melhor_Dia(Dia_Melhor_Data, CDate(Ultima_Dt).AddDays(Num_Parcela))

                                                ' The baseline moves to this row's days, so each gap
                                                ' is measured from the row before it, e.g. rows at
                                                ' 30, 60 and 90 days give gaps of 30 and 30.
                                                Ajuste_Parcela_Dias = .Fields("Nr_Dias").Value

                                            End If
                                        End If
                                    Else
                                        ' When Data_Parcela is not positive, each row is a plain
                                        ' offset from the base date, and only its day is replaced
                                        ' by the best day below.
                                        If X_Gerar_Parcelas_DT_Entrega Then

                                            If IsDate(Dt_Entrega) Then

                                                Ultima_Dt = CDate(Dt_Entrega).AddDays(.Fields("Nr_Dias").Value)
                                            Else

                                                Ultima_Dt = CDate(Dados_Cabecalho.Dt_Emissao.Text).AddDays(.Fields("Nr_Dias").Value)

                                            End If

                                        Else
                                            Ultima_Dt = CDate(Dados_Cabecalho.Dt_Emissao.Text).AddDays(.Fields("Nr_Dias").Value)
                                        End If
                                    End If

                                    ' Replaces the day of the computed date with the best day,
                                    ' keeping its month and year.
                                    Dim Dia As String = Dia_Melhor_Data
                                    Dim Mes As String = DatePart(DateInterval.Month, CDate(Ultima_Dt))
                                    Dim Ano As String = DatePart(DateInterval.Year, CDate(Ultima_Dt))
                                    Dim Qtd_Dias_Mes As String = DateTime.DaysInMonth(CInt(Ano), CInt(Mes))

                                    ' Both values are two-digit text here, so the string
                                    ' comparison orders them like numbers, e.g. best day 31 in a
                                    ' 30-day month becomes 30.
                                    If Dia > Qtd_Dias_Mes Then
                                        Dia = Qtd_Dias_Mes
                                    End If

                                    ' The date is rebuilt as day-first text; the CDate calls below
                                    ' parse it with the current culture.
                                    Ultima_Dt = Dia & "/" & Mes & "/" & Ano

                                    ' Verificar Final de Semana...
                                    Calcula_Vencimento_Titulo_Fim_Semana(Me,
                                                                            Nr_Metodo_Titulos_Vencidos_Sexta_Feira,
                                                                            ed_FrPagto.Text,
                                                                            Ultima_Dt)


                                    ' On the first row Delta_Vencimento is still empty, so the
                                    ' duplicate check does not run.
                                    If IsDate(Delta_Vencimento) Then

                                        If CDate(Ultima_Dt) = CDate(Delta_Vencimento) Then
                                            ' Two rows landing on the same due date, e.g. 30 and
                                            ' 35 days both moved to day 10 of one month, push the
                                            ' later row one month forward.
                                            Ultima_Dt = CDate(Ultima_Dt).AddMonths(1)
                                        End If

                                    End If

                                    ' With a numeric currency code and a positive exchange rate,
                                    ' the value in that currency is stored next to the local
                                    ' value.
                                    If (IsNumeric(Me.Dados_Cabecalho.Cod_Moeda.Text)) And (CDbl(Me.Dados_Cabecalho.Vl_Cotacao.Text) > 0) Then
                                        ' Each value is the share plus this row's adjustment plus
                                        ' the fixed additional amount, e.g. 333.33 + 0.01 + 5 =
                                        ' 338.34, and at a rate of 5 the currency value is 67.668;
                                        ' commas are replaced by dots for the SQL literal and
                                        ' NR_PARCELA takes the CD_ITEM of the row.
                                        ConexaoBd.CnBanco.Execute("INSERT INTO TBL_NOTAS_FATURAMENTO_PARCELAS (" +
                                                          "    CD_LANCAMENTO, " +
                                                          "                 CD_USUARIO, " +
                                                          "             CD_USUARIOAT, " +
                                                          "           CD_CARTEIRA, " +
                                                          "                                NR_PARCELA, " +
                                                          "                  DT_ATUALIZACAO, " +
                                                          "                                                                                     DT_VENCIMENTO, " +
                                                          "                                                                VL_PARCELA, " +
                                                          "                                                                     VL_PARCELA_MOEDA) VALUES " +
                                                          "                                    (" + Codigo_Sql(ed_Lancamento.Text) +
                                                          ", " & Codigo_Usuario &
                                                          ", " & Codigo_Usuario &
                                                          ", " + Codigo_Sql(Me.Dados_Cabecalho.Cod_Carteira.Text) +
                                                          ", " & .Fields("CD_ITEM").Value &
                                                          ", CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4), "yyyy/MM/dd HH:mm:ss") & "',102), " +
                                                          "CONVERT(DATETIME, '" & Format(CDate(Ultima_Dt), "yyyy/MM/dd") & "',102), " +
                                                          "" & Replace(CDbl(Vl_Parcela + Vl_Delta_Final + CDbl(Vl_Adicional_Parcelas)), ",", ".") +
                                                          ", " + Replace((CDbl(Vl_Parcela + Vl_Delta_Final + CDbl(Vl_Adicional_Parcelas))) / CDbl(Me.Dados_Cabecalho.Vl_Cotacao.Text), ",", ".") + ")")
                                    Else

                                        ' Same insert without the currency column when no currency
                                        ' code or rate applies.
                                        ConexaoBd.CnBanco.Execute("INSERT INTO TBL_NOTAS_FATURAMENTO_PARCELAS (" +
                                                          "    CD_LANCAMENTO, " +
                                                          "                 CD_USUARIO, " +
                                                          "             CD_USUARIOAT, " +
                                                          "           CD_CARTEIRA, " +
                                                          "                                NR_PARCELA, " +
                                                          "                  DT_ATUALIZACAO, " +
                                                          "                                                                                     DT_VENCIMENTO, " +
                                                          "                                                                                                                                VL_PARCELA) VALUES " +
                                                          "                                    (" + Codigo_Sql(ed_Lancamento.Text) +
                                                          ", " & Codigo_Usuario &
                                                          ", " & Codigo_Usuario &
                                                          ", " + Codigo_Sql(Me.Dados_Cabecalho.Cod_Carteira.Text) +
                                                          ", " & .Fields("CD_ITEM").Value &
                                                          ", CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4), "yyyy/MM/dd HH:mm:ss") & "',102), " +
                                                          "CONVERT(DATETIME, '" & Format(CDate(Ultima_Dt), "yyyy/MM/dd") & "',102), " +
                                                          "" & Replace(CDbl(Vl_Parcela + Vl_Delta_Final + CDbl(Vl_Adicional_Parcelas)), ",", ".") + ")")
                                    End If
                                Else
                                    ' Without a usable best day, the due date is only the base
                                    ' date plus the row's days, with no day replacement or month
                                    ' clamping.
                                    If X_Gerar_Parcelas_DT_Entrega Then

                                        If IsDate(Dt_Entrega) Then

                                            Ultima_Dt = CDate(Dt_Entrega).AddDays(.Fields("Nr_Dias").Value)
                                        Else

                                            Ultima_Dt = CDate(Dados_Cabecalho.Dt_Emissao.Text).AddDays(.Fields("Nr_Dias").Value)
                                        End If

                                    Else

                                        Ultima_Dt = CDate(Dados_Cabecalho.Dt_Emissao.Text).AddDays(.Fields("Nr_Dias").Value)
                                    End If


                                    ' Verificar Final de Semana...
                                    Calcula_Vencimento_Titulo_Fim_Semana(Me,
                                                                          Nr_Metodo_Titulos_Vencidos_Sexta_Feira,
                                                                          ed_FrPagto.Text,
                                                                          Ultima_Dt)

                                    ' Same same-date check as in the best-day path, comparing with
                                    ' the previous row's due date.
                                    If IsDate(Delta_Vencimento) Then

                                        If CDate(Ultima_Dt) = CDate(Delta_Vencimento) Then
                                            Ultima_Dt = CDate(Ultima_Dt).AddMonths(1)
                                        End If

                                    End If

                                    ' Currency handling matches the best-day path: the local value
                                    ' divided by the exchange rate.
                                    If (IsNumeric(Me.Dados_Cabecalho.Cod_Moeda.Text)) And (CDbl(Me.Dados_Cabecalho.Vl_Cotacao.Text) > 0) Then
                                        ConexaoBd.CnBanco.Execute("INSERT INTO TBL_NOTAS_FATURAMENTO_PARCELAS (" +
                                                              "    CD_LANCAMENTO, " +
                                                              "                 CD_USUARIO, " +
                                                              "             CD_USUARIOAT, " +
                                                              "           CD_CARTEIRA, " +
                                                              "                                NR_PARCELA, " +
                                                              "                  DT_ATUALIZACAO, " +
                                                              "                                                                                     DT_VENCIMENTO, " +
                                                              "                                                                VL_PARCELA, " +
                                                              "                                                                     VL_PARCELA_MOEDA) VALUES " +
                                                              "                                    (" + Codigo_Sql(ed_Lancamento.Text) +
                                                              ", " & Codigo_Usuario &
                                                              ", " & Codigo_Usuario &
                                                              ", " + Codigo_Sql(Me.Dados_Cabecalho.Cod_Carteira.Text) +
                                                              ", " & .Fields("CD_ITEM").Value &
                                                              ", CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4), "yyyy/MM/dd HH:mm:ss") & "',102), " +
                                                              "CONVERT(DATETIME, '" & Format(CDate(Ultima_Dt), "yyyy/MM/dd") & "',102), " +
                                                              "" & Replace(CDbl(Vl_Parcela + Vl_Delta_Final + CDbl(Vl_Adicional_Parcelas)), ",", ".") +
                                                              ", " + Replace((CDbl(Vl_Parcela + Vl_Delta_Final + CDbl(Vl_Adicional_Parcelas))) / CDbl(Me.Dados_Cabecalho.Vl_Cotacao.Text), ",", ".") + ")")
                                    Else
                                        ' Local-currency insert for the plain-offset path.
                                        ConexaoBd.CnBanco.Execute("INSERT INTO TBL_NOTAS_FATURAMENTO_PARCELAS (" +
                                                      "    CD_LANCAMENTO, " +
                                                      "                 CD_USUARIO, " +
                                                      "             CD_USUARIOAT, " +
                                                      "           CD_CARTEIRA, " +
                                                      "                                NR_PARCELA, " +
                                                      "                  DT_ATUALIZACAO, " +
                                                      "                                                                                     DT_VENCIMENTO, " +
                                                      "                                                                VL_PARCELA) VALUES " +
                                                      "                                    (" + Codigo_Sql(ed_Lancamento.Text) +
                                                      ", " & Codigo_Usuario &
                                                      ", " & Codigo_Usuario &
                                                      ", " + Codigo_Sql(Me.Dados_Cabecalho.Cod_Carteira.Text) +
                                                      ", " & .Fields("CD_ITEM").Value &
                                                      ", CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4), "yyyy/MM/dd HH:mm:ss") & "',102), " +
                                                      "CONVERT(DATETIME, '" & Format(CDate(Ultima_Dt), "yyyy/MM/dd") & "',102), " +
                                                      "" & Replace(CDbl(Vl_Parcela + Vl_Delta_Final + CDbl(Vl_Adicional_Parcelas)), ",", ".") + ")")
                                    End If

                                End If
                            End If

                            ' Stored after the insert so the next row can detect a repeated due
                            ' date.
                            Delta_Vencimento = Ultima_Dt
                            .MoveNext()
                        End While

                        ' Mirrors the check made before the split, so amounts held back there are
                        ' added to instalment 1 here only under the same row count.
                        If .RecordCount > 1 Then

                            ' Example: a 900 split over 3 rows with IPI 100 leaves instalment 1 at
                            ' 400 and the others at 300.
                            If X_IPI_Primeira_Parcela And CDbl(Me.Dados_Cabecalho.Vl_IPI.Text) > 0 Then
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Primeira Parcela [Somando IPI Total]."
                                Application.DoEvents()
                                ' NR_PARCELA = 1 targets the row inserted for CD_ITEM 1; if no
                                ' such item exists, the update changes no row.
                                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = VL_PARCELA + " & Replace(CDbl(Me.Dados_Cabecalho.Vl_IPI.Text), ",", ".") & " WHERE CD_LANCAMENTO = " & Codigo_Sql(ed_Lancamento.Text) & " AND NR_PARCELA = 1")
                            End If

                            If X_Icms_Primeira_Parcela And CDbl(Me.Dados_Cabecalho.Vl_ICMS_ST.Text) > 0 Then
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Primeira Parcela [Somando ICMS ST Total]."
                                Application.DoEvents()
                                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = VL_PARCELA + " & Replace(CDbl(Me.Dados_Cabecalho.Vl_ICMS_ST.Text), ",", ".") & " WHERE CD_LANCAMENTO = " & Codigo_Sql(ed_Lancamento.Text) & " AND NR_PARCELA = 1")
                            End If

                            If X_Frete_Primeira_Parcela And CDbl(Me.Dados_Cabecalho.Vl_Frete.Text) > 0 Then
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Primeira Parcela [Somando Frete]."
                                Application.DoEvents()
                                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = VL_PARCELA + " & Replace(CDbl(Me.Dados_Cabecalho.Vl_Frete.Text), ",", ".") & " WHERE CD_LANCAMENTO = " & Codigo_Sql(ed_Lancamento.Text) & " AND NR_PARCELA = 1")
                            End If

                            ' The header retentions plus product retentions are taken off
                            ' instalment 1 when the payment form asks for it, e.g. 50 + 20 lowers
                            ' it by 70.
                            If X_Descontar_Primeira_Parcela And ((CDbl(Me.Dados_Cabecalho.Vl_Retencoes.Text) + (CDbl(Me.Dados_Cabecalho.Vl_Retencoes_Produtos.Text))) > 0) Then
                                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = VL_PARCELA -(" & Replace(CDbl(Me.Dados_Cabecalho.Vl_Retencoes.Text) + (CDbl(Me.Dados_Cabecalho.Vl_Retencoes_Produtos.Text)), ",", ".") & ") WHERE CD_LANCAMENTO = " & Codigo_Sql(ed_Lancamento.Text) & " AND NR_PARCELA = 1")
                            End If

                        End If

                        ' All inserts and first-instalment updates become permanent together;
                        ' clearing the flag stops the Finally block from rolling back.
                        ConexaoBd.CnBanco.CommitTrans()
                        Transacao_Aberta = False

                    Else
                        ' Reached when the share is zero, so no transaction was opened.
                        MsgBox("Documento sem Valor Financeiro.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    End If

                    ' Setting the Doubles to Nothing resets them to 0.
                    Vl_Parcela = Nothing
                    Vl_PisConfins = Nothing
                    Vl_Delta_Final = Nothing

                End If

                ' Totals are reloaded even when there were no day rows.
                Call Carrega_Totais_Parcelas()
                .Close()
                rst_Dias = Nothing
            End With
            Finally
                ' Runs on any exception raised after BeginTrans, so a failure partway through
                ' leaves no partial set of instalments.
                If Transacao_Aberta Then ConexaoBd.CnBanco.RollbackTrans()
                ' Closes the recordset only if an exception left it open; on the normal path it is
                ' already closed and set to Nothing.
                If rst_Dias IsNot Nothing AndAlso rst_Dias.State <> ADODB.ObjectStateEnum.adStateClosed Then rst_Dias.Close()
            End Try

            ' Reached only when no exception and no early exit occurred.
            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Any conversion or database error ends up here. Instalments inserted by earlier
            ' Execute calls in this run have already been rolled back.
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Converts the text with CLng and writes it with the invariant culture, so the SQL literal has
    ''' only digits and an optional minus sign; fractional text is rounded by CLng and non-numeric
    ''' text throws into the caller's Catch.
    ''' </summary>
    Private Function Codigo_Sql(ByVal Valor As String) As String
        Return CLng(Valor).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Builds a day-first date text with the best day in the month and year of Data_Ref,
    ''' limited to the last day of that month.
    ''' </summary>
    Private Function Monta_Data_Melhor_Dia(ByVal Dia As String, ByVal Data_Ref As Date) As String
        ' Month length of the reference date, e.g. 30 for a 30-day month or 29 for February in a
        ' leap year.
        Dim Qtd_Dias_Mes As Integer = DateTime.DaysInMonth(Data_Ref.Year, Data_Ref.Month)
        ' A best day beyond the month end is cut to the last day and kept two-digit, e.g. "31" in
        ' a 30-day month becomes "30".
        If CInt(Dia) > Qtd_Dias_Mes Then Dia = Format(Qtd_Dias_Mes, "00")
        ' The month and year are written without zero padding, e.g. day "05" in month 3 gives
        ' "05/3/" followed by the year.
        Return Dia & "/" & Data_Ref.Month & "/" & Data_Ref.Year
    End Function

#End Region
End Class

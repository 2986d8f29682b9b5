' Splits the current launch's financial total into rows of TBL_NOTAS_FATURAMENTO_PARCELAS, one row
' per day-interval row of the chosen payment form. Documento_Gera_Parcelas first reads flags from
' the client entity, the payment form and, when a service order is linked, its configuration. It
' then derives the net amount by removing retentions, adding the percentage surcharge and removing
' the financial discount. It divides that amount evenly, spreads the rounding cents over the first
' installments and builds each due date from the emission or delivery date, the preferred day and
' the weekend rule before inserting the row. Monta_Data_Dia_Fixo builds the day-first date text
' used for preferred-day dates, while the non-local X_Gerar_Parcelas_DT_Entrega and Dt_Entrega
' carry the delivery-date mode from the set-up into the loop.
Imports nMivorio_NFe.Classes
Imports Mivorio.Empresarial.Business
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads its inputs from the form's text boxes, which must hold values the current culture can
    ''' convert. Any text that CDbl, CLng or CDate cannot convert raises an exception, which lands
    ''' in the catch block.
    ''' </summary>
    Private Sub Documento_Gera_Parcelas()
        ' Vl_Parcela is the even share per installment. AjustaPrimeira is the rounding leftover in
        ' whole cents, positive or negative. RedondaParcela is the 0.01 step applied to the
        ' current installment while cents remain.
        Dim Vl_Parcela, RedondaParcela, AjustaPrimeira As Double
        ' True only from just before the first INSERT until the first-installment updates finish,
        ' so the catch block deletes rows only for failures in that span.
        Dim Gerando_Parcelas As Boolean = False

        Try

            ' The base amount is the note total plus the contract materials total, e.g. 900 + 100
            ' gives 1000 before retentions, surcharge and discount.
            Dim Vl_NF As Double = CDbl(ed_VlTotalNF.Text) + CDbl(ed_VlTotal_Materiais_Contrato.Text)

            ' Only exactly zero stops here. A negative total passes, computes no share and can
            ' later end in the "no financial value" message.
            If Vl_NF = 0 Then
                MsgBox("Valor Total do Lançamento Atual Igual a Zero!" & vbNewLine & "Não é Possível Gerar Parcelas Financeiras do Lançamento.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' These defaults stand when the payment form query returns no row: no surcharge, no
            ' first-installment extras and no retention deduction. Vl_Juros and Perc_Juros are
            ' text so the IsNumeric checks below can reset them to "0".
            Dim Vl_Juros As String = ""

            Dim Perc_Juros As String = ""

            Dim Tot_IPI As Boolean = False

            Dim Tot_ICMS_Subst As Boolean = False

            Dim Tot_Retencao As String = ""

            Dim Desc_Retencao_Parcelas As Boolean = False

            Dim Desc_Ret_PIS_COFINS_nas_Parcelas As Boolean = False

            Dim Tot_Frete_Primeira_Parcela As Boolean = False

            Dim X_Parc_Rte_Primeira As Boolean = False

            ' Each status text followed by DoEvents lets the main form repaint between database
            ' calls, and also processes any other pending UI events mid-run.
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações da Entidade."
            Application.DoEvents()

            ' The entity flag tells whether retentions were already taken off the note total. When
            ' it is True, neither retention deduction below runs.
            Dim X_Desconta_Retencao As Boolean = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_DESCONTA_RETENCAO_TOTAL_NF", "TBL_ENTIDADES", "CD_ENTIDADE = " & CLng(txt_Cliente.Text), "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Verificando Método Títulos Vencidos Fim Semana."
            Application.DoEvents()

            ' The weekend method is only passed on to Calcula_Vencimento_Titulo_Fim_Semana for
            ' each due date. A missing or non-numeric value becomes "0".
            Dim Mt_Tit_Vencidos_Fim_Semana As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_METODO_TITULOS_VENCIDO_FIM_SEMANA", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & CLng(txt_FrPagto.Text), "", "", False)

            If Not IsNumeric(Mt_Tit_Vencidos_Fim_Semana) Then
                Mt_Tit_Vencidos_Fim_Semana = "0"
            End If

            ' Delivery-date mode is read only when a numeric service order is linked. Otherwise
            ' X_Gerar_Parcelas_DT_Entrega and Dt_Entrega keep whatever values they already held.
            If IsNumeric(Cod_OS_Vinculado) Then

                Dim dtsConfiguracaoOS As New DataSet()

                dtsConfiguracaoOS = Get_Configuracoes_OS()

                If dtsConfiguracaoOS.Tables.Count > 0 Then
                    If dtsConfiguracaoOS.Tables(0).Rows.Count > 0 Then

                        ' The column's text is converted to Boolean on assignment.
                        X_Gerar_Parcelas_DT_Entrega = dtsConfiguracaoOS.Tables(0).Rows(0).Item("X_GERAR_PARCELAS_DT_ENTREGA").ToString
                    End If
                End If

                If X_Gerar_Parcelas_DT_Entrega Then
                    ' Dt_Entrega may be empty or not a date, so every use below checks IsDate and
                    ' falls back to the emission date.
                    Dt_Entrega = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DT_ENTREGA", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & Cod_OS_Vinculado, "", "", False)
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações da Forma de Pagamento."
            Application.DoEvents()

            Dim rstFrPagto As New ADODB.Recordset
            Dim SQL As String = ""

            With rstFrPagto
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Only the first record's flags and surcharge values are read from this query.
                SQL = "SELECT X_DESCONTA_RETENCOES_PRIMEIRA_PARCELA, X_DESCONTA_RETENCAO_PIS_COFINS_PARCELAS, X_FRETE_PRIMEIRA_PARCELA, X_DESCONTA_FRETE_PARCELAS, " & _
                      "VL_ADICIONAL_PARCELAS, PR_ADICIONAL_PARCELAS, X_ICMSST_PRIMEIRA_PARCELA, X_IPI_PRIMEIRA_PARCELA, X_DESCONTA_RETENCAO_PARCELAS " & _
                      "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO " & _
                      "WHERE (CD_FORMA_PAGAMENTO = " & CLng(txt_FrPagto.Text) & ")"
            End With

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rstFrPagto, SQL) : SQL = String.Empty

            If rstFrPagto.RecordCount > 0 Then
                ' Each field is converted implicitly on assignment to its String or Boolean local.
                Vl_Juros = rstFrPagto.Fields("VL_ADICIONAL_PARCELAS").Value
                Perc_Juros = rstFrPagto.Fields("PR_ADICIONAL_PARCELAS").Value
                Tot_IPI = rstFrPagto.Fields("X_IPI_PRIMEIRA_PARCELA").Value
                Tot_ICMS_Subst = rstFrPagto.Fields("X_ICMSST_PRIMEIRA_PARCELA").Value
                Desc_Retencao_Parcelas = rstFrPagto.Fields("X_DESCONTA_RETENCAO_PARCELAS").Value
                Desc_Ret_PIS_COFINS_nas_Parcelas = rstFrPagto.Fields("X_DESCONTA_RETENCAO_PIS_COFINS_PARCELAS").Value
                Tot_Frete_Primeira_Parcela = rstFrPagto.Fields("X_FRETE_PRIMEIRA_PARCELA").Value
                X_Parc_Rte_Primeira = rstFrPagto.Fields("X_DESCONTA_RETENCOES_PRIMEIRA_PARCELA").Value
            End If : rstFrPagto.Close() : rstFrPagto = Nothing

            ' Retentions come off the total only when the entity has not already discounted them
            ' and the payment form asks for it. Otherwise Tot_Retencao stays empty and becomes
            ' "0".
            If X_Desconta_Retencao = False And Desc_Retencao_Parcelas = True Then
                Tot_Retencao = ed_VlRetencoes.Text
            End If

            If Not IsNumeric(Tot_Retencao) Then
                Tot_Retencao = "0"
            End If

            If Vl_NF > 0 Then
                ' The text is converted for the subtraction, e.g. 1000 with retentions of 46.50
                ' leaves 953.50.
                Vl_NF = Vl_NF - Tot_Retencao
            End If

            ' PIS/COFINS retention is the alternative path, used only when neither general
            ' retention deduction applies. The product retention field is used when positive.
            ' Otherwise the launch's summed VL_PIS and VL_COFINS are subtracted, each taken as 0
            ' when the sum is non-numeric.
            If X_Desconta_Retencao = False And Desc_Retencao_Parcelas = False Then
                If Desc_Ret_PIS_COFINS_nas_Parcelas Then

                    If ed_VlRetencoes_Produtos.Text > 0 Then
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Pis/Cofins Retido."
                        Application.DoEvents()

                        Vl_NF = Vl_NF - ed_VlRetencoes_Produtos.Text
                    Else
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Pis Retido."
                        Application.DoEvents()

                        Dim Vl_Pis As String = Sum_Campo_Tabela("VL_PIS", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & lbl_Cod.Text)

                        If Not IsNumeric(Vl_Pis) Then
                            Vl_Pis = 0
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Cofins Retido."
                        Application.DoEvents()

                        Dim Vl_Cofins As String = Sum_Campo_Tabela("VL_COFINS", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & lbl_Cod.Text)

                        If Not IsNumeric(Vl_Cofins) Then
                            Vl_Cofins = 0
                        End If

                        Vl_NF = Vl_NF - Vl_Pis
                        Vl_NF = Vl_NF - Vl_Cofins
                    End If
                End If
            End If

            If Not IsNumeric(Vl_Juros) Then
                Vl_Juros = "0"
            End If

            If Not IsNumeric(Perc_Juros) Then
                Perc_Juros = "0"
            End If

            ' The percentage surcharge inflates the whole amount before the split, e.g. 953.50 at
            ' 2 percent becomes 972.57. The fixed Vl_Juros is added per installment later instead.
            If Perc_Juros > 0 Then
                Vl_NF = Vl_NF + (Vl_NF * Perc_Juros / 100)
            End If

            '... Deduzir Desconto Financeiro
            If X_Deduzir_Desconto_Financeiro AndAlso txt_PrDesconto_Financeiro.Text > 0 Then
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Desconto Financeiro."
                Application.DoEvents()

                ' The discount is computed on the amount after the surcharge and stored on the
                ' launch, with commas replaced by points for the SQL literal. For example, 972.57
                ' at 5 percent stores 48.6285. GravarMD5 is then called for the same row.
                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET VL_DESCONTO_FINANCEIRO = " & Replace(CStr(Vl_NF * txt_PrDesconto_Financeiro.Text / 100), ",", ".") & " WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                GravarMD5($"CD_LANCAMENTO = {lbl_Cod.Text}", "TBL_NOTAS_FATURAMENTO", "")

                ' The same percentage is then removed from the amount to split, e.g. 972.57
                ' becomes 923.9415.
                Vl_NF = Vl_NF - (Vl_NF * txt_PrDesconto_Financeiro.Text / 100)
            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Intervalos da Forma de Pagamento."
            Application.DoEvents()

            Dim rstIntervDias As New ADODB.Recordset

            With rstIntervDias
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Each row is one installment: CD_ITEM becomes NR_PARCELA and NR_DIAS is the days
                ' added to the base date. The row count is the installment count.
                SQL = "SELECT CD_ITEM, NR_DIAS " & _
                      "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS " & _
                      "WHERE (CD_FORMA_PAGAMENTO = " & CLng(txt_FrPagto.Text) & ")"
            End With

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rstIntervDias, SQL) : SQL = String.Empty

            If rstIntervDias.RecordCount > 0 Then
                ' With two or more installments, IPI, ICMS ST and freight are taken out of the
                ' amount to split so they can be added whole to installment 1 after the loop. A
                ' single installment keeps them in its value.
                If rstIntervDias.RecordCount > 1 Then

                    If Tot_IPI And ed_VlIPI.Text > 0 Then
                        Vl_NF = Vl_NF - ed_VlIPI.Text
                    End If

                    If Tot_ICMS_Subst And ed_VlICMS_Subst.Text > 0 Then
                        Vl_NF = Vl_NF - ed_VlICMS_Subst.Text
                    End If

                    If Tot_Frete_Primeira_Parcela And txt_VlFrete_NF.Text > 0 Then
                        Vl_NF = Vl_NF - txt_VlFrete_NF.Text
                    End If
                End If

                If Vl_NF > 0 Then
                    ' The share is rounded to two decimals. The next step cuts its text two
                    ' characters after the comma found in its Standard format, which relies on a
                    ' comma decimal separator.
                    Vl_Parcela = Format((Vl_NF / rstIntervDias.RecordCount), "0.00")
                    Vl_Parcela = Strings.Left(Vl_Parcela, InStr(1, Format(Vl_Parcela, "Standard"), ",") + 2)
                    ' AjustaPrimeira holds the rounding leftover in cents. For example, 100 in 3
                    ' gives 33.33, a leftover of 0.01 and so 1 cent; 200 in 3 gives 66.67, a
                    ' leftover of -0.01 and so -1 cent.
                    AjustaPrimeira = Format(Vl_NF - (Vl_Parcela * rstIntervDias.RecordCount), "0.00")
                    AjustaPrimeira = Int(AjustaPrimeira * 100)         'Pega Somente 2 Casas Compara com Int de Variavel
                    ' The fixed addition is applied after the leftover is measured, so it does not
                    ' alter the cent distribution, e.g. 5 per installment turns 33.33 into 38.33.
                    Vl_Parcela = Vl_Parcela + CDbl(Vl_Juros)
                End If

                ' A zero share, which comes from a non-positive amount, skips every insert and
                ' shows the message instead.
                If Vl_Parcela > 0 Then
                    Dim Dias_Repete_Sub As Integer = 0
                    Dim Faz_Diferenca As Integer = 0
                    Dim Mes_Parc_Ant As String = ""
                    Dim Ano_Parc_Ant As String = ""
                    Dim Diferenca_Dias As String = "0"
                    Dim Dt_Parcela_Lo As String = ""
                    Dim Dt_Parcela_Ant As String = ""
                    ' The preferred day comes from the client as two digits, and the payment form
                    ' and agreement helpers are then given Dia_Fixo_Mes. Diferenca_Dias starts at
                    ' "0", so the cut-off branch below runs only if Calcula_Melhor_Dia_Convenio
                    ' leaves it above zero.
                    Dim Dia_Fixo_Mes As String = Format(CDbl(Calcula_Melhor_Dia(txt_Cliente.Text)), "00")

                    If X_Validar_Melhor_Forma_Pagamento Then
                        Calcula_Melhor_Dia_Forma_Pagamento(txt_FrPagto.Text, Dia_Fixo_Mes)
                    End If

                    If IsNumeric(lbl_Convenio.Text) Then
                        Calcula_Melhor_Dia_Convenio(lbl_Convenio.Text, Dia_Fixo_Mes, Diferenca_Dias)
                    End If

                    ' From here on, a failure causes the catch block to delete this launch's
                    ' installment rows.
                    Gerando_Parcelas = True

                    Do While Not rstIntervDias.EOF

                        frm_Principal.st_Status.Text = "Aguarde... Gerando Parcelas."
                        Application.DoEvents()

                        '... Verificar Valor de Ajuste da Primeira
                        If AjustaPrimeira > 0 Then
                            If AjustaPrimeira >= rstIntervDias.AbsolutePosition Then
                                RedondaParcela = 0.01
                            Else
                                RedondaParcela = 0
                            End If
                        ElseIf AjustaPrimeira < 0 Then
                            If (AjustaPrimeira * -1) >= rstIntervDias.AbsolutePosition Then
                                RedondaParcela = -0.01
                            Else
                                RedondaParcela = 0
                            End If
                        End If

                        ' With a positive preferred day, every due date is forced onto that day.
                        ' Without one, the Else branch at the end uses the raw base date plus
                        ' days.
                        If IsNumeric(Dia_Fixo_Mes) Then
                            If Dia_Fixo_Mes > 0 Then
                                ' A positive Diferenca_Dias acts as a cut-off day within the
                                ' emission month.
                                If Diferenca_Dias > 0 Then
                                    ' The first installment anchors the schedule: base date plus
                                    ' days is moved to the preferred day of its month, then pushed
                                    ' a month later when the emission day is past the cut-off. For
                                    ' example, emission 20/03 with 30 days, day 10 and cut-off 15
                                    ' gives 19/04, then 10/04, then 10/05 because 20 exceeds 15.
                                    If Trim(Dt_Parcela_Lo) = "" Then
                                        If X_Gerar_Parcelas_DT_Entrega Then
                                            If IsDate(Dt_Entrega) Then
                                                Dt_Parcela_Lo = CDate(Dt_Entrega).AddDays(rstIntervDias.Fields("Nr_Dias").Value)
                                            Else
                                                Dt_Parcela_Lo = CDate(txt_DtEmissao.Text).AddDays(rstIntervDias.Fields("Nr_Dias").Value)
                                            End If
                                        Else
                                            Dt_Parcela_Lo = CDate(txt_DtEmissao.Text).AddDays(rstIntervDias.Fields("Nr_Dias").Value)
                                        End If
                                        Dt_Parcela_Lo = Monta_Data_Dia_Fixo(Dia_Fixo_Mes, DatePart(DateInterval.Month, CDate(Dt_Parcela_Lo)), DatePart(DateInterval.Year, CDate(Dt_Parcela_Lo)))


                                        If DateAndTime.Day(CDate(txt_DtEmissao.Text)) > Convert.ToInt32(Diferenca_Dias) Then
                                            Dt_Parcela_Lo = Monta_Data_Dia_Fixo(Dia_Fixo_Mes, DatePart(DateInterval.Month, CDate(Dt_Parcela_Lo).AddMonths(1)), DatePart(DateInterval.Year, CDate(Dt_Parcela_Lo).AddMonths(1)))

                                        ElseIf Year(CDate(Dt_Parcela_Lo)) * 12 + Month(CDate(Dt_Parcela_Lo)) <= Year(CDate(txt_DtEmissao.Text)) * 12 + Month(CDate(txt_DtEmissao.Text)) Then
                                            ' When the preferred-day date falls in or before the
                                            ' emission month, the emission month and year are
                                            ' used.
                                            Dt_Parcela_Lo = Monta_Data_Dia_Fixo(Dia_Fixo_Mes, DatePart(DateInterval.Month, CDate(txt_DtEmissao.Text)), DatePart(DateInterval.Year, CDate(txt_DtEmissao.Text)))
                                        End If

                                        ' The first installment's days and year are kept so later
                                        ' installments can step from it.
                                        Dias_Repete_Sub = rstIntervDias.Fields("Nr_Dias").Value
                                        Ano_Parc_Ant = DatePart(DateInterval.Year, CDate(Dt_Parcela_Lo))

                                    Else
                                        ' In delivery-date mode, later installments ignore the
                                        ' anchor and count from the delivery date again. The
                                        ' preferred day is applied further below.
                                        If X_Gerar_Parcelas_DT_Entrega Then
                                            If IsDate(Dt_Entrega) Then
                                                Dt_Parcela_Lo = CDate(Dt_Entrega).AddDays(rstIntervDias.Fields("Nr_Dias").Value)
                                            Else
                                                ' In delivery-date mode without a valid delivery
                                                ' date, the days are added to the emission date.
                                                Dt_Parcela_Lo = CDate(txt_DtEmissao.Text).AddDays(rstIntervDias.Fields("Nr_Dias").Value)
                                            End If

                                        Else
                                            ' Later installments move by the difference in days
                                            ' from the previous row and keep the preferred day,
                                            ' taking the year from Ano_Parc_Ant, which advances
                                            ' only when the previous due month is December. For
                                            ' example, previous 10/05 at 30 days and this row at
                                            ' 60 days gives 09/06, so the date becomes 10/06.
                                            Mes_Parc_Ant = DatePart(DateInterval.Month, CDate(Dt_Parcela_Lo))

                                            If IsNumeric(Mes_Parc_Ant) Then
                                                If Convert.ToInt32(Mes_Parc_Ant) = 12 Then
                                                    Ano_Parc_Ant = DatePart(DateInterval.Year, CDate(Dt_Parcela_Lo).AddYears(1))
                                                End If
                                            End If

                                            Faz_Diferenca = rstIntervDias.Fields("Nr_Dias").Value - Dias_Repete_Sub
                                            Dt_Parcela_Lo = Monta_Data_Dia_Fixo(Dia_Fixo_Mes, DatePart(DateInterval.Month, CDate(Dt_Parcela_Lo).AddDays(Faz_Diferenca)), Ano_Parc_Ant)
                                            Dias_Repete_Sub = rstIntervDias.Fields("Nr_Dias").Value
                                        End If
                                    End If
                                Else
                                    ' Without a cut-off, each installment is the base date plus
                                    ' its days, and the preferred day replaces the day below.
                                    If X_Gerar_Parcelas_DT_Entrega Then
                                        If IsDate(Dt_Entrega) Then
                                            Dt_Parcela_Lo = CDate(Dt_Entrega).AddDays(rstIntervDias.Fields("Nr_Dias").Value)
                                        Else
                                            Dt_Parcela_Lo = CDate(txt_DtEmissao.Text).AddDays(rstIntervDias.Fields("Nr_Dias").Value)
                                        End If
                                    Else
                                        Dt_Parcela_Lo = CDate(txt_DtEmissao.Text).AddDays(rstIntervDias.Fields("Nr_Dias").Value)
                                    End If
                                End If

                                ' The preferred day is clamped to the month's length and the date
                                ' is rebuilt day first, e.g. day 31 in February 2024 gives
                                ' 29/2/2024. CDate parses this text later, so the culture must
                                ' read day first.
                                Dim dia As String = Dia_Fixo_Mes
                                Dim mes As String = DatePart(DateInterval.Month, CDate(Dt_Parcela_Lo))
                                Dim ano As String = DatePart(DateInterval.Year, CDate(Dt_Parcela_Lo))
                                Dim dias_no_mes As String = Date.DaysInMonth(ano, mes)
                                If dia > dias_no_mes Then
                                    dia = dias_no_mes
                                End If
                                Dt_Parcela_Lo = dia & "/" & mes & "/" & ano
                                ' The date is handed to the weekend rule. Afterwards, a due date
                                ' equal to the previous installment's is pushed one month later,
                                ' so consecutive installments never share a due date.
                                Calcula_Vencimento_Titulo_Fim_Semana(Me, Mt_Tit_Vencidos_Fim_Semana, txt_FrPagto.Text, Dt_Parcela_Lo)
                                If IsDate(Dt_Parcela_Ant) Then
                                    If CDate(Dt_Parcela_Lo) = CDate(Dt_Parcela_Ant) Then
                                        Dt_Parcela_Lo = CDate(Dt_Parcela_Lo).AddMonths(1)
                                    End If
                                End If

                                ' When a currency code and a positive quotation are set, the value
                                ' in that currency is also stored, e.g. 33.34 at quotation 5
                                ' stores 6.668. All numbers are written with points as decimal
                                ' separators.
                                If IsNumeric(txt_Moeda.Text) And txt_VlCotacao.Text > 0 Then
                                    CnBanco.Execute("INSERT INTO TBL_NOTAS_FATURAMENTO_PARCELAS " & _
                                                               "(    CD_LANCAMENTO,           CD_USUARIO,             CD_USUARIOAT,           CD_CARTEIRA,                   NR_PARCELA, " & _
                                                               "     DT_ATUALIZACAO,                                                                                    DT_VENCIMENTO, " & _
                                                               "                                                                     VL_PARCELA,                                        VL_PARCELA_MOEDA) VALUES " & _
                                                               "                                    (" & lbl_Cod.Text & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & CLng(txt_Carteira.Text) & ", " & _
                                                               rstIntervDias.Fields("CD_ITEM").Value & ", CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4), "yyyy/MM/dd HH:mm:ss") & "',102), CONVERT(DATETIME, '" & Format(CDate(Dt_Parcela_Lo), "yyyy/MM/dd") & "',102), " & _
                                                               Replace(CStr(Vl_Parcela + RedondaParcela), ",", ".") & ", " & Replace(CStr((Vl_Parcela + RedondaParcela) / CDbl(txt_VlCotacao.Text)), ",", ".") & ")")
                                Else
                                    CnBanco.Execute("INSERT INTO TBL_NOTAS_FATURAMENTO_PARCELAS " & _
                                                               "(    CD_LANCAMENTO,           CD_USUARIO,             CD_USUARIOAT,           CD_CARTEIRA,                   NR_PARCELA, " & _
                                                               "     DT_ATUALIZACAO,                                                                                    DT_VENCIMENTO, " & _
                                                               "                                                                     VL_PARCELA) VALUES " & _
                                                               "                                    (" & lbl_Cod.Text & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & CLng(txt_Carteira.Text) & ", " & _
                                                               rstIntervDias.Fields("CD_ITEM").Value & ", CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4), "yyyy/MM/dd HH:mm:ss") & "',102), CONVERT(DATETIME, '" & Format(CDate(Dt_Parcela_Lo), "yyyy/MM/dd") & "',102), " & _
                                                               Replace(CStr(Vl_Parcela + RedondaParcela), ",", ".") & ")")

                                End If
                            Else
                                ' Without a preferred day, the due date is the base date plus the
                                ' row's days, followed by the same weekend rule and same-date
                                ' check as above.
                                If X_Gerar_Parcelas_DT_Entrega Then
                                    If IsDate(Dt_Entrega) Then
                                        Dt_Parcela_Lo = CDate(Dt_Entrega).AddDays(rstIntervDias.Fields("Nr_Dias").Value)
                                    Else
                                        Dt_Parcela_Lo = CDate(txt_DtEmissao.Text).AddDays(rstIntervDias.Fields("Nr_Dias").Value)
                                    End If
                                Else
                                    Dt_Parcela_Lo = CDate(txt_DtEmissao.Text).AddDays(rstIntervDias.Fields("Nr_Dias").Value)
                                End If

                                Calcula_Vencimento_Titulo_Fim_Semana(Me, Mt_Tit_Vencidos_Fim_Semana, txt_FrPagto.Text, Dt_Parcela_Lo)
                                If IsDate(Dt_Parcela_Ant) Then
                                    If CDate(Dt_Parcela_Lo) = CDate(Dt_Parcela_Ant) Then
                                        Dt_Parcela_Lo = CDate(Dt_Parcela_Lo).AddMonths(1)
                                    End If
                                End If

                                If IsNumeric(txt_Moeda.Text) And txt_VlCotacao.Text > 0 Then
                                    CnBanco.Execute("INSERT INTO TBL_NOTAS_FATURAMENTO_PARCELAS " & _
                                                               "(    CD_LANCAMENTO,           CD_USUARIO,             CD_USUARIOAT,           CD_CARTEIRA,                   NR_PARCELA, " & _
                                                               "     DT_ATUALIZACAO,                                                                                    DT_VENCIMENTO, " & _
                                                               "                                                                     VL_PARCELA,                                        VL_PARCELA_MOEDA) VALUES " & _
                                                               "                                    (" & lbl_Cod.Text & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & CLng(txt_Carteira.Text) & ", " & _
                                                               rstIntervDias.Fields("CD_ITEM").Value & ", CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4), "yyyy/MM/dd HH:mm:ss") & "',102), CONVERT(DATETIME, '" & Format(CDate(Dt_Parcela_Lo), "yyyy/MM/dd") & "',102), " & _
                                                               Replace(CStr(Vl_Parcela + RedondaParcela), ",", ".") & ", " & Replace(CStr((Vl_Parcela + RedondaParcela) / CDbl(txt_VlCotacao.Text)), ",", ".") & ")")
                                Else
                                    CnBanco.Execute("INSERT INTO TBL_NOTAS_FATURAMENTO_PARCELAS " & _
                                                               "(    CD_LANCAMENTO,           CD_USUARIO,             CD_USUARIOAT,           CD_CARTEIRA,                   NR_PARCELA, " & _
                                                               "     DT_ATUALIZACAO,                                                                                    DT_VENCIMENTO, " & _
                                                               "                                                                     VL_PARCELA) VALUES " & _
                                                               "                                    (" & lbl_Cod.Text & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & CLng(txt_Carteira.Text) & ", " & _
                                                               rstIntervDias.Fields("CD_ITEM").Value & ", CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4), "yyyy/MM/dd HH:mm:ss") & "',102), CONVERT(DATETIME, '" & Format(CDate(Dt_Parcela_Lo), "yyyy/MM/dd") & "',102), " & _
                                                               Replace(CStr(Vl_Parcela + RedondaParcela), ",", ".") & ")")

                                End If
                            End If

                        End If

                        ' Dt_Parcela_Ant feeds the next row's same-date check. The now non-empty
                        ' Dt_Parcela_Lo sends later rows in the cut-off branch to the
                        ' step-from-previous path.
                        Dt_Parcela_Ant = Dt_Parcela_Lo

                        rstIntervDias.MoveNext()
                    Loop

                    ' These updates give the amounts held back before the split to the row whose
                    ' NR_PARCELA is 1, that is, the interval row with CD_ITEM 1. With a single
                    ' interval nothing was held back, so nothing is added.
                    If rstIntervDias.RecordCount > 1 Then
                        If (Tot_IPI And ed_VlIPI.Text > 0) Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Primeira Parcela [Somando IPI Total]."
                            Application.DoEvents()

                            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = VL_PARCELA + " & Replace(CStr(CDbl(ed_VlIPI.Text)), ",", ".") & " WHERE CD_LANCAMENTO = " & lbl_Cod.Text & " AND NR_PARCELA = 1")
                        End If

                        If (Tot_ICMS_Subst And ed_VlICMS_Subst.Text > 0) Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Primeira Parcela [Somando ICMS ST Total]."
                            Application.DoEvents()

                            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = VL_PARCELA + " & Replace(CStr(CDbl(ed_VlICMS_Subst.Text)), ",", ".") & " WHERE CD_LANCAMENTO = " & lbl_Cod.Text & " AND NR_PARCELA = 1")
                        End If

                        If (Tot_Frete_Primeira_Parcela And txt_VlFrete_NF.Text > 0) Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Primeira Parcela [Somando Frete]."
                            Application.DoEvents()

                            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = VL_PARCELA + " & Replace(CStr(CDbl(txt_VlFrete_NF.Text)), ",", ".") & " WHERE CD_LANCAMENTO = " & lbl_Cod.Text & " AND NR_PARCELA = 1")
                        End If

                        ' When this flag is set, the service and product retentions are summed and
                        ' taken off installment 1 only.
                        If (X_Parc_Rte_Primeira And CDbl(ed_VlRetencoes.Text) + CDbl(ed_VlRetencoes_Produtos.Text) > 0) Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Primeira Parcela [Somando Valor Total das Retenções]."
                            Application.DoEvents()

                            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = VL_PARCELA -(" & Replace(CStr(CDbl(ed_VlRetencoes.Text) + CDbl(ed_VlRetencoes_Produtos.Text)), ",", ".") & ") WHERE CD_LANCAMENTO = " & lbl_Cod.Text & " AND NR_PARCELA = 1")
                        End If
                    End If

                    ' Cleared once all rows and first-installment updates are written, so a later
                    ' failure no longer deletes them.
                    Gerando_Parcelas = False
                Else
                    MsgBox("Documento sem Valor Financeiro.", vbExclamation, My.Application.Info.Title)
                End If

                Vl_Parcela = 0 : RedondaParcela = 0 : AjustaPrimeira = 0
            End If

            ' When the payment form has no interval rows, nothing is inserted and no message is
            ' shown, but the recordset is still closed here.
            rstIntervDias.Close() : rstIntervDias = Nothing

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' The callers generate installments only for a launch that has none, so the rows
            ' written before an exception are deleted; the financial discount update stays in the
            ' database.
            If Gerando_Parcelas Then Deleta_Dados("TBL_NOTAS_FATURAMENTO_PARCELAS", "(CD_LANCAMENTO = " & lbl_Cod.Text & ")")
            ' Any error, including a failed text box conversion, is reported through Trata_Erros
            ' with this method's name and is not rethrown.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a day-first date text with the day clamped to the month's length. The day is padded
    ''' to two digits but the month is not, so "31", 4, 2025 gives "30/4/2025". A non-numeric day
    ''' makes CInt throw.
    ''' </summary>
    Private Function Monta_Data_Dia_Fixo(ByVal Dia_Fixo As String, ByVal Mes As Integer, ByVal Ano As Integer) As String
        Dim Dia As Integer = Math.Min(CInt(Dia_Fixo), Date.DaysInMonth(Ano, Mes))
        Return Format(Dia, "00") & "/" & Mes & "/" & Ano
    End Function

End Class

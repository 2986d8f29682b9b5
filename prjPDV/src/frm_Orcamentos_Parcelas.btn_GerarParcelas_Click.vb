' Splits a quote's total into stored installment rows (TBL_ORCAMENTOS_PARCELAS) following the day
' schedule of the chosen payment method, when the generate-installments button is clicked. The
' handler takes the total from whichever quote form opened this one, as named in
' frm_Chamou_Parcelas. It loads the payment method's surcharge, entrance and freight settings,
' then walks the method's day rows in CD_ITEM order and inserts one row per item. Freight can be
' held out of the split and added back to parcel 1 afterwards, and the client's best payment day
' can replace the day of month of each due date. After inserting, Carrega_Totais_Parcelas is
' called, and if any stored parcel is below the minimum value, every parcel of the quote is
' deleted again.
Imports System.Data.SqlClient
Imports ADODB
Imports System.Reflection

Imports BemaFiscal.DavOsOrcamento

Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_Orcamentos_Parcelas
    Inherits Form

    ''' <summary>
    ''' Guards against re-entry. The handler calls Application.DoEvents several times, so a second
    ''' click could otherwise start a second generation while the first is still inserting rows. The
    ''' Finally block resets it, and that block also runs on every Exit Sub inside the Try.
    ''' </summary>
    Private Gerando_Parcelas As Boolean = False

    Private Sub btn_GerarParcelas_Click(sender As Object, e As EventArgs) Handles btn_GerarParcelas.Click
        If Gerando_Parcelas Then Exit Sub
        Gerando_Parcelas = True
        ' The grid check below means parcels are generated only once per quote: if
        ' dgv_Detalhamento already has rows nothing is inserted, so existing rows must be cleared
        ' before regenerating. A non-numeric payment code also ends the run here, before it is
        ' concatenated into any query.
        Try
            ' Valor_Total is the amount still to be split. The percentage surcharge raises it,
            ' freight lowers it, and with an entrance the entrance is taken off at item 2.
            ' Valor_Parcela is the per-parcel amount and Valor_Parcela_Dif holds the cents lost by
            ' truncation in the equal split.
            Dim Valor_Total As Double
            Dim Valor_Parcela As Double
            Dim Valor_Parcela_Dif As Double

            'Se já foi gerado o Detalhamento sai...
            If dgv_Detalhamento.RowCount > 0 Then Exit Sub

            'Se o Campo 'Código da Forma de Pagamento' veio limpo sail...
            If Not IsNumeric(ed_FrPagto.Text) Then Exit Sub

            ' The source total depends on the calling form. For any other caller value Valor_Total
            ' stays 0, and the zero-total message below ends the run.
            If frm_Chamou_Parcelas = "frm_Orcamentos" Then
                Valor_Total = CDbl(frm_Orcamentos.ed_VlTotal.Text)
            End If

            If frm_Chamou_Parcelas = "frm_Orcamentos_Balcao" Or frm_Chamou_Parcelas = "frm_Orcamentos_Balcao_PDV" Then
                Valor_Total = CDbl(frm_Orcamentos_Balcao.ed_VlTotalNF.Text)
            End If

            'Inicia as Variaveis

            Dim Desconto_Aplicado As String = ""
            ' Both surcharges are held as text so that missing database values can be tested with
            ' IsNumeric and replaced by "0" before any CDbl.
            Dim Vl_Adicional_Parcelamento As String = ""
            Dim Pc_Adicional_Parcelamento As String = ""
            ' These defaults apply when the payment method has no configuration row: the fixed
            ' surcharge applies to the first parcel, and entrance, freight-on-first-parcel and
            ' difference-on-first-parcel are all off.
            Dim CalcularAdicionalPrimeiraParcela As Boolean = True
            Dim EntradaPercentual As Boolean = False
            Dim EntradaValor As Boolean = False
            Dim FretePrimeiraParcela As Boolean = False
            Dim Gerar_Diferenca_Primeira_Parcela As Boolean = False
            ' Receives NR_METODO_TITULOS_VENCIDO_FIM_SEMANA of the payment method and is passed to
            ' Calcula_Vencimento_Titulo_Fim_Semana with every due date.
            Dim Dt_Permitir_Retroceder_Parcelas_Financeiro As String

            '================================================================================
            '         VERIFICAR PERMITIR RETROCEDER VENCIMENTO NAS PARCELAS
            '================================================================================

            st_Status.Text = "Aguarde... Verificando Método Títulos Vencidos Fim Semana."
            ' Lets the status text repaint before the blocking database call. Because DoEvents
            ' also processes pending clicks, the Gerando_Parcelas flag is needed.
            Application.DoEvents()

            Dt_Permitir_Retroceder_Parcelas_Financeiro = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, "", _
                                                                                    "NR_METODO_TITULOS_VENCIDO_FIM_SEMANA", _
                                                                                    "TBL_FINANCEIRO_FORMAS_PAGAMENTO", _
                                                                                    "CD_FORMA_PAGAMENTO = " & ed_FrPagto.Text, "", "", False)


            ' A missing or non-numeric setting falls back to "0", so the weekend routine always
            ' receives a numeric code.
            If Not IsNumeric(Dt_Permitir_Retroceder_Parcelas_Financeiro) Then Dt_Permitir_Retroceder_Parcelas_Financeiro = "0"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações da Forma de Pagamento."
            Application.DoEvents()

            Dim Rst_FormaPagamento As New Recordset
            Dim Sql As String = ""

            With Rst_FormaPagamento

                ' Both recordsets, all inserts, the freight update and the final delete go through
                ' the same connection ConexaoBd.CnBanco, with no transaction around them.
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor is set before opening so that RecordCount gives the real
                ' row count. The code uses it to test for a configuration row here and, for the
                ' day rows, as the number of parcels.
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT VL_ADICIONAL_PARCELAS, PR_ADICIONAL_PARCELAS, " & _
                      "X_CALCULAR_ADICIONAL_PRIMEIRA_PARCELA, " & _
                      "X_ENTRADA_VALOR, X_ENTRADA_PERCENTUAL, " & _
                      "X_FRETE_PRIMEIRA_PARCELA, " & _
                      "X_GERAR_DIFERENCA_PRIMEIRA_PARCELA " & _
                      "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO " & _
                      "WHERE (CD_FORMA_PAGAMENTO = " & ed_FrPagto.Text & ")"

                Call Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, Rst_FormaPagamento, Sql)

                Sql = String.Empty

                ' Only the first row is read. The fields are copied into locals so the recordset
                ' can be closed immediately.
                If .RecordCount > 0 Then

                    Vl_Adicional_Parcelamento = .Fields("VL_ADICIONAL_PARCELAS").Value
                    Pc_Adicional_Parcelamento = .Fields("PR_ADICIONAL_PARCELAS").Value

                    EntradaPercentual = .Fields("X_ENTRADA_PERCENTUAL").Value
                    EntradaValor = .Fields("X_ENTRADA_VALOR").Value

                    CalcularAdicionalPrimeiraParcela = .Fields("X_CALCULAR_ADICIONAL_PRIMEIRA_PARCELA").Value

                    FretePrimeiraParcela = .Fields("X_FRETE_PRIMEIRA_PARCELA").Value

                    Gerar_Diferenca_Primeira_Parcela = .Fields("X_GERAR_DIFERENCA_PRIMEIRA_PARCELA").Value

                End If

                .Close()

                'Descarrega as tabelas da memória
                Rst_FormaPagamento = Nothing

            End With

            'Verifica os Parâmetros Não Preenchidos
            If Not IsNumeric(Vl_Adicional_Parcelamento) Then Vl_Adicional_Parcelamento = "0"
            ' After this point both surcharge values are numeric text, so the CDbl calls on them
            ' below cannot fail.
            If Not IsNumeric(Pc_Adicional_Parcelamento) Then Pc_Adicional_Parcelamento = "0"

            'Declara o Ajuste de Parcela
            Dim Valor_Ajuste_Parcela As Double = 0

            ' A zero total stops with a message. Otherwise, unless the method uses a fixed
            ' entrance value, the percentage surcharge is applied to the whole total now, before
            ' freight is taken out: 200.00 with 5 % becomes 210.00. With a fixed entrance the
            ' surcharge is skipped here and applied at item 2 instead, once the entrance is known.
            If Valor_Total = 0 Then

                MsgBox("Valor Total Igual a Zero.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Exit Sub

            Else

                'AUMENTA O VALOR TOTAL CONFORME O % PARAMETRIZADO [SOMANDO JUROS]
                If CDbl(Pc_Adicional_Parcelamento) > 0 AndAlso EntradaValor = False Then Valor_Total = Valor_Total + ((Valor_Total * CDbl(Pc_Adicional_Parcelamento)) / 100)

            End If

            '================================================================================
            'SELECIONA TODAS AS PARCELAS DA FORMA DE PAGTO E GERA O DETALHAMENTO DAS PARCELAS
            '                CONFORME PARAMETROS DA FORMA DE PAGTO
            '================================================================================

            st_Status.Text = "Aguarde... Gerando Parcelas."
            Application.DoEvents()

            'QUANTIDADE DE DIAS PARA VENCIMENTO
            Dim Rst_FormaPagamento_Dias As New Recordset

            With Rst_FormaPagamento_Dias

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Each day row is one parcel: CD_ITEM is its number and NR_DIAS its offset from
                ' the emission date. ORDER BY CD_ITEM matters because the entrance logic writes
                ' item 1 with the entrance amount and recomputes the split for the remaining
                ' parcels only when it reaches item 2.
                Sql = "SELECT CD_ITEM, NR_DIAS " & _
                      "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS " & _
                      "WHERE (CD_FORMA_PAGAMENTO = " & ed_FrPagto.Text & ") " & _
                      "ORDER BY CD_ITEM"

                Call Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, Rst_FormaPagamento_Dias, Sql)

                Sql = String.Empty

                ' With no day rows nothing is inserted, and the code goes straight to
                ' Carrega_Totais_Parcelas and the minimum check.
                If .RecordCount > 0 Then

                    'SE EXISTIR MAIS DE 1 PARCELA DEDUZIR O FRETE NA COND PGTO
                    If .RecordCount > 1 Then

                        ' When parcel 1 is to carry the freight and there is more than one parcel,
                        ' freight is removed from the total before splitting and added back to
                        ' parcel 1 by the UPDATE after the loop. Example: 530.00 with 30.00
                        ' freight over 2 parcels splits 500.00 into 250.00 each, and parcel 1 then
                        ' becomes 280.00. With a single parcel the freight stays inside the total.
                        Select Case frm_Chamou_Parcelas

                            Case "frm_Orcamentos"

                                'REALIZA A DEDUÇÃO DO FRETE NA COND PGTO EM ESTRUTURAS COM MAIS DE 1 PARCELA (EXCLUIR)
                                If FretePrimeiraParcela = True And CDbl(frm_Orcamentos.txt_VlFrete_NF.Text) > 0 Then

                                    Valor_Total = Valor_Total - CDbl(frm_Orcamentos.txt_VlFrete_NF.Text)

                                End If

                            Case "frm_Orcamentos_Balcao", "frm_Orcamentos_Balcao_PDV"

                                'REALIZA A DEDUÇÃO DO FRETE NA COND PGTO EM ESTRUTURAS COM MAIS DE 1 PARCELA (EXCLUIR)
                                If FretePrimeiraParcela = True And CDbl(frm_Orcamentos_Balcao.txt_VlFrete.Text) > 0 Then

                                    Valor_Total = Valor_Total - CDbl(frm_Orcamentos_Balcao.txt_VlFrete.Text)

                                End If

                        End Select

                    End If

                    ' Exactly one way of sizing the parcels is chosen: percentage entrance, fixed
                    ' entrance, or an equal split. Percentage entrance is used if both entrance
                    ' flags are set.
                    If EntradaPercentual = True Then

                        ' The typed percentage is applied to the current total: 1000.00 at 20
                        ' gives a first parcel of 200.00. Cancelling the prompt or typing text
                        ' closes the recordset and stops without inserting anything.
                        Desconto_Aplicado = InputBox("Digite o Percentual de Entrada : ", "Percentual de Entrada: ")

                        If Not IsNumeric(Desconto_Aplicado) Then

                            MsgBox("Percentual de Entrada Inválido!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            .Close()
                            Exit Sub

                        End If

                        ' The percentage is first normalised to two decimals through the Standard
                        ' format, so 12.346 is applied as 12.35.
                        Desconto_Aplicado = Format(CDbl(Desconto_Aplicado), "Standard")

                        Valor_Parcela = Valor_Total * (CDbl(Format(CDbl(Desconto_Aplicado), "Standard")) / 100)
                        Valor_Parcela = CDbl(Format(Valor_Parcela, "Standard"))

                    ElseIf EntradaValor = True Then

                        ' The typed amount becomes parcel 1 after rounding to two decimals. The
                        ' percentage surcharge, skipped earlier in this mode, is applied to the
                        ' total when item 2 is reached.
                        Desconto_Aplicado = InputBox("Digite o Valor de Entrada : ", "Valor de Entrada: ")

                        If Not IsNumeric(Desconto_Aplicado) Then

                            MsgBox("Valor de Entrada Inválido!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            .Close()
                            Exit Sub

                        End If

                        Valor_Parcela = CDbl(Desconto_Aplicado)

                        Valor_Parcela = CDbl(Format(Valor_Parcela, "Standard"))

                        Valor_Parcela_Dif = 0

                    ElseIf Valor_Total > 0 Then

                        ' Equal split: each parcel is the total truncated to cents, and the lost
                        ' cents are kept in Valor_Parcela_Dif. Example: 100.00 over 3 parcels
                        ' gives 33.33 each and a difference of 0.01.
                        Valor_Parcela = Funcoes.Truncate((Valor_Total / Rst_FormaPagamento_Dias.RecordCount), 2)
                        ' The value is cut in its text form two digits after the comma found in
                        ' the Standard-formatted text, so this step relies on a comma decimal
                        ' separator in the current culture.
                        Valor_Parcela = Strings.Left(Valor_Parcela, InStr(1, Format(Valor_Parcela, "Standard"), ",") + 2)

                        Valor_Parcela_Dif = CDbl(Format((Valor_Total - (Valor_Parcela * Rst_FormaPagamento_Dias.RecordCount)), "0.00"))

                    End If

                    ' A parcel value that is not positive inserts nothing and shows the
                    ' no-financial-value message instead. This happens with a zero entrance
                    ' percentage, or with an equal split of a negative total.
                    If Valor_Parcela > 0 Then

                        'BUSCA QUAL É O MAIOR DIA INFORMADO DE PAGAMENTO PARA O CLIENTE NA FORMA DE PAGTO PARA UTILIZAR NO IF ABAIXO
                        Dim Nr_Melhor_Dia_Fr_Pagto As String

                        ' The client's best day is formatted with two digits. A result of "00"
                        ' fails the greater-than-zero test further down, so the due date then
                        ' stays at emission date plus offset.
                        Nr_Melhor_Dia_Fr_Pagto = Format(CDbl(Funcoes.Calcula_Melhor_Dia(ed_Cliente.Text)), "00")

                        Dim Vl_Adicional As String
                        ' Vl_Adicional keeps the configured fixed surcharge.
                        ' Vl_Adicional_Parcelamento is overwritten inside the loop, so it is
                        ' restored from this copy for each parcel.
                        Vl_Adicional = Vl_Adicional_Parcelamento

                        ' When X_Validar_Melhor_Forma_Pagamento is True, the payment method's
                        ' best-day routine is called once with the method code and the best day,
                        ' before any parcel is built.
                        If X_Validar_Melhor_Forma_Pagamento = True Then _
                            Call Funcoes.Calcula_Melhor_Dia_Forma_Pagamento(CLng(ed_FrPagto.Text), Nr_Melhor_Dia_Fr_Pagto)

                        ' Each pass handles one day row: choose the fixed surcharge, work out the
                        ' adjustment, build the due date, then insert. The stored value is
                        ' Valor_Parcela + Valor_Ajuste_Parcela + the fixed surcharge, so the fixed
                        ' amount is added per parcel on top of the split.
                        Do Until Rst_FormaPagamento_Dias.EOF = True

                            'SE FOR CALCULAR O ADICIONAL NA PRIMEIRA PARCELA FICA COM O ADICIONAL, SENAO ZERA.
                            If (Rst_FormaPagamento_Dias.Fields("CD_ITEM").Value = 1 AndAlso CalcularAdicionalPrimeiraParcela = False) Then
                                ' Item 1 drops the fixed surcharge only when the method says not
                                ' to charge it on the first parcel. Every other item gets the full
                                ' configured amount.
                                Vl_Adicional_Parcelamento = 0
                            Else
                                Vl_Adicional_Parcelamento = Vl_Adicional
                            End If

                            If EntradaPercentual = True Or EntradaValor = True Then

                                ' At item 2, the entrance already written as item 1 is taken off
                                ' and the rest is divided among the remaining parcels. Example
                                ' with a fixed entrance: total 1000.00, 10 % surcharge, entrance
                                ' 300.00, 4 items. The total becomes 1100.00, then 800.00, split
                                ' into 266.66 each, and the 0.02 left over goes on item 2 only.
                                ' Items 3 onward keep 266.66 with no adjustment.
                                If Rst_FormaPagamento_Dias.Fields("CD_ITEM").Value = 2 Then

                                    If Valor_Total > 0 Then

                                        If EntradaValor = True Then _
                                            Valor_Total = Valor_Total + (Valor_Total * Convert.ToDouble(Funcoes.ToDecimal(Pc_Adicional_Parcelamento, 0)) / 100)

                                        Valor_Total = Valor_Total - Valor_Parcela
                                        Valor_Parcela = Funcoes.Truncate((Valor_Total / (Rst_FormaPagamento_Dias.RecordCount - 1)), 2)
                                        Valor_Parcela = Strings.Left(Valor_Parcela, InStr(1, Format(Valor_Parcela, "Standard"), ",") + 2)

                                    End If

                                    Valor_Ajuste_Parcela = Format((Valor_Total - (Valor_Parcela * (Rst_FormaPagamento_Dias.RecordCount - 1))), "0.00")

                                Else

                                    Valor_Ajuste_Parcela = 0

                                End If

                            Else

                                ' Without an entrance, the adjustment for each item comes from
                                ' Funcoes.CalcularValorAjusteParcela, which is given the
                                ' truncation difference, the item number and
                                ' Gerar_Diferenca_Primeira_Parcela.
                                Valor_Ajuste_Parcela = Funcoes.CalcularValorAjusteParcela(Valor_Parcela_Dif, Rst_FormaPagamento_Dias.Fields("CD_ITEM").Value, Gerar_Diferenca_Primeira_Parcela) 'Calcula o Ajuste de Parcela

                            End If

                            Dim MelhorDiaFinal As String = ""

                            ' The due date starts as the calling form's emission date plus NR_DIAS
                            ' and is kept as text. It is turned back into a date with CDate for
                            ' the insert, so it must stay text the current culture can parse.
                            Select Case frm_Chamou_Parcelas

                                Case "frm_Orcamentos"

                                    MelhorDiaFinal = CDate(frm_Orcamentos.txt_DtEmissao.Text).AddDays(Rst_FormaPagamento_Dias.Fields("Nr_Dias").Value)

                                Case "frm_Orcamentos_Balcao", "frm_Orcamentos_Balcao_PDV"

                                    MelhorDiaFinal = CDate(frm_Orcamentos_Balcao.txt_DtEmissao.Text).AddDays(Rst_FormaPagamento_Dias.Fields("Nr_Dias").Value)

                            End Select

                            'NÃO GRAVAR AS PARCELAS COM MELHOR DIA INFERIOR AO 1º DIA DE RECEBIMENTO DO CLIENTE
                            If IsNumeric(Nr_Melhor_Dia_Fr_Pagto) Then

                                ' Only the day of month is replaced: month and year come from
                                ' emission date plus offset, and a best day past the month's end
                                ' is clamped to that month's last day. Example: an offset landing
                                ' in a 30-day month with best day 31 gives day 30 of that month.
                                ' The date is rebuilt as day/month/year text for the CDate calls
                                ' that follow.
                                If Nr_Melhor_Dia_Fr_Pagto > 0 Then

                                    Dim MelhorDiaFr As String = Nr_Melhor_Dia_Fr_Pagto
                                    Dim Mes As String = DatePart(DateInterval.Month, CDate(MelhorDiaFinal))
                                    Dim Ano As String = DatePart(DateInterval.Year, CDate(MelhorDiaFinal))
                                    Dim Ultimo_Dia_Mes As String = Date.DaysInMonth(Ano, Mes)

                                    If MelhorDiaFr > Ultimo_Dia_Mes Then MelhorDiaFr = Ultimo_Dia_Mes

                                    ' In this branch the insert below runs for any caller form. In
                                    ' the branches without a best day, the insert is repeated once
                                    ' per caller form.
                                    MelhorDiaFinal = MelhorDiaFr & "/" & Mes & "/" & Ano

                                    'VERIFICA SE O VENCIMENTO CAIU NO FIM DE SEMANA E DETERMINA
                                    Calcula_Vencimento_Titulo_Fim_Semana(Me, Dt_Permitir_Retroceder_Parcelas_Financeiro, ed_FrPagto.Text, MelhorDiaFinal)

                                    'Grava Parcela
                                    ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORCAMENTOS_PARCELAS (" & _
                                                              "    CD_ORCAMENTO,                 " & _
                                                              "CD_USUARIO,             " & _
                                                              "CD_USUARIOAT,            " & _
                                                              "NR_PARCELA,                  " & _
                                                              "DT_ATUALIZACAO,                                                                                                                      " & _
                                                              "DT_VENCIMENTO,                                                                " & _
                                                              "VL_PARCELA" & _
                                                              ") " & _
                                                              "VALUES                                  " & _
                                                              "(" & CLng(ed_Orcamento.Text) & ", " & _
                                                              "" & Variaveis.Codigo_Usuario & ", " & _
                                                              "" & Variaveis.Codigo_Usuario & ", " & _
                                                              "" & Rst_FormaPagamento_Dias.Fields("Cd_Item").Value & _
                                                              ", " & _
                                                              "CONVERT(DATETIME, '" & Format(Funcoes.Busca_DataHora_Servidor(4).AddDays(Rst_FormaPagamento_Dias.Fields("Nr_Dias").Value), "yyyy/MM/dd HH:mm:ss") & "',102), " & _
                                                              "CONVERT(DATETIME, '" & Format(CDate(MelhorDiaFinal), "yyyy/MM/dd") & "',102), " & _
                                                              "" & Replace(CStr(Valor_Parcela + Valor_Ajuste_Parcela + CDbl(Vl_Adicional_Parcelamento)), ",", ".") & ")")

                                Else

                                    'VERIFICA SE O VENCIMENTO CAIU NO FIM DE SEMANA E DETERMINA
                                    Calcula_Vencimento_Titulo_Fim_Semana(Me, Dt_Permitir_Retroceder_Parcelas_Financeiro, ed_FrPagto.Text, MelhorDiaFinal)

                                    'Grava Parcela (Sem Utilizar o Melhor Dia definido no Cadastro do Cliente)
                                    If frm_Chamou_Parcelas = "frm_Orcamentos" Then

                                        ' DT_ATUALIZACAO receives the server time shifted by the
                                        ' same NR_DIAS offset, and DT_VENCIMENTO the computed due
                                        ' date; both are sent as yyyy/MM/dd text for CONVERT style
                                        ' 102. The comma in the value is replaced by a dot because
                                        ' CStr follows the culture's decimal separator. Otherwise
                                        ' 266,66 inside the VALUES list would be read as two
                                        ' separate values.
                                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORCAMENTOS_PARCELAS (" & _
                                                  "    CD_ORCAMENTO,                 " & _
                                                  "CD_USUARIO,             " & _
                                                  "CD_USUARIOAT,            " & _
                                                  "NR_PARCELA,                  " & _
                                                  "DT_ATUALIZACAO,                                                                                                                      " & _
                                                  "DT_VENCIMENTO,                                                                " & _
                                                  "VL_PARCELA" & _
                                                  ") " & _
                                                  "VALUES                                  " & _
                                                  "(" & CLng(ed_Orcamento.Text) & ", " & _
                                                  "" & Variaveis.Codigo_Usuario & ", " & _
                                                  "" & Variaveis.Codigo_Usuario & ", " & _
                                                  "" & Rst_FormaPagamento_Dias.Fields("Cd_Item").Value & _
                                                  ", " & _
                                                  "CONVERT(DATETIME, '" & Format(Funcoes.Busca_DataHora_Servidor(4).AddDays(Rst_FormaPagamento_Dias.Fields("Nr_Dias").Value), "yyyy/MM/dd HH:mm:ss") & "',102), " & _
                                                  "CONVERT(DATETIME, '" & Format(CDate(MelhorDiaFinal), "yyyy/MM/dd") & "',102), " & _
                                                  "" & Replace(CStr(Valor_Parcela + Valor_Ajuste_Parcela + CDbl(Vl_Adicional_Parcelamento)), ",", ".") & ")")

                                    End If

                                    ' This statement matches the one above; the two differ only in
                                    ' which caller names let them run, so a caller name matching
                                    ' neither writes no parcel here.
                                    If frm_Chamou_Parcelas = "frm_Orcamentos_Balcao" Or frm_Chamou_Parcelas = "frm_Orcamentos_Balcao_PDV" Then

                                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORCAMENTOS_PARCELAS (" & _
                                                  "    CD_ORCAMENTO,                 " & _
                                                  "CD_USUARIO,             " & _
                                                  "CD_USUARIOAT,            " & _
                                                  "NR_PARCELA,                  " & _
                                                  "DT_ATUALIZACAO,                                                                                                                      " & _
                                                  "DT_VENCIMENTO,                                                                " & _
                                                  "VL_PARCELA" & _
                                                  ") " & _
                                                  "VALUES                                  " & _
                                                  "(" & CLng(ed_Orcamento.Text) & ", " & _
                                                  "" & Variaveis.Codigo_Usuario & ", " & _
                                                  "" & Variaveis.Codigo_Usuario & ", " & _
                                                  "" & Rst_FormaPagamento_Dias.Fields("Cd_Item").Value & _
                                                  ", " & _
                                                  "CONVERT(DATETIME, '" & Format(Funcoes.Busca_DataHora_Servidor(4).AddDays(Rst_FormaPagamento_Dias.Fields("Nr_Dias").Value), "yyyy/MM/dd HH:mm:ss") & "',102), " & _
                                                  "CONVERT(DATETIME, '" & Format(CDate(MelhorDiaFinal), "yyyy/MM/dd") & "',102), " & _
                                                  "" & Replace(CStr(Valor_Parcela + Valor_Ajuste_Parcela + CDbl(Vl_Adicional_Parcelamento)), ",", ".") & ")")

                                    End If

                                End If

                            Else

                                'VERIFICA SE O VENCIMENTO CAIU NO FIM DE SEMANA E DETERMINA
                                Calcula_Vencimento_Titulo_Fim_Semana(Me, Dt_Permitir_Retroceder_Parcelas_Financeiro, ed_FrPagto.Text, MelhorDiaFinal)

                                'Grava Parcela (Sem Utilizar o Melhor Dia definido no Cadastro do Cliente)
                                If frm_Chamou_Parcelas = "frm_Orcamentos" Then

                                    ' This branch runs when the best day is not numeric at all.
                                    ' The due date is then emission date plus offset, after the
                                    ' weekend routine.
                                    ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORCAMENTOS_PARCELAS (" & _
                                      "    CD_ORCAMENTO,                 " & _
                                      "CD_USUARIO,             " & _
                                      "CD_USUARIOAT,            " & _
                                      "NR_PARCELA,                  " & _
                                      "DT_ATUALIZACAO,                                                                                                                      " & _
                                      "DT_VENCIMENTO,                                                                " & _
                                      "VL_PARCELA" & _
                                      ") " & _
                                      "VALUES                                  " & _
                                      "(" & CLng(ed_Orcamento.Text) & ", " & _
                                      "" & Variaveis.Codigo_Usuario & ", " & _
                                      "" & Variaveis.Codigo_Usuario & ", " & _
                                      "" & Rst_FormaPagamento_Dias.Fields("Cd_Item").Value & _
                                      ", " & _
                                      "CONVERT(DATETIME, '" & Format(Funcoes.Busca_DataHora_Servidor(4).AddDays(Rst_FormaPagamento_Dias.Fields("Nr_Dias").Value), "yyyy/MM/dd HH:mm:ss") & "',102), " & _
                                      "CONVERT(DATETIME, '" & Format(CDate(MelhorDiaFinal), "yyyy/MM/dd") & "',102), " & _
                                      "" & Replace(CStr(Valor_Parcela + Valor_Ajuste_Parcela + CDbl(Vl_Adicional_Parcelamento)), ",", ".") & ")")

                                End If

                                If frm_Chamou_Parcelas = "frm_Orcamentos_Balcao" Or frm_Chamou_Parcelas = "frm_Orcamentos_Balcao_PDV" Then

                                    ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORCAMENTOS_PARCELAS (" & _
                                              "    CD_ORCAMENTO,                 " & _
                                              "CD_USUARIO,             " & _
                                              "CD_USUARIOAT,            " & _
                                              "NR_PARCELA,                  " & _
                                              "DT_ATUALIZACAO,                                                                                                                      " & _
                                              "DT_VENCIMENTO,                                                                " & _
                                              "VL_PARCELA" & _
                                              ") " & _
                                              "VALUES                                  " & _
                                              "(" & CLng(ed_Orcamento.Text) & ", " & _
                                              "" & Variaveis.Codigo_Usuario & ", " & _
                                              "" & Variaveis.Codigo_Usuario & ", " & _
                                              "" & Rst_FormaPagamento_Dias.Fields("Cd_Item").Value & _
                                              ", " & _
                                              "CONVERT(DATETIME, '" & Format(Funcoes.Busca_DataHora_Servidor(4).AddDays(Rst_FormaPagamento_Dias.Fields("Nr_Dias").Value), "yyyy/MM/dd HH:mm:ss") & "',102), " & _
                                              "CONVERT(DATETIME, '" & Format(CDate(MelhorDiaFinal), "yyyy/MM/dd") & "',102), " & _
                                              "" & Replace(CStr(Valor_Parcela + Valor_Ajuste_Parcela + CDbl(Vl_Adicional_Parcelamento)), ",", ".") & ")")

                                End If
                            End If

                            ' Advances to the next day row; rows are handled strictly in CD_ITEM
                            ' order, which the entrance logic depends on.
                            Rst_FormaPagamento_Dias.MoveNext()
                        Loop

                        'SE EXISTIR MAIS DE 1 PARCELA DEDUZIR O FRETE NA COND PGTO
                        If Rst_FormaPagamento_Dias.RecordCount > 1 Then

                            ' This is the second half of the freight handling. Under the same
                            ' parcel count, flag and freight checks as the deduction, the freight
                            ' textbox value is added back to parcel 1 directly in the database.
                            Select Case frm_Chamou_Parcelas

                                Case "frm_Orcamentos"

                                    'REALIZA A DEDUÇÃO DO FRETE NA COND PGTO EM ESTRUTURAS COM MAIS DE 1 PARCELA (INCLUIR)
                                    If FretePrimeiraParcela = True And CDbl(frm_Orcamentos.txt_VlFrete_NF.Text) > 0 Then

                                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Primeira Parcela [Somando Frete]."
                                        Application.DoEvents()

                                        ' The freight value is written with a dot decimal, like
                                        ' the parcel values, and only the row with NR_PARCELA = 1
                                        ' of this quote is changed.
                                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_PARCELAS " & _
                                                                  "SET VL_PARCELA = VL_PARCELA + " & Replace(CStr(CDbl(frm_Orcamentos.txt_VlFrete_NF.Text)), ",", ".") & " " & _
                                                                  "WHERE CD_ORCAMENTO = " & CLng(ed_Orcamento.Text) & " " & _
                                                                  "AND NR_PARCELA = 1")

                                    End If

                                Case "frm_Orcamentos_Balcao", "frm_Orcamentos_Balcao_PDV"

                                    'REALIZA A DEDUÇÃO DO FRETE NA COND PGTO EM ESTRUTURAS COM MAIS DE 1 PARCELA (INCLUIR)
                                    If FretePrimeiraParcela = True And CDbl(frm_Orcamentos_Balcao.txt_VlFrete.Text) > 0 Then

                                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Primeira Parcela [Somando Frete]."
                                        Application.DoEvents()

                                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_PARCELAS " & _
                                                                  "SET VL_PARCELA = VL_PARCELA + " & Replace(CStr(CDbl(frm_Orcamentos_Balcao.txt_VlFrete.Text)), ",", ".") & " " & _
                                                                  "WHERE CD_ORCAMENTO = " & CLng(ed_Orcamento.Text) & " " & _
                                                                  "AND NR_PARCELA = 1")

                                    End If

                            End Select

                        End If

                    Else

                        MsgBox("Documento sem Valor Financeiro.", MsgBoxStyle.Critical, My.Application.Info.Title)

                    End If

                    'Zera as Variaveis
                    Valor_Parcela = 0
                    Valor_Parcela_Dif = 0
                    Valor_Ajuste_Parcela = 0

                End If

                ' Called whether or not rows were inserted. The checks below read dgv_Detalhamento
                ' after this call.
                Carrega_Totais_Parcelas()

                .Close()

                'Descarrega as tabelas da memória
                Rst_FormaPagamento_Dias = Nothing

            End With

            ' The minimum-value check runs after insertion. If any stored parcel of this quote is
            ' below Vl_Minimo_Parcela, every parcel of the quote is deleted and the totals
            ' reloaded, so a generation is kept whole or not at all.
            If dgv_Detalhamento.RowCount > 0 Then

                If IsNumeric(Vl_Minimo_Parcela) > 0 Then Vl_Minimo_Parcela = 0

                frm_Principal.st_Status.Text = "Aguarde... Buscando Valor Mínimo Fr. Pagto."
                Application.DoEvents()

                ' The minimum is written with a dot decimal for the SQL comparison, matching how
                ' the parcel values were stored.
                If Funcoes.Busca_Count("TBL_ORCAMENTOS_PARCELAS", "CD_ORCAMENTO = " & CLng(ed_Orcamento.Text) & " AND VL_PARCELA < " & Replace(CStr(CDbl(Vl_Minimo_Parcela)), ",", ".")) > 0 Then

                    MsgBox("EXISTEM PARCELAS ABAIXO DO MÍNIMO PERMITIDO!" & vbNewLine & _
                           "PARCELAS NÃO PODEM SER GERADAS!" & vbNewLine & _
                           "Mínimo Permitido: " & Format(CDbl(Vl_Minimo_Parcela), "Standard"), MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
                    Application.DoEvents()
                    Deleta_RegTabela("TBL_ORCAMENTOS_PARCELAS", "CD_ORCAMENTO", CLng(ed_Orcamento.Text))

                    Carrega_Totais_Parcelas()

                End If

            End If

            ' Reached only on a full run. An early exit leaves the status text of the step that
            ' stopped.
            st_Status.Text = "Pronto."

        Catch ex As Exception

            ' Any failure, such as CDbl or CDate on unparseable text, is reported through
            ' Trata_Erros with the method name. Rows inserted before the failure are not removed
            ' here.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        Finally
            Gerando_Parcelas = False
        End Try

    End Sub

End Class

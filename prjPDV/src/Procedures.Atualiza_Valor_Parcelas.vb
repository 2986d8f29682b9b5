' Spreads a title's total over its installments after one installment is edited or deleted, and
' writes the new VL_PARCELA values straight to the database. The procedure reads the recalculation
' method from the financial configuration. It then reads the edited installment's stored value and
' the sum of the installments before it through Funcoes, and the payment method's surcharge
' settings through an ADODB recordset. Last, it walks the caller's grid and issues one UPDATE per
' rewritten row. Methods 1 and 2 run the same steps, except that method 2 first checks the payment
' method's X_VERIFICA_PARCELAS flag. The grid supplies both the row count used as a divisor and
' each row's NR_PARCELA for the UPDATE, so it has to match the stored installments.
Imports System.Data.SqlClient
Imports prj_PDV.ConsultaAvancada
Imports System.Math
Imports System.Windows.Forms
Partial Module Procedures

    ''' <summary>
    ''' Recalculates installments after one is changed or deleted. All numeric inputs arrive as
    ''' text. Formulario.Name picks the installment table and its key column. A form name outside
    ''' the listed ones makes every lookup read 0 and writes nothing. The changed installment's
    ''' value is read back from the database, so it must be saved before this runs.
    ''' </summary>
    Public Sub Atualiza_Valor_Parcelas(ByVal Formulario As Form, ByVal Cod_Lancamento As String, ByVal Nr_Parcela As String, ByVal Vl_Total_Titulo As String _
                                   , ByVal Vl_Parcela_Atualizada As String, ByVal Data_Grid As DataGridView, ByVal Bar_Status As ToolStripStatusLabel _
                                     , ByVal X_Deletou As Boolean, ByVal Cod_Forma_Pagamento As String)

        ' Each numeric input is checked first. A failed check returns without touching the status
        ' bar or the database.
        If IsNumeric(Vl_Parcela_Atualizada) = False Then Exit Sub
        ' The title total is later read with CDbl as the base of every share, so it has to pass
        ' the same numeric check here.
        If IsNumeric(Vl_Total_Titulo) = False Then Exit Sub
        ' Cod_Lancamento is pasted as a bare number into every WHERE clause below, for the lookup,
        ' the sum and the updates, under whichever key column the form uses.
        If IsNumeric(Cod_Lancamento) = False Then Exit Sub
        ' Nr_Parcela is used three ways: in SQL filters (NR_PARCELA < and =), in the per-row grid
        ' comparison, and subtracted from the grid row count as a divisor.
        If IsNumeric(Nr_Parcela) = False Then Exit Sub
        ' Cod_Forma_Pagamento selects the payment-method row for the surcharge query and for
        ' method 2's X_VERIFICA_PARCELAS lookup.
        If IsNumeric(Cod_Forma_Pagamento) = False Then Exit Sub
        ' An empty grid leaves nothing to spread.
        If Data_Grid.RowCount <= 0 Then Exit Sub

        ' Without a delete, a single installment has nothing after it to adjust. After a delete,
        ' one remaining row can still take the whole total.
        If X_Deletou = False Then
            ' These early returns all come before Loading_Inicia and the first status text, so
            ' leaving here needs no matching Loading_Fim.
            If Data_Grid.RowCount = 1 Then Exit Sub
        End If

        ' Everything from here sits inside Try, so an exception from a CDbl, a CBool, a lookup or
        ' an UPDATE lands in the Catch, and Finally still runs.
        Try
            ' Paired with Loading_Fim in Finally, which runs on every path once this call has been
            ' made, including errors and runs that write nothing.
            Call Loading_Inicia()

            ' Bar_Status is the caller's label. It is overwritten at each stage and finally set to
            ' "Pronto." in Finally.
            Bar_Status.Text = "Aguarde... Verificando se Recalcula Parcelas."

            ' Method 1 is used when the financial configuration has no row.
            Dim Nr_Alfa_Calculo_Diferenca_Parcelas As Integer = 1

            ' Replaced right away by the DataSet that Get_Configuracoes_Financeiras returns.
            Dim Data_Set_Configuracao_Financeira As New DataSet

            ' Only the first row of the first table is read from this result, and only its
            ' NR_METODO_RECALCULAR_PARCELAS column.
            Data_Set_Configuracao_Financeira = Funcoes.Get_Configuracoes_Financeiras()

            ' Both checks are needed: a result with no tables, or with an empty first table,
            ' leaves method 1 in force.
            If Data_Set_Configuracao_Financeira.Tables.Count > 0 Then
                ' If several rows come back, only row 0 decides the method.
                If Data_Set_Configuracao_Financeira.Tables(0).Rows.Count > 0 Then
                    ' The setting's text is assigned to an Integer, so a non-numeric value throws
                    ' and ends in the Catch below.
                    Nr_Alfa_Calculo_Diferenca_Parcelas = Data_Set_Configuracao_Financeira.Tables(0).Rows(0)("NR_METODO_RECALCULAR_PARCELAS").ToString
                End If
            End If

            ' Method 1 always recalculates. Method 2 recalculates only when the payment method has
            ' X_VERIFICA_PARCELAS set. Any other value leaves every installment unchanged.
            If Nr_Alfa_Calculo_Diferenca_Parcelas = 1 Then

                ' The stored value fetched next is compared with the caller's value further down,
                ' and that comparison decides whether any installment is rewritten.
                Bar_Status.Text = "Aguarde... Buscando Valor da Parcela Atual."

                ' Stays empty when Formulario.Name matches no case. The IsNumeric check below then
                ' turns it into "0".
                Dim Vl_Parcela_Nova As String = ""

                ' Each case pairs an exact form name with its installment table and key column.
                ' The same list appears again in the sum and in both update selects, so a new form
                ' has to be added to every one of them in both methods.
                Select Case Formulario.Name
                    Case "frm_Financeiro_Titulos_AReceber_Parcelas"
                        ' The filter picks the single edited installment by key and number.
                        ' Busca_Campo_Tabela also receives this method's name and the form name
                        ' with the column, table and filter.
                        Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)
                    Case "frm_Financeiro_Titulos_APagar_Parcelas"
                        ' Same lookup shape as the receivables case, against
                        ' TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS.
                        Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)
                    Case "frm_Notas_Faturamento_Parcelas"
                        ' TBL_NOTAS_FATURAMENTO_PARCELAS keeps CD_LANCAMENTO as its key, like the
                        ' two title tables above.
                        Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_NOTAS_FATURAMENTO_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)
                    Case "frm_Outras_Notas_Parcelas"
                        ' This table is keyed by CD_NOTA instead of CD_LANCAMENTO. The same key
                        ' column is used in the sum and the update for this form, as are
                        ' CD_ENTRADA, CD_ORDEM_COMPRA, CD_PEDIDO and CD_ORCAMENTO for theirs.
                        Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_NOTAS_EMITIDAS_PARCELAS", "CD_NOTA = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)
                    Case "frm_NotaFiscal_Entrada_Parcelas"
                        ' For this form the caller's Cod_Lancamento is compared with CD_ENTRADA,
                        ' so it has to carry that value.
                        Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS", "CD_ENTRADA = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)
                    Case "frm_Compras_Ordem_Compra_Parcelas"
                        ' Cod_Lancamento is compared with CD_ORDEM_COMPRA here.
                        Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_COMPRAS_ORDEM_COMPRA_PARCELAS", "CD_ORDEM_COMPRA = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)
                    Case "frm_Pedidos_Parcelas"
                        ' Cod_Lancamento is compared with CD_PEDIDO here.
                        Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_PEDIDOS_PARCELAS", "CD_PEDIDO = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)
                    Case "frm_Orcamentos_Parcelas"
                        ' Cod_Lancamento is compared with CD_ORCAMENTO here.
                        Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_ORCAMENTOS_PARCELAS", "CD_ORCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)

                    Case "frm_Financeiro_Projecoes_Parcelas"
                        ' Projection installments use CD_LANCAMENTO, the same key column as the
                        ' title tables.
                        Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_FINANCEIRO_PROJECOES_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)

                End Select

                ' A non-numeric lookup result counts as 0. With a zero caller value, that still
                ' triggers the recalculation below.
                If IsNumeric(Vl_Parcela_Nova) = False Then
                    ' Turning a failed lookup into "0" keeps the CDbl calls in the comparison
                    ' below from throwing.
                    Vl_Parcela_Nova = "0"
                End If

                ' Starts the second database read: the sum of the earlier installments.
                Bar_Status.Text = "Aguarde... Somando Diferença Parcelas."

                ' Starts at "0" so that an unmatched form name already leaves a numeric sum.
                Dim Vl_Diferenca_Parcelas As String = "0"

                ' Example: with installments 1 and 2 stored at 340.00 and 300.00 and Nr_Parcela 3,
                ' the sum is 640.00. With Nr_Parcela 1 the filter NR_PARCELA < 1 matches no row,
                ' and the IsNumeric check below covers a non-numeric result.
                Select Case Formulario.Name
                    Case "frm_Financeiro_Titulos_AReceber_Parcelas"
                        ' Adds up the installments numbered before the changed one. They keep
                        ' their values and are taken off the total.
                        Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento _
                                                                         & " AND NR_PARCELA < " & Nr_Parcela)
                    ' Same strict less-than filter, against the payables table.
                    Case "frm_Financeiro_Titulos_APagar_Parcelas"
                        Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento _
                                                                         & " AND NR_PARCELA < " & Nr_Parcela)
                    Case "frm_Notas_Faturamento_Parcelas"
                        Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_NOTAS_FATURAMENTO_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento _
                                                                         & " AND NR_PARCELA < " & Nr_Parcela)
                    Case "frm_Outras_Notas_Parcelas"
                        ' Summed by CD_NOTA, the same key this form uses in its lookup and
                        ' updates.
                        Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_NOTAS_EMITIDAS_PARCELAS", "CD_NOTA = " & Cod_Lancamento _
                                                                         & " AND NR_PARCELA < " & Nr_Parcela)
                    Case "frm_NotaFiscal_Entrada_Parcelas"
                        ' Summed by CD_ENTRADA for this form.
                        Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS", "CD_ENTRADA = " & Cod_Lancamento _
                                                                         & " AND NR_PARCELA < " & Nr_Parcela)
                    Case "frm_Compras_Ordem_Compra_Parcelas"
                        Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_COMPRAS_ORDEM_COMPRA_PARCELAS", "CD_ORDEM_COMPRA = " & Cod_Lancamento _
                                                                         & " AND NR_PARCELA < " & Nr_Parcela)
                    Case "frm_Pedidos_Parcelas"
                        Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_PEDIDOS_PARCELAS", "CD_PEDIDO = " & Cod_Lancamento _
                                                                         & " AND NR_PARCELA < " & Nr_Parcela)
                    Case "frm_Orcamentos_Parcelas"
                        Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_ORCAMENTOS_PARCELAS", "CD_ORCAMENTO = " & Cod_Lancamento _
                                                                         & " AND NR_PARCELA < " & Nr_Parcela)

                    Case "frm_Financeiro_Projecoes_Parcelas"
                        ' Projections are summed by CD_LANCAMENTO, like the title tables.
                        Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_FINANCEIRO_PROJECOES_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento _
                                                                         & " AND NR_PARCELA < " & Nr_Parcela)

                End Select

                ' A non-numeric sum counts as 0, so nothing is subtracted for earlier
                ' installments.
                If IsNumeric(Vl_Diferenca_Parcelas) = False Then
                    Vl_Diferenca_Parcelas = "0"
                End If

                ' Recalculation runs only when the stored value differs from the value the caller
                ' passed, or when both are zero. If they are equal and nonzero, nothing is
                ' rewritten. From here on Vl_Parcela_Atualizada holds the stored value, so the
                ' subtraction below uses what is in the database, not what the caller sent.
                If (CDbl(Vl_Parcela_Nova) <> CDbl(Vl_Parcela_Atualizada)) Or ((CDbl(Vl_Parcela_Nova) = 0 And CDbl(Vl_Parcela_Atualizada) = 0)) Then

                    Vl_Parcela_Atualizada = Vl_Parcela_Nova

                    ' A local Double copy of the title total, read with CDbl in the current
                    ' culture. The surcharge and subtractions below change only this copy.
                    Dim Vl_Total_Parcelas As Double = CDbl(Vl_Total_Titulo)
                    ' Kept as text because the field values are assigned to it directly and
                    ' checked with IsNumeric before any arithmetic.
                    Dim Vl_Adicional_Parcelas As String = ""
                    ' The percentage read here is applied once to the whole total, not to each
                    ' installment.
                    Dim Pr_Adicional_Parcelas As String = ""

                    Dim X_Entrada_Percentual As Boolean = False
                    Dim X_Entrada_Valor As Boolean = False
                    ' True by default. With no payment-method row, every rewritten installment
                    ' would get the fixed add-on, which is then 0.
                    Dim X_Calcular_Adicional_Primeira_Parcela As Boolean = True

                    ' This stage's text goes to frm_Principal's st_Status label, not to the
                    ' Bar_Status the caller passed.
                    prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações da Forma de Pagamento."

                    ' A local ADODB recordset, closed and released before the grid loop starts.
                    Dim Rs As New ADODB.Recordset
                    Dim SQL As String = ""

                    With Rs
                        ' The recordset runs on the shared ConexaoBd.CnBanco connection.
                        .ActiveConnection = ConexaoBd.CnBanco
                        ' 3 is the ADODB client-side cursor. With it, RecordCount below reports
                        ' the real row count instead of -1.
                        .CursorLocation = 3
                    End With

                    ' Only the first row of this query is read below, by these column names, so a
                    ' renamed column has to change here and in the Fields calls alike.
                    SQL = "SELECT VL_ADICIONAL_PARCELAS, PR_ADICIONAL_PARCELAS, X_CALCULAR_ADICIONAL_PRIMEIRA_PARCELA, " &
                    "X_ENTRADA_VALOR, X_ENTRADA_PERCENTUAL " &
                    "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE (CD_FORMA_PAGAMENTO = " & Cod_Forma_Pagamento & ")"

                    ' Rs has to be open after this call for the RecordCount, Fields and Close
                    ' calls that follow.
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Rs, SQL)

                    SQL = String.Empty

                    ' Without a payment-method row, the add-on and percentage stay empty and
                    ' become 0 below. The first-installment add-on flag keeps its default of True.
                    If Rs.RecordCount > 0 Then

                        ' The fixed add-on is added in full to each rewritten installment, on top
                        ' of its share, and is never taken out of the total first. Example: 380.00
                        ' over two installments with an add-on of 5.00 writes 195.00 twice.
                        Vl_Adicional_Parcelas = Rs.Fields("VL_ADICIONAL_PARCELAS").Value
                        ' Read as text and checked with IsNumeric below before the surcharge step
                        ' uses it.
                        Pr_Adicional_Parcelas = Rs.Fields("PR_ADICIONAL_PARCELAS").Value

                        X_Entrada_Percentual = Rs.Fields("X_ENTRADA_PERCENTUAL").Value
                        X_Entrada_Valor = Rs.Fields("X_ENTRADA_VALOR").Value

                        ' When False, the loop gives grid row 0 no fixed add-on and restores it
                        ' for every other row.
                        X_Calcular_Adicional_Primeira_Parcela = Rs.Fields("X_CALCULAR_ADICIONAL_PRIMEIRA_PARCELA").Value

                    End If

                    ' The recordset is closed before any UPDATE is issued, so no cursor stays open
                    ' during the loop.
                    Rs.Close()
                    Rs = Nothing

                    ' Empty or non-numeric payment-method values count as 0, meaning no percentage
                    ' and no fixed add-on.
                    If IsNumeric(Vl_Adicional_Parcelas) = False Then
                        ' An add-on of "0" makes each rewritten row equal to its share plus any
                        ' cent adjustment.
                        Vl_Adicional_Parcelas = "0"
                    End If
                    If IsNumeric(Pr_Adicional_Parcelas) = False Then
                        Pr_Adicional_Parcelas = "0"
                    End If

                    ' A zero or negative percentage skips the surcharge, leaving the title total
                    ' as passed.
                    If CDbl(Pr_Adicional_Parcelas) > 0 Then
                        ' The percentage surcharge is applied to the whole title total before
                        ' anything is subtracted. Example: 1000.00 at 2% becomes 1020.00. The
                        ' earlier installments subtracted next are stored values, so they come off
                        ' this surcharged total unchanged.
                        Vl_Total_Parcelas = Vl_Total_Parcelas + ((Vl_Total_Parcelas * CDbl(Pr_Adicional_Parcelas)) / 100)
                    End If

                    If X_Deletou = False Then
                        ' Only the installments after the changed one share what is left. The
                        ' changed one and every lower-numbered one keep their stored values. After
                        ' a delete nothing is subtracted, and the full surcharged total is spread
                        ' over every row.
                        Vl_Total_Parcelas = Vl_Total_Parcelas - CDbl(Vl_Parcela_Atualizada) - CDbl(Vl_Diferenca_Parcelas)
                    End If

                    ' The stage text changes just before the per-row updates begin.
                    Bar_Status.Text = "Aguarde... Atualizando Valor Outras Parcelas."

                    ' Keeps the fixed add-on read above, so rows after row 0 get it back after row
                    ' 0 set it to 0.
                    Dim Vl_Primeiro_Adicional As String = Vl_Adicional_Parcelas

                    ' Rows are visited in grid order. The first-installment add-on rule and the
                    ' delete branch's cent distribution use the grid row index, not NR_PARCELA.
                    For Each Linha As DataGridViewRow In Data_Grid.Rows

                        ' X_Deletou is the same for the whole call, so every row takes the same
                        ' branch. Non-delete rows are filtered by number, while delete rows are
                        ' all rewritten.
                        If X_Deletou = False Then

                            ' Only installments numbered after the changed one are rewritten; the
                            ' rest keep their stored values.
                            If Linha.Cells("NR_PARCELA").Value > Nr_Parcela Then

                                Dim Vl_Parcela As Double
                                Dim Nr_Centavos As Double

                                ' When nothing is left to spread (zero or negative), Vl_Parcela
                                ' and Nr_Centavos stay 0 for every row. Each rewritten installment
                                ' is then saved as just the fixed add-on.
                                If Vl_Total_Parcelas > 0 Then

                                    ' This divides by RowCount minus Nr_Parcela. That equals the
                                    ' number of installments after the changed one only when the
                                    ' installments are numbered 1 to RowCount without gaps.
                                    ' Example: a 1020.00 total with installment 1 at 340.00 and
                                    ' installment 2 changed to 300.00 leaves 380.00. With 4 rows,
                                    ' installments 3 and 4 get 380.00 / 2 = 190.00 each.
                                    Vl_Parcela = CDbl(Format(Vl_Total_Parcelas / (Data_Grid.RowCount - CDbl(Nr_Parcela)), "0.00"))
                                    ' Cuts the value to two decimals by keeping the text up to two
                                    ' characters past the comma. This relies on the comma being
                                    ' the current culture's decimal separator, which the "0.00"
                                    ' formatting and the Replace before each UPDATE also assume.
                                    Vl_Parcela = Left(Vl_Parcela, InStr(1, Format(Vl_Parcela, "Standard"), ",", CompareMethod.Binary) + 2)

                                    ' Example: 200.00 over 3 installments gives 66.67 each after
                                    ' the "0.00" rounding. Then 200.00 − 200.01 leaves −0.01 here,
                                    ' which becomes −1 on the next step.
                                    Nr_Centavos = Format(Vl_Total_Parcelas - (Vl_Parcela * (Data_Grid.RowCount - CDbl(Nr_Parcela))), "0.00")

                                    ' Turns the leftover amount into whole cents. Example: 100.00
                                    ' spread over 3 installments gives 33.33 each and a leftover
                                    ' of 0.01, so Nr_Centavos becomes 1. Round goes to the
                                    ' nearest whole cent, so a negative leftover stays negative.
                                    Nr_Centavos = Round(Nr_Centavos * 100)

                                End If

                                ' When the add-on must not go on the first installment, grid row 0
                                ' gets none and every other row gets the value read from the
                                ' payment method. Row 0 is the first grid row, whatever its
                                ' NR_PARCELA.
                                If X_Calcular_Adicional_Primeira_Parcela = False Then

                                    ' Row 0 is tested by grid position. Under the non-delete
                                    ' filter it gets this treatment only if its NR_PARCELA is
                                    ' above Nr_Parcela.
                                    If Linha.Index = 0 Then
                                        Vl_Adicional_Parcelas = 0
                                    Else
                                        ' Restores the add-on from the snapshot taken before the
                                        ' loop, because an earlier pass may have set it to 0.
                                        Vl_Adicional_Parcelas = Vl_Primeiro_Adicional
                                    End If

                                End If

                                ' This is declared inside the loop without an initializer, so by
                                ' VB rules it keeps its value from the previous pass. It is left
                                ' unassigned only when Nr_Centavos is 0. Nr_Centavos comes out the
                                ' same for every row of one call, so in that case it stays 0
                                ' throughout.
                                Dim somarCentavos As Double

                                ' A row gets one extra cent when its place among the rewritten
                                ' installments, counted from NR_PARCELA, is within the cent count.
                                ' For example, Nr_Centavos = 1 gives the cent only to the first
                                ' installment after the changed one. A negative count takes one
                                ' cent off the same rows instead.
                                If Nr_Centavos > 0 Then
                                    ' Example: 100.00 shared by installments 3, 4 and 5 after
                                    ' Nr_Parcela 2 gives 33.33 each and Nr_Centavos 1. Installment
                                    ' 3 (3 − 2 = 1) is written as 33.34, and 4 and 5 stay at
                                    ' 33.33.
                                    If Nr_Centavos >= CDbl(Linha.Cells("NR_PARCELA").Value) - CDbl(Nr_Parcela) Then
                                        somarCentavos = 0.01
                                    Else
                                        somarCentavos = 0
                                    End If
                                ElseIf Nr_Centavos < 0 Then
                                    ' Example: 200.00 shared by installments 3, 4 and 5 gives
                                    ' 66.67 each and Nr_Centavos −1. Installment 3 is written as
                                    ' 66.66 and the others as 66.67, so the three add up to
                                    ' 200.00.
                                    If (Nr_Centavos * -1) >= CDbl(Linha.Cells("NR_PARCELA").Value) - CDbl(Nr_Parcela) Then
                                        somarCentavos = -0.01
                                    Else
                                        somarCentavos = 0
                                    End If
                                End If

                                ' A form name outside this list writes nothing for the row, and
                                ' the loop moves on to the next one.
                                Select Case Formulario.Name

                                    Case "frm_Financeiro_Titulos_AReceber_Parcelas"
                                        ' The sum adds a Double and text, so the text add-on is
                                        ' converted to a number. The result is turned into text in
                                        ' the current culture and its comma is replaced with a
                                        ' dot, so SQL reads it as a decimal literal. Each
                                        ' installment is matched by its own NR_PARCELA from the
                                        ' grid.
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    ' Same SET and WHERE shape as the receivables update, on the
                                    ' payables table.
                                    Case "frm_Financeiro_Titulos_APagar_Parcelas"
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_Notas_Faturamento_Parcelas"
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_Outras_Notas_Parcelas"
                                        ' Matched by CD_NOTA, the same key used in this form's
                                        ' lookup and sum.
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_NOTAS_EMITIDAS_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_NOTA = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_NotaFiscal_Entrada_Parcelas"
                                        ' Matched by CD_ENTRADA for this form.
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_ENTRADA = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_Compras_Ordem_Compra_Parcelas"
                                        ' Each UPDATE is a separate call. If one throws, control
                                        ' jumps to the Catch and no later row in the loop is
                                        ' updated.
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_COMPRAS_ORDEM_COMPRA_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_ORDEM_COMPRA = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_Pedidos_Parcelas"
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PEDIDOS_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_PEDIDO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_Orcamentos_Parcelas"
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_ORCAMENTOS_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_ORCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_Financeiro_Projecoes_Parcelas"
                                        ' The projection table is updated by CD_LANCAMENTO and the
                                        ' grid row's NR_PARCELA, like the title tables.
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_FINANCEIRO_PROJECOES_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)

                                End Select

                            End If

                        Else

                            ' Delete branch: every grid row is rewritten, whatever its NR_PARCELA.
                            Dim Vl_Parcela As Double
                            Dim Nr_Centavos As Double

                            ' When the surcharged total is zero or negative, Vl_Parcela and
                            ' Nr_Centavos stay 0. Every row is then written as just its fixed
                            ' add-on.
                            If Vl_Total_Parcelas > 0 Then

                                ' After a delete, the whole surcharged total is split over every
                                ' row in the grid and every row is rewritten. The grid must
                                ' therefore hold exactly the remaining installments. Example:
                                ' 1020.00 over 3 rows gives 340.00 each with no leftover cents.
                                Vl_Parcela = CDbl(Format(Vl_Total_Parcelas / Data_Grid.RowCount, "0.00"))
                                ' Same two-decimal cut as in the non-delete branch, and it relies
                                ' on the same comma decimal separator.
                                Vl_Parcela = Left(Vl_Parcela, InStr(1, Format(Vl_Parcela, "Standard"), ",", CompareMethod.Binary) + 2)

                                ' Example: 200.00 over 3 rows gives 66.67 × 3 = 200.01, which
                                ' leaves −0.01 here and −1 after the next step.
                                Nr_Centavos = Format(Vl_Total_Parcelas - (Vl_Parcela * Data_Grid.RowCount), "0.00")

                                ' The divisor is the full row count, so the leftover is worked out
                                ' against every row rather than only the rows after Nr_Parcela.
                                Nr_Centavos = Round(Nr_Centavos * 100)

                            End If

                            ' In this branch row 0 is always rewritten. With the flag False, the
                            ' first grid installment is written without the fixed add-on and the
                            ' others with it.
                            If X_Calcular_Adicional_Primeira_Parcela = False Then

                                If Linha.Index = 0 Then
                                    Vl_Adicional_Parcelas = 0
                                Else
                                    Vl_Adicional_Parcelas = Vl_Primeiro_Adicional
                                End If

                            End If

                            ' As in the non-delete branch, it stays unassigned only when
                            ' Nr_Centavos is 0, and that holds for every row of one call.
                            Dim somarCentavos As Double

                            ' Here cents are handed out by grid index with a strict comparison, so
                            ' Nr_Centavos = 2 reaches rows 0 and 1. Example: 100.00 over 3 rows is
                            ' written as 33.34, 33.33 and 33.33.
                            If Nr_Centavos > 0 Then
                                If Nr_Centavos > Linha.Index Then
                                    somarCentavos = 0.01
                                Else
                                    somarCentavos = 0
                                End If
                            ElseIf Nr_Centavos < 0 Then
                                ' Example: 200.00 over 3 rows has Nr_Centavos −1, so row 0 is
                                ' written as 66.66 and rows 1 and 2 as 66.67.
                                If (Nr_Centavos * -1) > Linha.Index Then
                                    somarCentavos = -0.01
                                Else
                                    somarCentavos = 0
                                End If
                            End If

                            ' Same form list and statements as the non-delete updates. Only which
                            ' rows reach this point differs.
                            Select Case Formulario.Name

                                Case "frm_Financeiro_Titulos_AReceber_Parcelas"
                                    ' Every row in the grid reaches this statement, including the
                                    ' installment that was edited, so its saved value is also
                                    ' replaced by its share.
                                    Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                Case "frm_Financeiro_Titulos_APagar_Parcelas"
                                    Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                Case "frm_Notas_Faturamento_Parcelas"
                                    Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                Case "frm_Outras_Notas_Parcelas"
                                    Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_NOTAS_EMITIDAS_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_NOTA = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                Case "frm_NotaFiscal_Entrada_Parcelas"
                                    Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_ENTRADA = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                Case "frm_Compras_Ordem_Compra_Parcelas"
                                    Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_COMPRAS_ORDEM_COMPRA_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_ORDEM_COMPRA = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                Case "frm_Pedidos_Parcelas"
                                    Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PEDIDOS_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_PEDIDO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                Case "frm_Orcamentos_Parcelas"
                                    Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_ORCAMENTOS_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_ORCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                Case "frm_Financeiro_Projecoes_Parcelas"
                                    Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_FINANCEIRO_PROJECOES_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)

                            End Select

                        End If

                    Next

                End If

            ElseIf Nr_Alfa_Calculo_Diferenca_Parcelas = 2 Then

                ' Method 2 runs the same steps as method 1, but only when this payment-method flag
                ' is true. CBool on text that is neither a boolean nor a number throws and ends in
                ' the Catch.
                If CBool(Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "X_VERIFICA_PARCELAS", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Cod_Forma_Pagamento, "", "", False)) = True Then

                    ' From here method 2 repeats method 1's steps. A change to the calculation has
                    ' to be made in both blocks to keep them in step.
                    Bar_Status.Text = "Aguarde... Buscando Valor da Parcela Atual."

                    ' Stays empty for an unknown form name and becomes "0" after the lookup.
                    Dim Vl_Parcela_Nova As String = ""

                    ' Same table and key column per form as method 1's lookup.
                    Select Case Formulario.Name
                        Case "frm_Financeiro_Titulos_AReceber_Parcelas"
                            Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)
                        Case "frm_Financeiro_Titulos_APagar_Parcelas"
                            Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)
                        Case "frm_Notas_Faturamento_Parcelas"
                            Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_NOTAS_FATURAMENTO_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)
                        Case "frm_Outras_Notas_Parcelas"
                            Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_NOTAS_EMITIDAS_PARCELAS", "CD_NOTA = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)
                        Case "frm_NotaFiscal_Entrada_Parcelas"
                            Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS", "CD_ENTRADA = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)
                        Case "frm_Compras_Ordem_Compra_Parcelas"
                            Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_COMPRAS_ORDEM_COMPRA_PARCELAS", "CD_ORDEM_COMPRA = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)
                        Case "frm_Pedidos_Parcelas"
                            Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_PEDIDOS_PARCELAS", "CD_PEDIDO = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)
                        Case "frm_Orcamentos_Parcelas"
                            Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_ORCAMENTOS_PARCELAS", "CD_ORCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)

                        Case "frm_Financeiro_Projecoes_Parcelas"
                            Vl_Parcela_Nova = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "VL_PARCELA", "TBL_FINANCEIRO_PROJECOES_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Nr_Parcela, "", "", False)

                    End Select

                    ' A non-numeric lookup result counts as 0, exactly as in method 1.
                    If IsNumeric(Vl_Parcela_Nova) = False Then
                        Vl_Parcela_Nova = "0"
                    End If

                    Bar_Status.Text = "Aguarde... Somando Diferença Parcelas."

                    ' Starts at "0" so an unmatched form name leaves nothing to subtract.
                    Dim Vl_Diferenca_Parcelas As String = "0"

                    ' Same strict NR_PARCELA < Nr_Parcela sum per form as in method 1.
                    Select Case Formulario.Name
                        Case "frm_Financeiro_Titulos_AReceber_Parcelas"
                            Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento _
                                                                             & " AND NR_PARCELA < " & Nr_Parcela)
                        Case "frm_Financeiro_Titulos_APagar_Parcelas"
                            Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento _
                                                                             & " AND NR_PARCELA < " & Nr_Parcela)
                        Case "frm_Notas_Faturamento_Parcelas"
                            Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_NOTAS_FATURAMENTO_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento _
                                                                             & " AND NR_PARCELA < " & Nr_Parcela)
                        Case "frm_Outras_Notas_Parcelas"
                            Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_NOTAS_EMITIDAS_PARCELAS", "CD_NOTA = " & Cod_Lancamento _
                                                                             & " AND NR_PARCELA < " & Nr_Parcela)
                        Case "frm_NotaFiscal_Entrada_Parcelas"
                            Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS", "CD_ENTRADA = " & Cod_Lancamento _
                                                                             & " AND NR_PARCELA < " & Nr_Parcela)
                        Case "frm_Compras_Ordem_Compra_Parcelas"
                            Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_COMPRAS_ORDEM_COMPRA_PARCELAS", "CD_ORDEM_COMPRA = " & Cod_Lancamento _
                                                                             & " AND NR_PARCELA < " & Nr_Parcela)
                        Case "frm_Pedidos_Parcelas"
                            Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_PEDIDOS_PARCELAS", "CD_PEDIDO = " & Cod_Lancamento _
                                                                             & " AND NR_PARCELA < " & Nr_Parcela)
                        Case "frm_Orcamentos_Parcelas"
                            Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_ORCAMENTOS_PARCELAS", "CD_ORCAMENTO = " & Cod_Lancamento _
                                                                             & " AND NR_PARCELA < " & Nr_Parcela)

                        Case "frm_Financeiro_Projecoes_Parcelas"
                            Vl_Diferenca_Parcelas = Funcoes.Sum_Campo_Tabela("VL_PARCELA", "TBL_FINANCEIRO_PROJECOES_PARCELAS", "CD_LANCAMENTO = " & Cod_Lancamento _
                                                                             & " AND NR_PARCELA < " & Nr_Parcela)

                    End Select

                    If IsNumeric(Vl_Diferenca_Parcelas) = False Then
                        Vl_Diferenca_Parcelas = "0"
                    End If

                    ' Same check as in method 1: only a stored value that differs from the
                    ' caller's, or both values being zero, leads to a rewrite.
                    If (CDbl(Vl_Parcela_Nova) <> CDbl(Vl_Parcela_Atualizada)) Or ((CDbl(Vl_Parcela_Nova) = 0 And CDbl(Vl_Parcela_Atualizada) = 0)) Then

                        ' From here the stored value, not the caller's, is what comes off the
                        ' total.
                        Vl_Parcela_Atualizada = Vl_Parcela_Nova

                        ' A local copy of the title total. Only this copy is surcharged and
                        ' reduced.
                        Dim Vl_Total_Parcelas As Double = CDbl(Vl_Total_Titulo)
                        Dim Vl_Adicional_Parcelas As String = ""
                        Dim Pr_Adicional_Parcelas As String = ""

                        Dim X_Entrada_Percentual As Boolean = False
                        Dim X_Entrada_Valor As Boolean = False
                        ' True by default. A missing payment-method row therefore gives every
                        ' rewritten row the add-on, which is then 0.
                        Dim X_Calcular_Adicional_Primeira_Parcela As Boolean = True

                        ' Written to frm_Principal's st_Status label, as in method 1.
                        prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações da Forma de Pagamento."

                        Dim Rs As New ADODB.Recordset
                        Dim SQL As String = ""

                        With Rs
                            .ActiveConnection = ConexaoBd.CnBanco
                            ' Client-side cursor again, so RecordCount below gives the real count.
                            .CursorLocation = 3
                        End With

                        SQL = "SELECT VL_ADICIONAL_PARCELAS, PR_ADICIONAL_PARCELAS, X_CALCULAR_ADICIONAL_PRIMEIRA_PARCELA, " &
                        "X_ENTRADA_VALOR, X_ENTRADA_PERCENTUAL " &
                        "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE (CD_FORMA_PAGAMENTO = " & Cod_Forma_Pagamento & ")"

                        ' Rs has to be open after this for RecordCount, Fields and Close.
                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Rs, SQL)

                        SQL = String.Empty

                        ' With no payment-method row, both add-on values stay empty and become 0
                        ' below.
                        If Rs.RecordCount > 0 Then

                            ' The fixed add-on is added on top of each rewritten row's share, not
                            ' taken from the total.
                            Vl_Adicional_Parcelas = Rs.Fields("VL_ADICIONAL_PARCELAS").Value
                            Pr_Adicional_Parcelas = Rs.Fields("PR_ADICIONAL_PARCELAS").Value

                            X_Entrada_Percentual = Rs.Fields("X_ENTRADA_PERCENTUAL").Value
                            X_Entrada_Valor = Rs.Fields("X_ENTRADA_VALOR").Value

                            ' False moves grid row 0 to no add-on inside the loop.
                            X_Calcular_Adicional_Primeira_Parcela = Rs.Fields("X_CALCULAR_ADICIONAL_PRIMEIRA_PARCELA").Value

                        End If

                        ' Closed before the update loop, as in method 1.
                        Rs.Close()
                        Rs = Nothing

                        ' Empty or non-numeric add-on text becomes "0" before any arithmetic.
                        If IsNumeric(Vl_Adicional_Parcelas) = False Then
                            Vl_Adicional_Parcelas = "0"
                        End If
                        If IsNumeric(Pr_Adicional_Parcelas) = False Then
                            Pr_Adicional_Parcelas = "0"
                        End If

                        ' Example: 500.00 at 1.5% becomes 507.50 before the earlier installments
                        ' are subtracted.
                        If CDbl(Pr_Adicional_Parcelas) > 0 Then
                            Vl_Total_Parcelas = Vl_Total_Parcelas + ((Vl_Total_Parcelas * CDbl(Pr_Adicional_Parcelas)) / 100)
                        End If

                        ' As in method 1, the changed installment and earlier ones come off the
                        ' surcharged total only when nothing was deleted.
                        If X_Deletou = False Then
                            Vl_Total_Parcelas = Vl_Total_Parcelas - CDbl(Vl_Parcela_Atualizada) - CDbl(Vl_Diferenca_Parcelas)
                        End If

                        Bar_Status.Text = "Aguarde... Atualizando Valor Outras Parcelas."

                        ' A snapshot of the add-on taken before the loop, which may set
                        ' Vl_Adicional_Parcelas to 0 for row 0.
                        Dim Vl_Primeiro_Adicional As String = Vl_Adicional_Parcelas

                        For Each Linha As DataGridViewRow In Data_Grid.Rows

                            ' The same for every row of one call, so all rows follow one branch.
                            If X_Deletou = False Then

                                ' Only rows numbered above Nr_Parcela are rewritten. The changed
                                ' installment and earlier ones are left as stored.
                                If Linha.Cells("NR_PARCELA").Value > Nr_Parcela Then

                                    Dim Vl_Parcela As Double
                                    Dim Nr_Centavos As Double

                                    ' When nothing is left to spread, every rewritten row gets
                                    ' only its fixed add-on.
                                    If Vl_Total_Parcelas > 0 Then

                                        ' Same division as in method 1. It assumes installments
                                        ' are numbered 1 to RowCount without gaps.
                                        Vl_Parcela = CDbl(Format(Vl_Total_Parcelas / (Data_Grid.RowCount - CDbl(Nr_Parcela)), "0.00"))
                                        ' Two-decimal cut that assumes a comma decimal separator,
                                        ' as in method 1.
                                        Vl_Parcela = Left(Vl_Parcela, InStr(1, Format(Vl_Parcela, "Standard"), ",", CompareMethod.Binary) + 2)

                                        ' Example: 100.00 over 3 later installments leaves 100.00
                                        ' − 99.99 = 0.01 here.
                                        Nr_Centavos = Format(Vl_Total_Parcelas - (Vl_Parcela * (Data_Grid.RowCount - CDbl(Nr_Parcela))), "0.00")

                                        ' 0.01 becomes 1 and −0.01 becomes −1, a count of cents to
                                        ' hand out.
                                        Nr_Centavos = Round(Nr_Centavos * 100)

                                    End If

                                    ' Skipped when the flag is True, so every row keeps the
                                    ' payment method's add-on.
                                    If X_Calcular_Adicional_Primeira_Parcela = False Then

                                        If Linha.Index = 0 Then
                                            Vl_Adicional_Parcelas = 0
                                        Else
                                            Vl_Adicional_Parcelas = Vl_Primeiro_Adicional
                                        End If

                                    End If

                                    ' Carries its previous value only when Nr_Centavos is 0, and
                                    ' then it stays 0 for the whole call.
                                    Dim somarCentavos As Double

                                    ' Same cent rule as in method 1: it counts from the changed
                                    ' installment's NR_PARCELA.
                                    If Nr_Centavos > 0 Then
                                        ' Example: Nr_Parcela 1 with installments 2, 3 and 4 and
                                        ' Nr_Centavos 1 gives the cent to installment 2 only,
                                        ' since 2 − 1 = 1.
                                        If Nr_Centavos >= CDbl(Linha.Cells("NR_PARCELA").Value) - CDbl(Nr_Parcela) Then
                                            somarCentavos = 0.01
                                        Else
                                            somarCentavos = 0
                                        End If
                                    ElseIf Nr_Centavos < 0 Then
                                        ' A negative count takes one cent off the same
                                        ' lowest-numbered rewritten installments instead.
                                        If (Nr_Centavos * -1) >= CDbl(Linha.Cells("NR_PARCELA").Value) - CDbl(Nr_Parcela) Then
                                            somarCentavos = -0.01
                                        Else
                                            somarCentavos = 0
                                        End If
                                    End If

                                    ' A form name outside this list writes nothing, and the loop
                                    ' continues.
                                    Select Case Formulario.Name

                                        Case "frm_Financeiro_Titulos_AReceber_Parcelas"
                                            ' The value is converted to text in the current
                                            ' culture and its comma is swapped for a dot before it
                                            ' goes into the SQL.
                                            Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                        Case "frm_Financeiro_Titulos_APagar_Parcelas"
                                            ' An exception in any UPDATE goes to the Catch and
                                            ' stops the rest of the loop.
                                            Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                        Case "frm_Notas_Faturamento_Parcelas"
                                            Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                        Case "frm_Outras_Notas_Parcelas"
                                            Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_NOTAS_EMITIDAS_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_NOTA = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                        Case "frm_NotaFiscal_Entrada_Parcelas"
                                            Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_ENTRADA = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                        ' Matched by CD_ORDEM_COMPRA for this form.
                                        Case "frm_Compras_Ordem_Compra_Parcelas"
                                            Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_COMPRAS_ORDEM_COMPRA_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_ORDEM_COMPRA = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                        Case "frm_Pedidos_Parcelas"
                                            Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PEDIDOS_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_PEDIDO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                        Case "frm_Orcamentos_Parcelas"
                                            Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_ORCAMENTOS_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_ORCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                        Case "frm_Financeiro_Projecoes_Parcelas"
                                            Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_FINANCEIRO_PROJECOES_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)

                                    End Select

                                End If

                            Else

                                ' Delete branch for method 2: every grid row is rewritten with an
                                ' equal share.
                                Dim Vl_Parcela As Double
                                Dim Nr_Centavos As Double

                                ' A zero or negative total leaves every row written as its fixed
                                ' add-on alone.
                                If Vl_Total_Parcelas > 0 Then

                                    ' Same whole-total split over every grid row as the method 1
                                    ' delete branch.
                                    Vl_Parcela = CDbl(Format(Vl_Total_Parcelas / Data_Grid.RowCount, "0.00"))
                                    Vl_Parcela = Left(Vl_Parcela, InStr(1, Format(Vl_Parcela, "Standard"), ",", CompareMethod.Binary) + 2)

                                    ' The leftover is measured against every row, since all of
                                    ' them are rewritten here.
                                    Nr_Centavos = Format(Vl_Total_Parcelas - (Vl_Parcela * Data_Grid.RowCount), "0.00")

                                    Nr_Centavos = Round(Nr_Centavos * 100)

                                End If

                                ' Row 0 is always rewritten in this branch, so with the flag False
                                ' the first grid installment gets no add-on.
                                If X_Calcular_Adicional_Primeira_Parcela = False Then

                                    If Linha.Index = 0 Then
                                        Vl_Adicional_Parcelas = 0
                                    Else
                                        Vl_Adicional_Parcelas = Vl_Primeiro_Adicional
                                    End If

                                End If

                                Dim somarCentavos As Double

                                ' Grid index with a strict comparison: Nr_Centavos = 1 reaches
                                ' only row 0, and Nr_Centavos = 2 reaches rows 0 and 1.
                                If Nr_Centavos > 0 Then
                                    If Nr_Centavos > Linha.Index Then
                                        somarCentavos = 0.01
                                    Else
                                        somarCentavos = 0
                                    End If
                                ElseIf Nr_Centavos < 0 Then
                                    ' Example: Nr_Centavos −2 writes rows 0 and 1 one cent lower
                                    ' than the rest.
                                    If (Nr_Centavos * -1) > Linha.Index Then
                                        somarCentavos = -0.01
                                    Else
                                        somarCentavos = 0
                                    End If
                                End If

                                ' Same per-form UPDATE statements as the non-delete branch.
                                Select Case Formulario.Name

                                    Case "frm_Financeiro_Titulos_AReceber_Parcelas"
                                        ' The grid row's NR_PARCELA picks the row to update, so
                                        ' the grid has to hold the installments as they are
                                        ' stored.
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_Financeiro_Titulos_APagar_Parcelas"
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_Notas_Faturamento_Parcelas"
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_Outras_Notas_Parcelas"
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_NOTAS_EMITIDAS_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_NOTA = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_NotaFiscal_Entrada_Parcelas"
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_ENTRADA = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_Compras_Ordem_Compra_Parcelas"
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_COMPRAS_ORDEM_COMPRA_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_ORDEM_COMPRA = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_Pedidos_Parcelas"
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PEDIDOS_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_PEDIDO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_Orcamentos_Parcelas"
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_ORCAMENTOS_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_ORCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)
                                    Case "frm_Financeiro_Projecoes_Parcelas"
                                        Call Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_FINANCEIRO_PROJECOES_PARCELAS SET VL_PARCELA = " & Replace(CDbl(Vl_Parcela + somarCentavos + Vl_Adicional_Parcelas), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND NR_PARCELA = " & Linha.Cells("NR_PARCELA").Value)

                                End Select

                            End If

                        Next

                    End If

                End If

            End If

        Catch ex As Exception
            ' Errors are reported through Trata_Erros with the method name and are not rethrown,
            ' so the caller returns normally.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        Finally
            ' Runs after the Catch as well, so whatever Loading_Inicia started is always ended.
            Call Loading_Fim()

            ' Reads "Pronto." after every run that got past the input checks, including runs that
            ' changed nothing or ended in an error.
            Bar_Status.Text = "Pronto."
        End Try

    End Sub

End Module

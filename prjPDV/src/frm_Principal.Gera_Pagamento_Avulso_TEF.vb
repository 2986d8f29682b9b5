' Settles receivable installments against a standalone TEF payment. The dash-separated list of
' installment IDs is split, and each numeric ID is looked up in the installments view; when a
' title is found, a settlement row is inserted and the credit-limit and accounting stored
' procedures run for it. Amounts come either from each installment's own balance plus interest
' taken from Variaveis.Lista_Pagamento_TEF_Avulso, or from the global payment and interest values.
' The grouping flag decides whether Gera_Financeiro_Avulso_TEF runs once per installment inside
' the loop or once after it with accumulated values. Errors close open recordsets and go to
' Trata_Erros without being rethrown.
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Repositorio.Financeiro

Partial Public Class frm_Principal
    Inherits Form

#Region "RECEBER ADIANTAMENTO TEF AVULSO"

    Private Sub Gera_Pagamento_Avulso_TEF()

        ' Both recordsets are declared outside the Try so the Catch can close them; they stay
        ' Nothing when the feature is off, hence the null checks there.
        Dim rs_Tit_A_Receber, rs_Baixa_A_Receber As ADODB.Recordset

        Try

            Dim Parcela_Documento, SQL, Valor_Juros_Parcela, Total_Valor_Juros, String_Oper, Lancamentos_Gerados As String
            Dim Codigo_Cliente, Codigo_Conta_Contabil_Cliente As Integer
            Dim Item_Baixa, Moeda_Baixa As String

            ' When X_Adiantamento_TEF is set the routine does nothing at all, before any
            ' configuration is read.
            If X_Adiantamento_TEF Then Exit Sub

            ' Work runs only when settlement via TEF is enabled and the ID list is non-blank after
            ' trimming; otherwise the routine ends with no database access.
            If Variaveis.X_Baixar_Titulos_Recebimento_Via_TEF AndAlso Trim(Variaveis.Cod_Pagamento_TEF_Avulso) <> "" Then

                ' A trailing or doubled dash yields empty pieces; those fail the IsNumeric check
                ' in the loop and are skipped, yet they still count toward the array length tested
                ' inside the loop.
                Dim cd_id_baixa_tef As String() = Split(Variaveis.Cod_Pagamento_TEF_Avulso, "-", , CompareMethod.Binary)

                rs_Tit_A_Receber = New ADODB.Recordset
                rs_Baixa_A_Receber = New ADODB.Recordset
                Parcela_Documento = ""
                rs_Tit_A_Receber.ActiveConnection = ConexaoBd.CnBanco
                ' CursorLocation 3 is the ADO client-side cursor, which fetches all rows so
                ' RecordCount holds a real count for the check after Open.
                rs_Tit_A_Receber.CursorLocation = 3
                rs_Baixa_A_Receber.ActiveConnection = ConexaoBd.CnBanco
                rs_Baixa_A_Receber.CursorLocation = 3
                SQL = String.Empty
                Valor_Juros_Parcela = "0"
                Total_Valor_Juros = "0"
                String_Oper = "0"
                Lancamentos_Gerados = String.Empty

                Dim Acumulador_Item As Integer = 0
                ' Holds the launch code of the last title found; it stays Nothing when no ID
                ' matched, which suppresses the grouped call after the loop.
                Dim Lancamento_Oper As Object = Nothing
                Codigo_Conta_Contabil_Cliente = 0

                For z As Integer = 0 To cd_id_baixa_tef.Length - 1

                    ' Copy of the loop index read by the title-list query below; the query is
                    ' evaluated at once by ElementAtOrDefault, so it sees the current index.
                    Acumulador_Item = z

                    If IsNumeric(cd_id_baixa_tef(z)) Then

                        st_Status.Text = "Aguarde... Gerando Parcela Financeira."

                        With rs_Tit_A_Receber
                            ' The same recordset is reused on every pass, so any earlier result
                            ' must be closed before reopening.
                            If .State = 1 Then .Close()
                            ' The ID is concatenated straight into the WHERE clause; only pieces
                            ' that passed IsNumeric reach here.
                            SQL = "SELECT " & _
                                "CD_LANCAMENTO, " & _
                                "NR_PARCELA, " & _
                                "CD_NOTA_FATURAMENTO, " & _
                                "CD_CLIENTE, " & _
                                "VL_SALDO, " & _
                                "NR_DOCUMENTO " & _
                                "FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WITH (NOLOCK) " & _
                                "WHERE (CD_ID = " & cd_id_baixa_tef(z) & ")"
                            ' Cursor type 2 with lock type 1 opens the row read-only; nothing is
                            ' written back through this recordset.
                            .Open(SQL, , 2, 1)
                            SQL = String.Empty

                            If .RecordCount > 0 Then

                                ' With more than two pieces after the split, each title pays its
                                ' own VL_SALDO, and the interest comes from the matching entry in
                                ' the title list. Example: "12-15-" gives three pieces, so this
                                ' branch is taken; "12-" gives two, so the global values are used.
                                If cd_id_baixa_tef.Length > 2 Then
                                    Variaveis.Vl_Pagamento_TEF_Avulso = .Fields("VL_SALDO").Value
                                    Dim Titulos_TEF As IEnumerable(Of Titulos_Baixa_TEF_Avulso) = From x In Variaveis.Lista_Pagamento_TEF_Avulso Where x.Cod_ID = cd_id_baixa_tef(Acumulador_Item)
                                    ' If no list entry has this Cod_ID, ElementAtOrDefault returns
                                    ' Nothing, the member access throws, and the Catch reports it.
                                    Valor_Juros_Parcela = Titulos_TEF.ElementAtOrDefault(0).Vl_Juros
                                    If Variaveis.X_Agrupar_Lancamentos_Baixa_Multipla_Via_TEF Then
                                        ' Grouped mode keeps a running sum of balance plus
                                        ' interest across titles. Example: balances 50 and 30 with
                                        ' interest 2 and 1 give 52, then 83.
                                        Total_Valor_Juros = CDbl(Total_Valor_Juros) + CDbl(Variaveis.Vl_Pagamento_TEF_Avulso) + CDbl(Valor_Juros_Parcela)
                                    Else
                                        ' Ungrouped mode restarts the sum for each title, so the
                                        ' value passed on covers only this title's balance plus
                                        ' interest.
                                        Total_Valor_Juros = "0"
                                        Total_Valor_Juros = CDbl(Variaveis.Vl_Pagamento_TEF_Avulso) + CDbl(Valor_Juros_Parcela)
                                    End If
                                    String_Oper = Titulos_TEF.ElementAtOrDefault(0).Cod_ID
                                Else
                                    ' A global payment above the title balance is treated as
                                    ' including interest and is reduced by it. Example: payment
                                    ' 110, balance 100, interest 10 gives 100 paid plus 10
                                    ' interest; a payment of 100 or less is left as it is.
                                    If CDbl(Variaveis.Vl_Pagamento_TEF_Avulso) > .Fields("VL_SALDO").Value Then Variaveis.Vl_Pagamento_TEF_Avulso = Variaveis.Vl_Pagamento_TEF_Avulso - Variaveis.Vl_Juros_TEF_Avulso
                                    Valor_Juros_Parcela = Variaveis.Vl_Juros_TEF_Avulso
                                    If Variaveis.X_Agrupar_Lancamentos_Baixa_Multipla_Via_TEF Then
                                        Total_Valor_Juros = CDbl(Total_Valor_Juros) + CDbl(Variaveis.Vl_Pagamento_TEF_Avulso) + CDbl(Valor_Juros_Parcela)
                                    Else
                                        Total_Valor_Juros = "0"
                                        Total_Valor_Juros = CDbl(Variaveis.Vl_Pagamento_TEF_Avulso) + CDbl(Valor_Juros_Parcela)
                                    End If
                                    String_Oper = cd_id_baixa_tef(z)
                                End If

                                ' These values are overwritten on every found title, so after the
                                ' loop they describe the last one; the grouped call relies on
                                ' that.
                                Codigo_Cliente = .Fields("CD_CLIENTE").Value
                                Lancamento_Oper = .Fields("CD_LANCAMENTO").Value
                                Codigo_Conta_Contabil_Cliente = BuscarContaContabilCliente(Codigo_Cliente)
                                Parcela_Documento = .Fields("NR_DOCUMENTO").Value

                                st_Status.Text = "Aguarde... Pesquisando Baixas."

                                With rs_Baixa_A_Receber
                                    ' The insert recordset is also reused per title and must be
                                    ' closed before it is reopened.
                                    If .State = 1 Then .Close()
                                    SQL = "SELECT " & _
                                        "CD_LANCAMENTO, " & _
                                        "NR_PARCELA, " & _
                                        "CD_MOEDA, " & _
                                        "CD_ITEM, " & _
                                        "CD_ID, " & _
                                        "CD_EMPRESA, " & _
                                        "CD_HISTORICO, " & _
                                        "CD_CONTA_CORRENTE, " & _
                                        "CD_USUARIO, " & _
                                        "CD_USUARIOAT, " & _
                                        "CD_USUARIO_CONCILIACAO, " & _
                                        "DT_PAGAMENTO, " & _
                                        "DT_CONCILIACAO, " & _
                                        "DT_CONCILIACAO_SERVER, " & _
                                        "DT_CADASTRO, " & _
                                        "DT_ATUALIZACAO, " & _
                                        "NR_CHEQUE, " & _
                                        "VL_PAGAMENTO, " & _
                                        "VL_JURO, " & _
                                        "VL_DESCONTO, " & _
                                        "VL_VARIACAO, " & _
                                        "CD_CONTA_CONTABIL, " & _
                                        "VL_JURO " & _
                                        "FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WITH (NOLOCK) " & _
                                        "WHERE (CD_LANCAMENTO = 0)"
                                    ' The filter CD_LANCAMENTO = 0 is meant to return an empty set
                                    ' carrying the table's columns, so AddNew can build a new row;
                                    ' lock type 2 is pessimistic, so the row can be updated.
                                    .Open(SQL, , 2, 2)
                                    SQL = String.Empty
                                    .AddNew()
                                    .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario

                                    st_Status.Text = "Aguarde... Pesquisando Item Baixa."

                                    Item_Baixa = String.Empty
                                    Moeda_Baixa = String.Empty

                                    ' Only the first dash-separated piece of the payment-form
                                    ' description is used, as the payment-form code.
                                    Dim Codigo_Moeda As String() = Split(Variaveis.Ds_Forma_Pagamento_Avulso, "-", , CompareMethod.Binary)

                                    ' The item number is taken per launch and installment pair, so
                                    ' settlements of the same installment are kept apart; the same
                                    ' value is passed on to both stored procedures.
                                    Item_Baixa = Funcoes.Busca_MaxItem("CD_ITEM",
                                                                       "TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS",
                                                                       "CD_LANCAMENTO = " & rs_Tit_A_Receber.Fields("CD_LANCAMENTO").Value &
                                                                       " AND NR_PARCELA = " & rs_Tit_A_Receber.Fields("NR_PARCELA").Value)

                                    ' Writing into Variaveis makes this code visible beyond this
                                    ' routine; it is overwritten for each title.
                                    Variaveis.Cd_Forma_Pagamento = Codigo_Moeda(0)

                                    If IsNumeric(Variaveis.Cd_Forma_Pagamento) Then
                                        Moeda_Baixa = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name,
                                                                                 "CD_MOEDA",
                                                                                 "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                                                                 "CD_FORMA_PAGAMENTO = " & Variaveis.Cd_Forma_Pagamento,
                                                                                 "", "", False)
                                    Else
                                        Moeda_Baixa = 1 'REAL
                                    End If

                                    ' A lookup that returns a non-numeric or empty value also
                                    ' falls back to currency 1.
                                    If Not IsNumeric(Moeda_Baixa) Then Moeda_Baixa = 1 'REAL

                                    '-- BUSCA ID CONTA CORRENTE PARA BAIXA AUTMÁTICA ---------------------------------------------
                                    Dim contaCorrente As Nullable(Of Integer)

                                    ' The account configured on the payment form, when present,
                                    ' takes priority; otherwise the fixed TEF receiving account is
                                    ' used when the row is filled below.
                                    If IsNumeric(Variaveis.Cd_Forma_Pagamento) Then

                                        Dim hasFormaPagamentoExterno As FormaPagamento = _repositorioFinanceiro.ObterFormaPagamento(CInt(Variaveis.Cd_Forma_Pagamento))

                                        If hasFormaPagamentoExterno IsNot Nothing Then

                                            If (hasFormaPagamentoExterno.CodigoContaCorrente.HasValue) Then
                                                contaCorrente = hasFormaPagamentoExterno.CodigoContaCorrente
                                            End If

                                        End If
                                    End If

                                    st_Status.Text = "Aguarde... Gravando Baixa Financeira."

                                    ' Key fields copy the launch and installment of the title just
                                    ' read, tying the settlement to that title.
                                    .Fields("CD_LANCAMENTO").Value = rs_Tit_A_Receber.Fields("CD_LANCAMENTO").Value
                                    .Fields("CD_EMPRESA").Value = Variaveis.Codigo_Empresa
                                    .Fields("CD_MOEDA").Value = Moeda_Baixa
                                    .Fields("DT_PAGAMENTO").Value = Funcoes.Busca_DataHora_Servidor(1)
                                    .Fields("CD_ITEM").Value = Item_Baixa
                                    .Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario
                                    .Fields("CD_CONTA_CORRENTE").Value = If(contaCorrente.HasValue, contaCorrente.Value, Variaveis.Codigo_Conta_Corrente_Recebimento_TEF)
                                    .Fields("CD_HISTORICO").Value = Variaveis.Codigo_Hitorico_Recebimento_TEF
                                    .Fields("CD_CONTA_CONTABIL").Value = Codigo_Conta_Contabil_Cliente
                                    .Fields("NR_PARCELA").Value = rs_Tit_A_Receber.Fields("NR_PARCELA").Value
                                    ' CDbl throws on a non-numeric value, which ends the whole run
                                    ' through the Catch before Update, so no settlement row is
                                    ' written for this title.
                                    .Fields("VL_PAGAMENTO").Value = CDbl(Variaveis.Vl_Pagamento_TEF_Avulso)
                                    .Fields("VL_JURO").Value = CDbl(Valor_Juros_Parcela)
                                    .Fields("DT_ATUALIZACAO").Value = Funcoes.Busca_DataHora_Servidor(4)

                                    ' The row must be saved before the stored procedures run,
                                    ' since they receive this launch, installment and item as
                                    ' arguments.
                                    .Update()

                                    st_Status.Text = "Aguarde... Gerando Limite de Crédito."

                                    ' Arguments are passed positionally: launch, a fixed 3, item,
                                    ' installment, user and client.
                                    RepositorioBaseEmpresarial.ObterInstancia.Query("SP_GERA_LIMITE_CREDITO " & rs_Tit_A_Receber.Fields("CD_LANCAMENTO").Value & ", 3, " &
                                                                                            Item_Baixa & ", " & rs_Tit_A_Receber.Fields("NR_PARCELA").Value & ", " &
                                                                                            Variaveis.Codigo_Usuario & ", " & rs_Tit_A_Receber.Fields("CD_CLIENTE").Value)

                                    st_Status.Text = "Gerando Lançamentos Contabeis."

                                    ' Titles with no invoice are posted by launch code, and titles
                                    ' with an invoice by invoice code; the two calls also differ
                                    ' in their fixed second argument.
                                    If IsDBNull(rs_Tit_A_Receber.Fields("CD_NOTA_FATURAMENTO").Value) = True Then
                                        RepositorioBaseEmpresarial.ObterInstancia.Query("SP_CONTABIL_CONTABILIZAR " & rs_Tit_A_Receber.Fields("CD_LANCAMENTO").Value & ", " & "6, " &
                                                                                            Variaveis.Codigo_Filial & ", " & rs_Tit_A_Receber.Fields("NR_PARCELA").Value & ", " & Item_Baixa)
                                    Else
                                        RepositorioBaseEmpresarial.ObterInstancia.Query("SP_CONTABIL_CONTABILIZAR " & rs_Tit_A_Receber.Fields("CD_NOTA_FATURAMENTO").Value & ", " & "9, " &
                                                                                            Variaveis.Codigo_Filial & ", " & rs_Tit_A_Receber.Fields("NR_PARCELA").Value & ", " & Item_Baixa)
                                    End If

                                    ' Lancamentos_Gerados feeds Gera_Financeiro_Avulso_TEF;
                                    ' ungrouped it holds only the current launch, while grouped it
                                    ' becomes a comma-separated list such as "101, 102".
                                    If Variaveis.X_Agrupar_Lancamentos_Baixa_Multipla_Via_TEF = False Then
                                        If Lancamentos_Gerados = "" Then
                                            Lancamentos_Gerados = rs_Tit_A_Receber.Fields("CD_LANCAMENTO").Value
                                        Else
                                            Lancamentos_Gerados = ""
                                            Lancamentos_Gerados = rs_Tit_A_Receber.Fields("CD_LANCAMENTO").Value
                                        End If
                                    Else
                                        If Lancamentos_Gerados = "" Then
                                            Lancamentos_Gerados = rs_Tit_A_Receber.Fields("CD_LANCAMENTO").Value
                                        Else
                                            Lancamentos_Gerados = Lancamentos_Gerados & ", " & rs_Tit_A_Receber.Fields("CD_LANCAMENTO").Value
                                        End If
                                    End If

                                    ' Cleared so values from one title do not carry into the next.
                                    Item_Baixa = Nothing
                                    Moeda_Baixa = Nothing

                                End With

                                ' Ungrouped mode creates the operator entry right away for each
                                ' title, with this title's launch and ID and its own total.
                                If Variaveis.X_Agrupar_Lancamentos_Baixa_Multipla_Via_TEF = False Then
                                    If Variaveis.X_Gerar_CR_Operadora_Cartao_Baixa_Via_TEF Then
                                        Gera_Financeiro_Avulso_TEF(rs_Tit_A_Receber.Fields("CD_LANCAMENTO").Value, cd_id_baixa_tef(z), Variaveis.Codigo_Conta_Corrente_Recebimento_TEF, Total_Valor_Juros, Lancamentos_Gerados, Codigo_Conta_Contabil_Cliente, Parcela_Documento)
                                    End If
                                End If

                            End If

                        End With

                    End If

                Next

                ' In grouped mode one operator receivable is made after the loop. It uses the
                ' launch of the last title found, the last ID and the accumulated total.
                If Variaveis.X_Agrupar_Lancamentos_Baixa_Multipla_Via_TEF Then
                    ' No call is made when no ID matched a title, because Lancamento_Oper is then
                    ' still Nothing.
                    If Variaveis.X_Gerar_CR_Operadora_Cartao_Baixa_Via_TEF AndAlso Lancamento_Oper IsNot Nothing Then
                        Gera_Financeiro_Avulso_TEF(Lancamento_Oper, String_Oper, Variaveis.Codigo_Conta_Corrente_Recebimento_TEF, Total_Valor_Juros, Lancamentos_Gerados, Codigo_Conta_Contabil_Cliente, Parcela_Documento)
                    End If
                End If

                ' Recordsets are closed only when open (State 1), since a run where no ID matched
                ' may never have opened one.
                If rs_Tit_A_Receber.State = 1 Then rs_Tit_A_Receber.Close()
                rs_Tit_A_Receber = Nothing

                If rs_Baixa_A_Receber.State = 1 Then rs_Baixa_A_Receber.Close()
                rs_Baixa_A_Receber = Nothing

                SQL = Nothing
                Valor_Juros_Parcela = Nothing
                Total_Valor_Juros = Nothing
                String_Oper = Nothing
                Lancamentos_Gerados = Nothing

                Acumulador_Item = Nothing

            End If

        Catch Erro As Exception
            ' Each recordset is checked for Nothing and for being open before Close, since the
            ' failure may come before either was created or opened.
            If rs_Tit_A_Receber IsNot Nothing AndAlso rs_Tit_A_Receber.State = 1 Then rs_Tit_A_Receber.Close()
            If rs_Baixa_A_Receber IsNot Nothing AndAlso rs_Baixa_A_Receber.State = 1 Then rs_Baixa_A_Receber.Close()
            ' The error is reported with the method name and not rethrown, so the caller carries
            ' on; settlements already saved for earlier titles stay in place.
            Trata_Erros(Erro.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

End Class

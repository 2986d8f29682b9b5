' Fills the header fields of the cost-split form from the origin document, and handles the events
' of the launch date, competence month, management account and payment date fields and of the
' automatic split button. Pesquisa picks one query by Nr_Regime_Apuracao_Custo and then by the
' form's Tag. Each query renames its columns to the same set of names, so one block of assignments
' fills ed_Lancamento, ed_Entidade, ed_DtEmissao, ed_Usuario and ed_VlTotal for every origin.
' Pesquisa reads Codigo_Pesquisado, writes Cd_Lancamento and clears Codigo_Pesquisado when it
' finishes. Controla_Botoes, Localizar and the totals queries later read the fields it fills. The
' Validating handlers cancel bad input and set or clear marks on frm_Principal.ErrorProvider, the
' same provider Gravar checks before saving.
Imports System.Windows.Forms
Imports ADODB
Imports Microsoft.Win32
Imports Pririro
Imports Mivorio.Empresarial.Design
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Design.Extensions
Imports Mivorio.Empresarial.Bibliotecas

Partial Public Class frm_Custos_Desdobramentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the document whose code is in Codigo_Pesquisado into the header fields. The view is
    ''' picked by the cost regime and by the form's Tag. Settlement totals may then be adjusted for
    ''' interest and discount. Any error is reported through Trata_Erros and leaves the fields
    ''' partly filled.
    ''' </summary>
    Private Sub Pesquisa()
        Try
            ' One recordset serves whichever regime branch runs. That branch opens it once, closes
            ' it and drops the reference, so it is never reused within a call.
            Dim RsConsulta As New Recordset
            ' If no Case below matches the Tag, the text stays empty. Opening an empty command
            ' then raises, and control goes to the Catch with Codigo_Pesquisado still set.
            Dim St_Sql As String = String.Empty

            ' Only regimes 1, 2 and 3 build a query. Any other value runs nothing and just clears
            ' Codigo_Pesquisado at the end.
            Select Case Nr_Regime_Apuracao_Custo

                'Regime Receita x Despesa
                '--------------------------
                Case 1
                    With RsConsulta
                        ' The connection is attached here, which is why the Open calls below leave
                        ' their connection argument empty.
                        .ActiveConnection = ConexaoBd.CnBanco
                        ' A client-side cursor makes RecordCount return the real row count, so the
                        ' test below can rely on it.
                        .CursorLocation = CursorLocationEnum.adUseClient

                        ' Localizar copies CD_ORIGEM into Tag as a number, while other paths may
                        ' leave text there. The late-bound comparison converts between them, so 1
                        ' and "1" both match these string cases.
                        Select Case Tag

                            'Entrada de Estoque
                            '-----------------------
                            Case "1"
                                ' Val keeps only the leading number of the code, so a blank code
                                ' queries for 0.
                                St_Sql = "SELECT CD_ENTRADA AS CD_LANCAMENTO, CD_FORNECEDOR AS CD_ENTIDADE, DS_FORNECEDOR AS DS_ENTIDADE, DT_EMISSAO, DS_LOGIN, VL_TOTAL FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA                 " & _
                                         "   WHERE CD_ENTRADA       = " & Val(Codigo_Pesquisado)

                            'Nota Fiscal de Faturamento
                            '----------------------------
                            Case "2"
                                St_Sql = "SELECT CD_LANCAMENTO, CD_CLIENTE AS CD_ENTIDADE, DS_CLIENTE AS DS_ENTIDADE, DT_EMISSAO, DS_LOGIN, VL_TOTAL FROM DBO.SEL_NOTAS_FATURAMENTO                          " & _
                                         "   WHERE CD_LANCAMENTO    = " & Val(Codigo_Pesquisado)

                            'Títulos a Pagar
                            '-----------------
                            Case "3"
                                ' Payable titles use the title value, VL_TITULO, as the total to
                                ' split, not a paid amount.
                                St_Sql = "SELECT CD_LANCAMENTO, CD_FORNECEDOR AS CD_ENTIDADE, DS_FORNECEDOR AS DS_ENTIDADE, DT_EMISSAO, DS_LOGIN, VL_TITULO AS VL_TOTAL FROM DBO.SEL_FINANCEIRO_TITULOS_APAGAR                  " & _
                                         "   WHERE CD_LANCAMENTO    = " & Val(Codigo_Pesquisado)

                            'Título a Receber
                            '------------------
                            Case "4"
                                St_Sql = "SELECT CD_LANCAMENTO, CD_CLIENTE AS CD_ENTIDADE, DS_CLIENTE AS DS_ENTIDADE, DT_EMISSAO, DS_LOGIN, VL_TITULO AS VL_TOTAL FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER                " & _
                                         "   WHERE CD_LANCAMENTO    = " & Val(Codigo_Pesquisado)

                            'Lançamentos Diários de Contas
                            '-------------------------------
                            Case "5"
                                ' A bank entry's total is its entry and exit columns added
                                ' together.
                                St_Sql = "SELECT CD_LANCAMENTO, CD_ENTIDADE, DS_ENTIDADE, DT_LANCAMENTO AS DT_EMISSAO, DS_LOGIN, (VL_ENTRADA + VL_SAIDA) AS VL_TOTAL FROM DBO.SEL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS" & _
                                         " WHERE CD_LANCAMENTO    = " & Val(Codigo_Pesquisado)

                            'Transferência entre Contas
                            '----------------------------
                            Case "6"
                                ' Transfers are keyed by CD_TRANSFERENCIA, which is renamed so the
                                ' code lands in Cd_Lancamento like the other origins.
                                St_Sql = "SELECT CD_TRANSFERENCIA AS CD_LANCAMENTO, CD_ENTIDADE, DS_ENTIDADE, DT_TRANSFERENCIA AS DT_EMISSAO, DS_LOGIN, VL_TRANSFERENCIA AS VL_TOTAL FROM DBO.SEL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS   " & _
                                         "   WHERE CD_TRANSFERENCIA = " & Val(Codigo_Pesquisado)

                            'Ordem de Serviço
                            '------------------
                            Case "19"
                                ' Service orders, Tag 19, are looked up only under this regime.
                                ' The other two regimes have no query for them.
                                St_Sql = "SELECT CD_ORDEM AS CD_LANCAMENTO, CD_CLIENTE AS CD_ENTIDADE, DS_CLIENTE AS DS_ENTIDADE, DT_EMISSAO, DS_LOGIN, VL_TOTAL FROM DBO.SEL_ORDEM_SERVICO " & _
                                         "   WHERE CD_ORDEM = " & Val(Codigo_Pesquisado)

                        End Select

                        ' No query is built for Tag 99 under this regime, so opening is skipped
                        ' for it.
                        If Tag <> 99 Then
                            ' The cursor is read-only, and -1 leaves the command type unspecified
                            ' so ADO works out how to run the text. With the client-side location
                            ' set above, ADO supplies a static cursor whatever type is requested.
                            .Open(St_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly, -1)
                            St_Sql = String.Empty
                            ' With no matching row, nothing is assigned and the fields keep
                            ' whatever the previous search left in them.
                            If .RecordCount > 0 Then
                                ' Only the first returned row is used.
                                Cd_Lancamento = !CD_LANCAMENTO
                                ' Localizar, Carrega_Totais_Itens and Carrega_Grid_Itens later
                                ' apply CLng to this text, so it must hold a whole number for them
                                ' to work.
                                ed_Lancamento.Text = !CD_LANCAMENTO
                                ' In this regime none of these assignments is guarded. A null in
                                ' any column raises when it is turned into text, and the fields
                                ' after it keep their old values.
                                ed_Entidade.Text = !CD_ENTIDADE
                                lbl_Entidade.Text = !DS_ENTIDADE
                                ' Controla_Botoes(1) turns this date into the MM/yyyy competence,
                                ' and Sugerir_Data_Origem copies it into the launch date, so both
                                ' depend on it parsing as a date.
                                ed_DtEmissao.Text = !DT_EMISSAO
                                ed_Usuario.Text = !DS_LOGIN
                                ' Controla_Botoes(1) splits from this value. The first item is
                                ' offered the whole total, and later items the total minus
                                ' ed_TotalVl_Desdobrado; for example 500 with 200 already split
                                ' offers 300 and 60 percent.
                                ed_VlTotal.Text = !VL_TOTAL
                            End If
                            .Close()
                            RsConsulta = Nothing
                        End If
                    End With

                'Regime Faturamento x Recebimento
                '---------------------------------
                Case 2
                    With RsConsulta
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient

                        ' This regime handles settlements 10 and 11 and orders 99 and 999. Any
                        ' other Tag leaves St_Sql empty and ends in Trata_Erros when opened.
                        Select Case Tag

                            'Baixa de Títulos a Pagar
                            '-------------------------
                            Case "10"
                                ' Parcel and item come from the settlement form, which must be
                                ' loaded; Val turns blank text there into 0.
                                St_Sql = "SELECT CD_LANCAMENTO, CD_FORNECEDOR AS CD_ENTIDADE, DS_FORNECEDOR AS DS_ENTIDADE, DT_EMISSAO, DS_LOGIN, VL_PAGAMENTO AS VL_TOTAL " & _
                                         "FROM DBO.SEL_FINANCEIRO_TITULOS_APAGAR_BAIXAS " & _
                                         "WHERE CD_LANCAMENTO = " & Val(Codigo_Pesquisado) & " " & _
                                         "AND NR_PARCELA  = " & Val(frm_Financeiro_Baixa_Titulos_Baixa.ed_NrParcela.Text) & " " & _
                                         "AND CD_ITEM = " & Val(frm_Financeiro_Baixa_Titulos_Baixa.ed_Item.Text)

                            'Baixa de Títulos a Receber
                            '----------------------------
                            Case "11"
                                ' For settlements the amount split is VL_PAGAMENTO, the paid
                                ' amount, renamed to VL_TOTAL.
                                St_Sql = "SELECT CD_LANCAMENTO, CD_CLIENTE AS CD_ENTIDADE, DS_CLIENTE AS DS_ENTIDADE, DT_EMISSAO, DS_LOGIN, VL_PAGAMENTO AS VL_TOTAL " & _
                                         "FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS " & _
                                         "WHERE CD_LANCAMENTO = " & Val(Codigo_Pesquisado) & " " & _
                                         "AND NR_PARCELA  = " & Val(frm_Financeiro_Baixa_Titulos_Baixa.ed_NrParcela.Text) & " " & _
                                         "AND CD_ITEM = " & Val(frm_Financeiro_Baixa_Titulos_Baixa.ed_Item.Text)

                            'Pedidos
                            '---------
                            Case "99", "999"
                                ' Orders read the accounting entry view. Its launch date stands in
                                ' as the emission date and VL_LANCAMENTO as the total.
                                St_Sql = "SELECT CD_LANCAMENTO, CD_ENTIDADE, DS_ENTIDADE, DT_LANCAMENTO AS DT_EMISSAO, DS_LOGIN, VL_LANCAMENTO AS VL_TOTAL " & _
                                         "FROM DBO.SEL_CONTABIL_LANCAMENTOS_CTB " & _
                                         "WHERE CD_LANCAMENTO = " & Val(Codigo_Pesquisado)

                        End Select

                        ' Tag 999 builds the orders query but nothing is opened, so the fields
                        ' keep what they held.
                        If Tag <> 999 Then
                            ' The same read-only client-cursor open as in regime 1, so RecordCount
                            ' below gives the real count.
                            .Open(St_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly, -1)
                            St_Sql = String.Empty
                            If .RecordCount > 0 Then
                                Cd_Lancamento = !CD_LANCAMENTO
                                ed_Lancamento.Text = !CD_LANCAMENTO
                                ' Entity code and name may be missing for orders; when they are,
                                ' the previous text stays instead of failing on a null.
                                If IsNumeric(!CD_ENTIDADE) Then ed_Entidade.Text = !CD_ENTIDADE
                                If Not IsDBNull(!DS_ENTIDADE) Then lbl_Entidade.Text = !DS_ENTIDADE
                                ' Only the entity code and name are guarded. A null date, login or
                                ' value still raises here and stops the fill.
                                ed_DtEmissao.Text = !DT_EMISSAO
                                ed_Usuario.Text = !DS_LOGIN
                                ed_VlTotal.Text = !VL_TOTAL
                                ' Only a call from the settlement screen adds interest and
                                ' subtracts discount, using the values typed there.
                                If frm_Chamou_Custo = "frm_Financeiro_Baixa_Titulos_Baixa" Then
                                    ' Both are strings holding the text typed on the settlement
                                    ' form. Assigning 0 stores "0", which passes IsNumeric and
                                    ' converts to zero in the sum.
                                    Dim St_Valor As String = ""
                                    Dim St_Desconto As String = ""
                                    ' DoEvents lets the status text repaint before the lookup
                                    ' runs.
                                    frm_Principal.st_Status.Text = "Aguarde... Buscando Valor de Juros."
                                    Application.DoEvents()
                                    ' Only Tags 10 and 11 adjust the total. An order, Tag 99,
                                    ' opened from the settlement screen keeps the value read from
                                    ' the view.
                                    Select Case Tag
                                        Case "10"
                                            St_Valor = frm_Financeiro_Baixa_Titulos_Baixa.txt_VlJuros.Text
                                            ' Payable settlements subtract the discount only when
                                            ' the CP flag is set; otherwise 0 is used.
                                            If X_Deduzir_Desconto_Custo_CP = True Then
                                                St_Desconto = frm_Financeiro_Baixa_Titulos_Baixa.txt_VlDesconto.Text
                                            Else
                                                St_Desconto = 0
                                            End If
                                            ' The empty Then branch keeps numeric text as it is.
                                            ' Only the Else replaces other text, such as a blank
                                            ' discount field, with 0.
                                            If IsNumeric(St_Desconto) Then
                                            Else
                                                St_Desconto = 0
                                            End If
                                            ' Non-numeric interest text counts as 0.
                                            If IsNumeric(St_Valor) Then
                                            Else
                                                St_Valor = 0
                                            End If
                                            ' VB converts the strings to numbers here. Total 100,
                                            ' interest 5, discount 2 gives 103.
                                            ed_VlTotal.Text = CDbl(ed_VlTotal.Text) + St_Valor - St_Desconto
                                        ' This branch reads the discount before the interest,
                                        ' which makes no difference to the sum: total 80, interest
                                        ' 4, discount 1 gives 83.
                                        Case "11"
                                            ' Receivable settlements follow the CR flag instead of
                                            ' the CP one.
                                            If X_Deduzir_Desconto_Custo_CR = True Then
                                                St_Desconto = frm_Financeiro_Baixa_Titulos_Baixa.txt_VlDesconto.Text
                                            Else
                                                St_Desconto = 0
                                            End If
                                            If IsNumeric(St_Desconto) Then
                                            Else
                                                St_Desconto = 0
                                            End If
                                            St_Valor = frm_Financeiro_Baixa_Titulos_Baixa.txt_VlJuros.Text
                                            If IsNumeric(St_Valor) Then
                                            Else
                                                St_Valor = 0
                                            End If
                                            ed_VlTotal.Text = CDbl(ed_VlTotal.Text) + St_Valor - St_Desconto
                                    End Select
                                End If
                            End If
                            ' The recordset is closed only on this path. An exception between Open
                            ' and here leaves it to the Catch without closing it.
                            .Close()
                            RsConsulta = Nothing
                        End If
                    End With

                'Regime Financeiro
                '------------------
                Case 3
                    With RsConsulta
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient

                        ' This regime looks up invoices (2), outgoing notes (7), settlements (10,
                        ' 11) and orders (99). Other Tags leave St_Sql empty.
                        Select Case Tag

                            'Nota Fiscal de Faturamento
                            '---------------------------
                            Case "2"
                                St_Sql = "SELECT CD_LANCAMENTO, CD_CLIENTE AS CD_ENTIDADE, DS_CLIENTE AS DS_ENTIDADE, DT_EMISSAO, DS_LOGIN, VL_TOTAL FROM DBO.SEL_NOTAS_FATURAMENTO " & _
                                         "WHERE CD_LANCAMENTO = " & Val(Codigo_Pesquisado)

                            'Nota de Saída
                            '--------------
                            Case "7"
                                ' Outgoing notes are found by CD_NOTA, which is renamed to
                                ' CD_LANCAMENTO so the shared assignments below still apply.
                                St_Sql = "SELECT CD_NOTA AS CD_LANCAMENTO, CD_ENTIDADE, DS_ENTIDADE, DT_EMISSAO, DS_LOGIN, VL_TOTAL FROM DBO.SEL_NOTAS_EMITIDAS " & _
                                         "WHERE CD_NOTA = " & Val(Codigo_Pesquisado)

                            'Baixa de Títulos a Pagar
                            '-------------------------
                            Case "10"
                                St_Sql = "SELECT CD_LANCAMENTO, CD_FORNECEDOR AS CD_ENTIDADE, DS_FORNECEDOR AS DS_ENTIDADE, DT_EMISSAO, DS_LOGIN, VL_PAGAMENTO AS VL_TOTAL " & _
                                         "FROM DBO.SEL_FINANCEIRO_TITULOS_APAGAR_BAIXAS " & _
                                         "WHERE CD_LANCAMENTO = " & Val(Codigo_Pesquisado) & " " & _
                                         "AND NR_PARCELA  = " & Val(frm_Financeiro_Baixa_Titulos_Baixa.ed_NrParcela.Text) & " " & _
                                         "AND CD_ITEM = " & Val(frm_Financeiro_Baixa_Titulos_Baixa.ed_Item.Text)

                            'Baixa de Títulos a Receber
                            '----------------------------
                            Case "11"
                                St_Sql = "SELECT CD_LANCAMENTO, CD_CLIENTE AS CD_ENTIDADE, DS_CLIENTE AS DS_ENTIDADE, DT_EMISSAO, DS_LOGIN, VL_PAGAMENTO AS VL_TOTAL " & _
                                         "FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS " & _
                                         "WHERE CD_LANCAMENTO = " & Val(Codigo_Pesquisado) & " " & _
                                         "AND NR_PARCELA  = " & Val(frm_Financeiro_Baixa_Titulos_Baixa.ed_NrParcela.Text) & " " & _
                                         "AND CD_ITEM = " & Val(frm_Financeiro_Baixa_Titulos_Baixa.ed_Item.Text)

                            'Pedidos
                            '---------
                            Case "99"
                                St_Sql = "SELECT CD_LANCAMENTO, CD_ENTIDADE, DS_ENTIDADE, DT_LANCAMENTO AS DT_EMISSAO, DS_LOGIN, VL_LANCAMENTO AS VL_TOTAL " & _
                                         "FROM DBO.SEL_CONTABIL_LANCAMENTOS_CTB " & _
                                         "WHERE CD_LANCAMENTO = " & Val(Codigo_Pesquisado)

                        End Select

                        ' Tag 999 has no query in this regime, so nothing is opened for it.
                        If Tag <> 999 Then
                            ' Tag 999 skips the open here as in regime 2, so the header keeps the
                            ' previous document's data.
                            .Open(St_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly, -1)
                            St_Sql = String.Empty
                            If .RecordCount > 0 Then
                                Cd_Lancamento = !CD_LANCAMENTO
                                ed_Lancamento.Text = !CD_LANCAMENTO
                                If IsNumeric(!CD_ENTIDADE) Then ed_Entidade.Text = !CD_ENTIDADE
                                If Not IsDBNull(!DS_ENTIDADE) Then lbl_Entidade.Text = !DS_ENTIDADE
                                ' As in regime 2, date, login and value are assigned without a
                                ' null check, so a null in any of them raises.
                                ed_DtEmissao.Text = !DT_EMISSAO
                                ed_Usuario.Text = !DS_LOGIN
                                ed_VlTotal.Text = !VL_TOTAL
                                ' In this regime the discount is deducted whatever the CP and CR
                                ' flags say.
                                If frm_Chamou_Custo = "frm_Financeiro_Baixa_Titulos_Baixa" Then
                                    Dim St_Valor As String = ""
                                    Dim St_Desconto As String = ""
                                    frm_Principal.st_Status.Text = "Aguarde... Buscando Valor de Juros."
                                    Application.DoEvents()
                                    Select Case Tag

                                        ' Interest here is the sum of VL_JURO over every payable
                                        ' settlement of the launch on the settlement form, not one
                                        ' parcel. The discount stays empty and so counts as 0.
                                        Case "1", "3"
                                            St_Valor = Sum_Campo_Tabela("VL_JURO", "TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS", "CD_LANCAMENTO = " & Val(frm_Financeiro_Baixa_Titulos_Baixa.ed_Lancamento.Text))
                                            ' Sum_Campo_Tabela returns text, and anything
                                            ' non-numeric, for example an empty result for a
                                            ' launch with no settlements, becomes 0.
                                            If IsNumeric(St_Valor) Then
                                            Else
                                                St_Valor = 0
                                            End If
                                            If IsNumeric(St_Desconto) Then
                                            Else
                                                St_Desconto = 0
                                            End If
                                            ' A blank total is shown as "0,00" rather than
                                            ' converted, because CDbl on empty text would raise an
                                            ' error.
                                            If Trim(ed_VlTotal.Text) <> "" Then
                                                ' Total 200 with summed interest 12 gives 212.
                                                ed_VlTotal.Text = CDbl(ed_VlTotal.Text) + St_Valor - St_Desconto
                                            Else
                                                ' ed_VlTotal is not one of the fields Formata_Campos
                                                ' reformats. A computed total therefore shows as
                                                ' plain number text, such as 212, while this branch
                                                ' writes two decimals with the comma separator.
                                                ed_VlTotal.Text = "0,00"
                                            End If

                                        ' RECEITA
                                        '-----------------
                                        Case "2", "4"
                                            ' Same as above but summed over receivable
                                            ' settlements.
                                            St_Valor = Sum_Campo_Tabela("VL_JURO", "TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS", "CD_LANCAMENTO = " & Val(frm_Financeiro_Baixa_Titulos_Baixa.ed_Lancamento.Text))
                                            If IsNumeric(St_Valor) Then
                                            Else
                                                St_Valor = 0
                                            End If
                                            If IsNumeric(St_Desconto) Then
                                            Else
                                                St_Desconto = 0
                                            End If
                                            ' The same blank check as the payable branch, so an
                                            ' empty total never reaches CDbl.
                                            If Trim(ed_VlTotal.Text) <> "" Then
                                                ed_VlTotal.Text = CDbl(ed_VlTotal.Text) + St_Valor - St_Desconto
                                            Else
                                                ed_VlTotal.Text = "0,00"
                                            End If
                                        ' Interest and discount are both read from the settlement
                                        ' form; non-numeric text in either counts as 0.
                                        Case "10"
                                            St_Valor = frm_Financeiro_Baixa_Titulos_Baixa.txt_VlJuros.Text
                                            St_Desconto = frm_Financeiro_Baixa_Titulos_Baixa.txt_VlDesconto.Text
                                            If IsNumeric(St_Valor) Then
                                            Else
                                                St_Valor = 0
                                            End If
                                            If IsNumeric(St_Desconto) Then
                                            Else
                                                St_Desconto = 0
                                            End If
                                            ' Regime 3 applies the settlement form's discount with
                                            ' no CP flag check, unlike regime 2.
                                            If Trim(ed_VlTotal.Text) <> "" Then
                                                ' Total 100, interest 5, discount 3 gives 102.
                                                ed_VlTotal.Text = CDbl(ed_VlTotal.Text) + St_Valor - St_Desconto
                                            Else
                                                ed_VlTotal.Text = "0,00"
                                            End If
                                        Case "11"
                                            St_Valor = frm_Financeiro_Baixa_Titulos_Baixa.txt_VlJuros.Text
                                            St_Desconto = frm_Financeiro_Baixa_Titulos_Baixa.txt_VlDesconto.Text
                                            If IsNumeric(St_Valor) Then
                                            Else
                                                St_Valor = 0
                                            End If
                                            If IsNumeric(St_Desconto) Then
                                            Else
                                                St_Desconto = 0
                                            End If
                                            ' Receivable settlements follow the same sum as Tag
                                            ' 10. For example, total 60, interest 2 and discount 5
                                            ' give 57.
                                            If Trim(ed_VlTotal.Text) <> "" Then
                                                ed_VlTotal.Text = CDbl(ed_VlTotal.Text) + St_Valor - St_Desconto
                                            Else
                                                ed_VlTotal.Text = "0,00"
                                            End If
                                    End Select
                                End If
                            End If
                            .Close()
                            RsConsulta = Nothing
                        End If
                    End With

            End Select
            ' Cleared so the next search does not reuse the code. On an error this line is skipped
            ' and the code stays set.
            Codigo_Pesquisado = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each of these fields pairs ComFocus on GotFocus with SemFocus on LostFocus for the same
    ''' control, so changes to one handler should be matched in the other.
    ''' </summary>
    Private Sub txt_DtLancamento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtLancamento.GotFocus
        ComFocus(txt_DtLancamento, "Data de Lançamento.", 0)
    End Sub

    Private Sub txt_DtLancamento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtLancamento.LostFocus
        SemFocus(txt_DtLancamento, 1)
    End Sub

    ''' <summary>
    ''' The typed key is replaced by the character whose code Numeros returns for it. The handler
    ''' has no Try, so an exception from the conversion leaves the event unhandled here.
    ''' </summary>
    Private Sub txt_DtLancamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtLancamento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' An empty date is accepted as is. An invalid one cancels validation and keeps focus in the
    ''' field.
    ''' </summary>
    Private Sub txt_DtLancamento_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtLancamento.Validating
        Try
            ' Trim makes a field of only spaces count as empty. It passes validation and leaves
            ' ed_DtCompetencia as it was.
            If Trim(txt_DtLancamento.Text) <> "" Then
                ' Format_Data is given the control as well as its text, and its Boolean result
                ' alone decides acceptance. This handler sets no error mark itself when the date
                ' is rejected.
                If Not Format_Data(txt_DtLancamento, txt_DtLancamento.Text) Then
                    e.Cancel = True
                Else
                    ' The competence month follows the launch date: a date in March of a year
                    ' becomes 03 and that four-digit year.
                    ed_DtCompetencia.Text = Format(CDate(txt_DtLancamento.Text), "MM/yyyy")
                    ' An empty message removes any earlier error mark from the field.
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtLancamento, "")
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub ed_DtCompetencia_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ed_DtCompetencia.GotFocus
        ComFocus(ed_DtCompetencia, "Mês de Competência.", 0)
    End Sub

    Private Sub ed_DtCompetencia_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ed_DtCompetencia.LostFocus
        SemFocus(ed_DtCompetencia, 1)
    End Sub

    ''' <summary>
    ''' The competence field uses the same key filter as the date fields. The slash can be left out
    ''' while typing because Validating inserts it for six-digit input.
    ''' </summary>
    Private Sub ed_DtCompetencia_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ed_DtCompetencia.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' txt_Conta_Gerencial_KeyDown calls this handler directly, so the search opens the same way
    ''' from the button and from the keyboard.
    ''' </summary>
    Private Sub btn_Conta_Gerencial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Conta_Gerencial.Click
        Try
            ' The search fills txt_Conta_Gerencial back when frm_Chamou names this form.
            frm_Chamou = Me.Name
            ' frm_Chamou must be set before this call, since the search form uses it to know which
            ' field to fill back.
            Call Centra_Pesquisa(frm_PesqContabil_Plano_Contas_Gerencial, "frm_Plano_Contas_Gerencial")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the origin document that Pesquisa found (Codigo_Pesquisado) automatically, then
    ''' shows the split.
    ''' </summary>
    Private Sub btn_GerarDesdobramentoOrigem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_GerarDesdobramentoOrigem.Click
        Try
            ' Nothing is generated while no origin code is set. Pesquisa and Localizar both reset
            ' Codigo_Pesquisado to 0 or Nothing when they finish.
            If Codigo_Pesquisado = 0 Then Exit Sub
            Call Gera_Desdobramento_Automatico(Me, Codigo_Pesquisado)
            ' Localizar uses Codigo_Pesquisado as the item to load and returns at once when it is
            ' 0. The reload therefore depends on the value left there after the generation call.
            Call Localizar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The competence month is typed as MM/yyyy; an empty one is accepted.
    ''' </summary>
    Private Sub ed_DtCompetencia_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ed_DtCompetencia.Validating
        Try
            ' Only an empty or all-space entry is accepted without checks. Gravar still rejects an
            ' empty competence when saving.
            If Trim(ed_DtCompetencia.Text) = "" Then Exit Sub
            ' Six digits typed as MMyyyy become MM/yyyy: month 03 with a four-digit year gets the
            ' slash after the 03. Other lengths are left as typed for the date test.
            If Len(ed_DtCompetencia.Text) = 6 AndAlso IsNumeric(ed_DtCompetencia.Text) Then ed_DtCompetencia.Text = Mid(ed_DtCompetencia.Text, 1, 2) & "/" & Mid(ed_DtCompetencia.Text, 3, 4)
            ' Prefixing day 01 turns the month into a full date for IsDate. IsDate parses with the
            ' current culture, so the prefix reads as the day only where dates are day-first.
            If Not IsDate("01/" & ed_DtCompetencia.Text) Then
                ' Unlike the launch date handler, this one marks the field itself. Gravar's check
                ' through Verifica_ErrorProvider then sees the mark until a valid month clears it.
                Provider_Erro(frm_Principal.ErrorProvider, ed_DtCompetencia, "Mês de Competência Inválido.")
                e.Cancel = True
            Else
                Provider_Erro(frm_Principal.ErrorProvider, ed_DtCompetencia, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Conta_Gerencial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Conta_Gerencial.GotFocus
        ComFocus(txt_Conta_Gerencial, "Código da Conta Gerencial.", 1)
    End Sub

    Private Sub txt_Conta_Gerencial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Conta_Gerencial.KeyDown
        Try
            ' Cd_Campo_Pesq is compared with the key code, so only that key opens the search. The
            ' KeyEventArgs goes through as the click's EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Conta_Gerencial_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Conta_Gerencial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Conta_Gerencial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Conta_Gerencial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Conta_Gerencial.LostFocus
        SemFocus(txt_Conta_Gerencial, 1)
    End Sub

    Private Sub txt_Conta_Gerencial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Conta_Gerencial.Validating
        Try
            ' When the text equals txt_DescCampo, validation stops here, leaving the label and any
            ' error mark as they were.
            If txt_Conta_Gerencial.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Conta_Gerencial.Text) Then
                ' CLng rounds a numeric text that has decimals before the lookup, so the account
                ' code searched is always whole.
                Dim Ds_Conta As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "DS_CONTA_GERENCIAL", "DBO.SEL_CONTABIL_PLANO_CONTAS_GERENCIAL", "CD_CONTA_GERENCIAL = " & CLng(txt_Conta_Gerencial.Text))
                ' Only an empty returned description counts as not found. The field is marked and
                ' focus stays until the code is fixed or cleared.
                If Ds_Conta = "" Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Gerencial, "Nenhuma Conta Gerencial com este Código.")
                    e.Cancel = True
                Else
                    lbl_Conta_Gerencial.Text = Ds_Conta
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Gerencial, "")
                End If
            Else
                ' Non-numeric text, including an empty field, clears the description and the mark.
                ' The account is optional, and Gravar stores NULL for it in that case.
                lbl_Conta_Gerencial.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Conta_Gerencial, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtPagamento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtPagamento.GotFocus
        ComFocus(txt_DtPagamento, "Data de Pagamento.", 0)
    End Sub

    Private Sub txt_DtPagamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtPagamento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtPagamento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtPagamento.LostFocus
        SemFocus(txt_DtPagamento, 1)
    End Sub

    ''' <summary>
    ''' An empty date is accepted. An invalid one keeps the focus in the field.
    ''' </summary>
    Private Sub txt_DtPagamento_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtPagamento.Validating
        Try
            If Trim(txt_DtPagamento.Text) <> "" Then
                ' Unlike the launch date, a valid payment date does not update any other field. It
                ' is only reformatted by Format_Data and unmarked.
                If Not Format_Data(txt_DtPagamento, txt_DtPagamento.Text) Then
                    e.Cancel = True
                Else
                    ' Clearing the mark here matters because Gravar refuses to save while any
                    ' field on the provider still holds an error.
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtPagamento, "")
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

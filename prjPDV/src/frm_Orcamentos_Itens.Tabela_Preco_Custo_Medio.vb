' Fills a quote item's price fields from the customer's price table and, separately, rewrites
' every saved item's unit price with the material's average cost. Get_Tabela_Preco reads the
' customer, payment-form and portfolio codes from frm_Orcamentos and finds the customer's price
' table. It then tries up to four item queries, from most to least specific, and stops at the
' first that returns rows. Atualizar_Valor_Unitario_Com_Base_Custo_Medio runs Gravar(0), updates
' each TBL_ORCAMENTOS_ITENS row directly through CnBanco, then reloads the form. Both methods show
' progress in a status strip and send exceptions to Procedures.Trata_Erros.
Imports ADODB

Partial Public Class frm_Orcamentos_Itens
    Inherits Form

#Region "Declaração de Variáveis"

#End Region

#Region "Declaração de Procedimentos"

    ''' <summary>
    ''' Returns without changing anything unless both the product and customer codes are numeric.
    ''' When a matching row has a VL_UNITARIO above zero, it sets the table label,
    ''' Cod_Tabela_Preco_Validar, unit price and discount percent, and may also set the discount
    ''' value and Pr_Comissao_Item. A matching row whose price is zero or less leaves the fields as
    ''' they were and still ends the fallback chain.
    ''' </summary>
    Private Sub Get_Tabela_Preco()
        Try
            Dim Rst As Recordset
            Dim Sql As String
            Dim Codigo_Tabela_Preco As Long
            Dim Forma_Pagamento As String
            Dim Carteira As String
            If Not IsNumeric(txt_Produto.Text) Then
                Exit Sub
            End If
            If Not IsNumeric(frm_Orcamentos.txt_Cliente.Text) Then
                Exit Sub
            End If
            ' A non-numeric payment form or portfolio becomes the literal NULL. Under standard SQL
            ' null comparison, "= NULL" matches no row, so those lookups come back empty and fall
            ' through to the next, less specific query.
            Forma_Pagamento = If(IsNumeric(frm_Orcamentos.txt_FrPagto.Text), frm_Orcamentos.txt_FrPagto.Text, "NULL")
            Carteira = If(IsNumeric(frm_Orcamentos.txt_Carteira.Text), frm_Orcamentos.txt_Carteira.Text, "NULL")
            st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Cliente."
            ' DoEvents lets the status text repaint before the blocking query runs.
            Application.DoEvents()
            Rst = New Recordset
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            ' The customer code passed the IsNumeric check above, so it is appended as a bare
            ' number.
            Sql = "SELECT CD_TABELA_PRECO FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & frm_Orcamentos.txt_Cliente.Text
            Procedures.Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, Rst, Sql)
            Sql = String.Empty
            ' The filial/empresa view is queried only when the entity row exists but its
            ' CD_TABELA_PRECO is not numeric, for example NULL. If the entity has no row, the
            ' empty recordset reaches the check below and nothing is filled.
            If Rst.RecordCount > 0 Then
                If Not IsNumeric(Rst.Fields("CD_TABELA_PRECO").Value) Then
                    Rst.Close()
                    Sql = "SELECT CD_TABELA_PRECO FROM DBO.SEL_ENTIDADES_TABELA_PRECOS WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " AND CD_ENTIDADE = " & frm_Orcamentos.txt_Cliente.Text
                    Procedures.Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, Rst, Sql)
                    Sql = String.Empty
                End If
            End If
            ' Rst now holds either the entity row or the view result, whichever was queried last.
            If Rst.RecordCount > 0 Then
                If IsNumeric(Rst.Fields("CD_TABELA_PRECO").Value) Then
                    Codigo_Tabela_Preco = Rst.Fields("CD_TABELA_PRECO").Value
                    st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Forma Pagamento."
                    Application.DoEvents()
                    Rst.Close()
                    ' The first attempt needs both the payment form and the portfolio. For
                    ' example, with Forma_Pagamento 3 and Carteira NULL the clause becomes
                    ' "CD_FORMA_PAGAMENTO = 3 AND CD_CARTEIRA = NULL", which returns nothing, so
                    ' the search moves on to the payment-form-only query.
                    Sql = "SELECT CD_MOEDA, VL_UNITARIO, VL_MINIMO, PR_COMISSAO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = " & Codigo_Tabela_Preco & " AND CD_MATERIAL = " & txt_Produto.Text & " AND (CD_FORMA_PAGAMENTO = " & Forma_Pagamento & " AND CD_CARTEIRA = " & Carteira & ")"
                    Procedures.Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, Rst, Sql)
                    Sql = String.Empty
                    If Rst.RecordCount > 0 Then
                        If CDbl(Rst.Fields("VL_UNITARIO").Value) > 0 Then
                            lbl_Tabela_Preco.Text = Codigo_Tabela_Preco
                            Cod_Tabela_Preco_Validar = Codigo_Tabela_Preco
                            txt_VlUnitario.Text = Rst.Fields("VL_UNITARIO").Value
                            txt_PrDesconto.Text = Rst.Fields("PR_DESCONTO").Value
                            If IsNumeric(Rst.Fields("CD_MOEDA").Value) Then
                                ' Called after txt_VlUnitario receives the table price. The
                                ' discount value below uses txt_VlUnitario as it stands after this
                                ' call.
                                Get_Cotacao_Moeda_Tabela_Preco(Rst.Fields("CD_MOEDA").Value, frm_Orcamentos.txt_DtEmissao.Text, txt_VlUnitario.Text)
                            End If
                            ' Relies on implicit conversion of the text boxes. Example: unit 50,
                            ' quantity 4 and discount 10 give 50 * 4 * 0.10 = 20. A zero discount
                            ' leaves txt_VlDesconto unchanged rather than clearing it.
                            If txt_PrDesconto.Text > 0 Then
                                txt_VlDesconto.Text = txt_VlUnitario.Text * txt_NrQuantidade.Text * (txt_PrDesconto.Text / 100)
                            End If
                            ' Pr_Comissao_Item is replaced only when the flag is set and the table
                            ' commission is positive; otherwise it keeps its earlier value.
                            If X_Validar_Comissao_Tabela_Preco Then
                                If CDbl(Rst.Fields("PR_COMISSAO").Value) > 0 Then
                                    Pr_Comissao_Item = Rst.Fields("PR_COMISSAO").Value
                                End If
                            End If
                        End If
                    Else
                        ' Second attempt: matches the payment form and requires a table row with
                        ' no portfolio.
                        st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Forma Pagamento."
                        Application.DoEvents()
                        Rst.Close()
                        Sql = "SELECT CD_MOEDA, VL_UNITARIO, VL_MINIMO, PR_COMISSAO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = " & Codigo_Tabela_Preco & " AND CD_MATERIAL = " & txt_Produto.Text & " AND (CD_FORMA_PAGAMENTO = " & Forma_Pagamento & " AND CD_CARTEIRA IS NULL)"
                        Procedures.Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, Rst, Sql)
                        Sql = String.Empty
                        If Rst.RecordCount > 0 Then
                            If CDbl(Rst.Fields("VL_UNITARIO").Value) > 0 Then
                                lbl_Tabela_Preco.Text = Codigo_Tabela_Preco
                                Cod_Tabela_Preco_Validar = Codigo_Tabela_Preco
                                txt_VlUnitario.Text = Rst.Fields("VL_UNITARIO").Value
                                txt_PrDesconto.Text = Rst.Fields("PR_DESCONTO").Value
                                If IsNumeric(Rst.Fields("CD_MOEDA").Value) Then
                                    Get_Cotacao_Moeda_Tabela_Preco(Rst.Fields("CD_MOEDA").Value, frm_Orcamentos.txt_DtEmissao.Text, txt_VlUnitario.Text)
                                End If
                                If txt_PrDesconto.Text > 0 Then
                                    txt_VlDesconto.Text = txt_VlUnitario.Text * txt_NrQuantidade.Text * (txt_PrDesconto.Text / 100)
                                End If
                                If X_Validar_Comissao_Tabela_Preco Then
                                    If CDbl(Rst.Fields("PR_COMISSAO").Value) > 0 Then
                                        Pr_Comissao_Item = Rst.Fields("PR_COMISSAO").Value
                                    End If
                                End If
                            End If
                        Else
                            ' Third attempt: matches the portfolio and requires a table row with
                            ' no payment form.
                            st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Forma Pagamento."
                            Application.DoEvents()
                            Rst.Close()
                            Sql = "SELECT CD_MOEDA, VL_UNITARIO, VL_MINIMO, PR_COMISSAO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = " & Codigo_Tabela_Preco & " AND CD_MATERIAL = " & txt_Produto.Text & " AND (CD_FORMA_PAGAMENTO IS NULL AND CD_CARTEIRA = " & Carteira & ")"
                            Procedures.Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, Rst, Sql)
                            Sql = String.Empty
                            If Rst.RecordCount > 0 Then
                                If CDbl(Rst.Fields("VL_UNITARIO").Value) > 0 Then
                                    lbl_Tabela_Preco.Text = Codigo_Tabela_Preco
                                    Cod_Tabela_Preco_Validar = Codigo_Tabela_Preco
                                    txt_VlUnitario.Text = Rst.Fields("VL_UNITARIO").Value
                                    txt_PrDesconto.Text = Rst.Fields("PR_DESCONTO").Value
                                    If IsNumeric(Rst.Fields("CD_MOEDA").Value) Then
                                        Get_Cotacao_Moeda_Tabela_Preco(Rst.Fields("CD_MOEDA").Value, frm_Orcamentos.txt_DtEmissao.Text, txt_VlUnitario.Text)
                                    End If
                                    If txt_PrDesconto.Text > 0 Then
                                        txt_VlDesconto.Text = txt_VlUnitario.Text * txt_NrQuantidade.Text * (txt_PrDesconto.Text / 100)
                                    End If
                                    If X_Validar_Comissao_Tabela_Preco Then
                                        If CDbl(Rst.Fields("PR_COMISSAO").Value) > 0 Then
                                            Pr_Comissao_Item = Rst.Fields("PR_COMISSAO").Value
                                        End If
                                    End If
                                End If
                            Else
                                ' Last attempt: the generic row for the material, with neither
                                ' payment form nor portfolio.
                                st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Produto."
                                Application.DoEvents()
                                Rst.Close()
                                Sql = "SELECT CD_MOEDA, VL_UNITARIO, VL_MINIMO, PR_COMISSAO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE CD_TABELA_PRECO = " & Codigo_Tabela_Preco & " AND CD_MATERIAL = " & txt_Produto.Text & " AND CD_FORMA_PAGAMENTO IS NULL AND CD_CARTEIRA IS NULL"
                                Procedures.Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, Rst, Sql)
                                Sql = String.Empty
                                If Rst.RecordCount > 0 Then
                                    If CDbl(Rst.Fields("VL_UNITARIO").Value) > 0 Then
                                        lbl_Tabela_Preco.Text = Codigo_Tabela_Preco
                                        Cod_Tabela_Preco_Validar = Codigo_Tabela_Preco
                                        txt_VlUnitario.Text = Rst.Fields("VL_UNITARIO").Value
                                        txt_PrDesconto.Text = Rst.Fields("PR_DESCONTO").Value
                                        If IsNumeric(Rst.Fields("CD_MOEDA").Value) Then
                                            Get_Cotacao_Moeda_Tabela_Preco(Rst.Fields("CD_MOEDA").Value, frm_Orcamentos.txt_DtEmissao.Text, txt_VlUnitario.Text)
                                        End If
                                        If txt_PrDesconto.Text > 0 Then
                                            txt_VlDesconto.Text = txt_VlUnitario.Text * txt_NrQuantidade.Text * (txt_PrDesconto.Text / 100)
                                        End If
                                        If X_Validar_Comissao_Tabela_Preco Then
                                            If CDbl(Rst.Fields("PR_COMISSAO").Value) > 0 Then
                                                Pr_Comissao_Item = Rst.Fields("PR_COMISSAO").Value
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Closes whichever recordset the last executed query left open. Formata_Campos runs
            ' whether or not a price was found.
            Rst.Close()
            Rst = Nothing
            Formata_Campos()
            st_Status.Text = "Pronto."
        Catch Ex As Exception
            ' Since the "Pronto." line is skipped on error, the status strip keeps the last
            ' "Aguarde..." message.
            Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets each item of the saved quote to the material's average cost for the quote's filial,
    ''' then recomputes each item total in the database.
    ''' </summary>
    Private Sub Atualizar_Valor_Unitario_Com_Base_Custo_Medio()
        Dim Rst As Recordset = Nothing
        Try
            Dim Sql As String
            frm_Principal.st_Status.Text = "Aguarde... Verificando dados do documento atual."
            Application.DoEvents()
            ' Three guards stop the update: an empty grid, a quote with status 2 (reported as
            ' invoiced), and a total that is not positive.
            If dgv_Detalhamento.RowCount <= 0 Then
                Exit Sub
            End If
            If frm_Orcamentos.ed_Status.Text = 2 Then
                MsgBox("Atenção!. O Documento Atual já se Encontra Faturado.", MsgBoxStyle.Information, My.Application.Info.Title)
                Exit Sub
            End If
            If ed_VlTotal.Text <= 0 Then
                MsgBox("Documento sem Valor.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If
            ' Gravar(0) runs before any update. If it leaves errors on
            ' frm_Principal.ErrorProvider, focus moves to the error and no item is touched.
            Gravar(0)
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If
            ' The quote code is appended unquoted into every SQL statement below, so it must be
            ' numeric.
            If Not IsNumeric(ed_Orcamento.Text) Then
                Exit Sub
            End If
            frm_Principal.st_Status.Text = "Aguarde... Atualizando Itens da Nota Atual."
            Application.DoEvents()
            Rst = New Recordset
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            ' Each item is located by quote, item and material codes, and those same three values
            ' form the WHERE clause of both UPDATEs.
            Sql = "SELECT CD_ORCAMENTO, CD_ITEM, CD_MATERIAL FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & ed_Orcamento.Text
            Procedures.Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Name, Rst, Sql)
            Sql = String.Empty
            If Rst.RecordCount > 0 Then
                Do While Not Rst.EOF
                    ' The comma-to-dot replace turns a comma-decimal cost into a SQL numeric
                    ' literal, for example "12,5" becomes "12.5".
                    CnBanco.Execute("UPDATE TBL_ORCAMENTOS_ITENS SET VL_UNITARIO = " & Replace(Busca_CustoMedio(Rst.Fields("CD_MATERIAL").Value, frm_Orcamentos.ed_Filial.Text), ",", ".") & " WHERE CD_ORCAMENTO = " & Rst.Fields("CD_ORCAMENTO").Value & " AND CD_ITEM =" & Rst.Fields("CD_ITEM").Value & " AND CD_MATERIAL = " & Rst.Fields("CD_MATERIAL").Value)
                    ' This must follow the first UPDATE because it reads the new VL_UNITARIO.
                    ' Example: 12.5 * 4 sets VL_TOTAL to 50.
                    CnBanco.Execute("UPDATE TBL_ORCAMENTOS_ITENS SET VL_TOTAL = VL_UNITARIO * NR_QUANTIDADE WHERE CD_ORCAMENTO = " & Rst.Fields("CD_ORCAMENTO").Value & " AND CD_ITEM =" & Rst.Fields("CD_ITEM").Value & " AND CD_MATERIAL = " & Rst.Fields("CD_MATERIAL").Value)
                    ' Called once per item, after both updates, with the quote and item codes.
                    Atualiza_Registro_D4(ed_Orcamento.Text, Rst.Fields("CD_ITEM").Value, "ORCAMENTO_ITEM", True, 1)
                    Rst.MoveNext()
                Loop
                ' Runs once after the loop, covering every item row of the quote, and only when
                ' the quote had items.
                GravarMD5($"CD_ORCAMENTO = {ed_Orcamento.Text}", "TBL_ORCAMENTOS_ITENS", "")
            End If
            Rst.Close()
            Rst = Nothing
            ' Sets the code that Localizar uses to reload the form: the item code when one is
            ' present, otherwise 1.
            If IsNumeric(ed_Item.Text) Then
                Codigo_Pesquisado = ed_Item.Text
            Else
                Codigo_Pesquisado = 1
            End If
            Localizar()
            ' Totals are loaded after Localizar has reloaded the form from the updated rows.
            Carrega_Totais_Itens()
        Catch Ex As Exception
            Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        Finally
            ' Closes Rst only when an exception left it open mid-query or mid-loop. On the normal
            ' path Rst is already Nothing, so this is skipped.
            If Rst IsNot Nothing AndAlso Rst.State = ObjectStateEnum.adStateOpen Then
                Rst.Close()
            End If
        End Try
    End Sub

#End Region

End Class

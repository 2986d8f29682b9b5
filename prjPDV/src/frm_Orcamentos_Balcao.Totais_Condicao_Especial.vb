' Two routines of the counter quote form. Carrega_Totais_NF sums the rows of one quote in
' TBL_ORCAMENTOS and writes the totals into the form's total fields. Get_Condicao_Especial looks
' up the customer's special condition for the current item's product and applies the first match
' to the item's price and discount fields, trying the specific material first, then its subgroup,
' then a condition for all products. Both routines post progress to frm_Principal.st_Status and
' call DoEvents so the message is drawn before the queries block the UI. Get_Condicao_Especial
' also sets the form-level X_Produto_Condicao_Especial and Vl_Unitario_Condicao_Especial, which
' callers can read afterwards.
Imports ADODB

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

#Region "Variáveis"

    ' Condições Especiais do Cliente

#End Region

#Region "Rotinas"

    ''' <summary>
    ''' Rotina responsável por carregar os totais da tela. Infomações existentes no banco de dados.
    ''' </summary>
    Private Sub Carrega_Totais_NF()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais do Orçamento."
            System.Windows.Forms.Application.DoEvents()

            Call Loading_Inicia()


            ' Carrega Tabela de Itens
            ' ===========================
            Dim X_SQL As String

            ' TbTotais is a form-level recordset, so it is closed if still open (State 1) before
            ' it is reopened with the new query.
            If TbTotais.State = 1 Then TbTotais.Close()


            ' SUM over no rows gives NULL, and ISNULL turns it into 0, so the query always returns
            ' one row and the field reads below never meet nulls. lbl_Cod.Text goes into the WHERE
            ' clause unquoted, so it must hold a numeric quote code.
            X_SQL = "SELECT ISNULL(SUM(NR_ITENS),0) AS NR_ITENS, ISNULL(SUM(VL_ICMS_SUBST),0) AS VL_ICMS_SUBST," &
                " ISNULL(SUM(VL_DESCONTO_ITENS),0) AS VL_DESCONTO_ITENS, ISNULL(SUM(VL_ACRESCIMO_ITENS),0) AS VL_ACRESCIMO_ITENS ," &
                "ISNULL(SUM(VL_FRETE),0) AS VL_FRETE, ISNULL(SUM(VL_OUTRAS),0) AS VL_OUTRAS, ISNULL(SUM(VL_DESCONTO_ITENS),0) AS VL_DESCONTO_ITENS," &
                " ISNULL(SUM(VL_DESCONTO),0) AS VL_DESCONTO," &
                " ISNULL(SUM(VL_MATERIAIS),0) AS VL_MATERIAIS, ISNULL(SUM(VL_SERVICOS),0) AS VL_SERVICOS," &
                " ISNULL(SUM(VL_ICMS),0) AS VL_ICMS, ISNULL(SUM(VL_IPI),0) AS VL_IPI," &
                " ISNULL(SUM(VL_TOTAL),0) AS VL_TOTAL, ISNULL(SUM(NR_PESO_BRUTO),0) AS NR_PESO_BRUTO," &
                " ISNULL(SUM(NR_PESO_LIQUIDO),0) AS NR_PESO_LIQUIDO, ISNULL(SUM(NR_QUANTIDADE),0) AS NR_QUANTIDADE," &
                " ISNULL(SUM(VL_DESCONTO_SERVICOS),0) AS VL_DESCONTO_SERVICOS FROM DBO.TBL_ORCAMENTOS" &
                " WHERE (CD_ORCAMENTO = " & lbl_Cod.Text & ")"


            ' The current method name and the form name are passed along with the recordset and
            ' SQL to Abrir_RecordSet.
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbTotais, X_SQL)


            X_SQL = String.Empty

            With TbTotais

                ' The query is run again on the open recordset before any field is read.
                .Requery()


                ' The item discount is kept as a number in the form-level Vl_Desconto_Itens, apart
                ' from the text shown on screen.
                Vl_Desconto_Itens = CDbl(.Fields("VL_DESCONTO_ITENS").Value)

                ed_VlProdutos.Text = .Fields("VL_MATERIAIS").Value
                ' The quote's total holds its discounts already (SP_TOTAL_ORCAMENTOS), as the quote
                ' window and the quote list read it.
                ed_VlTotalNF.Text = CDbl(.Fields("VL_TOTAL").Value)
                ed_VlIPI.Text = .Fields("VL_IPI").Value

                ed_AcrescimoTotalItens.Text = .Fields("VL_ACRESCIMO_ITENS").Value

                ed_NrItens.Text = .Fields("NR_ITENS").Value

                ' Both values are converted with CDbl before they are added, so the result is a
                ' sum and not joined strings; for example, 10.50 of item discount and 4.50 of
                ' service discount show 15.
                ed_VlTotal_Desconto.Text = CDbl(.Fields("VL_DESCONTO_ITENS").Value) + CDbl(.Fields("VL_DESCONTO_SERVICOS").Value)

                ed_VlServicos.Text = .Fields("VL_SERVICOS").Value
                ed_VlICMS_Subst.Text = .Fields("VL_ICMS_SUBST").Value
                txt_NrPeso_Bruto.Text = .Fields("NR_PESO_BRUTO").Value
                txt_NrPeso_Liquido.Text = .Fields("NR_PESO_LIQUIDO").Value
                txt_NrVolumes.Text = .Fields("NR_QUANTIDADE").Value

            End With


            ' Formata_Campos runs only after every total field has been written.
            Call Formata_Campos()
            Call Loading_Fim()


        Catch ex As Exception

            ' The error text joins the exception message with the method name, so the log shows
            ' which routine failed.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub


    ''' <summary>
    ''' With X_Somente_Pesquisar set to True, the routine only sets the two form-level flags and
    ''' leaves the item fields as they are.
    ''' </summary>
    Private Sub Get_Condicao_Especial(Optional X_Somente_Pesquisar As Boolean = False)

        Dim TbCondicao As ADODB.Recordset = Nothing

        Try

            ' Both outputs are reset first, so any early exit below means that no special
            ' condition applies.
            X_Produto_Condicao_Especial = False
            Vl_Unitario_Condicao_Especial = 0

            ' Product, payment form and customer are placed unquoted in the SQL, so the lookup
            ' stops at once unless all three are numeric.
            If Not IsNumeric(txt_Produto.Text) Then Exit Sub
            If Not IsNumeric(txt_FrPagto.Text) Then Exit Sub
            If Not IsNumeric(txt_Cliente.Text) Then Exit Sub

            ' Carrega Condição Especial do Produto
            ' ==========================================
            Dim vFormaPagamento As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Condições Especiais - Fr. Pagto Geral."
            System.Windows.Forms.Application.DoEvents()
            ' (1) Verifica se o Cliente Possui Fr. Pagto Geral para qualquer Produto ou SubGrupo
            vFormaPagamento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_FORMA_PAGAMENTO", "SEL_ENTIDADES_CONDICOES_ESPECIAIS",
                                                 "CD_ENTIDADE = " & txt_Cliente.Text & " AND X_GERAL_CONDICAO_ESPECIAL = 1", "", "", False)
            ' -----------------------------------------------------------------------------
            If Not IsNumeric(vFormaPagamento) Then


                frm_Principal.st_Status.Text = "Aguarde... Pesquisando se Cliente Possui Condições Especiais."
                System.Windows.Forms.Application.DoEvents()
                ' (2) Verifica se o Cliente Possui Condições Especiais Cadastrada
                vFormaPagamento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_FORMA_PAGAMENTO", "TBL_ENTIDADES_CONDICOES_ESPECIAIS",
                                                     "(CD_ENTIDADE = " & txt_Cliente.Text & ") AND (CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text & ")", "", "", False)
                ' -----------------------------------------------------------------------------
            End If
            ' When neither lookup finds a numeric payment form, the routine ends without touching
            ' any item field.
            If Not IsNumeric(vFormaPagamento) Then Exit Sub


            frm_Principal.st_Status.Text = "Aguarde... Condições Especiais Produto."
            System.Windows.Forms.Application.DoEvents()

            TbCondicao = New ADODB.Recordset
            Dim vSQL As String = ""

            With TbCondicao
                .ActiveConnection = CnBanco
                ' A client-side cursor lets RecordCount give the real number of rows that the
                ' checks below rely on.
                .CursorLocation = CursorLocationEnum.adUseClient


                ' (1) Verifico Primeiro Se Existe Condição para o material ESPECÍFICO Cadastrado no "SubGrupo de Materiais"
                vSQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS" &
                    " WHERE (CD_ENTIDADE = " & txt_Cliente.Text & ") AND (CD_FORMA_PAGAMENTO = " & vFormaPagamento & ")" &
                    " AND (CD_MATERIAL = " & txt_Produto.Text & ")"

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbCondicao, vSQL)

                vSQL = String.Empty


                ' SE Encontrou um produto Igual
                If .RecordCount > 0 Then

                    If Not X_Somente_Pesquisar Then

                        ' VL_VENDA replaces the unit price only when it is positive. A zero price
                        ' keeps the typed price and applies only the percentage.
                        If CDbl(.Fields("VL_VENDA").Value) > 0 Then txt_VlUnitario.Text = .Fields("VL_VENDA").Value
                        txt_PrDesconto_Item.Text = .Fields("PR_DESCONTO").Value

                        ' The discount is worked out from the unit price after any replacement.
                        ' For example, a price of 20, a quantity of 3 and a 5% discount give 3.
                        txt_VlDesconto_Item.Text = CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * CDbl(.Fields("PR_DESCONTO").Value) / 100
                        lbl_Desconto_especial.Text = .Fields("PR_DESCONTO").Value

                    End If

                    X_Produto_Condicao_Especial = True
                    ' The special unit price is stored even when it is zero.
                    Vl_Unitario_Condicao_Especial = .Fields("VL_VENDA").Value

                Else


                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando SubGrupo - Condições Especiais."
                    System.Windows.Forms.Application.DoEvents()
                    ' (2) Verifico se o produto está em algum SubGrupo
                    Dim vSubGrupo As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)

                    ' A product without a subgroup skips the subgroup query and goes on to the
                    ' all-products condition in step 3.
                    If IsNumeric(vSubGrupo) Then

                        ' The recordset is closed before it is reused for the subgroup query.
                        If .State = 1 Then .Close()

                        ' (2.1) Este material está ligado a algum SubGrupo? SE SIM --> Verifico se este SubGrupo possuem alguma condição Especial para o Cliente
                        vSQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS" &
                            " WHERE (CD_ENTIDADE = " & txt_Cliente.Text & ") AND (CD_FORMA_PAGAMENTO = " & vFormaPagamento & ")" &
                            " AND (CD_SUBGRUPO = " & vSubGrupo & ")"

                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbCondicao, vSQL)

                        vSQL = String.Empty

                    End If

                        ' The recordset holds subgroup rows only when a subgroup exists.
                        ' Otherwise, or when the subgroup has no row, control goes to the
                        ' all-products condition.
                        If IsNumeric(vSubGrupo) AndAlso .RecordCount > 0 Then


                            If Not X_Somente_Pesquisar Then

                                If CDbl(.Fields("VL_VENDA").Value) > 0 Then txt_VlUnitario.Text = .Fields("VL_VENDA").Value
                                txt_PrDesconto_Item.Text = .Fields("PR_DESCONTO").Value

                                txt_VlDesconto_Item.Text = CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * CDbl(.Fields("PR_DESCONTO").Value) / 100
                                lbl_Desconto_especial.Text = .Fields("PR_DESCONTO").Value

                            End If

                            X_Produto_Condicao_Especial = True
                            Vl_Unitario_Condicao_Especial = .Fields("VL_VENDA").Value

                        Else

                            ' Se não Encontrar nenhum SubGrupo com Desconto
                            ' Verifico se existe alguma condição especial para todos os produtos sem nem um SubGrupo Cadastrado para o Cliente

                            If .State = 1 Then .Close()


                            ' (3) Verifica se existem condições especiais cadastradas para SubGrupo em Geral
                            vSQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS" &
                            " WHERE (CD_ENTIDADE = " & txt_Cliente.Text & ") AND (CD_FORMA_PAGAMENTO = " & vFormaPagamento & ")" &
                            " AND (CD_SUBGRUPO IS NULL AND CD_MATERIAL IS NULL)"

                            ' This query matches only rows where both subgroup and material are
                            ' null, so it finds conditions that apply to every product of the
                            ' customer under that payment form.
                            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbCondicao, vSQL)


                            ' If no all-products row exists, the flags stay reset and the item
                            ' fields are left unchanged.
                            If .RecordCount > 0 Then

                                If Not X_Somente_Pesquisar Then

                                    If CDbl(.Fields("VL_VENDA").Value) > 0 Then txt_VlUnitario.Text = .Fields("VL_VENDA").Value
                                    txt_PrDesconto_Item.Text = .Fields("PR_DESCONTO").Value

                                    txt_VlDesconto_Item.Text = CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * CDbl(.Fields("PR_DESCONTO").Value) / 100
                                    lbl_Desconto_especial.Text = .Fields("PR_DESCONTO").Value

                                End If


                                X_Produto_Condicao_Especial = True
                                Vl_Unitario_Condicao_Especial = .Fields("VL_VENDA").Value

                            End If

                        End If

                End If

                ' The recordset is closed and released on the normal path. The Catch block does
                ' the same when an error occurs.
                .Close()

                TbCondicao = Nothing

            End With


            ' The fields are formatted again after the price and discount text may have been
            ' replaced.
            Formata_Campos()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            ' If the error happened while the recordset was open, it is closed before the error is
            ' reported.
            If TbCondicao IsNot Nothing AndAlso TbCondicao.State = 1 Then TbCondicao.Close()

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

#End Region

End Class

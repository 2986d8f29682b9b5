' Validates the product code typed into txt_Produto on the quote-item form and fills the rest of
' the item from it. A numeric entry is looked up in DBO.SEL_MATERIAIS by material code, barcode or
' identification code, limited to active, non-service materials allowed for the current branch. A
' hit loads description, unit, prices, taxes, stock and history grids. A miss flags the field and
' cancels validation. Any other entry opens a material search form instead. Both paths end in a
' shared tail that scales the quantity by the weight index and rebuilds the discount value from
' the discount percentage.
Imports ADODB
Imports System.ComponentModel
Imports prj_PDV.Procedures

Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form

    Private Sub txt_Produto_Validating(sender As Object, e As CancelEventArgs) Handles txt_Produto.Validating
        Dim Rst_Produto As Recordset = Nothing
        Try
            ' An empty code only raises the error message and clears the description; e.Cancel is
            ' not set, so focus can still leave the field.
            If txt_Produto.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Material é Obrigatório.")
                lbl_Produto.Text = ""

            ElseIf txt_Produto.Text = Variaveis.txt_DescCampo Then
            Else

                ' Price-table fields are reset only when the text is neither empty nor equal to
                ' Variaveis.txt_DescCampo, so a previous item's table is never reused.
                lbl_Tabela_Preco.Text = ""
                lbl_Tabela_Preco_Nome.Text = ""
                Cod_Tabela_Preco_Validar = ""

                ' A numeric entry is queried directly; anything else goes to the search form in
                ' the outer Else.
                If IsNumeric(txt_Produto.Text) = True Then

                    Loading_Inicia()

                    '-----------------------------------------------------------------
                    'Ira procurar pelo cod do produto na tbl_Materiais
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Material."
                    ' DoEvents lets the status text repaint before the query blocks the UI thread.
                    System.Windows.Forms.Application.DoEvents()
                    '-----------------------------------------------------------------

                    Rst_Produto = New Recordset
                    With Rst_Produto
                        .ActiveConnection = CnBanco
                        ' A client-side cursor makes ADO return a real RecordCount rather than -1,
                        ' which the RecordCount = 0 checks below depend on.
                        .CursorLocation = CursorLocationEnum.adUseClient

                        Dim Mv_Sql As String
                        ' The branch filter accepts NULL, an exact match, or the branch inside a
                        ' semicolon-separated list. For Codigo_Filial 3, the values "3", "1;3;5",
                        ' "1;3" and "3;7" all match, while "13;5" does not, because every pattern
                        ' requires a semicolon next to the branch code.
                        Mv_Sql = "SELECT CD_MATERIAL, DS_MATERIAL, DS_MATERIAL_NF, NR_INDICE_CALCULO_QUANTIDADE_PESO, NR_PERCENTUAL_COMISSAO, CD_IDENTIFICACAO, " & _
                                 "DS_ABREVIATURA, DS_OBS, DS_OBSNF, X_LEMBRETE_VENDA_OBS, AL_IPI, VL_MINIMO_VENDA, VL_VENDA, VL_VENDA_DOIS, X_CALCULA_METRO_QUADRADO, X_CALCULA_METRO_CUBICO, NR_LARGURA_MINIMA, NR_ALTURA_MINIMA, NR_METRO_QUADRADO_MINIMO " & _
                                 "FROM DBO.SEL_MATERIAIS " & _
                                 "WHERE (X_SERVICO = 0) AND " & _
                                 "(CD_MATERIAL = " & txt_Produto.Text & " OR CD_CODBARRA = '" & txt_Produto.Text & "' OR CD_IDENTIFICACAO = '" & txt_Produto.Text & "' OR CD_IDENTIFICACAO = '" & txt_Produto.Text & "') AND " & _
                                 "(X_ATIVO = 1) AND " & _
                                 "(CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"
                        Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Produto, Mv_Sql)

                        Mv_Sql = ""

                        ' The second query runs only when linked identification lookup is enabled
                        ' and the first query returned no rows.
                        If _
                            X_Pesquisa_Cod_Identificacao_Vinculado AndAlso
                            .RecordCount = 0 Then

                            ' State 1 is adStateOpen; the recordset must be closed before
                            ' Abrir_RecordSet can reopen it with the new SQL.
                            If .State = 1 Then
                                .Close()
                            End If

                            ' This is the same query as above, except that the text returned by
                            ' Get_Materiais_Codigo_Identificacao is appended inside the
                            ' parenthesized OR group of code conditions.
                            Mv_Sql = "SELECT CD_MATERIAL, DS_MATERIAL, DS_MATERIAL_NF, NR_INDICE_CALCULO_QUANTIDADE_PESO, NR_PERCENTUAL_COMISSAO, CD_IDENTIFICACAO, " &
                                 "DS_ABREVIATURA, DS_OBS, DS_OBSNF, X_LEMBRETE_VENDA_OBS, AL_IPI, VL_MINIMO_VENDA, VL_VENDA, VL_VENDA_DOIS, X_CALCULA_METRO_QUADRADO, X_CALCULA_METRO_CUBICO, NR_LARGURA_MINIMA, NR_ALTURA_MINIMA, NR_METRO_QUADRADO_MINIMO " &
                                 "FROM DBO.SEL_MATERIAIS " &
                                 "WHERE (X_SERVICO = 0) AND " &
                                 "(CD_MATERIAL = " & txt_Produto.Text & " OR CD_CODBARRA = '" & txt_Produto.Text & "' OR CD_IDENTIFICACAO = '" & txt_Produto.Text & "' OR CD_IDENTIFICACAO = '" & txt_Produto.Text & "'" & Get_Materiais_Codigo_Identificacao(txt_Produto.Text, False, "") & ") AND " &
                                 "(X_ATIVO = 1) AND " &
                                 "(CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"

                            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Produto, Mv_Sql)
                            Mv_Sql = ""
                        End If

                        ' With no row, e.Cancel keeps focus in the field; the shared tail at the
                        ' end still runs afterwards.
                        If .RecordCount = 0 Then
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Nenhum Produto com este Código.")
                            e.Cancel = True
                        Else

                            ' If the product is not authorized for the client, the recordset is
                            ' released and the method returns early, skipping the shared quantity
                            ' and discount tail.
                            If Not Get_Produto_Autorizado(ed_Cliente.Text, txt_Produto.Text, txt_Produto, Me) Then
                                Rst_Produto.Close()
                                Rst_Produto = Nothing
                                Loading_Fim()
                                Exit Sub
                            End If

                            'Lembrete de produto
                            If !X_LEMBRETE_VENDA_OBS.Value = True Then
                                ' The reminder box is shown only when the flag is set and DS_OBS
                                ' is not NULL.
                                If Not IsDBNull(!DS_OBS.Value) Then
                                    MsgBox(!DS_OBS.Value, vbInformation, My.Application.Info.Title)
                                End If
                            End If

                            ' CDbl throws on a NULL index, which would send control to the Catch
                            ' block.
                            Nr_Indice_Calculo_Peso_Produto = CDbl(!NR_INDICE_CALCULO_QUANTIDADE_PESO.Value)

                            ' Discounts are zeroed before pricing, so a discount from the previous
                            ' item is not carried over.
                            txt_VlDesconto.Text = "0,00"
                            txt_PrDesconto.Text = "0,00"
                            '----------------------------------------------------------------------
                            'Rotina de Entidades especificas
                            If Not Get_Entidade_Especifica(!CD_MATERIAL.Value, frm_Orcamentos.txt_Cliente.Text) Then
                                ' Unlike the authorization failure, a failed entity check also
                                ' clears the typed code and description.
                                txt_Produto.Text = ""
                                lbl_Produto.Text = ""
                                Rst_Produto.Close()
                                Rst_Produto = Nothing
                                Loading_Fim()
                                Exit Sub
                            End If
                            '----------------------------------------------------------------------

                            lbl_Produto.Text = !DS_MATERIAL_NF.Value
                            lbl_Unidade.Text = !DS_ABREVIATURA.Value

                            ' When Get_Valor_Venda_Carteira(1) returns 2, the second sale price is
                            ' the starting price; otherwise VL_VENDA is used.
                            If Get_Valor_Venda_Carteira(1) = 2 Then
                                txt_VlUnitario.Text = !VL_VENDA_DOIS.Value
                            Else
                                txt_VlUnitario.Text = !VL_VENDA.Value
                            End If

                            ' Só considera na pesquisa o Código Real.
                            txt_Produto.Text = !CD_MATERIAL.Value
                            ' From here on, txt_Produto.Text holds CD_MATERIAL, so a scanned
                            ' barcode is replaced by the material code before the price, tax and
                            ' stock lookups below.
                            txt_AliquotaIPI.Text = !AL_IPI.Value

                            ' The item commission is overwritten only by a positive material
                            ' percentage; otherwise the previous value is kept and later passed to
                            ' Get_Comissao_Vendedor_Produto_Servico.
                            If CDbl(!NR_PERCENTUAL_COMISSAO.Value) > 0 Then Pr_Comissao_Item = !NR_PERCENTUAL_COMISSAO.Value

                            Nr_Largura_Minima_Produto = !NR_LARGURA_MINIMA.Value
                            Nr_Altura_Minima_Produto = !NR_ALTURA_MINIMA.Value
                            Nr_Metro_Quadrado_Minimo_Produto = !NR_METRO_QUADRADO_MINIMO.Value

                            X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)

                            ' Acrescentado para calcular a moeda
                            If IsNumeric(frm_Orcamentos.txt_Moeda.Text) Then
                                ' Takes the most recent positive VL_COTACAO for the quote header's
                                ' currency, ordered by DT_COTACAO descending, and only when that
                                ' currency code is numeric.
                                txt_VlUnitario_Moeda.Text = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_COTACAO", "TBL_FINANCEIRO_MOEDAS_COTACAO", "VL_COTACAO > 0 AND CD_MOEDA = " & frm_Orcamentos.txt_Moeda.Text, "TOP 1 VL_COTACAO", " ORDER BY DT_COTACAO DESC ", False)
                            End If

                            ' The price is refined in sequence, with each step receiving the
                            ' current txt_VlUnitario: branch price table, then header price table,
                            ' then average cost, then promotion. A later step can therefore
                            ' replace the result of an earlier one.
                            txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, frm_Orcamentos.txt_FrPagto.Text, frm_Orcamentos.txt_DtEmissao.Text)
                            Get_Tabela_Preco()

                            If IsNumeric(frm_Orcamentos.txt_Tabela_Preco.Text) Then
                                txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, txt_VlUnitario.Text, frm_Orcamentos.txt_Tabela_Preco.Text, frm_Orcamentos.txt_FrPagto.Text, frm_Orcamentos.txt_DtEmissao.Text, frm_Orcamentos.txt_Moeda.Text, frm_Orcamentos.txt_Carteira.Text, frm_Orcamentos.txt_Cliente.Text)
                            End If

                            Get_Condicao_Especial(False)

                            If X_Preco_Venda_Custo_Medio Then
                                ' When selling at average cost is enabled, this replaces whatever
                                ' the price tables produced.
                                txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, frm_Orcamentos.ed_Filial.Text)
                            End If

                            ' The promotion lookup is the last price step before the
                            ' payment-method index calculation.
                            txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Orcamentos.txt_FrPagto.Text, frm_Orcamentos.txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, True, Promocao)

                            Get_Impostos()
                            Get_Aliquota_ICMS()

                            Carrega_Grid_Ultima_Venda(txt_Produto.Text)

                            Carrega_Grid_Ultimos_Orcamentos(ed_Cliente.Text)

                            ' Receives the final unit price together with the payment-method
                            ' index, the calculation method, the quantity and both discount
                            ' fields.
                            Calcula_Venda_Indice_FrPagto(Me,
                                                         txt_VlUnitario.Text,
                                                         Pr_Indice_Forma_Pagamento,
                                                         Nr_Metodo_Calculo_Indice_Forma_Pagamento,
                                                         txt_NrQuantidade.Text,
                                                         txt_VlDesconto.Text,
                                                         txt_PrDesconto.Text)


                            ' The label starts with the minimum sale price; stock figures are
                            ' appended below when available.
                            lbl_Estoque.Text = "Vl. Mínimo Venda: " & Format(CDbl(!VL_MINIMO_VENDA.Value), "#,#### #0.00000")

                            Dim Dt_Estoque As New DataSet
                            Dt_Estoque = Get_Estoque_Produto(txt_Produto.Text, Codigo_Filial, "")

                            ' Both guards keep an empty DataSet from raising an index error.
                            ' Permitted stock is available stock minus pending quotes; for
                            ' example, 120 and 45 give 75, shown with seven decimal places.
                            If Dt_Estoque.Tables.Count > 0 Then
                                If Dt_Estoque.Tables(0).Rows.Count > 0 Then
                                    lbl_Estoque.Text = lbl_Estoque.Text & _
                                        "   Estoque Disponível: " & Dt_Estoque.Tables(0).Rows(0)("NR_ESTOQUE").ToString & _
                                        "   Orçamentos Pendentes: " & Dt_Estoque.Tables(0).Rows(0)("NR_QUANTIDADE_ORCAMENTO").ToString & _
                                        "  Estoque Permitido: " & Format((CDbl(Dt_Estoque.Tables(0).Rows(0)("NR_ESTOQUE").ToString) - CDbl(Dt_Estoque.Tables(0).Rows(0)("NR_QUANTIDADE_ORCAMENTO").ToString)), "#,#######0.0000000")
                                End If
                            End If

                            ' The identification code is added to the observation with a " - "
                            ' separator when text already exists. For example, "Urgente" and "ABC"
                            ' become "Urgente - ABC".
                            If Not IsDBNull(!CD_IDENTIFICACAO.Value) Then
                                If X_Cod_Identificacao_OBS Then
                                    If Trim(txt_OBS.Text) <> "" Then
                                        txt_OBS.Text = Trim(txt_OBS.Text) & " - " & !CD_IDENTIFICACAO.Value
                                    Else
                                        txt_OBS.Text = !CD_IDENTIFICACAO.Value
                                    End If
                                End If
                            End If

                            'Verifica se trará a descrição de campo obs para nota fiscal, ou não.
                            If X_Sugerir_OBS_NF AndAlso Not IsDBNull(!DS_OBSNF.Value) AndAlso
                               Not Trim(!DS_OBSNF.Value) = "" Then

                                ' The invoice observation is concatenated with no separator.
                                txt_OBS.Text = txt_OBS.Text & !DS_OBSNF.Value

                            End If

                            'Verifica se existe Percentual de Comissão para o Material, e se pega a deste, ou a do vendedor
                            Pr_Comissao_Item = Get_Comissao_Vendedor_Produto_Servico(frm_Orcamentos.txt_Vendedor.Text, Pr_Comissao_Item, False)

                            ' Called with an empty message once the product has loaded
                            ' successfully.
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")

                            Formata_Campos()

                            Get_Carteira_Autorizada_Material(txt_Produto, frm_Orcamentos.txt_Carteira.Text)
                            Get_Forma_Pagamento_Autorizada_Material(txt_Produto, frm_Orcamentos.txt_FrPagto.Text)

                            Carrega_Grid_Ordem_Compra(txt_Produto.Text)
                        End If

                        ' The recordset is closed on both the found and not-found paths before the
                        ' reference is dropped.
                        .Close()

                    End With

                    Rst_Produto = Nothing

                    Loading_Fim()

                Else

                    If txt_Produto.Text <> "" Then

                        ' The current form name is stored in Variaveis.frm_Nome before the search
                        ' form opens.
                        Variaveis.frm_Nome = Me.Name

                        ' In the item-saving search mode, the field is cleared, the item grid is
                        ' reloaded and the method returns, skipping the shared tail.
                        If Not X_Gravar_Item_Orcamento_Pesquisa Then
                            Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")
                        Else
                            Centra_Pesquisa(frm_PesqMateriais_Gravar_Itens, "frm_Materiais")

                            If txt_Produto.Enabled Then
                                txt_Produto.Focus()
                            End If

                            txt_Produto.Text = ""

                            Carrega_Grid_Itens()

                            Exit Sub

                        End If


                        ' The text is tested again after the search form returns, so the lookup
                        ' below runs only if the field now holds a numeric code.
                        If _
                                 IsNumeric(txt_Produto.Text) = False Then
                            txt_Produto.Text = ""
                            lbl_Produto.Text = ""
                            txt_VlUnitario.Text = "0,00"
                            lbl_Unidade.Text = ""

                            Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Produto é Obrigatório.")
                        Else
                            ' This path repeats the pricing chain without a recordset, so
                            ' description, unit, minimum price and weight index are not reloaded.
                            ' Taxes are computed first, and the currency quote is read after the
                            ' special condition.
                            If Not Get_Produto_Autorizado(ed_Cliente.Text, txt_Produto.Text, txt_Produto, Me) Then
                                Loading_Fim()
                                Exit Sub
                            End If

                            Get_Impostos()
                            Get_Aliquota_ICMS()

                            X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)

                            txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, frm_Orcamentos.txt_FrPagto.Text, frm_Orcamentos.txt_DtEmissao.Text)
                            Get_Tabela_Preco()

                            If IsNumeric(frm_Orcamentos.txt_Tabela_Preco.Text) Then
                                txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, txt_VlUnitario.Text, frm_Orcamentos.txt_Tabela_Preco.Text, frm_Orcamentos.txt_FrPagto.Text, frm_Orcamentos.txt_DtEmissao.Text, frm_Orcamentos.txt_Moeda.Text, frm_Orcamentos.txt_Carteira.Text, frm_Orcamentos.txt_Cliente.Text)
                            End If

                            Get_Condicao_Especial(False)

                            'Para pegar o valor da moeda e passar para os itens
                            If IsNumeric(frm_Orcamentos.txt_Moeda.Text) Then
                                txt_VlUnitario_Moeda.Text = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_COTACAO", "TBL_FINANCEIRO_MOEDAS_COTACAO", "VL_COTACAO > 0 AND CD_MOEDA = " & frm_Orcamentos.txt_Moeda.Text, "TOP 1 VL_COTACAO", " ORDER BY DT_COTACAO DESC ", False)
                            End If
                            'Final da moeda

                            If X_Preco_Venda_Custo_Medio = True Then
                                txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, frm_Orcamentos.ed_Filial.Text)
                            End If

                            txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Orcamentos.txt_FrPagto.Text, frm_Orcamentos.txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, True, Promocao)
                            Pr_Comissao_Item = Get_Comissao_Vendedor_Produto_Servico(frm_Orcamentos.txt_Vendedor.Text, Pr_Comissao_Item, False)

                            Carrega_Grid_Ultima_Venda(txt_Produto.Text)

                            Calcula_Venda_Indice_FrPagto(Me,
                                                         txt_VlUnitario.Text,
                                                         Pr_Indice_Forma_Pagamento,
                                                         Nr_Metodo_Calculo_Indice_Forma_Pagamento,
                                                         txt_NrQuantidade.Text,
                                                         txt_VlDesconto.Text,
                                                         txt_PrDesconto.Text)

                            Dim Dt_Estoque As New DataSet
                            Dt_Estoque = Get_Estoque_Produto(txt_Produto.Text, Codigo_Filial, "")

                            If Dt_Estoque.Tables.Count > 0 Then
                                If Dt_Estoque.Tables(0).Rows.Count > 0 Then
                                    ' The stock label is replaced here rather than appended to,
                                    ' because this path has no minimum-price prefix.
                                    lbl_Estoque.Text = "   Estoque Disponível: " & Dt_Estoque.Tables(0).Rows(0)("NR_ESTOQUE").ToString & _
                                        "   Orçamentos Pendentes: " & Dt_Estoque.Tables(0).Rows(0)("NR_QUANTIDADE_ORCAMENTO").ToString & _
                                        "  Estoque Permitido: " & Format((CDbl(Dt_Estoque.Tables(0).Rows(0)("NR_ESTOQUE").ToString) - CDbl(Dt_Estoque.Tables(0).Rows(0)("NR_QUANTIDADE_ORCAMENTO").ToString)), "#,#######0.0000000")
                                End If
                            End If

                            Get_Carteira_Autorizada_Material(txt_Produto, frm_Orcamentos.txt_Carteira.Text)
                            Get_Forma_Pagamento_Autorizada_Material(txt_Produto, frm_Orcamentos.txt_FrPagto.Text)

                            Carrega_Grid_Ordem_Compra(txt_Produto.Text)

                        End If
                    Else

                        lbl_Produto.Text = ""

                        Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Produto é Obrigatório.")
                    End If
                End If

                ' Runs after every path that does not exit early, including the not-found case.
                ' The index is assigned only on the query path and otherwise keeps its earlier
                ' value. For example, an index of 2.5 and a quantity of 4 give 10.
                If Nr_Indice_Calculo_Peso_Produto > 0 Then
                    txt_NrQuantidade.Text = (txt_NrQuantidade.Text * Nr_Indice_Calculo_Peso_Produto)
                End If

                ' Quantity discounts are applied after the weight scaling, so they see the scaled
                ' quantity.
                If X_Utiliza_Desconto_Quantidade Then
                    Get_Desconto_Quantidade(txt_Produto.Text, txt_NrQuantidade.Text, txt_VlUnitario.Text, txt_VlDesconto, txt_PrDesconto)
                End If

                ' Formata_Campos runs before ed_VlTotal is read below and again after the discount
                ' fields are set.
                Formata_Campos()

                ' The discount value is rebuilt from the percentage. For example, a total of 200
                ' with 5% gives 10. If either the percentage or the total is not positive, both
                ' discount fields are set to 0.
                If txt_PrDesconto.Text > 0 Then
                    If ed_VlTotal.Text > 0 Then
                        txt_VlDesconto.Text = ed_VlTotal.Text * (CDbl(txt_PrDesconto.Text) / 100)
                    Else
                        txt_VlDesconto.Text = CStr(0)
                        txt_PrDesconto.Text = CStr(0)
                    End If
                Else
                    txt_VlDesconto.Text = CStr(0)
                    txt_PrDesconto.Text = CStr(0)
                End If

                Formata_Campos()

            End If

        Catch ex As Exception
            ' The recordset is closed only if it is still open. e.Cancel is not set, so focus can
            ' leave the field after an error.
            If Rst_Produto IsNot Nothing AndAlso Rst_Produto.State = 1 Then
                Rst_Produto.Close()
            End If
            Rst_Produto = Nothing
            Loading_Fim()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

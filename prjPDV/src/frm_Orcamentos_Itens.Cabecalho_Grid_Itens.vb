' Fills the item screen of a quote and keeps its figures consistent. Header values are copied once
' from the open frm_Orcamentos form. Carrega_Totais_Itens sums the saved item rows of the current
' quote through an ADO recordset, then calls Carrega_Grid_Itens to rebind the item grid and
' Formata_Campos to clean up and recompute the item being edited, in that order. The methods share
' form-level state: the TbOrcamento_Total recordset, the remembered grid row and scroll position,
' decimal-place settings and the square-metre minimums. Each method sends its exceptions to
' Trata_Erros with its own name instead of letting them propagate.
Imports System.Drawing
Imports System.Windows.Forms
Imports ADODB
Imports System.Math
Imports System.Data.OleDb
Imports System.Globalization

Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads nothing from the database: header fields and module variables are copied straight from
    ''' the controls and fields of the frm_Orcamentos instance.
    ''' </summary>
    Private Sub Carrega_Dados_Cabecalho()

        Try
            st_Status.Text = "Aguarde... Carregando dados Padrão."
            ' DoEvents lets the status label repaint before the rest of the method runs on the UI
            ' thread.
            Application.DoEvents()

            '-----------------------------------------
            'Carrega Dados do Cabeçalho
            '-----------------------------------------
            ed_Orcamento.Text = frm_Orcamentos.lbl_Cod.Text
            ed_Cliente.Text = frm_Orcamentos.txt_Cliente.Text
            lbl_Cliente.Text = frm_Orcamentos.txt_Cliente_Digitado.Text
            ed_DtEmissao.Text = frm_Orcamentos.txt_DtEmissao.Text
            ed_Usuario.Text = frm_Orcamentos.lbl_Usuario.Text
            Vl_Ultima_Cotacao = frm_Orcamentos.txt_VlCotacao.Text

            ' Cod_Vendedor_Indicador is overwritten only when the parent field holds a number, so
            ' a blank or non-numeric field leaves the previous value in place.
            If IsNumeric(frm_Orcamentos.txt_Vendedor_Indicador_Venda.Text) Then
                Cod_Vendedor_Indicador = frm_Orcamentos.txt_Vendedor_Indicador_Venda.Text
            End If
            X_Usa_Desconto_Valor = frm_Orcamentos.X_Usa_Desconto_Valor


            st_Status.Text = "Pronto."

        Catch Ex As Exception
            '-----------------------------------------
            'Redireciona Mensagem de Erro
            '-----------------------------------------
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Recalculates the quote-wide totals from the stored item rows, shows them raw, and then
    ''' relies on Carrega_Grid_Itens and Formata_Campos to refresh the grid and apply display
    ''' formats.
    ''' </summary>
    Private Sub Carrega_Totais_Itens()

        Try
            Dim SQL As String = ""
            st_Status.Text = "Aguarde... Atualizando Totais dos Itens."
            Application.DoEvents()

            ' The recordset is built only while its Source is still empty, which is the first
            ' call. Later calls skip this block and only Requery, so the quote number baked into
            ' the SQL is the one read on that first call.
            If TbOrcamento_Total.Source = "" Then
                With TbOrcamento_Total
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                    ' ISNULL around each SUM makes a quote with no items return one row of zeros
                    ' instead of nulls. Val reads only the leading number of the quote code, for
                    ' example "123abc" gives 123 and empty text gives 0. InvariantCulture keeps
                    ' any decimal separator as a period inside the SQL text.
                    SQL = "SELECT ISNULL(COUNT(*),0) AS NR_QUANTIDADE, " &
                          "ISNULL(SUM(VL_TOTAL),0) AS VL_PRODUTOS, " &
                          "ISNULL(SUM(VL_ICMS_SUBST),0) AS VL_ICMS_SUBST, " &
                          "ISNULL(SUM(VL_ICMS),0) AS VL_ICMS, " &
                          "ISNULL(SUM(VL_IPI),0) AS VL_IPI, " &
                          "ISNULL(SUM(VL_DESCONTO),0) AS VL_DESCONTO " &
                          "FROM DBO.TBL_ORCAMENTOS_ITENS " &
                          "WHERE (CD_ORCAMENTO = " & Val(ed_Orcamento.Text).ToString(CultureInfo.InvariantCulture) & ")"

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbOrcamento_Total, SQL)
                    SQL = String.Empty
                End With
            End If

            With TbOrcamento_Total
                ' Requery re-runs the aggregate so items added, changed or removed since the last
                ' call are reflected.
                .Requery()
                ed_TotalQuantidade.Text = .Fields("NR_QUANTIDADE").Value
                ed_TotalVl_ICMS.Text = .Fields("VL_ICMS").Value
                ed_TotalVl_ICMSSubst.Text = .Fields("VL_ICMS_SUBST").Value
                ed_TotalVl_IPI.Text = .Fields("Vl_IPI").Value
                ed_TotalVl_Produtos.Text = .Fields("VL_PRODUTOS").Value
                ed_TotalVl_Desconto.Text = .Fields("VL_DESCONTO").Value
                ' Net total is product value minus discount, for example 500 - 50 = 450. It is
                ' assigned unformatted here, and Formata_Campos formats it later.
                ed_VlTotal_Liquido.Text = .Fields("VL_PRODUTOS").Value - .Fields("VL_DESCONTO").Value
            End With

            'Carrega Grid
            Call Carrega_Grid_Itens()

            'Formata Campos
            Call Formata_Campos()

        Catch Ex As Exception
            '-----------------------------------------
            'Redireciona Mensagem de Erro
            '-----------------------------------------
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Any non-numeric field is first replaced with a default so the later CDbl calls do not throw.
    ''' The method then applies the configured decimal formats and recomputes the item total, the
    ''' discount and the net value, handling square-metre pricing separately.
    ''' </summary>
    Private Sub Formata_Campos()

        '-----------------------------------------
        'Formatação dos Campos
        '-----------------------------------------
        Try
            st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            If Not IsNumeric(lbl_NrAltura.Text) Then
                lbl_NrAltura.Text = 0
            End If
            If Not IsNumeric(lbl_NrLargura.Text) Then
                lbl_NrLargura.Text = 0
            End If

            If Not IsNumeric(lbl_NrMetro_Quadrado.Text) Then
                lbl_NrMetro_Quadrado.Text = 0
            End If
            If Not IsNumeric(lbl_NrMetro_Quadrado_Calculado.Text) Then
                lbl_NrMetro_Quadrado_Calculado.Text = 0
            End If

            If Not IsNumeric(txt_VlCusto.Text) Then
                txt_VlCusto.Text = 0
            End If

            If Not IsNumeric(txt_VlUnitario_Moeda.Text) Then
                txt_VlUnitario_Moeda.Text = 0
            End If

            If Not IsNumeric(ed_VlTotal_Moeda.Text) Then
                ed_VlTotal_Moeda.Text = 0
            End If

            If Not IsNumeric(lbl_NrMetro_Quadrado.Text) Then
                lbl_NrMetro_Quadrado.Text = 0
            End If

            If Not IsNumeric(txt_VlUnitario.Text) Then
                txt_VlUnitario.Text = 0
            End If

            If Not IsNumeric(ed_VlTotal.Text) Then
                ed_VlTotal.Text = 0
            End If

            ' Quantity falls back to 1 rather than 0, so an empty quantity still prices a single
            ' unit.
            If Not IsNumeric(txt_NrQuantidade.Text) Then
                txt_NrQuantidade.Text = 1
            End If

            If Not IsNumeric(txt_AliquotaIPI.Text) Then
                txt_AliquotaIPI.Text = 0
            End If

            If Not IsNumeric(txt_AliquotaICMS.Text) Then
                txt_AliquotaICMS.Text = 0
            End If

            If Not IsNumeric(ed_VLIPI.Text) Then
                ed_VLIPI.Text = 0
            End If

            If Not IsNumeric(ed_VLICMS.Text) Then
                ed_VLICMS.Text = 0
            End If

            If Not IsNumeric(txt_VlDesconto.Text) Then
                txt_VlDesconto.Text = 0
            End If

            If Not IsNumeric(txt_PrDesconto.Text) Then
                txt_PrDesconto.Text = 0
            End If

            ' The module-level discount, commission and special-price variables are normalised the
            ' same way as the text boxes.
            If Not IsNumeric(Pr_Maximo_Desconto_Usuario) Then
                Pr_Maximo_Desconto_Usuario = 0
            End If

            If Not IsNumeric(Pr_Comissao_Item) Then
                Pr_Comissao_Item = 0
            End If

            If Not IsNumeric(Vl_Unitario_Condicao_Especial) Then
                Vl_Unitario_Condicao_Especial = 0
            End If

            If Not IsNumeric(ed_TotalQuantidade.Text) Then
                ed_TotalQuantidade.Text = 0
            End If


            If Not IsNumeric(ed_TotalVl_ICMS.Text) Then
                ed_TotalVl_ICMS.Text = 0
            End If

            If Not IsNumeric(ed_TotalVl_ICMSSubst.Text) Then
                ed_TotalVl_ICMSSubst.Text = 0
            End If

            If Not IsNumeric(ed_TotalVl_IPI.Text) Then
                ed_TotalVl_IPI.Text = 0
            End If

            If Not IsNumeric(ed_TotalVl_Produtos.Text) Then
                ed_TotalVl_Produtos.Text = 0
            End If

            If Not IsNumeric(ed_VlTotal_Liquido.Text) Then
                ed_VlTotal_Liquido.Text = 0
            End If

            '07-06-2016
            If Not IsNumeric(ed_VlTotal_Liquido_Item.Text) Then
                ed_VlTotal_Liquido_Item.Text = 0
            End If

            'Verifica Número de Casas da Quantidade do Produto
            Select Case Numero_Casas_Decimais_Quantidade
                ' Numero_Casas_Decimais_Quantidade picks how many decimals the quantity shows,
                ' from 0 to 7. For example, 2 turns 1234.5 into 1,234.50 with the current
                ' culture's separators. Any value outside 0–7 leaves the text as typed.
                Case 0
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#0")
                Case 1
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#0.0")
                Case 2
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,##0.00")
                Case 3
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,###0.000")
                Case 4
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,####0.0000")
                Case 5
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#####0.00000")
                Case 6
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,######0.000000")
                Case 7
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#######0.0000000")
            End Select

            'Verifica se Unidade é Inteira
            If X_Unidade_Inteira = True Then
                ' Whole-unit products override the decimal setting above and round the quantity to
                ' an integer, for example 2.6 becomes 3.
                txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#0")

                If Me.ActiveControl.Name = txt_NrQuantidade.Name Then
                    ' Runs only when the quantity box has focus, sending Shift+End to extend the
                    ' selection to the end of the text that was just rewritten.
                    SendKeys.Send("+{END}")
                End If

            End If

            'Verifica Número de Casas do Valor Unitário
            Select Case Numero_Casas_Decimais_Vl_Unitario
                ' Same 0–7 rule as for the quantity, applied together to the local unit price and
                ' the foreign-currency unit price so both show the same precision.
                Case 0
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#0")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#0")
                Case 1
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#0.0")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,#0.0")
                Case 2
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,##0.00")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,##0.00")
                Case 3
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,###0.000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,###0.000")
                Case 4
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,####0.0000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,####0.0000")
                Case 5
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#####0.00000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,#####0.00000")
                Case 6
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,######0.000000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,######0.000000")
                Case 7
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#######0.0000000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,#######0.0000000")
            End Select

            ' "Standard" gives two decimals with thousands grouping, for example 1234.5 becomes
            ' 1,234.50 under the current culture.
            txt_AliquotaIPI.Text = Format(txt_AliquotaIPI.Text, "Standard")
            ' Periods in the ICMS rate are turned into commas before formatting; the IPI rate on
            ' the line above gets no such replacement.
            txt_AliquotaICMS.Text = Format(txt_AliquotaICMS.Text.Replace(".", ","), "Standard")

            txt_VlDesconto.Text = Format(txt_VlDesconto.Text, "Standard")
            txt_PrDesconto.Text = Format(txt_PrDesconto.Text, "Standard")

            ed_TotalQuantidade.Text = Format(ed_TotalQuantidade.Text, "Standard")
            ed_TotalVl_ICMS.Text = Format(ed_TotalVl_ICMS.Text, "Standard")
            ed_TotalVl_ICMSSubst.Text = Format(ed_TotalVl_ICMSSubst.Text, "Standard")
            ed_TotalVl_IPI.Text = Format(ed_TotalVl_IPI.Text, "Standard")
            ed_TotalVl_Produtos.Text = Format(ed_TotalVl_Produtos.Text, "Standard")

            ' Cost always shows five decimals, whatever the unit-price decimal setting is.
            txt_VlCusto.Text = Format(CDbl(txt_VlCusto.Text), "#,#####0.00000")

            'Cacular Totais de Quantidades de Produtos com Metro Quadrado
            If CDbl(lbl_NrMetro_Quadrado.Text) > 0 Then

                ' Square-metre pricing applies only when the item carries a positive area. Height
                ' and width start from the labels and can be raised to the configured minimums
                ' below.
                Dim Nr_Altura As String = lbl_NrAltura.Text
                Dim Nr_Largura As String = lbl_NrLargura.Text
                Dim Nr_MetroQuadrado As String = lbl_NrMetro_Quadrado.Text

                'Verifica Parametrios do Usuário para Caucular Altura e Largura
                If CDbl(Nr_Altura_Minima_Produto) > 0 Then
                    ' A minimum is applied only when it is above zero, for example a height of 0.5
                    ' with a minimum of 0.8 uses 0.8.
                    If CDbl(lbl_NrAltura.Text) < CDbl(Nr_Altura_Minima_Produto) Then
                        Nr_Altura = Nr_Altura_Minima_Produto
                    End If
                End If

                If CDbl(Nr_Largura_Minima_Produto) > 0 Then
                    If CDbl(lbl_NrLargura.Text) < CDbl(Nr_Largura_Minima_Produto) Then
                        Nr_Largura = Nr_Largura_Minima_Produto
                    End If
                End If

                ' Area uses the adjusted dimensions, for example 0.8 × 1.5 = 1.2.
                Nr_MetroQuadrado = (CDbl(Nr_Altura) * CDbl(Nr_Largura))

                Dim Nr_MetroQuadrado_Calculado As String = Format(CDbl(Nr_Largura) * CDbl(Nr_Altura), "#,####0.0000")
                ' Area rounded to four decimals and multiplied by quantity, for example 1.2 × 3 =
                ' 3.6. This value can be overwritten below when the unit price is not zero.
                lbl_NrMetro_Quadrado_Calculado.Text = CDbl(Nr_MetroQuadrado_Calculado) * CDbl(txt_NrQuantidade.Text)

                ' An area below the product minimum is priced at the minimum, which is also
                ' written to the area label, for example 1.2 below a minimum of 1.5 becomes 1.5.
                If CDbl(Nr_MetroQuadrado) < CDbl(Nr_Metro_Quadrado_Minimo_Produto) Then
                    lbl_NrMetro_Quadrado.Text = Nr_Metro_Quadrado_Minimo_Produto
                    Nr_MetroQuadrado = Nr_Metro_Quadrado_Minimo_Produto
                End If

                ' Total is quantity × area × unit price, for example 3 × 1.5 × 40 = 180.
                ed_VlTotal.Text = CDbl(txt_NrQuantidade.Text) * CDbl(Nr_MetroQuadrado) * CDbl(txt_VlUnitario.Text)
                ' This works back from the total to the area actually charged, e.g. 180.00 /
                ' 100.00 = 1.8. When the unit price is not zero, it replaces the value set just above.
                If CDbl(txt_VlUnitario.Text) <> 0 Then
                    lbl_NrMetro_Quadrado_Calculado.Text = CDbl(ed_VlTotal.Text) / CDbl(txt_VlUnitario.Text)
                End If

                ' In this branch a positive percentage recalculates the value discount from the
                ' new total, for example 10% of 180 = 18. In the plain branch the value discount
                ' stays as entered.
                If CDbl(txt_PrDesconto.Text) > 0 Then
                    txt_VlDesconto.Text = CDbl(ed_VlTotal.Text) * (CDbl(txt_PrDesconto.Text) / 100)
                    txt_VlDesconto.Text = Format(txt_VlDesconto.Text, "Standard")
                End If

            Else
                ' Items without area are priced as quantity × unit price only.
                ed_VlTotal.Text = CDbl(txt_NrQuantidade.Text) * CDbl(txt_VlUnitario.Text)
            End If

            '06-07-2016
            If CDbl(txt_VlDesconto.Text) > 0 Then
                If CDbl(ed_VlTotal.Text) > CDbl(txt_VlDesconto.Text) Then
                    ed_VlTotal_Liquido_Item.Text = CDbl(ed_VlTotal.Text) - CDbl(txt_VlDesconto.Text)
                Else
                    ed_VlTotal_Liquido_Item.Text = 0
                End If
            Else
                ed_VlTotal_Liquido_Item.Text = ed_VlTotal.Text
            End If

            ed_VlTotal_Liquido_Item.Text = Format(ed_VlTotal_Liquido_Item.Text, "Standard")
            ed_VlTotal_Liquido.Text = Format(ed_VlTotal_Liquido.Text, "Standard")
            ed_VLICMS.Text = Format(ed_VLICMS.Text, "Standard")
            ed_VLIPI.Text = Format(ed_VLIPI.Text, "Standard")
            ed_VlTotal.Text = Format(ed_VlTotal.Text, "Standard")
            ' The commission percentage is stored back into its variable as two-decimal formatted
            ' text.
            Pr_Comissao_Item = Format(Pr_Comissao_Item, "Standard")

            '12-04-2011
            ed_VlTotal_Moeda.Text = CDbl(txt_NrQuantidade.Text) * CDbl(txt_VlUnitario_Moeda.Text)
            ' The foreign-currency total is quantity × foreign-currency unit price. It ignores
            ' area and discount, unlike ed_VlTotal.
            ed_VlTotal_Moeda.Text = Format(ed_VlTotal_Moeda.Text, "Standard")

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            '-----------------------------------------
            'Redireciona Mensagem de Erro
            '-----------------------------------------
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Rebinds the item grid to a fresh DataSet. The DataSet is filled by Set_Data_Pesquisa with
    ''' the SQL from RetornarSqlPesquisaItensDav into table SEL_ORCAMENTOS_ITENS and reaches the
    ''' grid through a new BindingSource. Afterwards the method restores the remembered row and
    ''' scroll position and colours cancelled items.
    ''' </summary>
    Private Sub Carrega_Grid_Itens()

        Try
            '---------------------------------------------
            'Pesquisa Itens do Orçamento
            '---------------------------------------------
            Dim ds As New DataSet
            Dim bs As New BindingSource

            st_Status.Text = "Aguarde... Pesquisando Itens."
            Application.DoEvents()

            '--------------------------------------
            'Exibe o loading...
            '--------------------------------------
            Call Loading_Inicia()

            Call Set_Data_Pesquisa(RetornarSqlPesquisaItensDav(), ds, "SEL_ORCAMENTOS_ITENS", 0)
            bs.DataSource = ds
            bs.DataMember = ds.Tables("SEL_ORCAMENTOS_ITENS").TableName
            dgv_Detalhamento.DataSource = bs

            If dgv_Detalhamento.RowCount = 0 Then

                st_Status.Text = "Nenhum Registro Localizado."

            ElseIf dgv_Detalhamento.RowCount > 0 Then

                dgv_Detalhamento.ClearSelection()

                ' Linha_Atual is reselected only if it still falls inside the new row count. For
                ' example, after the last of 5 rows is removed, an index of 4 is out of range and
                ' nothing is selected. iTopRow then restores the scroll offset.
                If Linha_Atual >= 0 AndAlso Linha_Atual < dgv_Detalhamento.RowCount Then
                    dgv_Detalhamento.Rows(0).Selected = False
                    dgv_Detalhamento.Rows(Linha_Atual).Selected = True
                    dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
                    dgv_Detalhamento.FirstDisplayedScrollingRowIndex = iTopRow 'Posiciona Scroll do Grid Depois de Carregar
                End If

            End If

            If dgv_Detalhamento.RowCount > 0 Then

                ' Each row is coloured on every load: rows whose Cancelado cell reads "Sim" turn
                ' IndianRed, and all others are set to white explicitly.
                For i As Int32 = 0 To dgv_Detalhamento.RowCount - 1

                    If dgv_Detalhamento.Rows(i).Cells("Cancelado").Value = "Sim" Then
                        dgv_Detalhamento.Rows(i).DefaultCellStyle.BackColor = Color.IndianRed
                    Else
                        dgv_Detalhamento.Rows(i).DefaultCellStyle.BackColor = Color.White
                    End If

                Next

            End If

            '--------------------------------------
            'Fecha o loading...
            '--------------------------------------
            Call Loading_Fim()

            st_Status.Text = "Pronto."

        Catch Ex As Exception
            '-----------------------------------------
            'Redireciona Mensagem de Erro
            '-----------------------------------------
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

End Class

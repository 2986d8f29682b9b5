' Loads a service quote's header, item grid and totals, and formats the fields used to edit one
' item line. The header values are copied from the open frm_Orcamentos form into ed_Orcamento and
' related fields; every query converts ed_Orcamento.Text with CLng, so it must hold a numeric
' quote code first. Carrega_Totais_Itens reads the aggregate totals, then rebinds the grid through
' Carrega_Grid_Itens, then calls Formata_Campos, which uses the decimal-place counts set by
' Carrega_Configuracoes_Filial. Each Sub catches its exceptions and passes the message and method
' name to Trata_Erros.
Imports System.Text
Imports System.Data.OleDb

Partial Public Class frm_Orcamentos_Servicos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the quote code, customer, issue date, user and last quote rate from the
    ''' frm_Orcamentos form. Run this before the other loaders, because their SQL depends on
    ''' ed_Orcamento.
    ''' </summary>
    Private Sub Carrega_Dados_Cabecalho()

        Try


            st_Status.Text = "Aguarde... Carregando dados Padrão."
            ' DoEvents lets the status label repaint before the rest of the method runs on the UI
            ' thread.
            Application.DoEvents()

            ed_Orcamento.Text = frm_Orcamentos.lbl_Cod.Text
            ed_Fornecedor.Text = frm_Orcamentos.txt_Cliente.Text
            lbl_Cliente.Text = frm_Orcamentos.txt_Cliente_Digitado.Text
            ed_DtEmissao.Text = frm_Orcamentos.txt_DtEmissao.Text
            ed_Usuario.Text = frm_Orcamentos.lbl_Usuario.Text
            Vl_Ultima_Cotacao = frm_Orcamentos.txt_VlCotacao.Text
            ' A non-numeric or empty referrer field leaves Cod_Vendedor_Indicador at its previous
            ' value instead of raising a conversion error.
            If IsNumeric(frm_Orcamentos.txt_Vendedor_Indicador_Venda.Text) = True Then
                Cod_Vendedor_Indicador = frm_Orcamentos.txt_Vendedor_Indicador_Venda.Text
            End If

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                    "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Refreshes the footer totals for the current quote, then reloads the grid, then normalises
    ''' and formats the edit fields, in that order.
    ''' </summary>
    Private Sub Carrega_Totais_Itens()

        Try
            Dim Sql_Opcional As String
            st_Status.Text = "Aguarde... Atualizando Totais dos Itens."
            Application.DoEvents()

            ' An empty Source means the shared recordset has not been opened yet. The quote code
            ' is fixed into its SQL on that first open, and later calls only run Requery on the
            ' same statement.
            If TbOrcamento_Total.Source = "" Then
                If TbOrcamento_Total.State = 1 Then TbOrcamento_Total.Close()
                ' ISNULL makes a quote with no items return 0 instead of NULL. NR_QUANTIDADE is
                ' the number of item rows, not the sum of their quantities.
                Sql_Opcional = "SELECT ISNULL(COUNT(*),0) AS NR_QUANTIDADE, ISNULL(SUM(VL_ISS),0) AS VL_ISS, ISNULL(SUM(VL_TOTAL),0) AS VL_SERVICOS, ISNULL(SUM(VL_DESCONTO),0) AS VL_DESCONTO" & _
                               " FROM DBO.TBL_ORCAMENTOS_SERVICOS" & _
                               " WHERE (CD_ORCAMENTO = " & CLng(ed_Orcamento.Text) & ")"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbOrcamento_Total, Sql_Opcional)
                Sql_Opcional = String.Empty
            End If

            With TbOrcamento_Total
                ' Requery runs the stored query again, so items added or changed since the last
                ' call appear in the totals.
                .Requery()
                ed_TotalQuantidade.Text = .Fields("NR_QUANTIDADE").Value
                ed_TotalVl_Servicos.Text = .Fields("VL_SERVICOS").Value
                ed_VlDesconto.Text = .Fields("VL_DESCONTO").Value
                ed_TotalVl_ISS.Text = .Fields("VL_ISS").Value
            End With

            Carrega_Grid_Itens()

            ' Formata_Campos runs last so the raw totals just assigned are replaced with their
            ' formatted text.
            Formata_Campos()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                 "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces non-numeric fields with defaults so the CDbl calls that follow cannot fail. It then
    ''' formats them using the branch decimal settings and recomputes the line total, using area
    ''' pricing when an area is present.
    ''' </summary>
    Private Sub Formata_Campos()

        Try

            st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            If IsNumeric(lbl_NrAltura.Text) = False Then lbl_NrAltura.Text = 0
            If IsNumeric(lbl_NrLargura.Text) = False Then lbl_NrLargura.Text = 0
            If IsNumeric(lbl_NrMetro_Quadrado.Text) = False Then lbl_NrMetro_Quadrado.Text = 0
            If IsNumeric(lbl_NrMetro_Quadrado_Calculado.Text) = False Then lbl_NrMetro_Quadrado_Calculado.Text = 0

            If IsNumeric(txt_VlUnitario_Moeda.Text) = False Then txt_VlUnitario_Moeda.Text = 0
            If IsNumeric(ed_VlTotal_Moeda.Text) = False Then ed_VlTotal_Moeda.Text = 0
            If IsNumeric(txt_VlUnitario.Text) = False Then txt_VlUnitario.Text = 0
            If IsNumeric(ed_VlTotal.Text) = False Then ed_VlTotal.Text = 0
            ' Quantity defaults to 1 rather than 0, so a blank quantity still prices one unit.
            If IsNumeric(txt_NrQuantidade.Text) = False Then txt_NrQuantidade.Text = 1
            If IsNumeric(txt_AliquotaISS.Text) = False Then txt_AliquotaISS.Text = 0


            If IsNumeric(ed_TotalQuantidade.Text) = False Then ed_TotalQuantidade.Text = 0
            If IsNumeric(ed_TotalVl_ISS.Text) = False Then ed_TotalVl_ISS.Text = 0
            If IsNumeric(ed_TotalVl_Servicos.Text) = False Then ed_TotalVl_Servicos.Text = 0

            If IsNumeric(txt_VlDesconto.Text) = False Then txt_VlDesconto.Text = 0
            If IsNumeric(txt_PrDesconto.Text) = False Then txt_PrDesconto.Text = 0

            ' A setting from 0 to 7 picks a pattern with that many decimals. The local currency
            ' unit value follows the quantity setting, not the unit-price setting. Any other value
            ' leaves both fields as typed. For example, setting 3 with 2.5 gives 2.500, shown with
            ' the current culture's separators.
            Select Case Numero_Casas_Decimais_Quantidade
                Case 0
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#0")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#0")
                Case 1
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#0.0")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,#0.0")
                Case 2
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,##0.00")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,##0.00")
                Case 3
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,###0.000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,###0.000")
                Case 4
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,####0.0000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,####0.0000")
                Case 5
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#####0.00000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,#####0.00000")
                Case 6
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,######0.000000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,######0.000000")
                Case 7
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#######0.0000000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,#######0.0000000")
            End Select

            ' This is the same 0 to 7 mapping, driven by Numero_Casas_Decimais_Vl_Unitario.
            ' Out-of-range values skip formatting.
            Select Case Numero_Casas_Decimais_Vl_Unitario
                Case 0
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#0")
                Case 1
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#0.0")
                Case 2
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,##0.00")
                Case 3
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,###0.000")
                Case 4
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,####0.0000")
                Case 5
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#####0.00000")
                Case 6
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,######0.000000")
                Case 7
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#######0.0000000")
            End Select

            ' The "Standard" named format gives a thousands separator and two decimals, for
            ' example 1234.5 becomes 1,234.50.
            ed_TotalQuantidade.Text = Format(ed_TotalQuantidade.Text, "Standard")
            ed_TotalVl_ISS.Text = Format(ed_TotalVl_ISS.Text, "Standard")
            ed_TotalVl_Servicos.Text = Format(ed_TotalVl_Servicos.Text, "Standard")

            txt_AliquotaISS.Text = Format(txt_AliquotaISS.Text, "Standard")

            txt_VlDesconto.Text = Format(txt_VlDesconto.Text, "Standard")
            txt_PrDesconto.Text = Format(txt_PrDesconto.Text, "Standard")

            Dim Nr_Altura_Calculo As String
            Dim Nr_Largura_Calculo As String

            ' Area pricing applies only when a square-metre value is present. Otherwise the total
            ' is just quantity times unit price.
            If CDbl(lbl_NrMetro_Quadrado.Text) > 0 Then

                Dim Metro_Quadrado_Calculado As String


                Nr_Altura_Calculo = lbl_NrAltura.Text
                Nr_Largura_Calculo = lbl_NrLargura.Text
                Metro_Quadrado_Calculado = lbl_NrMetro_Quadrado.Text

                ' A minimum of 0 turns the check off. For example, height 0.5 with a minimum of 1
                ' is billed as 1.
                If CDbl(Nr_Altura_Minima_Produto) > 0 Then
                    If CDbl(lbl_NrAltura.Text) < CDbl(Nr_Altura_Minima_Produto) Then
                        Nr_Altura_Calculo = Nr_Altura_Minima_Produto
                    End If
                End If

                If CDbl(Nr_Largura_Minima_Produto) > 0 Then
                    If CDbl(lbl_NrLargura.Text) < CDbl(Nr_Largura_Minima_Produto) Then
                        Nr_Largura_Calculo = Nr_Largura_Minima_Produto
                    End If
                End If

                ' The billed area uses the clamped dimensions. For example, clamped height 1 and
                ' width 2 give 2.
                Metro_Quadrado_Calculado = CDbl(Nr_Altura_Calculo) * CDbl(Nr_Largura_Calculo)

                Dim Nr_Metro_Quadrado_Calculos As String
                ' The clamped area is rounded to four decimals and then multiplied by the
                ' quantity.
                Nr_Metro_Quadrado_Calculos = Format(CDbl(Nr_Largura_Calculo) * CDbl(Nr_Altura_Calculo), "#,####0.0000")

                lbl_NrMetro_Quadrado_Calculado.Text = CDbl(Nr_Metro_Quadrado_Calculos) * CDbl(txt_NrQuantidade.Text)

                ' If the clamped area is still below the product's minimum area, both the
                ' displayed area and the billed area become that minimum. For example, an area of
                ' 0.6 with a minimum of 1.0 is billed as 1.0.
                If CDbl(Metro_Quadrado_Calculado) < CDbl(Nr_Metro_Quadrado_Minimo_Produto) Then
                    lbl_NrMetro_Quadrado.Text = Nr_Metro_Quadrado_Minimo_Produto
                    Metro_Quadrado_Calculado = Nr_Metro_Quadrado_Minimo_Produto
                End If

                ' For example, quantity 3 with a billed area of 1.0 and unit price 50 gives a
                ' total of 150.
                ed_VlTotal.Text = CDbl(txt_NrQuantidade.Text) * CDbl(Metro_Quadrado_Calculado) * CDbl(txt_VlUnitario.Text)

                ' This replaces the value set above with the billed total area, minimums included.
                ' With quantity 3 and area 2.0 this gives 6.
                lbl_NrMetro_Quadrado_Calculado.Text = CDbl(txt_NrQuantidade.Text) * CDbl(Metro_Quadrado_Calculado)

            Else

                ' Without an area, for example 3 × 12.5, the total is 37.5, which the next line
                ' formats as 37.50.
                ed_VlTotal.Text = CDbl(txt_NrQuantidade.Text) * CDbl(txt_VlUnitario.Text)
                ed_VlTotal.Text = Format(ed_VlTotal.Text, "Standard")

            End If


            ' The local currency total is always quantity times the currency unit value, whichever
            ' branch ran above.
            ed_VlTotal_Moeda.Text = CDbl(txt_NrQuantidade.Text) * CDbl(txt_VlUnitario_Moeda.Text)


            ed_VlTotal_Moeda.Text = Format(ed_VlTotal_Moeda.Text, "Standard")

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
              "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the quantity and unit-price decimal counts for Codigo_Filial and Codigo_Empresa.
    ''' Formata_Campos and the two grid columns use these counts.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Filial()

        Try

            st_Status.Text = "Aguarde... Carregando Configurações Filial."
            Application.DoEvents()

            Dim TbMacro As New ADODB.Recordset

            With TbMacro
                ' A client-side cursor gives a real RecordCount, which the branch below depends
                ' on.
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Dim Sql_Simples As String = String.Empty
                Sql_Simples = "SELECT NR_CASAS_DECIMAIS_QUANTIDADES, NR_CASAS_DECIMAIS_VALOR_UNITARIO" & _
                        " FROM DBO.TBL_EMPRESAS_FILIAIS" & _
                        " WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbMacro, Sql_Simples)
                Sql_Simples = String.Empty

                If .RecordCount > 0 Then

                    ' A NULL or non-numeric column leaves the existing count in place. The default
                    ' of 2 applies only when no branch row exists.
                    If IsNumeric(.Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value) = True Then
                        Numero_Casas_Decimais_Quantidade = .Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value
                    End If
                    If IsNumeric(.Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value) = True Then
                        Numero_Casas_Decimais_Vl_Unitario = .Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value
                    End If

                Else

                    Numero_Casas_Decimais_Quantidade = 2
                    Numero_Casas_Decimais_Vl_Unitario = 2

                End If

                ' The grid format "n" plus the count, for example "n3", shows three decimals. A
                ' count of 0 leaves the column's existing format unchanged. The columns are looked
                ' up by name, so they must exist in the grid.
                If Numero_Casas_Decimais_Quantidade > 0 Then
                    dgv_Detalhamento.Columns("NR_QUANTIDADE").DefaultCellStyle.Format = "n" & Numero_Casas_Decimais_Quantidade
                End If

                If Numero_Casas_Decimais_Vl_Unitario > 0 Then
                    dgv_Detalhamento.Columns("VL_UNITARIO").DefaultCellStyle.Format = "n" & Numero_Casas_Decimais_Vl_Unitario
                End If

                .Close()

            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
         "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Fills a new DataSet through an OleDb adapter built from the ADO connection string and binds
    ''' it through a BindingSource. It then restores the previous selection and scroll position and
    ''' colours cancelled rows.
    ''' </summary>
    Private Sub Carrega_Grid_Itens()

        Try
            Dim dtsDados As New DataSet
            Dim dtsBindingSource As New BindingSource
            Dim SQLConsulta As String

            st_Status.Text = "Aguarde... Pesquisando Itens."
            Application.DoEvents()

            Loading_Inicia()

            SQLConsulta = RetornarSqlPesquisaServicos()

            ' The adapter opens and closes its own connection from the connection string, separate
            ' from the CnBanco object.
            Dim dtaAdapter As New OleDbDataAdapter(SQLConsulta, CnBanco.ConnectionString)
            dtaAdapter.Fill(dtsDados, "SEL_ORCAMENTOS_SERVICOS")

            dtsBindingSource.DataSource = dtsDados
            dtsBindingSource.DataMember = dtsDados.Tables("SEL_ORCAMENTOS_SERVICOS").TableName

            dgv_Detalhamento.DataSource = dtsBindingSource

            If dgv_Detalhamento.RowCount = 0 Then

                st_Status.Text = "Nenhum Registro Localizado."

            ElseIf dgv_Detalhamento.RowCount > 0 Then

                dgv_Detalhamento.ClearSelection()
                ' Linha_Atual and iTopRow are set elsewhere. They must be smaller than the new row
                ' count, or the index throws and Trata_Erros reports it.
                If Linha_Atual >= 0 Then

                    dgv_Detalhamento.Rows(0).Selected = False

                    dgv_Detalhamento.Rows(Linha_Atual).Selected = True
                    dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
                    dgv_Detalhamento.FirstDisplayedScrollingRowIndex = iTopRow

                End If

            End If

            If dgv_Detalhamento.RowCount > 0 Then
                For I As Integer = 0 To dgv_Detalhamento.RowCount - 1
                    Dim cellAtual As DataGridViewRow = dgv_Detalhamento.Rows(I)
                    ' Cancelado is the 'Sim'/'Não' column computed by RetornarSqlPesquisaServicos.
                    ' Rows marked 'Sim' are red and all others are reset to white.
                    If cellAtual.Cells("Cancelado").Value = "Sim" Then
                        cellAtual.DefaultCellStyle.BackColor = Color.IndianRed
                    Else
                        cellAtual.DefaultCellStyle.BackColor = Color.White
                    End If
                Next
            End If

            Loading_Fim()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                   "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the grid query against the view. CLng throws on a non-numeric quote code. Sorting by
    ''' CD_ITEM keeps the grid order consistent with Atualiza_Item's numbering.
    ''' </summary>
    Private Function RetornarSqlPesquisaServicos() As String

        Dim sb As New StringBuilder
        sb.AppendLine("SELECT *, ")
        sb.AppendLine("       IIF(X_CANCELADO = 1, 'Sim', 'Não') AS Cancelado ")
        sb.AppendLine("FROM   DBO.SEL_ORCAMENTOS_SERVICOS ")
        sb.AppendLine(String.Format("WHERE  CD_ORCAMENTO = {0} ", CLng(ed_Orcamento.Text)))
        sb.AppendLine("ORDER  BY CD_ITEM ")

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Renumbers the quote's items 1 to n in their current CD_ITEM order, closing gaps. For
    ''' example, items 1, 3 and 4 become 1, 2 and 3.
    ''' </summary>
    Private Sub Atualiza_Item()

        Try

            Dim TbItens As New ADODB.Recordset

            With TbItens
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Dim Sql_Simples As String = String.Empty
                Sql_Simples = "SELECT *" & _
                       " FROM DBO.TBL_ORCAMENTOS_SERVICOS" & _
                       " WHERE (CD_ORCAMENTO = " & CLng(ed_Orcamento.Text) & ") ORDER BY CD_ITEM"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbItens, Sql_Simples)
                Sql_Simples = String.Empty

                ' Rows are visited in ascending order and each new number is at most the old one.
                ' With distinct item codes, no UPDATE can reach a row that has not been visited
                ' yet.
                Dim Numero_Item As Integer = 1

                If .RecordCount > 0 Then
                    .MoveFirst()
                    Do While .EOF = False

                        ' Each UPDATE runs directly on the connection while the loop walks the
                        ' client-side snapshot, so the snapshot's CD_ITEM values stay the old
                        ' ones. If two rows share a CD_ITEM, both match the same WHERE clause.
                        CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_SERVICOS SET CD_ITEM = " & Numero_Item & " WHERE (CD_ORCAMENTO = " & CLng(ed_Orcamento.Text) & ") AND (CD_ITEM = " & .Fields("CD_ITEM").Value & ")")
                        Numero_Item = Numero_Item + 1
                        .MoveNext()

                    Loop


                End If

                .Close()
            End With

            ' Runs after the loop, so it is called with the final item numbers for this quote.
            GravarMD5($"CD_ORCAMENTO = {CLng(ed_Orcamento.Text)}", "TBL_ORCAMENTOS_SERVICOS", "")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the header alignment on the named grid columns, which must already exist. Turning off
    ''' AutoGenerateColumns stops later DataSource assignments in Carrega_Grid_Itens from adding a
    ''' column for every field in the view.
    ''' </summary>
    Private Sub Alinha_Header()

        Try

            dgv_Detalhamento.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("CD_SERVICO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_SERVICO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Detalhamento.Columns("NR_QUANTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_UNITARIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            dgv_Detalhamento.AutoGenerateColumns = False

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

End Class

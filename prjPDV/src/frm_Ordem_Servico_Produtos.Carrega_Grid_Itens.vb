' Formats the item-entry fields of a service-order form, loads the order's items into the grid,
' renumbers item codes in the database and aligns the grid headers. Carrega_Grid_Itens gets its
' query from RetornarSqlPesquisaItens, fills a DataSet, binds it through a BindingSource, restores
' the previous selection from Linha_Atual and iTopRow, and colors canceled rows. Atualiza_Item and
' Atualiza_Item_Agenda read the order's rows in ascending CD_ITEM order and issue one UPDATE per
' row through CnBanco. The order key always comes from the text of ed_Ordem. Each Sub reports
' exceptions to Trata_Erros with its own name instead of rethrowing.
Partial Public Class frm_Ordem_Servico_Produtos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must run before any code that reads these fields as numbers, because it replaces non-numeric
    ''' text with defaults, applies the configured decimal places and recomputes both line totals
    ''' from the rounded values.
    ''' </summary>
    Private Sub Formata_Campos()

        Dim FormatoVlUnitario As String = String.Empty
        Dim Campo As String = String.Empty

        Try

            st_Status.Text = "Aguarde... Formatando Campos."
            ' DoEvents lets the status label repaint before the formatting work starts.
            Application.DoEvents()

            ' Defaults are set here so that every later CDbl call gets numeric text; a blank
            ' quantity becomes 1 rather than 0.
            If IsNumeric(txt_VlUnitario.Text) = False Then txt_VlUnitario.Text = 0
            If IsNumeric(ed_VlTotal.Text) = False Then ed_VlTotal.Text = 0
            If IsNumeric(txt_NrQuantidade.Text) = False Then txt_NrQuantidade.Text = 1
            If IsNumeric(txt_VlDesconto.Text) = False Then txt_VlDesconto.Text = 0
            If IsNumeric(txt_PrDesconto.Text) = False Then txt_PrDesconto.Text = 0
            If IsNumeric(txt_PrComissao.Text) = False Then txt_PrComissao.Text = 0
            If IsNumeric(ed_TotalQuantidade.Text) = False Then ed_TotalQuantidade.Text = 0
            If IsNumeric(ed_TotalVl_Produtos.Text) = False Then ed_TotalVl_Produtos.Text = 0
            If IsNumeric(Pr_Maximo_Desconto_Usuario) = False Then Pr_Maximo_Desconto_Usuario = 0

            If IsNumeric(txt_Vl_Unitario_Moeda.Text) = False Then txt_Vl_Unitario_Moeda.Text = 0
            If IsNumeric(ed_Vl_Total_Item_Moeda.Text) = False Then ed_Vl_Total_Item_Moeda.Text = 0
            If IsNumeric(txt_Vl_Unitario_Moeda.Text) = False Then txt_Vl_Unitario_Moeda.Text = 0
            If IsNumeric(ed_Vl_Total_Item_Moeda.Text) = False Then ed_Vl_Total_Item_Moeda.Text = 0

            ' Picks a pattern from the decimal-count setting, so a setting of 3 turns 1234.5 into
            ' 1,234.500 with the current culture's separators; any setting outside 0 to 7 leaves
            ' the quantity text as typed.
            Select Case Me.Numero_Casas_Decimais_Quantidade

                Case 0 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#0")
                Case 1 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#0.0")
                Case 2 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,##0.00")
                Case 3 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,###0.000")
                Case 4 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,####0.0000")
                Case 5 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#####0.00000")
                Case 6 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,######0.000000")
                Case 7 : txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#######0.0000000")

            End Select

            ' The whole-unit flag takes precedence over the decimal setting and rounds the
            ' quantity, so 2.6 becomes 3.
            If Me.X_Unidade_Inteira = True Then

                txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#0")

                ' When the quantity box has focus, Shift+End selects from the caret to the end of
                ' the reformatted text.
                If Me.ActiveControl.Name = txt_NrQuantidade.Name Then
                    SendKeys.Send("+{END}")
                End If

            End If

            ' The same setting formats both the local and the currency unit price;
            ' FormatoVlUnitario keeps the chosen pattern so the currency price can be formatted
            ' again later, and it stays empty for settings outside 0 to 7.
            Select Case Me.Numero_Casas_Decimais_Vl_Unitario

                Case 0

                    FormatoVlUnitario = "#0"

                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#0")
                    txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#0")

                Case 1

                    FormatoVlUnitario = "#,#0.0"

                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#0.0")
                    txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#,#0.0")

                Case 2

                    FormatoVlUnitario = "#,##0.00"

                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,##0.00")
                    txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#,##0.00")

                Case 3

                    FormatoVlUnitario = "#,###0.000"

                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,###0.000")
                    txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#,###0.000")

                Case 4

                    FormatoVlUnitario = "#,####0.0000"

                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,####0.0000")
                    txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#,####0.0000")

                Case 5

                    FormatoVlUnitario = "#,#####0.00000"

                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#####0.00000")
                    txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#,#####0.00000")

                Case 6

                    FormatoVlUnitario = "#,######0.000000"

                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,######0.000000")
                    txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#,######0.000000")

                Case 7

                    FormatoVlUnitario = "#,#######0.0000000"

                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#######0.0000000")
                    txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), "#,#######0.0000000")

            End Select

            ' The Standard format shows two decimals with group separators, regardless of the
            ' decimal settings above.
            txt_PrDesconto.Text = Format(txt_PrDesconto.Text, "Standard")
            txt_VlDesconto.Text = Format(txt_VlDesconto.Text, "Standard")
            txt_PrComissao.Text = Format(txt_PrComissao.Text, "Standard")
            ed_TotalQuantidade.Text = Format(ed_TotalQuantidade.Text, "Standard")
            ed_TotalVl_Produtos.Text = Format(ed_TotalVl_Produtos.Text, "Standard")

            ' The total uses the already rounded texts, so a quantity of 3 and a unit price of
            ' 2.50 give 7.5, which is displayed as 7.50.
            ed_VlTotal.Text = CDbl(txt_NrQuantidade.Text) * CDbl(txt_VlUnitario.Text)
            ed_VlTotal.Text = Format(ed_VlTotal.Text, "Standard")

            txt_Vl_Unitario_Moeda.Text = Format(CDbl(txt_Vl_Unitario_Moeda.Text), FormatoVlUnitario)

            ' The next assignment replaces the MoedaCliente result with the plain product of
            ' quantity and currency unit price, and that product is what gets formatted and shown.
            ed_Vl_Total_Item_Moeda.Text = Format(Convert.ToDouble(Me.MoedaCliente.CalcularValorTotalItem(CDbl(txt_NrQuantidade.Text), CDbl(txt_Vl_Unitario_Moeda.Text))), "Standard")

            ed_Vl_Total_Item_Moeda.Text = CDbl(txt_NrQuantidade.Text) * CDbl(txt_Vl_Unitario_Moeda.Text)

            ed_Vl_Total_Item_Moeda.Text = Format(ed_Vl_Total_Item_Moeda.Text, "Standard")

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the grid for the order in ed_Ordem and then restores the selected row and scroll
    ''' position held in Linha_Atual and iTopRow.
    ''' </summary>
    Private Sub Carrega_Grid_Itens()

        Try

            Dim ds As New DataSet
            Dim ObjetoFonte As New BindingSource

            st_Status.Text = "Aguarde... Pesquisando Itens."
            Application.DoEvents()

            Call Loading_Inicia()

            ' The adapter builds its own connection from CnBanco's connection string; Fill opens
            ' that connection and closes it again.
            Dim da As New OleDb.OleDbDataAdapter(RetornarSqlPesquisaItens(), CnBanco.ConnectionString)

            ' The table is named after the view so that DataMember can refer to it by that name.
            da.Fill(ds, "SEL_ORDEM_SERVICO_ITENS")

            ObjetoFonte.DataSource = ds
            ObjetoFonte.DataMember = ds.Tables("SEL_ORDEM_SERVICO_ITENS").TableName

            dgv_Detalhamento.DataSource = ObjetoFonte

            If dgv_Detalhamento.RowCount = 0 Then

                st_Status.Text = "Nenhum Registro Localizado."

            ElseIf dgv_Detalhamento.RowCount > 0 Then

                dgv_Detalhamento.ClearSelection()

                ' Binding selects the first row by default, so that selection is cleared before
                ' the saved row is selected; Linha_Atual and iTopRow must be valid row indexes for
                ' the new data.
                If Me.Linha_Atual >= 0 Then

                    dgv_Detalhamento.Rows(0).Selected = False
                    dgv_Detalhamento.Rows(Me.Linha_Atual).Selected = True
                    dgv_Detalhamento.Rows(Me.Linha_Atual).Cells(0).Selected = True
                    dgv_Detalhamento.FirstDisplayedScrollingRowIndex = Me.iTopRow

                End If

            End If

            ' Colors each row from the Cancelado text column built in the query, red for Sim and
            ' white otherwise.
            If dgv_Detalhamento.RowCount > 0 Then

                For i = 0 To dgv_Detalhamento.RowCount - 1

                    If dgv_Detalhamento.Rows(i).Cells("Cancelado").Value = "Sim" Then

                        dgv_Detalhamento.Rows(i).DefaultCellStyle.BackColor = Color.IndianRed

                    Else

                        dgv_Detalhamento.Rows(i).DefaultCellStyle.BackColor = Color.White

                    End If

                Next

            End If

            ' Hides the loading indicator that was shown before the query ran.
            Call Loading_Fim()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Val followed by CLng reduces the order text to a number, so 123abc gives 123 and blank text
    ''' gives 0; the WHERE clause therefore only ever receives an integer.
    ''' </summary>
    Private Function RetornarSqlPesquisaItens() As String

        Dim sb As New Text.StringBuilder

        sb.AppendLine("SELECT *, ")
        ' SQL Server's IIF maps X_CANCELADO = 1 to Sim and every other value, including NULL, to
        ' Não.
        sb.AppendLine("       IIF(X_CANCELADO = 1, 'Sim', 'Não') AS Cancelado ")
        sb.AppendLine("FROM   DBO.SEL_ORDEM_SERVICO_ITENS ")
        sb.AppendLine(String.Format("WHERE  CD_ORDEM = {0} ", CLng(Val(ed_Ordem.Text))))
        sb.AppendLine("ORDER  BY CD_ITEM ")

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Closes gaps in the order's item numbers, for example after a row is deleted, and then calls
    ''' GravarMD5 for that order's item rows.
    ''' </summary>
    Private Sub Atualiza_Item()

        Try

            Dim Reg_Ped As New ADODB.Recordset
            Dim rs_Ped As ADODB.Recordset
            Dim strSql_Ped As String

            Dim iRegistro As Integer

            rs_Ped = Reg_Ped
            rs_Ped.ActiveConnection = CnBanco
            ' A client-side cursor makes RecordCount available and keeps the loop on the rows read
            ' at open time while the UPDATEs change the table.
            rs_Ped.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            strSql_Ped = "SELECT * FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE (CD_ORDEM = " & CLng(Val(ed_Ordem.Text)) & ") ORDER BY CD_ITEM"

            ' Abrir_RecordSet opens Reg_Ped, and rs_Ped refers to the same object.
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Reg_Ped, strSql_Ped)

            strSql_Ped = String.Empty

            If rs_Ped.RecordCount > 0 Then

                iRegistro = 1

                rs_Ped.MoveFirst()

                ' Items are numbered 1, 2, 3 and so on in the order of their old numbers.
                Do Until rs_Ped.EOF

                    ' Because rows come in ascending order, each new number is never larger than
                    ' the old one, and its slot has already been vacated; items 1, 3, 4 become 1,
                    ' 2, 3 with no temporary clash.
                    CnBanco.Execute(("UPDATE DBO.TBL_ORDEM_SERVICO_ITENS SET CD_ITEM = " & iRegistro & " WHERE (CD_ORDEM = " & CLng(Val(ed_Ordem.Text)) & ") AND (CD_ITEM = " & rs_Ped.Fields("CD_ITEM").Value & ")"))

                    iRegistro = iRegistro + 1

                    rs_Ped.MoveNext()
                Loop

            End If

            rs_Ped.Close()
            Reg_Ped = Nothing
            rs_Ped = Nothing

            ' Runs only after the renumbering, using this order's filter and the items table name.
            Call GravarMD5(String.Format("CD_ORDEM = {0}", CLng(Val(ed_Ordem.Text))), "TBL_ORDEM_SERVICO_ITENS", "")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same ascending renumbering for agenda commitments linked by CD_ORDEM_SERVICO, but
    ''' does not call GravarMD5.
    ''' </summary>
    Private Sub Atualiza_Item_Agenda()

        Try

            Dim Reg_Ped As New ADODB.Recordset
            Dim rs_Ped As ADODB.Recordset
            Dim strSql_Ped As String

            Dim iRegistro As Integer

            rs_Ped = Reg_Ped
            rs_Ped.ActiveConnection = CnBanco
            rs_Ped.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            strSql_Ped = "SELECT * FROM DBO.TBL_AGENDA_COMPROMISSOS WHERE (CD_ORDEM_SERVICO = " & CLng(Val(ed_Ordem.Text)) & ") ORDER BY CD_ITEM"

            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Reg_Ped, strSql_Ped)

            strSql_Ped = String.Empty

            If rs_Ped.RecordCount > 0 Then

                iRegistro = 1

                rs_Ped.MoveFirst()

                Do Until rs_Ped.EOF

                    CnBanco.Execute(("UPDATE DBO.TBL_AGENDA_COMPROMISSOS SET CD_ITEM = " & iRegistro & " WHERE (CD_ORDEM_SERVICO = " & CLng(Val(ed_Ordem.Text)) & ") AND (CD_ITEM = " & rs_Ped.Fields("CD_ITEM").Value & ")"))

                    iRegistro = iRegistro + 1

                    rs_Ped.MoveNext()
                Loop

            End If

            rs_Ped.Close()
            Reg_Ped = Nothing
            rs_Ped = Nothing

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Centers the code columns, left-aligns the description and right-aligns the numeric columns;
    ''' the named columns must already exist from binding, or the lookup throws and Trata_Erros
    ''' reports it.
    ''' </summary>
    Private Sub Alinha_Header()

        Try

            With dgv_Detalhamento

                .Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("CD_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("DS_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                .Columns("CD_TIPO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("NR_QUANTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("VL_UNITARIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("VL_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("VL_LIQUIDO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

                ' Existing columns stay in place, and later DataSource changes will not add new
                ' generated columns.
                .AutoGenerateColumns = False

            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

End Class

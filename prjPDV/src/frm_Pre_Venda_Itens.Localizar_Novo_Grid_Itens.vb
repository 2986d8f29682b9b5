' Loads one pre-sale item into the edit fields, prepares the form for a new item, and keeps the
' item totals, the items grid and the number formatting current. A lookup starts in Localizar,
' which reads the row chosen by Codigo_Pesquisado and then consumes that code. Localizar then
' calls Carrega_Dados_Cabecalho, which copies the parent pre-sale number into ed_Pedido before
' Carrega_Totais_Itens and Carrega_Grid_Itens use it in their queries. Carrega_Totais_Itens ends
' by reloading the grid and calling Formata_Campos, which rounds the values and recomputes the
' line total. Each method catches its own exceptions and passes them to Trata_Erros together with
' the method name.
Imports ADODB
Imports System.Text
Imports System.Reflection
Imports System.Data.OleDb
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_Pre_Venda_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the item fields from the database row for Codigo_Pesquisado within the pre-sale shown
    ''' on frm_Pre_Venda. The header data, totals and grid are refreshed only when that row exists.
    ''' </summary>
    Private Sub Localizar()
        Try
            Dim SqlSelect As String
            Dim Pic_Stream As System.IO.Stream
            Dim Bin_Image() As Byte

            ' A code of zero means no item is pending, so nothing is queried and the form stays as
            ' it is.
            If Codigo_Pesquisado = 0 Then
                Exit Sub
            End If

            Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            Loading_Inicia()

            With TbPre_VendaItens
                ' A State of 1 means the recordset is open, and it must be closed before Open can
                ' run another statement on it.
                If .State = 1 Then .Close()

                SqlSelect = "SELECT * FROM DBO.SEL_PDV_PRE_VENDA_ITENS WHERE (CD_PRE_VENDA = " & CLng(frm_Pre_Venda.lbl_Cod.Text) & ") AND (CD_ITEM = " & Codigo_Pesquisado & ")"

                .Open(SqlSelect, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                ' The code is cleared right after the query opens, so a repeated call without a
                ' new search stops at the zero check.
                Codigo_Pesquisado = 0

                SqlSelect = String.Empty

                ' Any count of zero or below takes this branch. The buttons are reset and the
                ' loading indicator is stopped, but the header, totals and grid are left as they
                ' were.
                If .RecordCount <= 0 Then
                    Controla_Botoes(4)

                    Loading_Fim()

                    Exit Sub

                Else
                    ' Each column is copied only when it holds a usable number or date. A control
                    ' whose column fails its check keeps whatever text it had when this point was
                    ' reached.
                    If IsNumeric(.Fields("CD_ID").Value) Then
                        lbl_ID.Text = .Fields("CD_ID").Value
                    End If

                    If IsNumeric(.Fields("CD_ITEM").Value) Then
                        ed_Item.Text = .Fields("CD_ITEM").Value
                    End If

                    If IsNumeric(.Fields("CD_PRODUTO").Value) Then
                        txt_Produto.Text = .Fields("CD_PRODUTO").Value
                    End If

                    If IsNumeric(.Fields("NR_QUANTIDADE").Value) Then
                        txt_NrQuantidade.Text = .Fields("NR_QUANTIDADE").Value
                    End If

                    ' The loaded quantity is kept in its own variable as well as in
                    ' txt_NrQuantidade, so it still holds the stored value after the user edits
                    ' that textbox.
                    If IsNumeric(.Fields("NR_QUANTIDADE").Value) Then
                        itemQuantidadeOriginal = .Fields("NR_QUANTIDADE").Value
                    End If

                    If IsNumeric(.Fields("VL_UNITARIO").Value) Then
                        txt_VlUnitario.Text = .Fields("VL_UNITARIO").Value
                    End If

                    If IsNumeric(.Fields("VL_TOTAL").Value) Then
                        ed_VlTotal.Text = .Fields("VL_TOTAL").Value
                    End If

                    If IsNumeric(.Fields("VL_DESCONTO").Value) Then
                        txt_VlDesconto.Text = .Fields("VL_DESCONTO").Value
                    End If

                    If IsNumeric(.Fields("PR_DESCONTO").Value) Then
                        txt_PrDesconto.Text = .Fields("PR_DESCONTO").Value
                    End If

                    If IsNumeric(.Fields("VL_ACRESCIMO").Value) Then
                        txt_VlAcrescimo.Text = .Fields("VL_ACRESCIMO").Value
                    End If

                    If IsNumeric(.Fields("PR_ACRESCIMO").Value) Then
                        txt_PrAcrescimo.Text = .Fields("PR_ACRESCIMO").Value
                    End If

                    If IsNumeric(.Fields("CD_TABELA_PRECO").Value) Then
                        lbl_Tabela_Preco.Text = .Fields("CD_TABELA_PRECO").Value
                    End If

                    ' This goes to a variable rather than a control, while CD_TABELA_PRECO is the
                    ' code that is shown on screen.
                    If IsNumeric(.Fields("CD_TABELA_PRECO_ENTIDADE").Value) Then
                        Cod_Tabela_Preco_Validar = .Fields("CD_TABELA_PRECO_ENTIDADE").Value
                    End If

                    If IsDate(.Fields("DT_CADASTRO").Value) Then
                        lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                    End If

                    If IsDate(.Fields("DT_ATUALIZACAO").Value) Then
                        lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value
                    End If

                    If Not IsDBNull(.Fields("DS_DESCONTO_CASCATA").Value) Then
                        lbl_PrDesconto_Cascata.Text = .Fields("DS_DESCONTO_CASCATA").Value
                    End If


                    ' The reason field and its label appear only when the row has a reason.
                    ' Otherwise they are cleared and hidden, so text left from an item shown
                    ' earlier does not stay visible.
                    If Not IsDBNull(.Fields("DS_MOTIVO_VL_UNITARIO").Value) Then
                        txt_Motivo_VlUnitario.Text = .Fields("DS_MOTIVO_VL_UNITARIO").Value
                        txt_Motivo_VlUnitario.Visible = True
                        lab_Motivo_VlUnitario.Visible = True
                    Else
                        txt_Motivo_VlUnitario.Text = ""
                        txt_Motivo_VlUnitario.Visible = False
                        lab_Motivo_VlUnitario.Visible = False
                    End If


                    ' The stored photo bytes are wrapped in a MemoryStream so Image.FromStream can
                    ' decode them. A null photo clears the picture box instead of keeping the
                    ' previous product's image.
                    If Not IsDBNull(.Fields("IM_FOTO").Value) Then
                        Bin_Image = .Fields("IM_FOTO").Value
                        Pic_Stream = New IO.MemoryStream(Bin_Image)

                        pic_Produto.Image = System.Drawing.Image.FromStream(Pic_Stream)
                    Else
                        pic_Produto.Image = Nothing
                    End If


                    st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                    Application.DoEvents()

                    If Not IsDBNull(.Fields("DS_LOGIN").Value) Then
                        lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                    End If

                    If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then
                        lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                    End If

                    If Not IsDBNull(.Fields("DS_PRODUTO").Value) Then
                        lbl_Produto.Text = .Fields("DS_PRODUTO").Value
                    End If

                    If Not IsDBNull(.Fields("DS_TABELA_PRECO").Value) Then
                        lbl_Tabela_Preco_Nome.Text = "Venda Tabela de Preço: " & .Fields("DS_TABELA_PRECO").Value
                    End If

                End If
            End With

            ' The text of the focused control is saved in the shared Variaveis.txt_DescCampo.
            If Not ActiveControl Is Nothing Then
                Variaveis.txt_DescCampo = ActiveControl.Text
            End If

            ' The header must be loaded first, because Carrega_Totais_Itens and the grid query
            ' read the pre-sale number from ed_Pedido.
            Carrega_Dados_Cabecalho()

            Carrega_Totais_Itens()

            Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the form so a new item can be entered. The Comando value decides whether an unsaved
    ''' record is offered for saving (0) and whether the item recordset is closed (2).
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        Try
            ' A pre-sale whose status is 2 cannot be changed, so the method returns before any
            ' prompt or reset. The textbox text is compared with the number 2 through VB's
            ' implicit conversion.
            If frm_Pre_Venda.ed_Status.Text = 2 Then
                '--Caso o Orçamento/Pre_Venda esteja finalizado ou faturado
                Exit Sub
            End If

            ' With Comando 0 the method does nothing when btn_Novo is disabled. When btn_Editar is
            ' disabled, the user is asked whether to save through Gravar(0) before the fields are
            ' cleared.
            If Comando = 0 Then
                If Not btn_Novo.Enabled Then
                    Exit Sub
                Else
                    If Not btn_Editar.Enabled Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Gravar(0)
                        End If
                    End If
                End If
            Else
                If frm_Pre_Venda.ed_Status.Text = 2 Then
                    MsgBox("Atenção... Pré-Venda Nr. " & frm_Pre_Venda.lbl_Cod.Text & " FINALIZADA OU FATURADA." & vbCr & "IMPOSSÍVEL FAZER ALTERAÇÕES. Pois ela gerou Cupom Fiscal.", MsgBoxStyle.Information, My.Application.Info.Title)
                    Exit Sub
                Else
                    st_Status.Text = "Aguarde... Adicionando Novo Registro."
                    Application.DoEvents()
                End If
            End If

            ' Only Comando 2 closes the item recordset, so the next Localizar always reopens it.
            If Comando = 2 Then
                With TbPre_VendaItens
                    If .State = 1 Then .Close()
                End With
            End If

            Type_Cast(Me)

            ' Formata_Campos runs after Type_Cast and puts zero into the numeric fields that are
            ' not numbers, so the fields of the new item start from formatted values.
            Formata_Campos()

            Controla_Botoes(1)

            st_Status.Text = "Pronto."

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the pre-sale number, the customer code and the customer name from frm_Pre_Venda into
    ''' this form's header fields.
    ''' </summary>
    Private Sub Carrega_Dados_Cabecalho()
        Try
            st_Status.Text = "Aguarde... Carregando dados Padrão."
            Application.DoEvents()

            ed_Pedido.Text = frm_Pre_Venda.lbl_Cod.Text

            ed_Fornecedor.Text = frm_Pre_Venda.txt_Cliente.Text

            lbl_Fornecedor.Text = frm_Pre_Venda.lbl_Cliente.Text

            ' The setting for discount by value is taken from the parent form, so both forms
            ' follow the same rule.
            X_Usa_Desconto_Valor = frm_Pre_Venda.X_Usa_Desconto_Valor

            st_Status.Text = "Pronto."

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Shows the item count and the sums of value, discount and surcharge for the current pre-sale,
    ''' then reloads the grid and reformats the fields.
    ''' </summary>
    Private Sub Carrega_Totais_Itens()
        Try
            Dim TbSoma As ADODB.Recordset
            Dim SqlSoma As String

            st_Status.Text = "Aguarde... Atualizando Totais dos Itens."
            Application.DoEvents()

            ' An empty Source means the totals recordset has never been opened. It is built once
            ' here, and later calls only requery it, so its WHERE clause keeps the pre-sale number
            ' from the first call.
            If TbPre_Venda_Total.Source = "" Then
                With TbPre_Venda_Total
                    If .State = 1 Then .Close()

                    ' ISNULL makes a pre-sale without items return zeros instead of nulls.
                    ' COUNT(*) counts item rows and does not add up quantities. For example, items
                    ' with totals of 10, 20 and 5.50 give NR_QUANTIDADE 3 and VL_PRODUTOS 35.50.
                    SqlSoma = "SELECT ISNULL(COUNT(*),0) AS NR_QUANTIDADE, ISNULL(SUM(VL_TOTAL),0) AS VL_PRODUTOS, ISNULL(SUM(VL_DESCONTO), 0) AS VL_DESCONTO, " &
                              "ISNULL(SUM(VL_ACRESCIMO), 0) AS VL_ACRESCIMO " &
                              " FROM DBO.TBL_PDV_PRE_VENDA_ITENS " &
                              "WHERE (CD_PRE_VENDA = " & CLng(Me.ed_Pedido.Text) & ")"

                    Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbPre_Venda_Total, SqlSoma)

                    SqlSoma = String.Empty

                End With

            End If
            TbSoma = TbPre_Venda_Total

            ' Requery runs the stored statement again, so items saved since the last call are
            ' included.
            TbSoma.Requery()

            ed_TotalQuantidade.Text = TbSoma.Fields("NR_QUANTIDADE").Value
            ed_TotalVl_Produtos.Text = TbSoma.Fields("VL_PRODUTOS").Value
            ed_TotalVl_Desconto.Text = TbSoma.Fields("VL_DESCONTO").Value
            ed_TotalVl_Acrescimo.Text = TbSoma.Fields("VL_ACRESCIMO").Value

            TbSoma = Nothing

            ' The grid and the formatting are refreshed here, so every caller of the totals also
            ' gets a current grid.
            Call Carrega_Grid_Itens()
            Formata_Campos()

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Puts zero into any numeric field whose text is not a number, then formats the quantity, unit
    ''' price and totals. It also recomputes the line total from the quantity and the unit price.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            ' These zero defaults keep the CDbl calls below from throwing on empty or non-numeric
            ' text.
            If Not IsNumeric(txt_VlUnitario.Text) Then
                txt_VlUnitario.Text = 0
            End If

            If Not IsNumeric(ed_VlTotal.Text) Then
                ed_VlTotal.Text = 0
            End If

            If Not IsNumeric(txt_NrQuantidade.Text) Then
                txt_NrQuantidade.Text = 0
            End If

            If Not IsNumeric(txt_VlDesconto.Text) Then
                txt_VlDesconto.Text = 0
            End If

            If Not IsNumeric(txt_PrDesconto.Text) Then
                txt_PrDesconto.Text = 0
            End If

            If Not IsNumeric(txt_VlAcrescimo.Text) Then
                txt_VlAcrescimo.Text = 0
            End If

            If Not IsNumeric(txt_PrAcrescimo.Text) Then
                txt_PrAcrescimo.Text = 0
            End If

            If Not IsNumeric(ed_TotalQuantidade.Text) Then
                ed_TotalQuantidade.Text = 0
            End If

            If Not IsNumeric(ed_TotalVl_Produtos.Text) Then
                ed_TotalVl_Produtos.Text = 0
            End If

            If Not IsNumeric(Pr_Maximo_Desconto_Usuario) Then
                Pr_Maximo_Desconto_Usuario = 0
            End If

            ' The number of decimal places sets the quantity pattern. For example, with 2 places
            ' 1234.5 becomes "1,234.50", using the current culture's separators. Values outside 0
            ' to 7 match no case and leave the text unformatted.
            Select Case Numero_Casas_Decimais_Quantidade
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

            ' For units that must be whole, the quantity is rounded again to an integer after the
            ' decimal formatting, so 2.6 becomes "3". If the quantity box has focus, Shift+End is
            ' sent to select the text from the cursor to the end.
            If X_Unidade_Inteira = True Then
                txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#0")
                If ActiveControl.Name = txt_NrQuantidade.Name Then
                    SendKeys.Send("+{END}")
                End If
            End If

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

            ed_TotalQuantidade.Text = Format(ed_TotalQuantidade.Text, "Standard")
            ed_TotalVl_Produtos.Text = Format(ed_TotalVl_Produtos.Text, "Standard")

            ' The line total is always recomputed from the quantity and unit price already rounded
            ' above, and it replaces the VL_TOTAL loaded from the row. For example, 3 × 2.50 gives
            ' 7.5, which is shown as "7.50".
            ed_VlTotal.Text = CDbl(txt_NrQuantidade.Text) * CDbl(txt_VlUnitario.Text)
            ed_VlTotal.Text = Format(ed_VlTotal.Text, "Standard")

            txt_VlDesconto.Text = Format(txt_VlDesconto.Text, "Standard")
            txt_PrDesconto.Text = Format(txt_PrDesconto.Text, "Standard")

            txt_VlAcrescimo.Text = Format(txt_VlAcrescimo.Text, "Standard")
            txt_PrAcrescimo.Text = Format(txt_PrAcrescimo.Text, "Standard")

            st_Status.Text = "Pronto."

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds dgv_Detalhamento to a new DataSet filled from the items query, restores the saved
    ''' selection and scroll position, and colors cancelled rows.
    ''' </summary>
    Private Sub Carrega_Grid_Itens()
        Try
            Dim DsGrd As New DataSet
            Dim BsGrd As New BindingSource
            Dim GradeItens As OleDbDataAdapter

            st_Status.Text = "Aguarde... Pesquisando Itens."
            Application.DoEvents()

            Loading_Inicia()

            ' The adapter is given the connection string of ConexaoBd.CnBanco and opens its own
            ' connection for the fill.
            GradeItens = New OleDbDataAdapter(RetornarSqlPesquisaItens(), ConexaoBd.CnBanco.ConnectionString)

            GradeItens.Fill(DsGrd, "SEL_PDV_PRE_VENDA_ITENS")

            BsGrd.DataSource = DsGrd
            BsGrd.DataMember = DsGrd.Tables("SEL_PDV_PRE_VENDA_ITENS").TableName

            dgv_Detalhamento.DataSource = BsGrd

            If dgv_Detalhamento.RowCount = 0 Then
                st_Status.Text = "Nenhum Registro Localizado."
            Else
                If dgv_Detalhamento.RowCount > 0 Then
                    dgv_Detalhamento.ClearSelection()
                    ' A Linha_Atual of zero or more reselects that row and scrolls back to
                    ' iTopRow, so the user's place in the grid is kept after a reload.
                    If Linha_Atual >= 0 Then
                        dgv_Detalhamento.Rows(0).Selected = False
                        dgv_Detalhamento.Rows(Linha_Atual).Selected = True
                        dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
                        dgv_Detalhamento.FirstDisplayedScrollingRowIndex = iTopRow
                    End If
                End If
            End If

            If dgv_Detalhamento.RowCount > 0 Then
                For contador As Integer = 0 To dgv_Detalhamento.RowCount - 1

                    ' The Cancelado column comes from the query. Rows marked "Sim" are painted
                    ' IndianRed, and all other rows are set back to white so no old coloring
                    ' remains.
                    If dgv_Detalhamento.Rows(contador).Cells("Cancelado").Value = "Sim" Then
                        dgv_Detalhamento.Rows(contador).DefaultCellStyle.BackColor = Drawing.Color.IndianRed
                    Else
                        dgv_Detalhamento.Rows(contador).DefaultCellStyle.BackColor = Drawing.Color.White
                    End If

                Next
            End If

            Loading_Fim()

            st_Status.Text = "Pronto."

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Builds the grid query for every item of the pre-sale in ed_Pedido, ordered by item code.
    ''' CLng throws if that text is not numeric, and the calling method's handler catches it.
    ''' </summary>
    Private Function RetornarSqlPesquisaItens() As String
        Dim Sql As New StringBuilder
        Sql.AppendLine("SELECT *, ")
        ' X_CANCELADO equal to 1 becomes 'Sim'. Any other value, including NULL, becomes 'Não',
        ' because the comparison is not true.
        Sql.AppendLine("       IIF(X_CANCELADO = 1, 'Sim', 'Não') AS Cancelado ")
        Sql.AppendLine("FROM   DBO.SEL_PDV_PRE_VENDA_ITENS ")
        Sql.AppendLine($"WHERE  CD_PRE_VENDA = {CLng(ed_Pedido.Text)} ")
        Sql.AppendLine($"ORDER  BY CD_ITEM ")

        Return Sql.ToString
    End Function


End Class

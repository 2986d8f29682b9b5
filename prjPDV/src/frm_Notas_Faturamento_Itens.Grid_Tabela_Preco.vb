' Loads the invoice items for the number in ed_Lancamento into dgv_Detalhamento, renumbers those
' items in sequence, aligns the grid headers, and fills price and special-discount fields for the
' product in txt_Produto. Item queries are keyed only by ed_Lancamento. The price and discount
' lookups read the client, payment form and wallet from the frm_Notas_Faturamento form. Both
' lookup routines try the most specific database row first and fall back to broader ones. Every
' routine sets st_Status, calls Application.DoEvents so the label repaints before a blocking
' query, and passes any exception to Trata_Erros along with its own method name.
Imports ADODB.CursorLocationEnum
Imports System.Math

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

#Region "Carrega Grids"
    ''' <summary>
    ''' Rebinds the item grid from a fresh DataSet on each call, then restores the selected row and
    ''' scroll position that the form keeps in Linha_Atual and iTopRow.
    ''' </summary>
    Private Sub Carrega_Grid_Itens()
        Try
            Dim mDataSet As System.Data.DataSet = New System.Data.DataSet

            Dim Bind As BindingSource = New BindingSource

            Dim SQL As String
            ' VL_LIQUIDO is derived as VL_TOTAL minus VL_DESCONTO_ITEM, so a total of 100 with an
            ' item discount of 15 shows 85. The CASE picks DS_EXTENSAO_CONTABIL_AVISTA when
            ' CD_TIPO_PAGAMENTO is 0. Val turns non-numeric text into 0, so an empty ed_Lancamento
            ' queries number 0.
            SQL = "SELECT CD_ID, CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, CD_IDENTIFICACAO, CD_CME, CD_VENDEDOR, " & _
                  "CD_USUARIO, CD_USUARIOAT, DS_MATERIAL, DS_UNIDADE, DS_SITTRIBUTARIA, DS_NATUREZA, DS_CFOP, " & _
                  "DS_CME, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, (VL_TOTAL - VL_DESCONTO_ITEM) AS VL_LIQUIDO, PR_DESCONTO, VL_DESCONTO_ITEM, " & _
                  "VL_DESCONTO_RATEADO, Al_ICMS, Al_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, PR_REDUCAO, PR_COMISSAO, " & _
                  "VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, Vl_IPI, Vl_PIS, Vl_COFINS, VL_COMISSAO, VL_FRETE, VL_SEGURO, VL_OUTRAS, CD_ID, DT_CADASTRO, " & _
                  "DT_ATUALIZACAO, DS_VENDEDOR, DS_LOGIN, DS_LOGINAT, NR_QUANTIDADE_ENTREGUE, CD_LOTE, DS_LOTE, DS_INFO_ADICIONAL_NFE, DS_MOTIVO_VL_UNITARIO, " & _
                  "CD_CONTA_CTB, CD_CLIENTE, CD_EMPRESA, CD_FILIAL, DT_EMISSAO, X_VENDA_ORDEM, CD_ENTIDADE_VENDA_ORDEM, " & _
                  "DS_ENTIDADE_VENDA_ORDEM, X_MOVIMENTA_LIMITE_CREDITO, VL_UNITARIO_MOEDA, VL_TOTAL_MOEDA, " & _
                  "VL_UNITARIO_PAUTA_FILIAL, VL_UNITARIO_PAUTA_ENTIDADE, CD_UNIDADE_CONVERSAO, NR_QUANTIDADE_CONVERTIDA, " & _
                  "VL_UNITARIO_CONVERTIDO, DS_UNIDADE_CONVERSAO, NR_FATOR_CONVERSAO, X_EXPORTACAO, X_PROMOCAO, CD_TABELA_PRECO, DS_TABELA_PRECO, " & _
                  "VL_OUTRAS_ICMS, VL_ISENTAS_ICMS, CD_CONTA_GERENCIAL_SAIDA, CD_CONTA_GERENCIAL_ENTRADA, " & _
                  "CD_CENTRO_CUSTO_VENDA, CD_CENTRO_CUSTO_COMPRA, VL_TOTAL_NF, VL_PRODUTOS, VL_SERVICOS, " & _
                  "NR_MARGEM_ST_MATERIAL, AL_ICMS_DENTRO_UF_MATERIAL, X_IPI_BICMS, X_IPI_BICMSST, CD_NCM, " & _
                  "CASE WHEN CD_TIPO_PAGAMENTO = 0 THEN DS_EXTENSAO_CONTABIL_AVISTA ELSE DS_EXTENSAO_CONTABIL END AS DS_EXTENSAO_CONTABIL, " & _
                  "DS_LOGIN_USUARIO_AUTORIZOU_DESCONTO, CD_ALMOXARIFADO " & _
                  "FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS " & _
                  "WHERE (CD_LANCAMENTO = " & CLng(Val(ed_Lancamento.Text)) & ") ORDER BY CD_ITEM"

            ' DoEvents lets the status text paint before the query blocks the UI thread.
            st_Status.Text = "Aguarde... Pesquisando Itens."
            Application.DoEvents()

            Loading_Inicia()
            Set_Data_Pesquisa(SQL, mDataSet, "SEL_NOTAS_FATURAMENTO_ITENS", 0)

            ' The grid binds through a BindingSource whose DataMember is the table name given to
            ' Set_Data_Pesquisa, so both must use the same name.
            Bind.DataSource = mDataSet
            Bind.DataMember = mDataSet.Tables("SEL_NOTAS_FATURAMENTO_ITENS").TableName

            dgv_Detalhamento.DataSource = Bind

            ' An empty result only changes the status text, and no selection is attempted on an
            ' empty grid.
            If dgv_Detalhamento.RowCount = 0 Then
                st_Status.Text = "Nenhum Registro Localizado."
            ElseIf dgv_Detalhamento.RowCount > 0 Then
                ' Binding selects a row by default, so the selection is cleared before the saved
                ' row is restored. A negative Linha_Atual leaves no row selected.
                dgv_Detalhamento.ClearSelection()
                If Linha_Atual >= 0 Then

                    dgv_Detalhamento.Rows(0).Selected = False

                    ' Linha_Atual must be a valid index into the reloaded rows. An index past the
                    ' end throws, and the Catch then skips Loading_Fim and the final status.
                    dgv_Detalhamento.Rows(Linha_Atual).Selected = True
                    dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
                    ' iTopRow puts the scroll offset back to where it was before the reload.
                    dgv_Detalhamento.FirstDisplayedScrollingRowIndex = iTopRow
                End If
            End If


            ' Loading_Fim is reached only on success and pairs with the Loading_Inicia call above.
            Loading_Fim()

            Dim SQL_Count As String = String.Empty

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                   "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Renumbers CD_ITEM as 1, 2, 3 and so on, following the current CD_ITEM order, for every item
    ''' of the number in ed_Lancamento.
    ''' </summary>
    Private Sub Atualiza_Item()
        Try


            ' A client-side cursor is used so that RecordCount is populated. The loop reads old
            ' item numbers from this snapshot while the UPDATEs change the table.
            Dim mRs As New ADODB.Recordset
            With mRs
                .ActiveConnection = CnBanco
                .CursorLocation = adUseClient
            End With

            Dim SQL As String
            st_Status.Text = "Aguarde... Atualizando Itens."
            Application.DoEvents()


            SQL = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE (CD_LANCAMENTO = " & CLng(Val(ed_Lancamento.Text)) & ") ORDER BY CD_ITEM"
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, mRs, SQL)
            SQL = String.Empty

            ' With no items, nothing is updated and GravarMD5 is not called.
            If (mRs.RecordCount > 0) Then
                Dim ItemAtual As Integer = 1
                mRs.MoveFirst()
                While (Not mRs.EOF)
                    ' Ascending order keeps each UPDATE aimed at one row when the item numbers are
                    ' distinct and at least 1. For items 1, 4 and 7: 1 becomes 1, 4 becomes 2,
                    ' then 7 becomes 3. Every new number is at most the old one, and lower numbers
                    ' have already been moved.
                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS SET CD_ITEM = " & ItemAtual & " WHERE (CD_LANCAMENTO = " & CLng(Val(ed_Lancamento.Text)) & ") AND (CD_ITEM = " & mRs("CD_ITEM").Value & ")")
                    ItemAtual = ItemAtual + 1
                    mRs.MoveNext()
                End While

                ' Called with the same CD_LANCAMENTO filter, only after at least one row was
                ' renumbered.
                GravarMD5(String.Format("CD_LANCAMENTO = {0}", CLng(Val(ed_Lancamento.Text))), "TBL_NOTAS_FATURAMENTO_ITENS", "")
            End If

            ' The recordset was opened before the RecordCount check, so it is closed on both
            ' paths.
            mRs.Close()

            mRs = Nothing

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                   "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Looks up columns by name, so a column missing from the bound DataSet throws, and every
    ''' alignment after it is skipped.
    ''' </summary>
    Private Sub Alinha_Header()
        Try

            dgv_Detalhamento.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("CD_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Detalhamento.Columns("DS_UNIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_CFOP").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_EXTENSAO_CONTABIL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_SITTRIBUTARIA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("CD_CME").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_CME").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Detalhamento.Columns("CD_NCM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("CD_CONTA_CTB").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("NR_QUANTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_UNITARIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_DESCONTO_RATEADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_ICMS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_OUTRAS_ICMS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_ISENTAS_ICMS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("DS_UNIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' Turned off after the first binding, so the columns built from the query stay fixed
            ' when the grid is rebound.
            dgv_Detalhamento.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                   "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Fills unit price, discount and commission from the client's price table. The first attempt
    ''' uses the row tied to the note's payment form or wallet. The fallback uses the row with
    ''' neither set. Fields stay unchanged when no row exists or the price is not positive.
    ''' </summary>
    Private Sub Get_Tabela_Preco()
        Try

            ' Without a numeric product code, none of the queries below can be built.
            If Not IsNumeric(txt_Produto.Text) Then
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Cliente."
            Application.DoEvents()

            Dim mRs As New ADODB.Recordset
            With mRs
                .ActiveConnection = CnBanco
                .CursorLocation = adUseClient
            End With

            Dim SQL As String

            ' The price table comes first from the client's own record.
            SQL = "SELECT CD_TABELA_PRECO FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & CLng(Val(frm_Notas_Faturamento.txt_Cliente.Text))
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, mRs, SQL)
            SQL = String.Empty

            ' A client row with a non-numeric CD_TABELA_PRECO, such as NULL, falls back to the
            ' client's table for the current company and branch. When the client row itself is
            ' missing, no fallback runs.
            If mRs.RecordCount > 0 Then
                If Not IsNumeric(mRs.Fields("CD_TABELA_PRECO").Value) Then


                    mRs.Close()

                    SQL = "SELECT CD_TABELA_PRECO FROM DBO.SEL_ENTIDADES_TABELA_PRECOS WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & _
                          " AND CD_ENTIDADE = " & CLng(Val(frm_Notas_Faturamento.txt_Cliente.Text))

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, mRs, SQL)
                    SQL = String.Empty
                End If
            End If

            ' This check applies to whichever recordset is now open: the client row or the company
            ' and branch row.
            If mRs.RecordCount > 0 Then

                If IsNumeric(mRs.Fields("CD_TABELA_PRECO").Value) Then

                    ' The code is copied before the recordset is closed and reused for the item
                    ' query.
                    Dim Tabela_Preco As Long = mRs.Fields("CD_TABELA_PRECO").Value

                    st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Forma Pagamento."
                    Application.DoEvents()


                    mRs.Close()

                    ' A row matches when either the payment form or the wallet of the note
                    ' matches, so one matching code is enough.
                    SQL = "SELECT VL_UNITARIO, PR_COMISSAO, VL_MINIMO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS " & _
                          "WHERE CD_TABELA_PRECO = " & Tabela_Preco & " AND CD_MATERIAL = " & txt_Produto.Text & " AND " & _
                                "(CD_FORMA_PAGAMENTO = " & CLng(Val(frm_Notas_Faturamento.txt_FrPagto.Text)) & " OR " & _
                                 "CD_CARTEIRA = " & CLng(Val(frm_Notas_Faturamento.txt_Carteira.Text)) & ")"


                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, mRs, SQL)
                    SQL = String.Empty


                    If mRs.RecordCount > 0 Then
                        ' A zero or negative VL_UNITARIO leaves every field as it was. The
                        ' commission is overwritten only by a positive value, so an existing
                        ' commission is kept otherwise.
                        If CDbl(mRs.Fields("VL_UNITARIO").Value) > 0 Then
                            lbl_Tabela_Preco.Text = Tabela_Preco
                            Cod_Tabela_Preco_Validar = Tabela_Preco
                            txt_VlUnitario.Text = mRs.Fields("VL_UNITARIO").Value
                            txt_PrDesconto.Text = mRs.Fields("PR_DESCONTO").Value
                            If CDbl(mRs.Fields("PR_COMISSAO").Value) > 0 Then
                                txt_PrComissao.Text = mRs.Fields("PR_COMISSAO").Value
                            End If

                            If CType(txt_PrDesconto.Text, Double) > 0 Then
                                ' The discount value is the unit price times the quantity times
                                ' the percentage. For example, 12.50 × 4 × 10 / 100 = 5. It is
                                ' computed only for a positive percentage, and CType throws if
                                ' txt_NrQuantidade is not numeric.
                                txt_VlDesconto.Text = (CType(txt_VlUnitario.Text, Double) * CType(txt_NrQuantidade.Text, Double)) * (CType(txt_PrDesconto.Text, Double) / 100)
                            End If

                        End If
                    Else
                        ' No payment-specific row exists, so the generic row for this table and
                        ' product is tried next.
                        st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Produto."
                        Application.DoEvents()

                        mRs.Close()

                        ' Only rows with both CD_FORMA_PAGAMENTO and CD_CARTEIRA null count as the
                        ' generic price.
                        SQL = "SELECT VL_UNITARIO, PR_COMISSAO, VL_MINIMO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS " & _
                              "WHERE CD_TABELA_PRECO = " & Tabela_Preco & " AND CD_MATERIAL = " & txt_Produto.Text & " AND " & _
                                    "CD_FORMA_PAGAMENTO IS NULL AND CD_CARTEIRA IS NULL"

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, mRs, SQL)
                        SQL = String.Empty

                        If mRs.RecordCount > 0 Then
                            If CDbl(mRs.Fields("VL_UNITARIO").Value) > 0 Then
                                lbl_Tabela_Preco.Text = Tabela_Preco
                                Cod_Tabela_Preco_Validar = Tabela_Preco
                                txt_VlUnitario.Text = mRs.Fields("VL_UNITARIO").Value
                                txt_PrDesconto.Text = mRs.Fields("PR_DESCONTO").Value
                                If CDbl(mRs.Fields("PR_COMISSAO").Value) > 0 Then
                                    txt_PrComissao.Text = mRs.Fields("PR_COMISSAO").Value
                                End If

                                If CType(txt_PrDesconto.Text, Double) > 0 Then
                                    txt_VlDesconto.Text = (CType(txt_VlUnitario.Text, Double) * CType(txt_NrQuantidade.Text, Double)) * (CType(txt_PrDesconto.Text, Double) / 100)
                                End If

                            End If
                        End If

                    End If


                End If
            End If

            ' Whichever recordset is open last is closed here.
            mRs.Close()

            mRs = Nothing

            st_Status.Text = "Pronto."


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                   "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Sets lbl_Desconto_especial from the client's special conditions, searched in this order:
    ''' product, then the product's subgroup, then the general row. The first row found wins. The
    ''' label is not cleared when nothing matches.
    ''' </summary>
    Private Sub Get_lbl_Desconto_Condicao_Especial()
        Try
            If Not IsNumeric(txt_Produto.Text) Then
                Exit Sub
            End If

            Dim Cd_Forma_Pagamento As String = ""

            ' A general special condition for the client takes precedence over the note's payment
            ' form.
            Cd_Forma_Pagamento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_FORMA_PAGAMENTO",
                                                     "SEL_ENTIDADES_CONDICOES_ESPECIAIS",
                                                     "CD_ENTIDADE = " & CLng(Val(frm_Notas_Faturamento.txt_Cliente.Text)) & " AND X_GERAL_CONDICAO_ESPECIAL = 1", "", "", False)

            ' The fallback looks for a special condition that uses exactly the payment form chosen
            ' on the note.
            If Not IsNumeric(Cd_Forma_Pagamento) Then
                Cd_Forma_Pagamento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name,
                                                         "CD_FORMA_PAGAMENTO",
                                                         "TBL_ENTIDADES_CONDICOES_ESPECIAIS",
                                                         "(CD_ENTIDADE = " & CLng(Val(frm_Notas_Faturamento.txt_Cliente.Text)) & ") AND (CD_FORMA_PAGAMENTO = " & CLng(Val(frm_Notas_Faturamento.txt_FrPagto.Text)) & ")", "", "", False)
            End If

            ' A client with no applicable payment form gets no special discount, and the method
            ' returns before Formata_Campos.
            If Not IsNumeric(Cd_Forma_Pagamento) Then
                Exit Sub
            End If


            Dim mRs As New ADODB.Recordset
            With mRs
                .ActiveConnection = CnBanco
                .CursorLocation = adUseClient
            End With

            Dim SQL As String
            ' This is the most specific level: the condition for this exact product.
            SQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS " & _
                  "WHERE (CD_ENTIDADE = " & CLng(Val(frm_Notas_Faturamento.txt_Cliente.Text)) & ") AND " & _
                         "(CD_FORMA_PAGAMENTO = " & Cd_Forma_Pagamento & ") AND " & _
                         "(CD_MATERIAL = " & txt_Produto.Text & ")"


            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, mRs, SQL)
            SQL = String.Empty

            ' Only PR_DESCONTO is used, although VL_VENDA is selected as well.
            If mRs.RecordCount > 0 Then

                lbl_Desconto_especial.Text = mRs.Fields("PR_DESCONTO").Value

            Else
                ' When no product-level row exists, the subgroup is read from the material record.
                st_Status.Text = "Aguarde... Pesquisando SubGrupo - Condições Especiais."
                Application.DoEvents()
                Dim Cd_SubGrupo As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)
                ' A material with no numeric subgroup skips the subgroup query and goes on to the
                ' general condition.
                If IsNumeric(Cd_SubGrupo) Then
                    ' State 1 is ADO's open state. The check avoids closing a recordset that is
                    ' already closed.
                    If mRs.State = 1 Then mRs.Close()

                    SQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS " & _
                    "WHERE (CD_ENTIDADE = " & CLng(Val(frm_Notas_Faturamento.txt_Cliente.Text)) & ") AND " & _
                           "(CD_FORMA_PAGAMENTO = " & Cd_Forma_Pagamento & ") AND " & _
                           "(CD_SUBGRUPO = " & Cd_SubGrupo & ")"

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, mRs, SQL)
                    SQL = String.Empty
                End If

                    ' When there is no numeric subgroup, mRs still holds the empty product query.
                    ' The IsNumeric test sends that case straight to the general level.
                    If IsNumeric(Cd_SubGrupo) AndAlso mRs.RecordCount > 0 Then
                        lbl_Desconto_especial.Text = mRs.Fields("PR_DESCONTO").Value
                    Else
                        If mRs.State = 1 Then mRs.Close()

                        ' The general level is the row with neither subgroup nor material set for
                        ' this client and payment form.
                        SQL = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS " & _
                        "WHERE (CD_ENTIDADE = " & CLng(Val(frm_Notas_Faturamento.txt_Cliente.Text)) & ") AND " & _
                               "(CD_FORMA_PAGAMENTO = " & Cd_Forma_Pagamento & ") AND " & _
                               "(CD_SUBGRUPO IS NULL AND CD_MATERIAL IS NULL)"

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, mRs, SQL)

                        If mRs.RecordCount > 0 Then
                            lbl_Desconto_especial.Text = mRs.Fields("PR_DESCONTO").Value
                        End If
                    End If

            End If


            ' Every branch leaves mRs open after its last query, so a single Close covers them
            ' all.
            mRs.Close()

            mRs = Nothing

            ' Formata_Campos runs only after a payment form was found, whether or not a discount
            ' row matched.
            Call Formata_Campos()
            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                   "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

End Class

' Loads the items of the budget whose code is in lbl_Cod into the detail grid, and looks up a
' stock nature code for the product typed in txt_Produto. Carrega_Grid_Itens joins material and
' service lines into one query, binds the result through Bs_Pesquisa_Item, restores the previous
' selection, and fills the total and average boxes using one of two calculation modes.
' Busca_Natureza tries four sources in turn and returns the first numeric code it finds. At each
' source it picks one of two columns based on Verifica_UF_Filial_Entidade for the branch and the
' client.
Imports System.Data.SqlClient
Imports MRG.Controls.UI
Imports System.Deployment.Application
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports nMivorio.Configuracoes.Compartilhamento
Imports System.Security.Cryptography
Imports ADODB
Imports pririro.Fiscal
Imports BemaFiscal
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Design
Imports Mivorio.TEF
Imports Caliburn.Micro
Imports nMivorio.Tools
Imports Mivorio.Mapper
Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

#Region "< Procedimentos >"

#Region "< Carrega Grids >"
    ''' <summary>
    ''' Rebuilds the item grid from the database and recomputes the summary boxes from the loaded
    ''' DataTable, not from the grid cells.
    ''' </summary>
    Private Sub Carrega_Grid_Itens()
        Try
            ' Clearing first means a non-numeric budget code leaves the grid empty rather than
            ' showing the previous budget's items.
            Ds_Pesquisa_Item.Clear()

            ' Exits before the status bar and loading indicator are touched, so neither changes in
            ' this case.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            Dim Codigo_Orcamento As Long = 0
            If IsNumeric(lbl_Cod.Text) Then
                Codigo_Orcamento = CLng(lbl_Cod.Text)
            End If

            Dim Destino As String = String.Empty

            ' Material rows and service rows come from two views joined by UNION, which also drops
            ' identical rows. Services put literal 0 or '' in the columns they lack: acréscimo,
            ' promotion, discount indicator and authorising login. Column names come from the
            ' first SELECT. Every row gets the constant text 'Cancelar', and rows sort by CD_ITEM
            ' descending.
            Dim Str_Sql As String = "SELECT CD_ID, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, VL_VENDA, PR_LUCRO_CALCULADO, VL_UNITARIO_LIQUIDO, VL_TOTAL_LIQUIDO, " _
                                       & "PR_MARGEM_CALCULADA, VL_MARGEM_CALCULADA, VL_DESCONTO, PR_DESCONTO,PR_ACRESCIMO ," _
                                       & "VL_DESCONTO_RATEADO, VL_UNITARIO, NR_QUANTIDADE, VL_TOTAL, " _
                                       & "     X_PROMOCAO, " _
                                       & "'Cancelar' AS X_EXCLUIR_PRODUTO, NR_INDICADOR_DESCONTO     ," _
                                       & "       DS_LOGIN_AUTORIZOU_DESCONTO, VL_CUSTO_FINAL, X_CANCELADO  AS X_ITEM_CANCELADO   " _
                                       & "  FROM DBO.SEL_ORCAMENTOS_ITENS " _
                                       & "   WHERE (CD_ORCAMENTO = " & Codigo_Orcamento & ")" _
                                       & " UNION SELECT CD_ID, CD_ITEM, CD_SERVICO,  DS_SERVICO,  DS_UNIDADE, VL_VENDA, PR_LUCRO_CALCULADO, VL_UNITARIO_LIQUIDO, VL_TOTAL_LIQUIDO, " _
                                       & "PR_MARGEM_CALCULADA, VL_MARGEM_CALCULADA, VL_DESCONTO, PR_DESCONTO,0 ," _
                                       & "VL_DESCONTO_RATEADO, VL_UNITARIO, NR_QUANTIDADE, VL_TOTAL, " _
                                       & "0 AS X_PROMOCAO, " _
                                       & "'Cancelar' AS X_EXCLUIR_PRODUTO, 0 AS NR_INDICADOR_DESCONTO, '' AS DS_LOGIN_AUTORIZOU_DESCONTO, " _
                                       & "VL_CUSTO_FINAL, X_CANCELADO  AS X_ITEM_CANCELADO   " _
                                       & "  FROM DBO.SEL_ORCAMENTOS_SERVICOS WHERE (CD_ORCAMENTO = " & Codigo_Orcamento & ") " _
                                       & "ORDER BY CD_ITEM DESC"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens."
            ' Lets the status text repaint before the blocking query runs.
            Application.DoEvents()

            Loading_Inicia()
            ' Fills Ds_Pesquisa_Item; binding then goes to its first table, whatever name it
            ' carries.
            Set_Data_Pesquisa(Str_Sql, Ds_Pesquisa_Item, "SEL_ORCAMENTOS_ITENS", 0)
            Bs_Pesquisa_Item.DataSource = Ds_Pesquisa_Item
            Bs_Pesquisa_Item.DataMember = Ds_Pesquisa_Item.Tables(0).TableName
            dgv_Detalhamento.DataSource = Bs_Pesquisa_Item

            If dgv_Detalhamento.RowCount = 0 Then
                frm_Principal.st_Status.Text = "Nenhum Registro Localizado."
            ElseIf dgv_Detalhamento.RowCount > 0 Then
                dgv_Detalhamento.ClearSelection()

                ' Linha_Atual and iTopRow are form-level values that restore the highlighted row
                ' and scroll position after the reload; a negative Linha_Atual skips this.
                If Linha_Atual >= 0 Then
                    dgv_Detalhamento.Rows(0).Selected = False
                    dgv_Detalhamento.Rows(Linha_Atual).Selected = True
                    dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
                    dgv_Detalhamento.FirstDisplayedScrollingRowIndex = iTopRow
                End If

                If dgv_Detalhamento.RowCount > 0 Then

                    ' With X_Metodo_Calculo_Margem off, profit and margin percentages are plain
                    ' averages of the per-item values (sum divided by row count), while the margin
                    ' value is a sum. For example, items with PR_LUCRO_CALCULADO 10 and 30 give an
                    ' average of 20.
                    If Not X_Metodo_Calculo_Margem Then
                        ed_VlTotal_Media_Lucro.Text = CDbl(Ds_Pesquisa_Item.Tables(0).Compute("Sum(PR_LUCRO_CALCULADO)", "")) / dgv_Detalhamento.RowCount
                        ed_PrTotal_Media_Margem.Text = CDbl(Ds_Pesquisa_Item.Tables(0).Compute("Sum(PR_MARGEM_CALCULADA)", "")) / dgv_Detalhamento.RowCount
                        ed_VlTotal_Media_Margem.Text = CDbl(Ds_Pesquisa_Item.Tables(0).Compute("Sum(VL_MARGEM_CALCULADA)", ""))
                    Else
                        ' With the flag on, the figures are computed over the whole budget from
                        ' total cost and final value. For example, cost 80 and value 100 give
                        ' profit ((80-100)/80)*-100 = 25, margin percentage ((80-100)/100)*-100 =
                        ' 20 and margin value 20.
                        Dim CustoTotal As String = Calcula_Custo_Item()
                        Dim ValorFinal As String = 0
                        ' The text in ed_VlTotalNF is implicitly converted for the comparison.
                        ' When it is above zero it becomes the final value; otherwise the sum of
                        ' the items' net totals is used.
                        If ed_VlTotalNF.Text > 0 Then
                            ValorFinal = ed_VlTotalNF.Text
                        Else
                            ValorFinal = CDbl(Ds_Pesquisa_Item.Tables(0).Compute("Sum(VL_TOTAL_LIQUIDO) ", ""))
                        End If

                        ' CustoTotal and ValorFinal are strings, so VB converts them to numbers
                        ' for this arithmetic.
                        ed_VlTotal_Media_Lucro.Text = ((CustoTotal - ValorFinal) / CustoTotal) * -100
                        ed_PrTotal_Media_Margem.Text = ((CustoTotal - ValorFinal) / ValorFinal) * -100
                        ed_VlTotal_Media_Margem.Text = (ValorFinal - CustoTotal)

                    End If
                    ' Total quantity always comes from summing NR_QUANTIDADE, whichever mode was
                    ' used above. All four boxes are then formatted with "Standard", which adds
                    ' thousand separators and two decimals.
                    ed_VlTotal_Qtde.Text = CDbl(Ds_Pesquisa_Item.Tables(0).Compute("Sum(NR_QUANTIDADE)", ""))
                    ed_VlTotal_Media_Lucro.Text = Format(ed_VlTotal_Media_Lucro.Text, "Standard")
                    ed_VlTotal_Media_Margem.Text = Format(ed_VlTotal_Media_Margem.Text, "Standard")
                    ed_PrTotal_Media_Margem.Text = Format(ed_PrTotal_Media_Margem.Text, "Standard")
                    ed_VlTotal_Qtde.Text = Format(ed_VlTotal_Qtde.Text, "Standard")
                End If
            End If

            ' Runs only on the normal path, after the non-numeric early exit has been ruled out.
            Loading_Fim()

            Destino = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Errors are reported through Trata_Erros with the method name appended, so the caller
            ' receives no exception.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
#End Region

#End Region


#Region "< Funções >"

#Region "< Buscar Natureza de Estoque >"
    ''' <summary>
    ''' Returns the nature code for the product through a four-level fallback: company-specific
    ''' material setting, material record, material subgroup, then branch. The first level that
    ''' yields a numeric value ends the search.
    ''' </summary>
    Private Function Busca_Natureza() As Long
        ' Stays 0 when the product code is not numeric, when no level yields a number, or when an
        ' exception is caught below.
        Busca_Natureza = 0
        Try

            Dim Codigo_Produto As String = txt_Produto.Text

            ' Every lookup depends on a numeric product code; otherwise the method goes straight
            ' to the status update and returns 0.
            If IsNumeric(Codigo_Produto) Then

                Dim Str_Sql As String = ""

                Dim Natureza As String = ""

                Dim rsBuscaNatureza As New ADODB.Recordset

                With rsBuscaNatureza
                    .ActiveConnection = cnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' First level: the material's setting for the current company (Codigo_Empresa).
                Str_Sql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF " _
                           & "FROM DBO.SEL_MATERIAIS_CME_EMPRESA " _
                           & "WHERE CD_MATERIAL = " & Codigo_Produto & " AND CD_EMPRESA = " & Codigo_Empresa

                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rsBuscaNatureza, Str_Sql)

                Str_Sql = String.Empty

                ' The inner Try/Finally closes the recordset even if reading a field or converting
                ' txt_Cliente throws. The exception still reaches the outer Catch.
                Try
                If rsBuscaNatureza.RecordCount > 0 Then

                    ' When Verifica_UF_Filial_Entidade returns True, CD_CME_DUF is read; otherwise
                    ' CD_CME_FUF. CInt on txt_Cliente must succeed, or the outer Catch returns 0.
                    ' The same rule repeats at each level.
                    If Verifica_UF_Filial_Entidade(Codigo_Filial, CInt(txt_Cliente.Text)) = True Then

                        If IsNumeric(rsBuscaNatureza.Fields("CD_CME_DUF").Value) Then

                            Natureza = rsBuscaNatureza.Fields("CD_CME_DUF").Value

                        End If
                    Else

                        If IsNumeric(rsBuscaNatureza.Fields("CD_CME_FUF").Value) Then

                            Natureza = rsBuscaNatureza.Fields("CD_CME_FUF").Value

                        End If
                    End If
                End If

                Finally
                ' A State of 1 is the ADO open state, so only an open recordset is closed.
                If rsBuscaNatureza.State = 1 Then rsBuscaNatureza.Close()
                rsBuscaNatureza = Nothing
                End Try

                ' A numeric result returns at once, so later levels are queried only when earlier
                ' ones found nothing usable.
                If IsNumeric(Natureza) Then
                    Return CLng(Natureza)
                End If

                Dim rsBuscaNaturezaProduto As New ADODB.Recordset

                frm_Principal.st_Status.Text = "Aguarde... " & "Buscando Natureza Estoque Cadastro Produto."
                Application.DoEvents()

                With rsBuscaNaturezaProduto
                    .ActiveConnection = cnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    If .State = 1 Then .Close()
                End With

                ' Second level: the columns of the same name on the material's own record,
                ' independent of company.
                Str_Sql = "SELECT CD_CME_DUF, CD_CME_FUF " _
                            & "FROM DBO.TBL_MATERIAIS " _
                            & "WHERE CD_MATERIAL = " & Codigo_Produto & ""

                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rsBuscaNaturezaProduto, Str_Sql)

                Str_Sql = String.Empty

                Try
                If rsBuscaNaturezaProduto.RecordCount > 0 Then

                    If Verifica_UF_Filial_Entidade(Codigo_Filial, CInt(txt_Cliente.Text)) = True Then

                        If IsNumeric(rsBuscaNaturezaProduto.Fields("CD_CME_DUF").Value) Then

                            Natureza = rsBuscaNaturezaProduto.Fields("CD_CME_DUF").Value

                        End If
                    Else

                        If IsNumeric(rsBuscaNaturezaProduto.Fields("CD_CME_FUF").Value) Then

                            Natureza = rsBuscaNaturezaProduto.Fields("CD_CME_FUF").Value

                        End If
                    End If

                End If

                Finally
                If rsBuscaNaturezaProduto.State = 1 Then rsBuscaNaturezaProduto.Close()
                rsBuscaNaturezaProduto = Nothing
                End Try

                If IsNumeric(Natureza) Then
                    Return CLng(Natureza)
                End If

                frm_Principal.st_Status.Text = "Aguarde... " & "Buscando Natureza Estoque SubGrupo."
                Application.DoEvents()

                Dim rsBuscaNaturezaSubGrupo As New ADODB.Recordset

                With rsBuscaNaturezaSubGrupo
                    .ActiveConnection = cnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    If .State = 1 Then .Close()
                End With

                ' Third level: the subgroup that the material belongs to, reached through the
                ' CD_SUBGRUPO join.
                Str_Sql = "SELECT dbo.TBL_MATERIAIS.CD_MATERIAL, dbo.TBL_MATERIAIS_SUBGRUPO.CD_CME_DUF, dbo.TBL_MATERIAIS_SUBGRUPO.CD_CME_FUF " _
                                & "FROM dbo.TBL_MATERIAIS INNER JOIN " _
                                & "dbo.TBL_MATERIAIS_SUBGRUPO ON dbo.TBL_MATERIAIS.CD_SUBGRUPO = dbo.TBL_MATERIAIS_SUBGRUPO.CD_SUBGRUPO " _
                                & "WHERE dbo.TBL_MATERIAIS.CD_MATERIAL = " & Codigo_Produto & ""

                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rsBuscaNaturezaSubGrupo, Str_Sql)

                Str_Sql = String.Empty

                Try
                If rsBuscaNaturezaSubGrupo.RecordCount > 0 Then

                    If Verifica_UF_Filial_Entidade(Codigo_Filial, CInt(txt_Cliente.Text)) = True Then

                        If IsNumeric(rsBuscaNaturezaSubGrupo.Fields("CD_CME_DUF").Value) Then

                            Natureza = rsBuscaNaturezaSubGrupo.Fields("CD_CME_DUF").Value

                        End If
                    Else

                        If IsNumeric(rsBuscaNaturezaSubGrupo.Fields("CD_CME_FUF").Value) Then

                            Natureza = rsBuscaNaturezaSubGrupo.Fields("CD_CME_FUF").Value

                        End If
                    End If
                End If

                Finally
                If rsBuscaNaturezaSubGrupo.State = 1 Then rsBuscaNaturezaSubGrupo.Close()
                rsBuscaNaturezaSubGrupo = Nothing
                End Try

                If IsNumeric(Natureza) Then
                    Return CLng(Natureza)
                End If

                frm_Principal.st_Status.Text = "Aguarde... " & "Buscando Natureza Estoque Filial."
                Application.DoEvents()

                Dim rsBuscaNaturezaFilial As New ADODB.Recordset

                With rsBuscaNaturezaFilial
                    .ActiveConnection = cnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    If .State = 1 Then .Close()
                End With

                ' Fourth level: the branch's setting for Codigo_Filial, which applies to any
                ' product.
                Str_Sql = "SELECT CD_CME_DUF, CD_CME_FUF " _
                            & "FROM DBO.TBL_EMPRESAS_FILIAIS " _
                            & "WHERE CD_FILIAL = " & Codigo_Filial & ""

                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rsBuscaNaturezaFilial, Str_Sql)

                Str_Sql = String.Empty

                Try
                If rsBuscaNaturezaFilial.RecordCount > 0 Then
                    If Verifica_UF_Filial_Entidade(Codigo_Filial, CInt(txt_Cliente.Text)) = True Then

                        If IsNumeric(rsBuscaNaturezaFilial.Fields("CD_CME_DUF").Value) Then

                            Natureza = rsBuscaNaturezaFilial.Fields("CD_CME_DUF").Value

                        End If
                    Else

                        If IsNumeric(rsBuscaNaturezaFilial.Fields("CD_CME_FUF").Value) Then

                            Natureza = rsBuscaNaturezaFilial.Fields("CD_CME_FUF").Value

                        End If
                    End If
                End If

                Finally
                If rsBuscaNaturezaFilial.State = 1 Then rsBuscaNaturezaFilial.Close()
                rsBuscaNaturezaFilial = Nothing
                End Try

                ' The last level: if this value is not numeric either, the function falls through
                ' and returns 0.
                If IsNumeric(Natureza) Then
                    Return CLng(Natureza)
                End If
            End If

            ' Reached only when no level returned a code, so after an early return the status bar
            ' keeps the last "Aguarde..." message.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Any failure, including a non-numeric client for CInt, is reported here, and the
            ' function returns its default of 0.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Function

#End Region

#End Region

End Class

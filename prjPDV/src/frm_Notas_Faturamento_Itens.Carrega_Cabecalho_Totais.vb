' Copies invoice header fields from the parent invoice form and the main form, then sums the
' invoice's item values with one SQL aggregate query and shows them. The totals query filters on
' ed_Lancamento.Text, which Carrega_Dados_Cabecalho fills, so the header should be loaded first.
' Both methods pass errors to Trata_Erros along with the method name.
Imports System.Math
Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

    Private Sub Carrega_Dados_Cabecalho()
        Try
            st_Status.Text = "Aguarde... Carregando dados Padrão."
            ' DoEvents lets the status text repaint before the work continues.
            Application.DoEvents()
            ed_Lancamento.Text = frm_Notas_Faturamento.lbl_Cod.Text
            ed_Cliente.Text = frm_Notas_Faturamento.txt_Cliente.Text
            lbl_Cliente.Text = frm_Notas_Faturamento.lbl_Cliente.Text
            ed_Documento.Text = frm_Notas_Faturamento.ed_Documento.Text
            Ds_UF_Filial = frm_Principal.st_UF.Text
            ' A non-numeric entry leaves Cod_Vendedor_Indicador with whatever value it already
            ' had.
            If IsNumeric(frm_Notas_Faturamento.txt_Vendedor_Indicador_Venda.Text) Then
                Cod_Vendedor_Indicador = frm_Notas_Faturamento.txt_Vendedor_Indicador_Venda.Text
            End If
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Carrega_Totais_Itens()
        Try
            st_Status.Text = "Aguarde... Atualizando Totais dos Itens."
            Application.DoEvents()
            Dim SQL As String
            ' An empty Source means the recordset has not been opened yet, so the query is built
            ' only on the first call, and its filter value is fixed then.
            If TbNotaFaturamento_Total.Source = "" Then
                With TbNotaFaturamento_Total
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                    ' Val then CLng turns "12abc" into 12 and an empty box into 0, so the filter
                    ' is always a number. ISNULL makes an invoice with no items give zeros instead
                    ' of NULL sums.
                    SQL = "SELECT ISNULL(COUNT(*),0) AS NR_QUANTIDADE, ISNULL(SUM(VL_PIS),0) AS VL_PIS, ISNULL(SUM(VL_COFINS),0) AS VL_COFINS, ISNULL(SUM(VL_TOTAL),0) AS VL_PRODUTOS, ISNULL(SUM(VL_BASE_ICMS),0) AS VL_BASE_ICMS, ISNULL(SUM(VL_BASE_ICMS_SUBST),0) AS VL_BASE_ICMS_SUBST, ISNULL(SUM(VL_ICMS),0) AS VL_ICMS, ISNULL(SUM(VL_IPI),0) AS VL_IPI, ISNULL(SUM(VL_ICMS_SUBST),0)  AS VL_ICMS_SUBST, ISNULL(SUM(VL_DESCONTO_ITEM),0) AS VL_DESCONTO FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE (CD_LANCAMENTO = " & CStr(CLng(Val(ed_Lancamento.Text))) & ")"
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaFaturamento_Total, SQL)
                    SQL = String.Empty
                End With
            End If

            With TbNotaFaturamento_Total
                ' Requery runs the stored SQL again, so items saved since the last call are
                ' counted.
                .Requery()

                ed_TotalQuantidade.Text = .Fields("NR_QUANTIDADE").Value
                ed_TotalVlBase_ICMS.Text = .Fields("Vl_BASE_ICMS").Value
                ed_TotalVlBase_ICMSSubst.Text = .Fields("Vl_BASE_ICMS_SUBST").Value
                ed_TotalVl_ICMS.Text = .Fields("VL_ICMS").Value
                ed_TotalVl_ICMSSubst.Text = .Fields("VL_ICMS_SUBST").Value
                ed_TotalVl_IPI.Text = .Fields("Vl_IPI").Value
                ed_TotalVl_Produtos.Text = .Fields("VL_PRODUTOS").Value
                ed_TotalVl_PIS.Text = .Fields("VL_PIS").Value
                ed_TotalVl_Cofins.Text = .Fields("VL_COFINS").Value
                ed_TotalVl_Desconto.Text = .Fields("VL_DESCONTO").Value
                ' The net total is products minus discount, for example 100 - 5 = 95.
                ed_VlTotal_Liquido.Text = CDbl(.Fields("VL_PRODUTOS").Value) - CDbl(.Fields("VL_DESCONTO").Value)
            End With

            ' The grid and field formatting are refreshed only after the totals are filled in.
            Carrega_Grid_Itens()
            Formata_Campos()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

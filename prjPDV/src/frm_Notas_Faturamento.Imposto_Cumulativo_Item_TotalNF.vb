' Writes the withholding-tax note (PIS, COFINS, CSLL and the total of all six retained taxes) into
' the invoice data, either per service item or once for the whole invoice. Both methods first run
' the cumulative-retention stored procedure for the invoice code in lbl_Cod, so the retained
' values they read are the ones it just recalculated. Nr_Metodo_Gerar_Observacao_Imposto_Servico
' then decides which note is written: the item version stops when it is 1, and the invoice version
' stops when it is 0. Each method builds its text from "Retenções de Impostos:" plus the nonzero
' amounts and appends it to the existing column. Errors go to Trata_Erros.
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    Private Sub Gerar_Informacoes_Imposto_Cumulativo_Item()
        Try

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Valores Retenção Pis/Cofins/Csll."
            ' DoEvents lets the status bar repaint before the blocking database call; later
            ' DoEvents calls serve the same purpose.
            Application.DoEvents()

            ' A non-numeric label text makes CLng throw; the outer Catch reports it and nothing is
            ' executed.
            Dim Cd_Lancamento As Long = CLng(lbl_Cod.Text)

            ' The procedure runs before the mode check, so retained values are refreshed even when
            ' no note is written.
            CnBanco.Execute("PROCEDURE_NOTAS_FATURAMENTO_RETENCAO_IMPOSTOS_CUMULATIVO " & Cd_Lancamento)

            'PROCEDURE_NOTAS_FATURAMENTO_RETENCAO_IMPOSTOS_CUMULATIVO
            If Nr_Metodo_Gerar_Observacao_Imposto_Servico = 1 Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Retenção Pis/Cofins/CSLL."
            Application.DoEvents()

            Dim rst As New ADODB.Recordset
            Dim Ds_SQL As String = ""
            Dim Vl_TotalRetencao As String = 0

            With rst
                .ActiveConnection = CnBanco
                ' 3 is adUseClient; a client cursor makes RecordCount give the real row count
                ' rather than -1.
                .CursorLocation = 3
            End With

            ' The WHERE clause keeps only items with a positive PIS/COFINS/CSLL sum.
            ' VL_TOTAL_RETENCOES adds all six retained taxes per row, so it can exceed the three
            ' amounts listed. A NULL in any of them makes the sum NULL.
            Ds_SQL = "SELECT " &
                     "CD_LANCAMENTO, " &
                     "CD_ITEM, " &
                     "CD_CME, " &
                     "NR_QUANTIDADE, " &
                     "VL_TOTAL, " &
                     "VL_COFINS_RETIDO, " &
                     "VL_PIS_RETIDO, " &
                     "VL_CSLL_RETIDO, " &
                     "VL_SOMATORIO_PIS_COFINS_CSLL, " &
                     "DS_INFO_ADICIONAL_NFE, " &
                     "( VL_ISS_RETIDO + VL_INSS_RETIDO + VL_CSLL_RETIDO + VL_PIS_RETIDO+  VL_IRRF_RETIDO +  VL_COFINS_RETIDO) AS VL_TOTAL_RETENCOES " &
                     "FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS " &
                     "WHERE VL_SOMATORIO_PIS_COFINS_CSLL > 0 " &
                     "AND CD_LANCAMENTO = " & Cd_Lancamento

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rst, Ds_SQL)
            Ds_SQL = String.Empty

            Try
            If rst.RecordCount > 0 Then
                Dim Ds_Observacao As String = "Retenções de Impostos:"
                Dim Ja_INFO_ADICIONAL_NFE As String = String.Empty
                Const Texto_Ret_Impostos As String = "Retenções de Impostos:"

                While rst.EOF = False

                    ' A NULL note is treated as empty so that IndexOf below works.
                    Ja_INFO_ADICIONAL_NFE = IIf(IsDBNull(rst.Fields("DS_INFO_ADICIONAL_NFE").Value) = False, rst.Fields("DS_INFO_ADICIONAL_NFE").Value, String.Empty)
                    Vl_TotalRetencao = rst.Fields("VL_TOTAL_RETENCOES").Value


                    ' Items whose note already contains the header are skipped, so repeated runs
                    ' do not add the text twice.
                    If Ja_INFO_ADICIONAL_NFE.IndexOf(Texto_Ret_Impostos) = -1 Then

                        ' The query already requires VL_SOMATORIO_PIS_COFINS_CSLL > 0, so this
                        ' holds for every returned row, and the header is written even if all
                        ' three amounts are zero. A NULL amount makes CDbl throw, which ends the
                        ' loop through the outer Catch.
                        If CDbl(rst.Fields("VL_PIS_RETIDO").Value) > 0 Or CDbl(rst.Fields("VL_COFINS_RETIDO").Value) > 0 Or CDbl(rst.Fields("VL_CSLL_RETIDO").Value) > 0 Or CDbl(rst.Fields("VL_SOMATORIO_PIS_COFINS_CSLL").Value) > 0 Then

                            If CDbl(rst.Fields("VL_PIS_RETIDO").Value) > 0 Then
                                ' "Standard" gives two decimals with group separators of the
                                ' current culture. For example, 1234.5 becomes "1.234,50" under
                                ' pt-BR.
                                Ds_Observacao &= " PIS: R$ " & Format(CDbl(rst.Fields("VL_PIS_RETIDO").Value), "Standard")
                            End If

                            If CDbl(rst.Fields("VL_COFINS_RETIDO").Value) > 0 Then
                                Ds_Observacao &= " COFINS: R$ " & Format(CDbl(rst.Fields("VL_COFINS_RETIDO").Value), "Standard")
                            End If

                            If CDbl(rst.Fields("VL_CSLL_RETIDO").Value) > 0 Then
                                Ds_Observacao &= " CSLL: R$ " & Format(CDbl(rst.Fields("VL_CSLL_RETIDO").Value), "Standard")
                            End If

                            If CDbl(Vl_TotalRetencao) > 0 Then
                                ' For example, PIS 6.50, COFINS 30.00, CSLL 10.00 and total 61.50
                                ' give "Retenções de Impostos: PIS: R$ 6,50 COFINS: R$ 30,00 CSLL:
                                ' R$ 10,00 Valor Total Retenção do Serviço: 61,50" under pt-BR.
                                Ds_Observacao &= " Valor Total Retenção do Serviço: " & Format(CDbl(Vl_TotalRetencao), "Standard")
                            End If


                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações Retenção Pis/Cofins/CSLL - Item - " & rst.Fields("CD_ITEM").Value
                            Application.DoEvents()

                            ' An empty or NULL note is replaced by the text; otherwise the text is
                            ' appended after one space, e.g. "Obs" becomes "Obs Retenções de
                            ' Impostos: ...". The row is keyed by invoice and item.
                            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_SERVICOS " &
                                            "SET DS_INFO_ADICIONAL_NFE = CASE WHEN LEN(DS_INFO_ADICIONAL_NFE) IS NULL OR LEN(DS_INFO_ADICIONAL_NFE) <= 0 THEN '" & Ds_Observacao & "' ELSE DS_INFO_ADICIONAL_NFE + ' " & Ds_Observacao & "' END " &
                                            "WHERE CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_ITEM = " & rst.Fields("CD_ITEM").Value)

                        End If

                    End If

                    ' The text is reset for each item; without this, the amounts of earlier items
                    ' would carry into later ones.
                    Ds_Observacao = Texto_Ret_Impostos
                    Ja_INFO_ADICIONAL_NFE = String.Empty

                    rst.MoveNext()
                End While
            End If

            Finally
            ' Finally closes the recordset even when a conversion or UPDATE fails; the exception
            ' still reaches the outer Catch.
            rst.Close()
            rst = Nothing
            End Try

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Gerar_Informacoes_Imposto_Cumulativo_TotalNF()
        Try

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Valores Retenção Pis/Cofins/Csll."
            Application.DoEvents()

            Dim Cd_Lancamento As Long = CLng(lbl_Cod.Text)

            CnBanco.Execute("PROCEDURE_NOTAS_FATURAMENTO_RETENCAO_IMPOSTOS_CUMULATIVO " & Cd_Lancamento)

            'PROCEDURE_NOTAS_FATURAMENTO_RETENCAO_IMPOSTOS_CUMULATIVO
            If Nr_Metodo_Gerar_Observacao_Imposto_Servico = 0 Then
                ' The invoice-level note is skipped when the mode is 0, the value at which the
                ' item version writes.
                Exit Sub
            End If

            ' Checks the form's text box rather than DS_OBS, so the duplicate guard depends on
            ' txt_OBS showing the saved note.
            If txt_OBS.Text.IndexOf("Retenções de Impostos:") >= 0 Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Retenção Pis/Cofins/CSLL."
            Application.DoEvents()

            Dim rst As New ADODB.Recordset
            Dim Ds_SQL As String = ""
            Dim Vl_TotalRetencao As String = 0

            Dim rstTotalRet As New ADODB.Recordset

            With rstTotalRet
                .ActiveConnection = CnBanco
                .CursorLocation = 3
            End With

            ' This sum covers every item of the invoice, not only those with PIS/COFINS/CSLL. An
            ' aggregate without GROUP BY returns one row even when no item matches.
            Ds_SQL = "SELECT " &
                     " SUM( VL_ISS_RETIDO + VL_INSS_RETIDO + VL_CSLL_RETIDO + VL_PIS_RETIDO+  VL_IRRF_RETIDO +  VL_COFINS_RETIDO)" &
                     " AS VL_TOTAL_RETENCOES FROM dbo.TBL_NOTAS_FATURAMENTO_SERVICOS" &
                     " WHERE CD_LANCAMENTO = " & Cd_Lancamento


            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rstTotalRet, Ds_SQL)
            Ds_SQL = String.Empty

            If rstTotalRet.RecordCount > 0 Then
                Vl_TotalRetencao = rstTotalRet.Fields("VL_TOTAL_RETENCOES").Value
            End If

            rstTotalRet.Close()
            rstTotalRet = Nothing


            With rst
                .ActiveConnection = CnBanco
                .CursorLocation = 3
            End With

            ' Grouping by the single invoice code gives at most one row, so the loop below runs at
            ' most once with totals over the qualifying items.
            Ds_SQL = "SELECT " &
                     "CD_LANCAMENTO, " &
                     "SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, " &
                     "SUM(VL_TOTAL) AS VL_TOTAL, " &
                     "SUM(VL_COFINS_RETIDO) AS VL_COFINS_RETIDO, " &
                     "SUM(VL_PIS_RETIDO) AS  VL_PIS_RETIDO, " &
                     "SUM(VL_CSLL_RETIDO) AS VL_CSLL_RETIDO, " &
                     "SUM(VL_SOMATORIO_PIS_COFINS_CSLL ) AS VL_SOMATORIO_PIS_COFINS_CSLL " &
                     "FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS " &
                     "WHERE VL_SOMATORIO_PIS_COFINS_CSLL > 0 " &
                     "AND CD_LANCAMENTO = " & Cd_Lancamento & " " &
                     "GROUP BY CD_LANCAMENTO"

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rst, Ds_SQL)
            Ds_SQL = String.Empty

            Try
            If rst.RecordCount > 0 Then
                Dim Ds_Observacao As String = "Retenções de Impostos:"

                While rst.EOF = False

                    ' As in the item version, the filtered sum is positive for any returned row,
                    ' so this branch is always taken.
                    If CDbl(rst.Fields("VL_PIS_RETIDO").Value) > 0 Or CDbl(rst.Fields("VL_COFINS_RETIDO").Value) > 0 Or CDbl(rst.Fields("VL_CSLL_RETIDO").Value) > 0 Or CDbl(rst.Fields("VL_SOMATORIO_PIS_COFINS_CSLL").Value) > 0 Then

                        If CDbl(rst.Fields("VL_PIS_RETIDO").Value) > 0 Then
                            Ds_Observacao &= " PIS: R$ " & Format(CDbl(rst.Fields("VL_PIS_RETIDO").Value), "Standard")
                        End If

                        If CDbl(rst.Fields("VL_COFINS_RETIDO").Value) > 0 Then
                            Ds_Observacao &= " COFINS: R$ " & Format(CDbl(rst.Fields("VL_COFINS_RETIDO").Value), "Standard")
                        End If

                        If CDbl(rst.Fields("VL_CSLL_RETIDO").Value) > 0 Then
                            Ds_Observacao &= " CSLL: R$ " & Format(CDbl(rst.Fields("VL_CSLL_RETIDO").Value), "Standard")
                        End If

                        If CDbl(Vl_TotalRetencao) > 0 Then
                            Ds_Observacao &= " Valor Total Retenção do Serviço: " & Format(CDbl(Vl_TotalRetencao), "Standard")
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações Retenção Pis/Cofins/CSLL"
                        Application.DoEvents()

                        ' The note is appended to DS_OBS on the invoice row with the same
                        ' empty-or-append rule used for items.
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO  " &
                                    "SET DS_OBS = CASE WHEN LEN(DS_OBS) IS NULL OR LEN(DS_OBS) <= 0 THEN '" & Ds_Observacao & "' ELSE DS_OBS + ' " & Ds_Observacao & "' END " &
                                    "WHERE CD_LANCAMENTO = " & Cd_Lancamento)

                        ' GravarMD5 is called right after DS_OBS changes, with the same row filter
                        ' and table.
                        GravarMD5(String.Format("CD_LANCAMENTO = {0}", Cd_Lancamento), "TBL_NOTAS_FATURAMENTO", "")
                    End If

                    Ds_Observacao = String.Empty
                    rst.MoveNext()
                End While

            End If

            Finally
            rst.Close()
            rst = Nothing
            End Try

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

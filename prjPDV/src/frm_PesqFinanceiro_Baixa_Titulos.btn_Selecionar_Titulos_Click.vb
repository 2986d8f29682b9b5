' Collects the titles the current user has marked for settlement and hands their totals to the
' standalone TEF payment form. Selection rows are read from a temporary table filtered by user
' code. Their parcel IDs and launch codes are joined into dash-separated strings, and their
' amounts are summed. Each parcel is also added to Lista_Pagamento_TEF_Avulso. If no selection
' rows exist, the grid's current row supplies the values instead. The results are written into
' frm_Pagamento_Avuslo_TEF, and this form then closes.
Imports ADODB
Imports System.Reflection

Partial Public Class frm_PesqFinanceiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

#Region "METODOS"

#Region "EVENTOS"

#Region "CONTROLES"

    Private Sub btn_Selecionar_Titulos_Click(sender As Object, e As EventArgs) Handles btn_Selecionar_Titulos.Click
        Dim Rst As ADODB.Recordset = Nothing
        Try
            ' An empty grid leaves the payment form untouched and this form open.
            If dgv_Contas_AReceber.RowCount <= 0 Then
                Exit Sub
            End If

            ' The amount accumulators are strings; each loop step converts them with CDbl, adds,
            ' and stores the sum back as text ready for the text boxes.
            Dim CD_LANCAMENTO As String = ""
            Dim CD_ID As String = ""
            Dim VL_TITULO As String = "0"
            Dim VL_RECEBIDO As String = "0"
            Dim VL_JUROS_MULTA As String = "0"

            frm_Pagamento_Avuslo_TEF.lbl_Cliente.Text = dgv_Contas_AReceber.CurrentRow.Cells.Item("DS_CLIENTE").Value
            frm_Pagamento_Avuslo_TEF.lbl_DtVencimento.Text = dgv_Contas_AReceber.CurrentRow.Cells.Item("DT_VENCIMENTO").Value

            Rst = New ADODB.Recordset
            Dim VL_Sql As String = String.Empty
            Rst.ActiveConnection = ConexaoBd.CnBanco
            Rst.CursorLocation = CursorLocationEnum.adUseClient

            VL_Sql = "  SELECT * " & _
                     "FROM DBO.TMP_FINANCEIRO_BAIXA_SELECAO " & _
                     "WHERE CD_USUARIO = " & Codigo_Usuario

            ' The client-side cursor lets RecordCount be read on the next step; only rows stored
            ' under Codigo_Usuario are returned.
            Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst, VL_Sql)

            VL_Sql = String.Empty

            If Rst.RecordCount > 0 Then
                While Not Rst.EOF
                    ' Every code gets a trailing dash, so parcels 5 and 7 give CD_ID "5-7-"; both
                    ' branches produce the same format.
                    If Trim(CD_ID) = "" Then
                        CD_ID = Rst.Fields("CD_ID_PARCELA").Value & "-"
                        CD_LANCAMENTO = Rst.Fields("CD_LANCAMENTO").Value & "-"
                    Else
                        CD_ID = CD_ID & Rst.Fields("CD_ID_PARCELA").Value & "-"
                        CD_LANCAMENTO = CD_LANCAMENTO & Rst.Fields("CD_LANCAMENTO").Value & "-"
                    End If

                    ' Example: rows with saldo 100, juro 2, multa 1 and saldo 50, juro 0, multa 0
                    ' give VL_TITULO 153, VL_JUROS_MULTA 3 and VL_RECEBIDO 150.
                    VL_TITULO = CDbl(VL_TITULO) + CDbl(Rst.Fields("VL_SALDO").Value) + CDbl(Rst.Fields("VL_JURO").Value) + CDbl(Rst.Fields("VL_MULTA").Value)
                    VL_JUROS_MULTA = CDbl(VL_JUROS_MULTA) + CDbl(Rst.Fields("VL_JURO").Value) + CDbl(Rst.Fields("VL_MULTA").Value)
                    VL_RECEBIDO = CDbl(VL_RECEBIDO) + CDbl(Rst.Fields("VL_SALDO").Value)

                    ' Each entry holds that parcel's total, juros plus multa, and saldo; the list
                    ' is not cleared here, so entries add to whatever it already holds.
                    Lista_Pagamento_TEF_Avulso.Add(New Titulos_Baixa_TEF_Avulso(CStr(Rst.Fields("CD_ID_PARCELA").Value),
                                                                                CStr(CDbl(Rst.Fields("VL_SALDO").Value) + CDbl(Rst.Fields("VL_JURO").Value) + CDbl(Rst.Fields("VL_MULTA").Value)),
                                                                                CStr(CDbl(Rst.Fields("VL_JURO").Value) + CDbl(Rst.Fields("VL_MULTA").Value)),
                                                                                CStr(CDbl(Rst.Fields("VL_SALDO").Value))))

                    Rst.MoveNext()
                End While
            End If

            Rst.Close()
            Rst = Nothing

            If Trim(CD_ID) = "" Then
                ' The fallback ID keeps the same trailing-dash format as the selection path.
                CD_ID = dgv_Contas_AReceber.CurrentRow.Cells.Item("CD_ID").Value & "-"
            End If

            ' The current row is used only when there are no selection rows.
            If Trim(CD_LANCAMENTO) = "" Then
                VL_TITULO = dgv_Contas_AReceber.CurrentRow.Cells.Item("VL_SALDO").Value + dgv_Contas_AReceber.CurrentRow.Cells.Item("VL_JUROS_MENSAL").Value + dgv_Contas_AReceber.CurrentRow.Cells.Item("VL_MULTA_MENSAL").Value
            End If

            If Trim(CD_LANCAMENTO) = "" Then
                VL_JUROS_MULTA = dgv_Contas_AReceber.CurrentRow.Cells.Item("VL_JUROS_MENSAL").Value + dgv_Contas_AReceber.CurrentRow.Cells.Item("VL_MULTA_MENSAL").Value
            End If

            If Trim(CD_LANCAMENTO) = "" Then
                VL_RECEBIDO = dgv_Contas_AReceber.CurrentRow.Cells.Item("VL_SALDO").Value
            End If

            ' CD_LANCAMENTO stays empty when the current row was used.
            frm_Pagamento_Avuslo_TEF.lbl_Cod_Lancamento.Text = CD_LANCAMENTO
            frm_Pagamento_Avuslo_TEF.lbl_ID.Text = CD_ID
            frm_Pagamento_Avuslo_TEF.txt_VlPagamento.Text = VL_TITULO
            frm_Pagamento_Avuslo_TEF.txt_VlJuros.Text = VL_JUROS_MULTA
            frm_Pagamento_Avuslo_TEF.txt_VlSaldo.Text = VL_RECEBIDO

            Call Me.Close()

        Catch ex As Exception
            ' Closing is attempted only while the recordset is still open.
            If Rst IsNot Nothing AndAlso Rst.State = ADODB.ObjectStateEnum.adStateOpen Then
                Rst.Close()
            End If
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#End Region

#End Region

End Class

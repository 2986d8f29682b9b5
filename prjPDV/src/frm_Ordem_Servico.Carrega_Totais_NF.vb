' Reloads one service order's totals from the database and shows them in the form's fields. It
' reopens TbOrdem_Servico_Total on TBL_ORDEM_SERVICO for the code in lbl_Cod, with subqueries
' adding the value of cancelled items and the summed service discounts. The values are written
' into the edit boxes, and Formata_Campos then formats them. Errors are passed to Trata_Erros.
Imports System.Data.SqlClient
Imports System.Reflection

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    Private Sub Carrega_Totais_NF()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais da Nota Fiscal."
            Application.DoEvents()
            Loading_Inicia()
            Dim qr_Query As String

            ' A State of 1 means the ADO recordset is open, so it is closed first so that it can
            ' be reopened with the new query.
            If TbOrdem_Servico_Total.State = 1 Then TbOrdem_Servico_Total.Close()

            qr_Query = "SELECT ISNULL(NR_ITENS,0) AS NR_ITENS,ISNULL((select sum(VL_TOTAL) from TBL_ORDEM_SERVICO_ITENS where TBL_ORDEM_SERVICO.CD_ORDEM = TBL_ORDEM_SERVICO_ITENS.CD_ORDEM AND TBL_ORDEM_SERVICO_ITENS.X_CANCELADO = 1),0) as VL_CANCELADOS, ISNULL(VL_FRETE, 0) AS VL_FRETE, ISNULL(VL_DESCONTO, 0) AS VL_DESCONTO, " &
                       "ISNULL(VL_PRODUTOS,0) AS VL_PRODUTOS, ISNULL(VL_DESCONTO_ITEM, 0) AS VL_DESCONTO_ITEM, ISNULL(VL_DESCONTO_SERVICOS, 0) AS VL_DESCONTO_SERVICOS, ISNULL(VL_SERVICOS,0) AS VL_SERVICOS, ISNULL((SELECT SUM(VL_DESCONTO) FROM DBO.SEL_ORDEM_SERVICO_SERVICOS " &
                       "WHERE TBL_ORDEM_SERVICO.CD_ORDEM = DBO.SEL_ORDEM_SERVICO_SERVICOS.CD_ORDEM), 0) AS VL_DESCONTO_SERVICO, ISNULL(VL_TOTAL,0) AS VL_TOTAL FROM DBO.TBL_ORDEM_SERVICO WHERE (CD_ORDEM = " & Val(lbl_Cod.Text) & ")"
            Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbOrdem_Servico_Total, qr_Query)
            qr_Query = String.Empty

            With TbOrdem_Servico_Total
                .Requery()

                Dim Vl_Total_NF As String = .Fields("VL_TOTAL").Value - ((.Fields("VL_DESCONTO").Value + .Fields("VL_DESCONTO_ITEM").Value + .Fields("VL_DESCONTO_SERVICO").Value))
                ' Keeps the item discount in a class-level variable outside this method's scope.
                Vl_Desconto_Itens = .Fields("VL_DESCONTO_ITEM").Value
                Me.ed_VlProdutos.Text = .Fields("VL_PRODUTOS").Value
                Me.ed_VlServicos.Text = .Fields("VL_SERVICOS").Value
                Me.ed_VlDesconto_Itens.Text = .Fields("VL_DESCONTO_ITEM").Value
                Me.ed_VlDesconto_Servicos.Text = .Fields("VL_DESCONTO_SERVICOS").Value
                ' The shown total is the stored total minus the three discounts and the cancelled
                ' items; for example, 500 - 20 - 10 - 5 - 15 = 450.
                Me.ed_VlTotalNF.Text = .Fields("VL_TOTAL").Value - .Fields("VL_DESCONTO").Value - .Fields("VL_DESCONTO_ITEM").Value - .Fields("VL_DESCONTO_SERVICOS").Value - .Fields("VL_CANCELADOS").Value
                Me.ed_NrItens.Text = .Fields("NR_ITENS").Value
            End With
            Formata_Campos()

            Loading_Fim()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

' Handles the installment grid on the quote form. A double-click loads the clicked installment
' through Localizar, then restores the scroll position and the selected row. The bulk-delete
' button passes through Alterar first, then deletes every listed installment of the current quote
' one row at a time. Afterwards it refreshes the totals and resets the entry fields. Errors in
' both handlers go to Trata_Erros with the handler's name.
Imports System.Reflection

Partial Public Class frm_Orcamentos_Parcelas
    Inherits System.Windows.Forms.Form

    Private Sub dgv_Detalhamento_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try
            With Me.dgv_Detalhamento
                ' The top row is saved so that the same scroll position can be put back after
                ' Localizar runs.
                Me.iTopRow = .FirstDisplayedScrollingRowIndex
                If Me.dgv_Detalhamento.RowCount <= 0 Then Exit Sub

                ' The installment number and row index are stored before Localizar runs, and
                ' Linha_Atual is used again below to reselect the row.
                Codigo_Pesquisado = CLng(Me.dgv_Detalhamento.CurrentRow.Cells("NR_PARCELA").Value)
                Me.Linha_Atual = Me.dgv_Detalhamento.CurrentRow.Index
                Call Localizar()

                .FirstDisplayedScrollingRowIndex = Me.iTopRow
                Me.dgv_Detalhamento.Rows(Me.Linha_Atual).Cells(0).Selected = True
            End With
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As EventArgs) Handles btn_Historico_Alteracoes.Click
    End Sub

    Private Sub btn_Excluir_Multiplo_Click(sender As Object, e As EventArgs) Handles btn_Excluir_Multiplo.Click
        Try
            ' With Editar already disabled Alterar checks no right, so the right to change is checked here.
            If Me.btn_Editar.Enabled = False And TbPermissoes.Fields.Item("X_ALTERAR").Value = False Then Exit Sub
            Call Alterar()
            ' Deletion only goes ahead when Alterar has left Editar disabled.
            If Me.btn_Editar.Enabled = True Then Exit Sub

            If Me.dgv_Detalhamento.RowCount <= 0 Then Exit Sub
            ' DefaultButton2 makes No the default, so pressing Enter cancels.
            If MsgBox("Confirma Exclusão de Todas as Parcelas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

            Dim Cd_Orcamento As Long = CLng(Me.ed_Orcamento.Text)

            For I As Integer = 0 To Me.dgv_Detalhamento.RowCount - 1
                Me.st_Status.Text = "Aguarde... Excluíndo Dados."
                ' DoEvents lets the status text repaint while the loop runs.
                Application.DoEvents()
                Dim Nr_Parcela As Long = CLng(Me.dgv_Detalhamento.Rows(I).Cells("NR_PARCELA").Value)
                ' For example, quote 15 and installment 3 give the filter "(CD_ORCAMENTO = 15) AND
                ' (NR_PARCELA = 3)".
                Call Deleta_Dados("TBL_ORCAMENTOS_PARCELAS", "(CD_ORCAMENTO = " & Cd_Orcamento.ToString() & ") AND (NR_PARCELA = " & Nr_Parcela.ToString() & ")")
            Next

            MsgBox("EXCLUSÃO DOS DADOS EFETUADA COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)

            Call Carrega_Totais_Parcelas()
            Call Novo(2)
            If Me.txt_VlParcela.Enabled = True Then Me.txt_VlParcela.Focus()
            Me.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

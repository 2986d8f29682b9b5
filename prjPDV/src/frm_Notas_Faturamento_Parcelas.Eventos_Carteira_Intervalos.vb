' Event handlers for the installment form's carteira field, due-date picker, payment-interval box
' and bulk deletion of installments. Validating the carteira code reads DS_CARTEIRA from
' TBL_FINANCEIRO_CARTEIRA through an ADODB recordset on CnBanco and puts it in lbl_Carteira,
' cancelling validation when no row matches. The bulk delete calls Alterar first, deletes one row
' per grid line for the current launch code, then calls Carrega_Totais_Parcelas and Novo(2).
' Exceptions in these handlers go to Trata_Erros with the handler's name.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing.Text
Imports System.Data.SqlClient
Imports System.Globalization

Partial Public Class frm_Notas_Faturamento_Parcelas
    Inherits System.Windows.Forms.Form

    Private Sub txt_Carteira_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira.Validating

        Try
            ' When the text equals txt_DescCampo, the handler returns without a lookup and without
            ' touching the label or the error provider.
            If txt_Carteira.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Only numeric text reaches CDec below. Invariant culture keeps a decimal point in the
            ' SQL whatever the regional settings, so 1,5 typed under a comma culture is sent as
            ' 1.5.
            If IsNumeric(txt_Carteira.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Carteira."

                ' Lets the status text repaint before the query runs on this thread.
                Application.DoEvents()

                Dim rst_Carteira = New ADODB.Recordset

                Dim wSql As String

                With rst_Carteira
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseServer
                End With

                wSql = "" & _
                       "SELECT DS_CARTEIRA " & _
                       "FROM " & _
                       "DBO.TBL_FINANCEIRO_CARTEIRA " & _
                       "WHERE " & _
                       "CD_CARTEIRA = " & CDec(txt_Carteira.Text).ToString(CultureInfo.InvariantCulture)

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst_Carteira, wSql)

                wSql = String.Empty

                ' The inner Finally closes the recordset even if reading the field throws, before
                ' the outer Catch reports the error.
                Try
                If rst_Carteira.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Nenhum Registro com este Código.")
                    ' Cancelling keeps focus in the box until a matching code or non-numeric text
                    ' is entered.
                    e.Cancel = True
                Else
                    lbl_Carteira.Text = rst_Carteira.Fields("DS_CARTEIRA").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                End If

                Finally
                rst_Carteira.Close()
                rst_Carteira = Nothing
                End Try
            Else
                ' Non-numeric input, including an empty box, clears the description and the error
                ' and lets validation pass.
                lbl_Carteira.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Carteira_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Carteira.Click
        Try
            frm_Nome = Me.Name & "_Carteira"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Carteira")
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dtp_Vencimento_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtp_Vencimento.ValueChanged
        ' Mirrors the picker into the text box with day and month zero-padded, day first.
        txt_DtVencimento.Text = Format(dtp_Vencimento.Value, "dd/MM/yyyy")
    End Sub
    Private Sub txt_Intervalos_Pagamento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Intervalos_Pagamento.GotFocus
        Call ComFocus(txt_Intervalos_Pagamento, "Intervalo Vencimentos [Ex: 30/60/90].", 0)
    End Sub

    Private Sub txt_Intervalos_Pagamento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Intervalos_Pagamento.LostFocus
        Call SemFocus(txt_Intervalos_Pagamento, 1)
    End Sub

    Private Sub txt_Intervalos_Pagamento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Intervalos_Pagamento.KeyDown
        ' Key code 13 is Enter. No is the default button, so a second Enter on the prompt does not
        ' save.
        If e.KeyCode = 13 Then
            If MsgBox("Confirma Gravar Parcela?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                Call Gravar(0)
            End If
        End If
    End Sub

    Private Sub btn_Excluir_Multiplo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Excluir_Multiplo.Click

        Try

            ' Deletion goes ahead only if btn_Editar is disabled after Alterar runs. With Editar
            ' already disabled Alterar checks no right, so the right to change is checked here.
            If btn_Editar.Enabled = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then Exit Sub
            Call Alterar()

            ' If Editar is still enabled after Alterar, the form is not in edit mode and nothing
            ' is deleted.
            If btn_Editar.Enabled Then
                Exit Sub
            End If

            ' An empty grid has no installments to delete, so no prompt is shown.
            If dgv_Detalhamento.RowCount <= 0 Then
                Exit Sub
            End If

            If MsgBox("Confirma Exclusão de Todas as Parcelas?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            ' The launch code is converted once with invariant culture so every WHERE clause in
            ' the loop gets the same decimal-point text.
            Dim cdLancamento As String = CDec(ed_Lancamento.Text).ToString(CultureInfo.InvariantCulture)

            For _Contador As Integer = 0 To dgv_Detalhamento.RowCount - 1

                st_Status.Text = "Aguarde... Excluíndo Dados."

                Application.DoEvents()

                ' Each delete is keyed by the launch code and that grid row's NR_PARCELA, e.g.
                ' launch 7 with rows 1 and 2 gives two deletes.
                Call Deleta_Dados("TBL_NOTAS_FATURAMENTO_PARCELAS", "(CD_LANCAMENTO = " & cdLancamento & ") AND (NR_PARCELA = " & dgv_Detalhamento.Rows(_Contador).Cells("NR_PARCELA").Value & ")")

            Next

            MsgBox("EXCLUSÃO DOS DADOS EFETUADA COM SUCESSO!", vbInformation, My.Application.Info.Title)

            ' Totals are reloaded only after all rows are deleted, and then Novo(2) runs.
            Call Carrega_Totais_Parcelas()

            Call Novo(2)

            If txt_VlParcela.Enabled Then txt_VlParcela.Focus()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

End Class

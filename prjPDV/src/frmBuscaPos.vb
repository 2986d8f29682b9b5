' Lets the operator pick one of the current branch's POS serials and an amount, then hands both to
' frm_Principal through shared state. Load fills the combo from TBL_POS for
' Variaveis.Codigo_Filial and copies frm_Principal's amount due into a disabled amount box.
' Confirm sets frm_Principal.prosseguirVendaMfe True before validating, rejects an amount above
' the amount due, then stores the amount in Variaveis.vlPosMfe and the serial in
' Variaveis.serialPosMfe. A partial amount is subtracted from the amount due. Cancel sets the flag
' False.
Imports System.ComponentModel
Imports Mivorio.Empresarial.Repositorio

Public Class frmBuscaPos

    Private Sub frmBuscaPos_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim repositorio = New RepositorioBase
        Try
            txtValorPOS.Enabled = False
            Dim lista As New List(Of String)
            lista = repositorio.BuscarTodosPorQuery(Of String)($"SELECT DS_SERIE FROM TBL_POS WHERE CD_FILIAL = {Variaveis.Codigo_Filial}").ToList

            For Each item In lista
                cmbPos.Items.Add(item)
            Next

            ' Preselects the first serial; with no rows nothing is selected, so Confirm shows the
            ' required-fields message.
            If cmbPos.Items.Count > 0 Then cmbPos.SelectedIndex = 0

            txtValorPOS.Text = frm_Principal.txt_VlPagar.Text
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btnConfirmar_Click(sender As Object, e As EventArgs) Handles btnConfirmar.Click
        frm_Principal.prosseguirVendaMfe = True

        If Decimal.Parse(txtValorPOS.Text) > Decimal.Parse(frm_Principal.txt_VlPagar.Text) Then
            MsgBox("Valor de pagamento não pode ser maior que o total da venda!", MsgBoxStyle.Information, "Atenção")
            Exit Sub
        End If

        If txtValorPOS.Text <> "" AndAlso cmbPos.SelectedItem <> "" Then

            Variaveis.vlPosMfe = CDec(txtValorPOS.Text)

            ' A partial payment is deducted from the amount due, so due 100 and POS 40 leaves 60;
            ' when the POS amount equals the due value, the amount due text is left unchanged.
            If frm_Principal.txt_VlPagar.Text - Variaveis.vlPosMfe <> 0 Then

                frm_Principal.txt_VlPagar.Text -= Variaveis.vlPosMfe

            End If

            Variaveis.serialPosMfe = cmbPos.SelectedItem
            Me.Close()

        Else
            MsgBox("Todos os campos em tela são obrigatórios", MsgBoxStyle.Information, "Atenção")
        End If
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        frm_Principal.prosseguirVendaMfe = False
        Me.Close()
    End Sub

    Private Sub txtValorPOS_GotFocus(sender As Object, e As EventArgs) Handles txtValorPOS.GotFocus
        Call ComFocus(txtValorPOS, "Valor Pos.", 0)
    End Sub

    Private Sub txtValorPOS_KeyDown(sender As Object, e As KeyEventArgs) Handles txtValorPOS.KeyDown
        Try
            If Not IsNumeric(txtValorPOS.Text) Then Exit Sub
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txtValorPOS_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorPOS.KeyPress
        ' Each typed character is replaced by the code Funcoes.NumerosD returns for it, given the
        ' active control's current text.
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txtValorPOS_LostFocus(sender As Object, e As EventArgs) Handles txtValorPOS.LostFocus
        Call SemFocus(txtValorPOS, 1)
    End Sub

    Private Sub txtValorPOS_Validating(sender As Object, e As CancelEventArgs) Handles txtValorPOS.Validating
        Try
            If txtValorPOS.Text <> Variaveis.txt_DescCampo Then
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

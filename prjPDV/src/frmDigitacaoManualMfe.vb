' Collects hand-typed card payment details and, once an authorization number is given, queues them
' as a ListaDadosPOS entry in listaDadosEnvioPos and closes. On load it copies
' frm_Principal.idPagamentoEnvio into a locked sequence field and selects the first card brand.
' The authorization box's focus and keypress events go through the shared Procedures and Funcoes
' helpers.
Imports System.ComponentModel
Public Class frmDigitacaoManualMfe
    Private Sub frmDigitacaoManualMfe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.txtSequencial.Text = frm_Principal.idPagamentoEnvio
        Me.txtSequencial.Enabled = False
        ' Selecting the first brand means SelectedItem is already set when btnConfirmar_Click
        ' reads it, so cmbBandeira needs at least one item here.
        cmbBandeira.SelectedIndex = 0
    End Sub
    Private Sub txtAutorizacaoPOS_GotFocus(sender As Object, e As EventArgs) Handles txtAutorizacaoPOS.GotFocus
        Call Procedures.ComFocus(txtAutorizacaoPOS, "Aturização Pos.", 0)
    End Sub
    Private Sub txtAutorizacaoPOS_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtAutorizacaoPOS.KeyPress
        ' The typed key is replaced by the character code that Funcoes.NumerosD returns for it,
        ' given the focused box's current text.
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txtAutorizacaoPOS_LostFocus(sender As Object, e As EventArgs) Handles txtAutorizacaoPOS.LostFocus
        Call Procedures.SemFocus(txtAutorizacaoPOS, 1)
    End Sub
    Private Sub txtAutorizacaoPOS_Validating(sender As Object, e As CancelEventArgs) Handles txtAutorizacaoPOS.Validating
        Try
            If txtAutorizacaoPOS.Text <> Variaveis.txt_DescCampo Then
            End If
        Catch ex As Exception
            ' The current method name is appended so the reported error shows which handler
            ' failed.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btnConfirmar_Click(sender As Object, e As EventArgs) Handles btnConfirmar.Click
        ' Only the authorization number is checked; every other field is copied as typed, even
        ' when empty.
        If txtAutorizacaoPOS.Text <> "" Then
            Dim listaDados As New ListaDadosPOS
            listaDados.autorizacaoPOS = txtAutorizacaoPOS.Text
            listaDados.descricaoBandeira = cmbBandeira.SelectedItem.ToString
            listaDados.idPagamento = txtSequencial.Text
            listaDados.cdPagamento = txtCodigoPagamento.Text
            listaDados.donoCartao = txtDonoCartao.Text
            listaDados.dataExpiracao = txtDataExpiracao.Text
            listaDados.instituicao = txtAdquirente.Text
            listaDados.ultimosDigitos = txtUltimosDigitos.Text
            ' An empty PARCELAS keeps the default; CInt throws when it is not a whole number,
            ' so the handler stops before Add and nothing is queued.
            If txtParcela.Text <> "" Then
                listaDados.parcelas = CInt(txtParcela.Text)
            End If
            listaDados.bin = txtBin.Text
            Call listaDadosEnvioPos.Add(listaDados)
            ' The form closes only after the entry is added, so a failed conversion leaves it
            ' open.
            Me.Close()
        Else
            MsgBox("Informe um número de autorização.", vbInformation, "Atenção")
        End If
    End Sub
End Class

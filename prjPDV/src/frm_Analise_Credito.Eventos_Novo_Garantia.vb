' Event handlers for the credit analysis form's bank account, reference, guarantee and other-data
' sections. Each "Novo" button blanks its own section's text boxes and ID label so a new entry
' starts empty, and the guarantee one also puts the type combo back on its first item. The
' guarantee boxes call ComFocus with a hint text and 0 on GotFocus. Every box here calls SemFocus
' with 1 on LostFocus and replaces each typed character with what Letras or Numeros returns. The
' guarantee value box also runs Formata_Campos on Validating, and any exception from that step
' goes to Trata_Erros.
Partial Public Class frm_Analise_Credito
    Inherits System.Windows.Forms.Form

    '#############################################################
    '###################### CONTAS BANCÁRIAS #####################
    '#############################################################
    Private Sub btn_Novo_Conta_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Novo_Conta.Click
        ' Clears the account fields and the Bacen label next to the Bacen code, leaving the other
        ' sections untouched.
        Me.lbl_IDConta.Text = ""
        Me.txt_Bacen.Text = ""
        Me.lbl_Bacen.Text = ""
        Me.txt_Gerente_Conta.Text = ""
        Me.txt_Agencia_Conta.Text = ""
        Me.txt_Conta.Text = ""
        Me.txt_Telefone_Conta.Text = ""
        Me.txt_DtAbertura_Conta.Text = ""
    End Sub

    '#############################################################
    '####################### REFERENCIA ##########################
    '#############################################################

    Private Sub btn_Novo_Referencia_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Novo_Referencia.Click
        Me.lbl_IDReferencia.Text = ""
        Me.txt_Nome_Referencia.Text = ""
        Me.txt_Empresa_Referencia.Text = ""
        Me.txt_Telefone_Referencia.Text = ""
        Me.txt_OBS_Referencia.Text = ""
    End Sub

    '#############################################################
    '####################### GARANTIA ##########################
    '#############################################################
    Private Sub btn_Novo_Garantia_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Novo_Garantia.Click
        Me.lbl_IDGarantia.Text = ""
        Me.txt_Garantia.Text = ""
        Me.txt_Garantia_OBS.Text = ""
        Me.txt_Garantia_Valor.Text = ""
        Me.txt_OBSConsulta.Text = ""
        ' Setting SelectedIndex to 0 needs at least one item in cmb_Garantia_Tipo. With an empty
        ' list this throws ArgumentOutOfRangeException, and there is no Try around it.
        Me.cmb_Garantia_Tipo.SelectedIndex = 0
    End Sub

    Private Sub txt_Garantia_Valor_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Garantia_Valor.GotFocus
        ComFocus(Me.txt_Garantia_Valor, "Valor da Garantia.", 0)
    End Sub

    Private Sub txt_Garantia_Valor_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Garantia_Valor.LostFocus
        SemFocus(Me.txt_Garantia_Valor, 1)
    End Sub

    Private Sub txt_Garantia_Valor_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Garantia_Valor.KeyPress
        ' The key's character code goes to Numeros as an Int32, and the result is turned back into
        ' a Char. KeyPress lets a handler replace e.KeyChar, so whatever comes back is what the
        ' box actually receives; typing "5" passes 53.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Garantia_Valor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Garantia_Valor.Validating
        Try

            ' When the box still holds the text in Variaveis.txt_DescCampo, formatting is skipped
            ' and that text stays as it is. e.Cancel is never set, so focus can always leave the
            ' box.
            If Me.txt_Garantia_Valor.Text = Variaveis.txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch ex As Exception
            ' The error text is the exception message plus a line with this handler's name, read
            ' by reflection at run time, so the report shows which event failed.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Garantia_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Garantia.GotFocus
        ComFocus(Me.txt_Garantia, "Observações sobre a Garantia.", 0)
    End Sub

    Private Sub txt_Garantia_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Garantia.LostFocus
        SemFocus(Me.txt_Garantia, 1)
    End Sub

    Private Sub txt_Garantia_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Garantia.KeyPress
        ' Uses the same replacement rule as the value box, but Letras receives the Char itself
        ' rather than its numeric code.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Garantia_OBS_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Garantia_OBS.GotFocus
        ComFocus(Me.txt_Garantia_OBS, "Dados Adicionais da Garantia.", 0)
    End Sub

    Private Sub txt_Garantia_OBS_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Garantia_OBS.LostFocus
        SemFocus(Me.txt_Garantia_OBS, 1)
    End Sub

    Private Sub txt_Garantia_OBS_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Garantia_OBS.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    '#############################################################
    '###################### OUTROS DADOS #########################
    '#############################################################
    Private Sub txt_Observacoes_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Observacoes.LostFocus
        ' Unlike the guarantee boxes, the fields from here on have no GotFocus hint handler. They
        ' only call SemFocus on leaving and filter keys through Letras.
        SemFocus(Me.txt_Observacoes, 1)
    End Sub

    Private Sub txt_Observacoes_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Observacoes.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Localidade_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Localidade.LostFocus
        SemFocus(Me.txt_Localidade, 1)
    End Sub

    Private Sub txt_Localidade_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Localidade.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_NomePropriedade_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_NomePropriedade.LostFocus
        SemFocus(Me.txt_NomePropriedade, 1)
    End Sub

    Private Sub txt_NomePropriedade_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_NomePropriedade.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

End Class

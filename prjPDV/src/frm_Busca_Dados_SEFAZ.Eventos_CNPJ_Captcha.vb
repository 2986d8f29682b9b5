' Wires the CNPJ and captcha inputs of the lookup form to shared helpers. Each focus gain calls
' ComFocus with a hint text, and each focus loss calls SemFocus. Choosing a state runs
' Validar_Campos and then Gerar_Captcha, and Cancel disposes the form.
Partial Public Class frm_Busca_Dados_SEFAZ
    Inherits System.Windows.Forms.Form

    Private Sub txt_CNPJ_LostFocus(sender As Object, e As EventArgs) Handles txt_CNPJ.LostFocus
        SemFocus(txt_CNPJ, 1)
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        ' Disposing ends the form directly, so no lookup runs after Cancel.
        MyBase.Dispose()
    End Sub

    Private Sub cmb_UF_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmb_UF.SelectedValueChanged
        ' A state change always triggers Validar_Campos before a captcha is requested for the
        ' newly chosen state.
        Validar_Campos()
        Gerar_Captcha()
    End Sub

    Private Sub txt_CNPJ_GotFocus(sender As Object, e As EventArgs) Handles txt_CNPJ.GotFocus
        ComFocus(txt_CNPJ, "CNPJ a Consultar.", 0)
    End Sub

    Private Sub txt_Captcha_GotFocus(sender As Object, e As EventArgs) Handles txt_Captcha.GotFocus
        ComFocus(txt_Captcha, "Digite os Caracteres da Imagem.", 0)
    End Sub

    Private Sub txt_Captcha_LostFocus(sender As Object, e As EventArgs) Handles txt_Captcha.LostFocus
        SemFocus(txt_Captcha, 1)
    End Sub

    Private Sub btn_Gerar_Nova_Imagem_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles btn_Gerar_Nova_Imagem.LinkClicked
        ' Reloads the state's page, which brings a new captcha image.
        Gerar_Captcha()
    End Sub

End Class

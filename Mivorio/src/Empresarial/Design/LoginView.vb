' Builds the login form in code and feeds it from LoginViewModel. It fills the connection list and
' the user name from the view model, and on Entrar copies the typed values back and calls Entrar.
' The form closes with OK only on success; on failure it stays open with the message shown.
Imports Mivorio.Empresarial.Entities.Configuracoes

Namespace Mivorio.Empresarial.Design.ViewModels.Login

    ''' <summary>The login screen of LoginViewModel.</summary>
    Public Class LoginView
        Inherits Form

        Private ReadOnly _viewModel As LoginViewModel
        Private ReadOnly cmb_Conexao As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Left = 90, .Top = 12, .Width = 200}
        Private ReadOnly txt_Usuario As New TextBox With {.Left = 90, .Top = 42, .Width = 200}
        Private ReadOnly txt_Senha As New TextBox With {.Left = 90, .Top = 72, .Width = 200, .UseSystemPasswordChar = True}
        Private ReadOnly lbl_Mensagem As New Label With {.Left = 12, .Top = 102, .Width = 280, .ForeColor = Color.DarkRed}
        ''' <summary>
        ''' WithEvents lets the Handles clause below attach the click handler.
        ''' </summary>
        Private WithEvents btn_Entrar As New Button With {.Text = "Entrar", .Left = 134, .Top = 128, .Width = 75}
        ''' <summary>
        ''' Its DialogResult of Cancel closes the dialog without running any login code.
        ''' </summary>
        Private WithEvents btn_Cancelar As New Button With {.Text = "Cancelar", .Left = 215, .Top = 128, .Width = 75, .DialogResult = DialogResult.Cancel}

        Public Sub New(ByVal viewModel As LoginViewModel)
            _viewModel = viewModel
            Text = "Login " & viewModel.Versao
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MaximizeBox = False : MinimizeBox = False
            ClientSize = New Size(304, 164)
            Controls.AddRange(New Control() {
                New Label With {.Text = "Conexão", .Left = 12, .Top = 15, .Width = 75}, cmb_Conexao,
                New Label With {.Text = "Usuário", .Left = 12, .Top = 45, .Width = 75}, txt_Usuario,
                New Label With {.Text = "Senha", .Left = 12, .Top = 75, .Width = 75}, txt_Senha,
                lbl_Mensagem, btn_Entrar, btn_Cancelar})
            ' Enter runs the login and Escape cancels, the same as clicking the buttons.
            AcceptButton = btn_Entrar
            CancelButton = btn_Cancelar
            cmb_Conexao.DisplayMember = "Nome"
            ' The list shows each connection's Nome. The preselection is applied after binding, so
            ' it picks an item already in the list.
            cmb_Conexao.DataSource = viewModel.Conexoes
            If viewModel.ConexaoSelecionada IsNot Nothing Then cmb_Conexao.SelectedItem = viewModel.ConexaoSelecionada
            txt_Usuario.Text = viewModel.Usuario
        End Sub

        Private Sub btn_Entrar_Click(sender As Object, e As EventArgs) Handles btn_Entrar.Click
            ' TryCast leaves the selection Nothing when nothing is picked, and Entrar reports that
            ' case.
            _viewModel.ConexaoSelecionada = TryCast(cmb_Conexao.SelectedItem, ConexaoConfiguracao)
            _viewModel.Usuario = txt_Usuario.Text
            _viewModel.Senha = txt_Senha.Text
            Try
                If _viewModel.Entrar() Then
                    ' Setting DialogResult closes the modal form, and ShowDialog returns OK to the
                    ' caller.
                    DialogResult = DialogResult.OK
                    Return
                End If
                lbl_Mensagem.Text = _viewModel.MensagemErro
            Catch ex As Exception
                ' Exceptions from Entrar, such as a failed database connection, are shown in the
                ' label instead of closing the form.
                lbl_Mensagem.Text = ex.Message
            End Try
            ' After any failure the password is selected so the operator can type it again at
            ' once.
            txt_Senha.SelectAll()
            txt_Senha.Focus()
        End Sub

    End Class

End Namespace

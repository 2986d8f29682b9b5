' Handles the export form's destination folder and keyboard behaviour. Choosing a folder fills the
' path text box, a key equal to Cd_Sair pressed without Shift closes the form, and key presses are
' passed to Enter_Tab. Each handler sends any exception's message, plus the failing handler's
' name, to Trata_Erros along with the form name.
Imports Mivorio.Empresarial.Negocios

Imports System.Reflection
Partial Public Class frm_Exportar_RPS
    Inherits System.Windows.Forms.Form

    Private Sub btn_PesqArquivo_Click(sender As System.Object, e As System.EventArgs) Handles btn_PesqArquivo.Click
        Try
            ' Cancelling the dialog leaves any existing path in the text box unchanged.
            If fdb_DestinoArquivo.ShowDialog() = DialogResult.OK Then txt_Caminho_Arquivo.Text = fdb_DestinoArquivo.SelectedPath.ToString
        Catch ex As Exception
            Call Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Exportar_RPS_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Holding Shift with the Cd_Sair key keeps the form open.
            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Exportar_RPS_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

End Class

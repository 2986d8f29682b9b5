' Lets the user pick a destination folder and copies its path into the path text box.
Partial Public Class frm_Exportar_Contabilidade
  Inherits System.Windows.Forms.Form

  Private Sub btn_PesqArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_PesqArquivo.Click
    Try

      ' Cancelling the dialog leaves any previously entered path untouched.
      If fdb_DestinoArquivo.ShowDialog() = DialogResult.OK Then
        txt_Caminho_Arquivo.Text = fdb_DestinoArquivo.SelectedPath.ToString
      End If


    Catch ex As Exception
      ' Failures are reported with the failing method's name appended.
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
    End Try
  End Sub


End Class

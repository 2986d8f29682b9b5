Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

    Private Sub btn_PesqArquivo_Click(sender As Object, e As EventArgs) Handles btn_PesqArquivo.Click
        Try

            ' The box receives SelectedPath only when the dialog is confirmed with OK;
            ' on Cancel the path already in the box is kept.
            If fdb_DestinoArquivo.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                txt_Caminho_Arquivo.Text = fdb_DestinoArquivo.SelectedPath.ToString

            End If

        Catch ex As Exception

            ' The handler gets the exception text plus this method's name as the event, and the
            ' form's name as the source.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try
    End Sub

End Class

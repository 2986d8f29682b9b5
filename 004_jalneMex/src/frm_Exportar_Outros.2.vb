Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

    Private Sub btn_PesqArquivo_Click(sender As Object, e As EventArgs) Handles btn_PesqArquivo.Click
        Try

            ' The dialog result is not checked, so on Cancel the box still receives SelectedPath,
            ' which keeps the last folder picked on this form or stays empty.
            fdb_DestinoArquivo.ShowDialog()

            txt_Caminho_Arquivo.Text = fdb_DestinoArquivo.SelectedPath.ToString

        Catch ex As Exception

            ' The handler gets the exception text plus this method's name as the event, and the
            ' form's name as the source.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try
    End Sub

End Class

' Lets the user pick a CSV file and puts its full path in txt_Caminho_Arquivo, and closes the form
' on a key press; both handlers send any exception message, tagged with the handler's name, to
' Trata_Erros.
Partial Class frm_Importar_SITEF
    Inherits System.Windows.Forms.Form

    Private Sub btn_PesqArquivo_Click(sender As System.Object, e As System.EventArgs) Handles btn_PesqArquivo.Click
        Try
            Dim open As New OpenFileDialog()

            open.Title = "Selecione o Documento"
            open.InitialDirectory = "C:\"
            open.Filter = "Documento (*.csv) |*.csv"
            ' Only a confirmed selection changes the path box; cancelling keeps the previous text.
            If open.ShowDialog = DialogResult.OK Then
                Dim oFile As New IO.FileInfo(open.FileName)
                txt_Caminho_Arquivo.Text = oFile.FullName
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Importar_SITEF_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Closes only when the key equals Cd_Sair with Shift not held, since the Boolean
            ' e.Shift equals 0 only when False.
            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

End Class

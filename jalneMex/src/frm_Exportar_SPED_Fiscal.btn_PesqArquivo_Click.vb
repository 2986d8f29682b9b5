' Code-behind handlers for the SPED Fiscal export form: a folder picker fills the destination path
' box, form-level keys close the form or start the export, and a helper pads tax-situation values
' to three digits. Each handler sends exceptions to Trata_Erros along with the running method's
' name and the form's name.
Imports FirebirdSql.Data.FirebirdClient
Imports Mivorio.Empresarial
Imports nMivorio_Utils
Partial Public Class frm_Exportar_SPED_Fiscal
    Inherits System.Windows.Forms.Form

    Private Sub btn_PesqArquivo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_PesqArquivo.Click
        Try
            ' Only an OK result replaces the path, so cancelling keeps the previous text.
            If fdb_DestinoArquivo.ShowDialog() = DialogResult.OK Then txt_Caminho_Arquivo.Text = fdb_DestinoArquivo.SelectedPath.ToString
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Retornará o Valor Validado conforme leiaute do SINTEGRA.
    ''' </summary>
    Private Function TratarValorSitTributaria(ByVal valor As String) As String
        If Not valor Is Nothing Then
            ' CDbl then the "000" mask left-pads with zeros, e.g. "5" becomes "005"; non-numeric
            ' text throws here, uncaught.
            Return Format(CDbl(valor), "000").ToString
        Else
            ' A missing value yields "000".
            Return New String("0"c, 3)
        End If
    End Function

    Private Sub frm_Exportar_SPED_Fiscal_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Key codes are compared as integers against Variaveis values, and both shortcuts fire
            ' only while Shift is up.
            If CInt(e.KeyCode) = Variaveis.Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            ElseIf CInt(e.KeyCode) = Variaveis.Cd_Imprimir And e.Shift = False Then
                e.Handled = False
                ' The key event arguments are passed as the button handler's EventArgs.
                btn_Executar_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub frm_Exportar_SPED_Fiscal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

End Class

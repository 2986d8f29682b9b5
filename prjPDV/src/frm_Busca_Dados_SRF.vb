''' <summary>
''' Opens the Receita Federal CNPJ registration page for the number that frm_Clientes copied to
''' the clipboard, so the operator can check it. The page asks for a captcha and gives nothing
''' back to the program: Codigo_Pesquisado stays 0 and frm_Clientes does not reload. Written from
''' its caller.
''' </summary>
Public Class frm_Busca_Dados_SRF

    Private Sub frm_Busca_Dados_SRF_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Codigo_Pesquisado = 0
            web_Navegador.Navigate("https://solucoes.receita.fazenda.gov.br/Servicos/cnpjreva/Cnpjreva_Solicitacao.asp")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Busca_Dados_SRF_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        frm_Nome = String.Empty
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Me.Close()
    End Sub

End Class

''' <summary>
''' Asks for the DAV (quote) to bring into the sale. Confirmar leaves its code in
''' Codigo_Pesquisado, which frm_Principal.ImportarDav reads once this window closes; Sair leaves
''' it at 0, so nothing is imported. frm_PesqOrcamentos and frm_Conferencias_Produtos read
''' txt_Codigo while it is open. Written from its callers.
''' </summary>
Public Class frm_Importar_DAV

    Private Sub frm_Importar_DAV_Load(sender As Object, e As EventArgs) Handles Me.Load
        Codigo_Pesquisado = 0
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            frm_Nome = Me.Name
            Codigo_Pesquisado = 0
            Centra_Pesquisa(frm_PesqOrcamentos, "frm_Orcamentos")
            If Codigo_Pesquisado > 0 Then txt_Codigo.Text = Codigo_Pesquisado
            Codigo_Pesquisado = 0
            txt_Codigo.Focus()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Codigo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Codigo.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Pesquisar.PerformClick()
            If e.KeyCode = Keys.Enter Then btn_Confirmar.PerformClick()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Try
            If Not IsNumeric(txt_Codigo.Text) OrElse CLng(txt_Codigo.Text) <= 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Codigo, "Código do DAV é Obrigatório")
                Exit Sub
            End If
            Provider_Erro(frm_Principal.ErrorProvider, txt_Codigo, "")
            Codigo_Pesquisado = CLng(txt_Codigo.Text)
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Codigo_Pesquisado = 0
        Me.Close()
    End Sub

End Class

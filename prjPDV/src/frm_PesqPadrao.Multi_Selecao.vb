' When the search grid has rows, this shows a waiting status, branches on the calling form
' recorded in Variaveis.frm_Chamou, and closes the form; any exception goes to Trata_Erros.
Imports Mivorio.Empresarial.Utilitarios
Imports nMivorio.Tools.Configuracoes
Imports Mivorio.Empresarial.Utilitarios.Conexao
Imports System.Reflection
Imports nMivorio.Tools
Imports Mivorio.Empresarial.Utilitarios.Funcoes
Imports Mivorio.Empresarial.Bibliotecas

Partial Public Class frm_PesqPadrao
    Inherits System.Windows.Forms.Form

    Private Sub Multi_Selecao()

        Try

            ' An empty grid returns before the form closes, so it stays open.
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            Select Case Variaveis.frm_Chamou

                Case ""


            End Select

            Me.Close()

        Catch ex As Exception

            ' Reflection adds the current method's name to the message.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub


End Class

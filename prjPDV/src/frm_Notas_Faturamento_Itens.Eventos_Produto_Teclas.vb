' Handles keys typed into the product box on the billing-note items form. A configured search key
' opens the product lookup by reusing the product button's click handler, and each typed character
' is rewritten by Funcoes.Letras before it reaches the box.
Imports System
Imports System.Math
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports MRG.Controls.UI
Imports Microsoft.VisualBasic.FileIO
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.BD.Conexao
Imports Mivorio.Empresarial.Negocios.Negocios
Imports Mivorio.Empresarial.Bibliotecas.Criptografia
Imports Mivorio.Empresarial.Bibliotecas.Procedimentos
Imports Mivorio.Empresarial.Entities.Entidade_Tabelas

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

    Private Sub txt_Produto_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Produto.KeyDown

        Try
            ' Only the key code held in Variaveis.Cd_Campo_Pesq starts the lookup; all other keys
            ' pass through to normal typing.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Produto_Click(sender, e)
            End If
        Catch ex As Exception
            ' The error text carries the handler's own name so the report shows which event
            ' failed.
            Call Procedures.Trata_Erros(ex.Message() + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Produto_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Produto.KeyPress
        ' CChar keeps just the first character of what Funcoes.Letras returns, and that replaces
        ' the typed key.
        e.KeyChar = CChar(Funcoes.Letras(e.KeyChar))
    End Sub

End Class

' Wires the freight-value field and the two note-generation buttons of the service order form to
' shared form routines, reformatting fields when the freight value is validated.
Imports System.ComponentModel
Imports Mivorio.Empresaria.DBO.Classes_Mivorio

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    Private Sub txt_VlFrete_NF_LostFocus(sender As Object, e As EventArgs) Handles txt_VlFrete_NF.LostFocus
        Call SemFocus(txt_VlFrete_NF, 1)
    End Sub

    Private Sub txt_VlFrete_NF_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlFrete_NF.Validating

        Dim _Erro As Exception

        Try

            ' Leaves before formatting when the box still holds the Variaveis.txt_DescCampo text.
            If txt_VlFrete_NF.Text = Variaveis.txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch ex As Exception
            _Erro = ex
            ' Reports the failure with this handler's name, found by reflection; e.Cancel is never
            ' set, so focus still moves on.
            Call Trata_Erros(_Erro.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Each button only delegates, so all generation logic lives in the called routine.
    ''' </summary>
    Private Sub btn_Gerar_Nota_Fiscal_Entrada_Outras_NF_Click(sender As Object, e As EventArgs) Handles btn_Gerar_Nota_Fiscal_Entrada_Outras_NF.Click
        Call Gera_Nota_Entrada_Outras_NF()
    End Sub

    Private Sub btn_Gerar_Nota_Fiscal_Devolucao_Outras_NF_Click(sender As Object, e As EventArgs) Handles btn_Gerar_Nota_Fiscal_Devolucao_Outras_NF.Click
        Call Gera_Nota_Devolucao_Outras_NF()
    End Sub

End Class

''' <summary>
''' Choice of the card network for the dial-up TEF administrative function. Confirmar leaves the
''' network in Rede_TEF, which frm_Principal hands to AdministrativoTEF; Sair leaves Rede_TEF
''' empty and nothing runs. The networks are those of frm_Pagamento_Avuslo_TEF. Written from its
''' callers.
''' </summary>
Public Class frm_TEF_Discado

    Private Sub frm_TEF_Discado_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Rede_TEF = ""
            cmb_Rede.DropDownStyle = ComboBoxStyle.DropDownList
            cmb_Rede.Items.AddRange(New Object() {"VISANET", "REDECARD", "HIPERCARD", "AMEX", "BANRISUL", "TECBAN"})
            cmb_Rede.SelectedIndex = 0
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Rede_TEF = cmb_Rede.Text
        Me.Close()
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Rede_TEF = ""
        Me.Close()
    End Sub

End Class

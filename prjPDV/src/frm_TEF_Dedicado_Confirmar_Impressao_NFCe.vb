''' <summary>
''' Records the user's answer: each button writes a code to Variaveis.Ds_Retorno_SITEF ("1" Sim, "0"
''' Não, "2" Reimprime), sets X_Aguardar to False, sets X_Pendente_Confirmacao, then closes the
''' form.
''' </summary>
Public Class frm_TEF_Dedicado_Confirmar_Impressao_NFCe

    Private Sub btn_Nao_Click(sender As System.Object, e As System.EventArgs) Handles btn_Nao.Click

        Variaveis.Ds_Retorno_SITEF = "0"

        Variaveis.TefDedicado.X_Aguardar = False
        ' Não and Reimprime both leave the confirmation pending and differ only in the code
        ' stored.
        Variaveis.TefDedicado.X_Pendente_Confirmacao = True

        Me.Close()

    End Sub

    Private Sub btn_Sim_Click(sender As System.Object, e As System.EventArgs) Handles btn_Sim.Click

        Variaveis.Ds_Retorno_SITEF = "1"

        Variaveis.TefDedicado.X_Aguardar = False
        ' Sim is the only choice that clears the pending flag.
        Variaveis.TefDedicado.X_Pendente_Confirmacao = False

        Me.Close()

    End Sub

    Private Sub btn_Reimprime_Click(sender As System.Object, e As System.EventArgs) Handles btn_Reimprime.Click
        Variaveis.Ds_Retorno_SITEF = "2"

        Variaveis.TefDedicado.X_Aguardar = False
        Variaveis.TefDedicado.X_Pendente_Confirmacao = True

        Me.Close()
    End Sub

    Private Sub frm_TEF_Dedicado_Confirmar_Impressao_NFCe_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Call Enter_Tab(Me, e)
    End Sub
End Class

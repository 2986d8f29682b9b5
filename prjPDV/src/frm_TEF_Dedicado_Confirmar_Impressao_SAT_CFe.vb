Public Class frm_TEF_Dedicado_Confirmar_Impressao_SAT_CFe

    Private Sub btn_Nao_Click(sender As Object, e As EventArgs) Handles btn_Nao.Click

        Variaveis.Ds_Retorno_SITEF = "0"
        Variaveis.TefDedicado.X_Aguardar = False
        ' Não and Reimprime both leave the payment pending confirmation; only Sim clears it.
        Variaveis.TefDedicado.X_Pendente_Confirmacao = True
        Me.Close()

    End Sub

    Private Sub btn_Sim_Click(sender As Object, e As EventArgs) Handles btn_Sim.Click

        Variaveis.Ds_Retorno_SITEF = "1"
        Variaveis.TefDedicado.X_Aguardar = False
        Variaveis.TefDedicado.X_Pendente_Confirmacao = False
        Me.Close()

    End Sub

    Private Sub btn_Reimprime_Click(sender As Object, e As EventArgs) Handles btn_Reimprime.Click

        ' "2" requests a reprint, distinct from "0" for not printed.
        Variaveis.Ds_Retorno_SITEF = "2"
        Variaveis.TefDedicado.X_Aguardar = False
        Variaveis.TefDedicado.X_Pendente_Confirmacao = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' KeyPreview is on, so this runs for keys typed in any focused control.
    ''' </summary>
    Private Sub frm_TEF_Dedicado_Confirmar_Impressao_SAT_CFe_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress

        Procedures.Enter_Tab(Me, e)

    End Sub

End Class

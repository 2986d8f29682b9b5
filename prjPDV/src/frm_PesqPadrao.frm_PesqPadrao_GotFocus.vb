' On focus, hands the search text box to ComFocus and, when the calling form is a listed
' tipo-atendimento screen, sets the status hint for the selected search field.
Partial Public Class frm_PesqPadrao
    Inherits System.Windows.Forms.Form

    Private Sub frm_PesqPadrao_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        Try
            Call ComFocus(Me.txt_Texto, "", 0)

            ' Callers not listed here leave the status text unchanged.
            Select Case frm_Chamou

                Case "frm_Tipo_Atendimento",
                     "frm_Compras_Configuracoes_Tipo_Atendimento",
                     "frm_Rel_Faturamento_Tipo_Atendimento",
                     "frm_Ordem_Servico_Tipo_Atendimento",
                     "frm_Ordem_Servico_Simplificado_Tipo_Atendimento"

                    ' Any index other than 0 or 1, including -1 with nothing selected, keeps the
                    ' previous hint.
                    Select Case Me.cmb_Campos.SelectedIndex

                        Case 0
                            Me.st_Pesquisa.Text = "Código do Tipo de Atendimento."

                        Case 1
                            Me.st_Pesquisa.Text = "Nome do Tipo de Atendimento."
                    End Select
            End Select
        Catch ex As Exception
            ' The current method's name is appended so Trata_Erros reports which event failed.
            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

' Filters keystrokes in the surcharge-percentage box and, on validation, caps the percentage at
' 100 and derives the surcharge amount from ed_VlTotal into txt_VlAcrescimo, calling
' Formata_Campos after each change.
Imports System.ComponentModel
Partial Public Class frm_Pre_Venda_Itens
    Inherits System.Windows.Forms.Form

    Private Sub txt_PrAcrescimo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrAcrescimo.KeyPress
        ' The key code and the active control's current text go to NumerosD, whose result replaces
        ' the typed character.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrAcrescimo_Validating(sender As Object, e As CancelEventArgs) Handles txt_PrAcrescimo.Validating
        Try

            If txt_PrAcrescimo.Text = txt_DescCampo Then
                Exit Sub
            End If

            Provider_Erro(My.Forms.frm_Principal.ErrorProvider, txt_PrAcrescimo, "")
            Formata_Campos()

            If txt_PrAcrescimo.Text <> txt_DescCampo Then
                ' A non-numeric text makes CDbl throw, which goes to the Catch.
                If CDbl(txt_PrAcrescimo.Text) > 100 Then
                    MsgBox("Percentual do Acréscimo não pode ser Maior que o Valor Total", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    txt_PrAcrescimo.Text = 0
                    txt_VlAcrescimo.Text = 0
                    txt_PrAcrescimo.Focus()
                    Formata_Campos()
                    Exit Sub
                End If
            End If

            ' For example, a total of 200 at 10% gives 200 × 0.10 = 20.
            txt_VlAcrescimo.Text = CDbl(ed_VlTotal.Text) * (CDbl(txt_PrAcrescimo.Text) / 100)
            Formata_Campos()

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

Imports ADODB
Imports System.Reflection
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    Private Sub btn_NFE_Click(sender As Object, e As EventArgs) Handles btn_NFE.Click
        Try
            btn_NFE.Visible = False

            ' A record without a numeric code is saved first, and the check is repeated so issuing
            ' stops if saving did not produce a code.
            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                ' Users allowed to alter records with btn_Editar disabled are asked to save first;
                ' No cancels issuing.
                If btn_Editar.Enabled = False Then
                    Select Case (MsgBox("Salvar Registro?",
                                        vbQuestion + vbYesNo,
                                        My.Application.Info.Title))
                        Case vbYes
                            Gravar(0)

                        Case vbNo
                            Exit Sub
                    End Select
                End If
            End If

            Documento_NFE()
            btn_NFE.Visible = True

        Catch ex As Exception
            ' The button is shown again so a failed issue can be retried.
            btn_NFE.Visible = True
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_ConsultaNFE_Click(sender As Object, e As EventArgs) Handles btn_ConsultaNFE.Click
        Try
            ' A blank key opens no lookup and leaves the clipboard unchanged.
            If Not Trim(ed_NFE.Text) = "" Then
                frm_Nome = Me.Name
                Clipboard.SetText(ed_NFE.Text)
                Centra_Pesquisa(My.Forms.frm_Nfe_Consulta, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

''' <summary>
''' Closes out a sale: loading the form builds an ImpressoraFiscal object and runs Formata_Campos,
''' which only sets the main form's status bar text. Confirmar runs Formata_Campos again, clears
''' frm_Chamou and disposes the form. Caught errors are passed to Trata_Erros with the message and
''' the name of the method they came from.
''' </summary>
Public Class frm_Finaliza_Venda

    Private ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal

    Private Sub Formata_Campos()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Confirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Confirmar.Click
        Try
            Formata_Campos()

            frm_Chamou = ""
            Dispose()

        Catch ex As Pririro.PririroException
            ' Only Pririro errors are handled here; any other exception thrown while disposing
            ' reaches the caller.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub frm_Finaliza_Venda_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            'Ativando objeto da classe ECF
            ImpressoraECF = Pririro.Fiscal.ECF.ImpressoraFiscal.Construir()
            ' Reached only if Construir returns without throwing; otherwise its exception goes
            ' straight to Trata_Erros.
            Formata_Campos()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        ' Closes without running Formata_Campos and leaves frm_Chamou unchanged, unlike Confirmar.
        Dispose()
    End Sub
End Class

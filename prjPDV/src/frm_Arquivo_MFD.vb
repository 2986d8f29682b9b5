' Exports the MFD file for the period from the oldest stored fiscal coupon date to the latest Z
' reduction date of the current printer. Confirm looks up the reduction date first, and both dates
' go to Procedures.Arquivo_MFD as dd/MM/yyyy strings.
Imports Pririro

Public Class frm_Arquivo_MFD

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Try
            Variaveis.frm_Chamou = "frm_Arquivo_MFD"
            Dim dataUltimaReducao As DateTime? = buscarDataUltimaReducao()
            ' The lookup only yields Nothing after its error was already reported, so the export
            ' is skipped.
            If dataUltimaReducao Is Nothing Then Exit Sub
            ' Ascending order with TOP 1 gives the oldest coupon date across all of TBL_PDV,
            ' without a printer filter.
            Dim dataInicialMovimento As DateTime = Funcoes.retornarValorConsulta(Of DateTime)("SELECT TOP 1 DT_CUPOM_FISCAL FROM TBL_PDV ORDER BY DT_CUPOM_FISCAL ASC")
            Procedures.Arquivo_MFD("MFD", True, False, False, False, dataInicialMovimento.ToString("dd/MM/yyyy"), dataUltimaReducao.Value.ToString("dd/MM/yyyy"))
        Catch ex As PririroException
            Procedures.Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name())
        End Try
    End Sub

    Private Sub frm_Arquivo_MFD_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Procedures.Enter_Tab(Me, e)
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name())
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Me.Dispose()
    End Sub

    Private Function buscarDataUltimaReducao() As DateTime?
        Try
            Dim codigoImpressora As Integer
            ' Apostrophes in the serial are doubled to keep it inside the SQL literal, so AB'1
            ' becomes AB''1.
            codigoImpressora = Funcoes.Busca_Campo_Tabela(Me.Name(), Me.Name(), "CD_IMPRESSORA", "DBO.TBL_PDV_IMPRESSORAS", "NR_SERIE = '" & Replace(Variaveis.Nr_Fabricacao, "'", "''") & "'")

            Return Funcoes.retornarValorConsulta(Of DateTime) _
                ( _
                    String.Format("SELECT TOP 1 DT_MOVIMENTO FROM TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = {0} ORDER BY DT_MOVIMENTO DESC", _
                    codigoImpressora _
                    ) _
                )
        Catch ex As Exception
            ' After the error is reported the function ends without Return, so it yields
            ' Nothing.
            Procedures.Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name())
        End Try
    End Function

End Class

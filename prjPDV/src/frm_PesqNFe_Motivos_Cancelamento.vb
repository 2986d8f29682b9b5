''' <summary>
''' Asks for the reason of an invoice cancellation and leaves it in Ds_Motivo_Cancelamento, which
''' the callers (frm_Outras_Notas, frm_Notas_Faturamento) check for 15 characters and store. A
''' reason used before can be picked from the list. Written from its callers.
''' </summary>
Public Class frm_PesqNFe_Motivos_Cancelamento

    Private Sub frm_PesqNFe_Motivos_Cancelamento_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Ds_Motivo_Cancelamento = String.Empty
            txt_Motivo.Multiline = True
            Dim Ds_Pesquisa As New DataSet
            Set_Data_Pesquisa("SELECT DISTINCT DS_MOTIVO_CANCELAMENTO FROM DBO.TBL_NOTAS_EMITIDAS WHERE (DS_MOTIVO_CANCELAMENTO IS NOT NULL) ORDER BY DS_MOTIVO_CANCELAMENTO", Ds_Pesquisa, "TBL_NOTAS_EMITIDAS", 0L)
            dgv_Pesquisa.DataSource = Ds_Pesquisa.Tables("TBL_NOTAS_EMITIDAS")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        If dgv_Pesquisa.CurrentRow IsNot Nothing Then txt_Motivo.Text = dgv_Pesquisa.CurrentRow.Cells(0).Value & ""
    End Sub

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Ds_Motivo_Cancelamento = Trim(txt_Motivo.Text)
        Me.Close()
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Ds_Motivo_Cancelamento = String.Empty
        Me.Close()
    End Sub

End Class

''' <summary>
''' The report window that GerarPdfNFCe (and the report routines) fill: a viewer (Viewer) under a
''' tool bar whose btn_Grupo shows or hides the viewer's group tree. Written from its callers.
''' </summary>
Public Class frm_Relatorio_Padrao

    Private Sub btn_Grupo_CheckedChanged(sender As Object, e As EventArgs) Handles btn_Grupo.CheckedChanged
        Viewer.DisplayGroupTree = btn_Grupo.Checked
    End Sub

    Private Sub frm_Relatorio_Padrao_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

End Class

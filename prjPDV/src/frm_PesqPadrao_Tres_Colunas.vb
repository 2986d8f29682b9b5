' Loads button icons and the navigation bar image list from the main form's shared menu images,
' passing any failure to the common error handler.
Partial Class frm_PesqPadrao_Tres_Colunas
    Inherits System.Windows.Forms.Form

    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = My.Forms.frm_Principal.img_Menus
            ' Icons are picked by fixed index, so reordering img_Menus changes each button's icon,
            ' and an out-of-range index jumps to the Catch.
            btn_Pesquisar.Image = My.Forms.frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = My.Forms.frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = My.Forms.frm_Principal.img_Menus.Images(11)
            btn_Informacao.Image = My.Forms.frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = My.Forms.frm_Principal.img_Menus.Images(9)
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class

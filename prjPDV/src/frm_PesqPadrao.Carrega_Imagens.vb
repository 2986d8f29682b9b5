' Gives the navigation bar the main form's shared menu image list and takes button icons from it
' by position, sending any failure to the common error handler.
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Entities
Imports nMivorio.Tools

Partial Public Class frm_PesqPadrao
    Inherits System.Windows.Forms.Form

    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = frm_Principal.img_Menus
            ' An index past the end of img_Menus throws and goes to the Catch, so the buttons
            ' after it keep their current images.
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
        Catch ex As Exception
            ' The current method's name is added to the message.
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    
End Class

' Gives this form's toolbar the main form's shared menu image list and sets each button's icon by
' fixed position in that list; any failure goes to the common error handler.
Partial Public Class frm_Contatos
    Inherits System.Windows.Forms.Form

    Private Sub Carrega_Imagens()

        Try
            ' Going through My.Forms uses frm_Principal's default instance, which Visual Basic
            ' creates if it does not yet exist.
            Me.bar_Menu.ImageList = My.Forms.frm_Principal.img_Menus

            ' Icons are picked by index, so reordering img_Menus changes which icon each button
            ' shows.
            Me.btn_Novo.Image = My.Forms.frm_Principal.img_Menus.Images(0)
            Me.btn_Editar.Image = My.Forms.frm_Principal.img_Menus.Images(1)
            Me.btn_Excluir.Image = My.Forms.frm_Principal.img_Menus.Images(2)
            Me.btn_Pesquisar.Image = My.Forms.frm_Principal.img_Menus.Images(3)
            Me.btn_Imprimir.Image = My.Forms.frm_Principal.img_Menus.Images(4)
            Me.btn_Salvar.Image = My.Forms.frm_Principal.img_Menus.Images(5)
            Me.btn_Cancelar.Image = My.Forms.frm_Principal.img_Menus.Images(6)
            Me.btn_Ajuda.Image = My.Forms.frm_Principal.img_Menus.Images(7)
            Me.btn_Informacao.Image = My.Forms.frm_Principal.img_Menus.Images(8)
            Me.btn_Sair.Image = My.Forms.frm_Principal.img_Menus.Images(9)
            ' This needs img_Menus to hold at least 97 images; a smaller list throws here and
            ' lands in the Catch, after the earlier buttons already have their icons.
            Me.btn_Historico_Alteracoes.Image = My.Forms.frm_Principal.img_Menus.Images(96)

        Catch ex As Exception

            ' The method's name is appended to the message, so the error handler shows where the
            ' fault arose.
            Procedures.Trata_Erros(ex.Message & _
                        vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

End Class

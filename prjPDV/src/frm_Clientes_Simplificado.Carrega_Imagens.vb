' Loads the toolbar and button icons from the image list shared through frm_Principal, picking
' each by a fixed index, and passes any failure to Trata_Erros.
Partial Public Class frm_Clientes_Simplificado
    Inherits System.Windows.Forms.Form

    Private Sub Carrega_Imagens()
        Try
            ' The toolbar takes the same shared image list that the buttons below draw their icons
            ' from.
            bar_Menu.ImageList = frm_Principal.img_Menus
            btn_Novo.Image = frm_Principal.img_Menus.Images(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images(2)
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            btn_Detalhamento.Image = frm_Principal.img_Menus.Images(10)
            ' Indices jump to 60, 82 and 96, so img_Menus must hold at least 97 images; an index
            ' past its count throws, which skips every later assignment.
            btn_Importar_Doc.Image = frm_Principal.img_Menus.Images(60)
            btn_SRF.Image = frm_Principal.img_Menus.Images(82)
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)

        Catch ex As Exception
            ' Reflection supplies this method's name so that the error report says where the
            ' failure happened.
            Trata_Erros(ex.Message & vbNewLine &
                            "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

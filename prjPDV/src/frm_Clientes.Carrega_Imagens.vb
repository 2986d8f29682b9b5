' Gives the client form's menu bar and buttons their icons, each taken by fixed position from
' frm_Principal's image list, so every icon depends on that list's order.
Imports System.Data.SqlClient
Imports Mivorio.Empresarial.Bibliotecas.Biblioteca

Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

    Private Sub Carrega_Imagens()
        Try
            bar_Menu.ImageList = frm_Principal.img_Menus

            ' Indexes 0 to 9 go in order to the standard record buttons; reordering img_Menus
            ' changes these icons.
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

            ' The indexes skip around, so the list needs at least 104 images; an index past its
            ' end throws, skipping every later assignment.
            btn_Contas.Image = frm_Principal.img_Menus.Images(13)
            btn_Historico.Image = frm_Principal.img_Menus.Images(15)
            btn_Gerar_Contas_Clientes.Image = frm_Principal.img_Menus.Images(11)
            btn_Mascara_IE.Image = frm_Principal.img_Menus.Images(52)
            btn_Importar_Doc.Image = frm_Principal.img_Menus.Images(60)

            btn_Detalhamento.Image = frm_Principal.img_Menus.Images(10)
            btn_Agenda.Image = frm_Principal.img_Menus.Images(87)
            btn_SRF.Image = frm_Principal.img_Menus.Images(82)
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)
            btn_Adiantamentos.Image = frm_Principal.img_Menus.Images(99)
            btn_Serasa.Image = frm_Principal.img_Menus.Images(103)
        Catch ex As Exception
            ' Reflection supplies the running method's name, so the report names Carrega_Imagens
            ' without a hard-coded string.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class

' Sets the form's navigation bar image list and toolbar button icons from the image list held by
' frm_Principal, picking each icon by its numeric position.
Imports System.Data.SqlClient
Imports System.IO.Ports
Imports prj_PDV.ModuloGeral
Imports DataHelper.MessageInformationHelper
Imports System.ComponentModel
Imports nMivorio.Configuracoes
Imports nMivorio.SATCFe
Imports NFe

Partial Public Class frm_Financeiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    ' Carrega as imagens salvas nos recursos da aplicação para a tela
    Private Sub Carrega_Imagens()
        Try
            ' The nav bar receives the whole list, while each button below receives a single image
            ' taken from it by position.
            Me.nav_Bar.ImageList                = frm_Principal.img_Menus
            ' Positions are fixed, so if img_Menus is reordered or shortened, an index past its
            ' end throws and jumps to the Catch, leaving the later buttons without icons.
            Me.btn_Ajuda.Image                  = frm_Principal.img_Menus.Images(7)
            Me.btn_Pesquisar.Image              = frm_Principal.img_Menus.Images(3)
            Me.btn_Limpar.Image                 = frm_Principal.img_Menus.Images(23)
            Me.btn_Sair.Image                   = frm_Principal.img_Menus.Images(9)
            Me.btn_Baixar.Image                 = frm_Principal.img_Menus.Images(11)
            Me.btn_Baixa_Coletiva.Image         = frm_Principal.img_Menus.Images(38)
            ' Both cheque buttons take position 39, so they show the same icon.
            Me.btn_Gerar_Cheques.Image          = frm_Principal.img_Menus.Images(39)
            Me.btn_Gerar_Cheques_Unico.Image    = frm_Principal.img_Menus.Images(39)
            Me.btn_Abrir.Image                  = frm_Principal.img_Menus.Images(78)
            Me.btn_GeraCP_Agrupado.Image        = frm_Principal.img_Menus.Images(84)
            Me.btn_GeraCR_Agrupado.Image        = frm_Principal.img_Menus.Images(94)
            Me.btn_Imprimir.Image               = frm_Principal.img_Menus.Images(4)
            Me.btn_SituacaoTitulos.Image        = frm_Principal.img_Menus.Images(86)
            Me.btn_Todos.Image                  = frm_Principal.img_Menus.Images(58)
            Me.btn_Nenhum.Image                 = frm_Principal.img_Menus.Images(17)

        Catch ex As Exception
            ' The error is only shown, not rethrown, so the caller carries on and icons assigned
            ' before the failing line stay set.
            MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        End Try
    End Sub

End Class

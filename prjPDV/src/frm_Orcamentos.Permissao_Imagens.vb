' Provides two helpers for this form: one checks the logged-in user's permissions for the form and
' marks the window title as read-only, and the other assigns toolbar button images. Both rely on
' state owned by frm_Principal (its status bar and its shared image list). Neither helper lets an
' exception escape; each passes it to Procedures.Trata_Erros with its own method name and the form
' name.
Imports VB = Microsoft.VisualBasic
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Negocios
Imports System.Drawing.Imaging
Imports Mivorio.Empresarial

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    Private Function Get_Permissao_User_OLD() As Byte
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' Processes pending window messages so the status text is painted before the query
            ' blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Single quotes in the form name are doubled so it stays a valid SQL literal,
                ' while the user code is concatenated as it is; the view is filtered to this form
                ' and the current user.
                Dim sSql As String = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Me.Name.Replace("'", "''") & "') AND (CD_CODUSUARIO = " & Variaveis.Codigo_Usuario & ")"

                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, (Me.Name), TbPermissoes, sSql)
                sSql = String.Empty

                ' The title gets the read-only suffix only when include, delete and edit are all
                ' False; if any one is granted the title is left unchanged.
                If ((TbPermissoes.Fields(("X_INCLUIR")).Value = False) And (TbPermissoes.Fields(("X_EXCLUIR")).Value = False) And (TbPermissoes.Fields(("X_ALTERAR")).Value = False)) Then
                    Me.Text = Me.Text & " - SOMENTE LEITURA"
                End If
            End With
        Catch ex As System.Exception
            Procedures.Trata_Erros("" & ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & "", (Me.Name), Nothing)
        End Try
    End Function

    Private Sub Carrega_Imagens()
        Try
            Me.bar_Menu.ImageList = frm_Principal.img_Menus

            ' Images are chosen by fixed position in the shared list, so an index past its end
            ' throws, is caught below, and leaves every later button without an image.
            Me.btn_Novo.Image = frm_Principal.img_Menus.Images(0)
            Me.btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            Me.btn_Excluir.Image = frm_Principal.img_Menus.Images(22)
            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            Me.btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)
            Me.btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            Me.btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            Me.btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            Me.btn_Detalhamento.Image = frm_Principal.img_Menus.Images(10)
            Me.btn_Copiar.Image = frm_Principal.img_Menus.Images(31)
            Me.btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)
            Me.btn_Nota.Image = frm_Principal.img_Menus.Images(21)
            Me.btn_Importar_Doc.Image = frm_Principal.img_Menus.Images(60)
            Me.btn_Gerar_Pedido.Image = frm_Principal.img_Menus.Images(116)
            Me.btn_Gerar_Ordem_Servico.Image = frm_Principal.img_Menus.Images(115)
            Me.btn_Finalizar.Image = frm_Principal.img_Menus.Images(11)
            ' Uses index 22, the same as btn_Excluir, so both buttons show the same image.
            Me.btn_CancelaNF.Image = frm_Principal.img_Menus.Images(22)
            Me.btn_Importar_Dados.Image = frm_Principal.img_Menus.Images(71)
        Catch ex As System.Exception
            Procedures.Trata_Erros("" & ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & "", (Me.Name), Nothing)
        End Try
    End Sub

End Class

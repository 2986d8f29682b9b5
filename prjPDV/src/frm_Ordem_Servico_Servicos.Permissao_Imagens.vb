' Checks the current user's access rights for this form and loads its toolbar icons.
' Get_Permissao_User_OLD reads the user's permission row for this form through the form's
' TbPermissoes recordset and marks the window title read-only. Carrega_Imagens takes every button
' image from the main form's shared image list.
Imports System.Windows.Forms
Imports ADODB
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Object

Partial Public Class frm_Ordem_Servico_Servicos
    Inherits System.Windows.Forms.Form

    Private Function Get_Permissao_User_OLD() As Byte
        Try
            st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' Lets the status text repaint before the query holds the UI thread.
            Application.DoEvents()

            Dim _Sql As String = ""
            With TbPermissoes

                'Pegando as Permissões dos SubMenus
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' The filter uses this form's Name and the logged-in user's code, so the view is
                ' asked only for this user's rights on this form.
                _Sql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"

            End With

            Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, TbPermissoes, _Sql)

            _Sql = String.Empty

            With TbPermissoes
                ' The title changes only when insert, delete and alter are all false; with
                ' X_INCLUIR true and the other two false, the title stays unchanged.
                If (.Fields("X_INCLUIR").Value = False) And (.Fields("X_EXCLUIR").Value = False) And (.Fields("X_ALTERAR").Value = False) Then

                    'SOMENTE LEITURA
                    Me.Text = Me.Text & " - SOMENTE LEITURA"

                End If
            End With

        Catch ex As Exception
			' The method name is appended so the error handler can show where the failure
			' happened, and no exception leaves this method.
			Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
		End Try

    End Function

    Private Sub Carrega_Imagens()
        Try
            '***************************
            '*Alimentando as Variáveis *
            '***************************

            bar_Menu.ImageList = frm_Principal.img_Menus

            ' Each index is a Tipo_Icon_Menu value, so each button's icon depends on the order of
            ' the images in frm_Principal.img_Menus.
            btn_Novo.Image = frm_Principal.img_Menus.Images(Tipo_Icon_Menu.Novo)
            btn_Editar.Image = frm_Principal.img_Menus.Images(Tipo_Icon_Menu.Editar)
            btn_Excluir.Image = frm_Principal.img_Menus.Images(Tipo_Icon_Menu.Excluir)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images(Tipo_Icon_Menu.Imprimir)
            btn_Salvar.Image = frm_Principal.img_Menus.Images(Tipo_Icon_Menu.Salvar)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images(Tipo_Icon_Menu.Cancelar)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(Tipo_Icon_Menu.Ajuda)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(Tipo_Icon_Menu.Informacoes)
            btn_Sair.Image = frm_Principal.img_Menus.Images(Tipo_Icon_Menu.Sair)
			btn_Serie.Image = frm_Principal.img_Menus.Images(Tipo_Icon_Menu.Serie)
			btn_Detalhamento.Image = frm_Principal.img_Menus.Images(Tipo_Icon_Menu.Serie)
			btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(Tipo_Icon_Menu.Historico_de_Alteracoes)

        Catch ex As Exception
			Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
		End Try
    End Sub

End Class

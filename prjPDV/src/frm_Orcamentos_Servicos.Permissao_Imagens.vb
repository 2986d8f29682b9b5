' Two private helpers for this form: one looks up the logged-in user's access flags for the form
' and appends a read-only note to the title, the other assigns toolbar icons from the main form's
' shared image list. Each reports any exception through Trata_Erros with the method and form names
' instead of letting it propagate.
Partial Public Class frm_Orcamentos_Servicos
    Inherits System.Windows.Forms.Form

    Private Function Get_Permissao_User_OLD() As Byte

        ' =======================================================================
        ' ROTINA RESPONSÁVEL POR BUSCAR AS PERMISSÕES DE ACESSO DO USUÁRIO LOGADO
        ' =======================================================================

        Try

            st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' Lets the status text repaint before the query blocks the UI thread.
            Application.DoEvents()

            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' The form's Name goes in quotes and Codigo_Usuario without quotes, so rows are
            ' matched on this form and the numeric user code.
            Dim strSqlPermissao As String =
                "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS " &
                 "WHERE (DS_NOMEFORM = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPermissoes, strSqlPermissao)

            strSqlPermissao = String.Empty
            ' Only the current row is read, and the suffix appears only when all three flags are
            ' False; an empty result raises an error that goes to Trata_Erros.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then Me.Text = Me.Text + " - SOMENTE LEITURA"

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Function

    Private Sub Carrega_Imagens()

        Try

            bar_Menu.ImageList = My.Forms.frm_Principal.img_Menus
            ' Each index selects a fixed position in img_Menus; an index out of range stops the
            ' remaining assignments.
            btn_Novo.Image = My.Forms.frm_Principal.img_Menus.Images(0)
            btn_Editar.Image = My.Forms.frm_Principal.img_Menus.Images(1)
            btn_Excluir.Image = My.Forms.frm_Principal.img_Menus.Images(22)
            btn_Imprimir.Image = My.Forms.frm_Principal.img_Menus.Images(4)
            btn_Salvar.Image = My.Forms.frm_Principal.img_Menus.Images(5)
            btn_Cancelar.Image = My.Forms.frm_Principal.img_Menus.Images(6)
            btn_Ajuda.Image = My.Forms.frm_Principal.img_Menus.Images(7)
            btn_Informacao.Image = My.Forms.frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = My.Forms.frm_Principal.img_Menus.Images(9)
            btn_Historico_Alteracoes.Image = My.Forms.frm_Principal.img_Menus.Images(96)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

End Class

' Reads the current user's permission row for this form and marks the window title read-only when
' insert, delete and alter are all denied; also copies toolbar icons from the main form's shared
' image list. Both methods pass any exception to Trata_Erros with the method name.
Imports System.Reflection.MethodBase

Partial Public Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

    Private Function Get_Permissao_User_OLD() As Byte

        Try

            st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' DoEvents lets the status text repaint before the query blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            With TbPermissoes

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Single quotes in the form name are doubled so the name stays inside the SQL
                ' literal.
                Dim Sql As String = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Me.Name.Replace("'", "''") & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
                Abrir_RecordSet(GetCurrentMethod.Name, Me.Name, TbPermissoes, Sql)

                Sql = String.Empty

                ' The suffix is added only when all three flags are False; any one granted right
                ' leaves the title unchanged.
                If TbPermissoes("X_INCLUIR").Value = False And TbPermissoes("X_EXCLUIR").Value = False And TbPermissoes("X_ALTERAR").Value = False Then
                    Text = Text & " - SOMENTE LEITURA"
                End If

            End With


        Catch EX As Exception
            Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Function
        End Try

    End Function

    Private Sub Carrega_Imagens()

        Try

            bar_Menu.ImageList = frm_Principal.img_Menus
            btn_Novo.Image = frm_Principal.img_Menus.Images(0)
            btn_Editar.Image = frm_Principal.img_Menus.Images(1)
            btn_Excluir.Image = frm_Principal.img_Menus.Images(2)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)
            btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            btn_Dados_Importacao.Image = frm_Principal.img_Menus.Images(10)
            ' Index 96 needs img_Menus to hold at least 97 images; a shorter list throws here,
            ' leaving earlier buttons with their icons.
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)


        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try

    End Sub

End Class

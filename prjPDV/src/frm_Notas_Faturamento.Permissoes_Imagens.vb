' Reads the current user's permissions for this form and loads the toolbar icons, as part of the
' frm_Notas_Faturamento form class. Both routines rely on state kept elsewhere: the TbPermissoes
' recordset, the ConexaoBd connection, and the status bar and image list on frm_Principal. Both
' send failures to Trata_Erros, tagged with the form name and the method name.
Imports System.Windows.Forms
Imports ADODB

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Queries the permissions view for this form and user. If the first row denies insert, delete
    ''' and alter, the form title is marked read-only.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' Pumps the message loop so the status text repaints before the query blocks.
            Application.DoEvents()
            Dim sSql As String = ""
            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            ' Rows are matched on the form's Name, so renaming the form changes which permission
            ' rows apply.
            sSql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, TbPermissoes, sSql)
            sSql = String.Empty
            ' Only the current row is checked, and one true flag is enough to leave the title
            ' unchanged. For example, with X_ALTERAR true and the other two false, no suffix is
            ' added.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                ' The suffix is appended to the title, so a second call would add it again.
                Text += " - SOMENTE LEITURA"
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Gives each toolbar button a fixed index into the main form's shared image list. The indexes
    ''' are not contiguous, so reordering that list changes these icons. An index past the end
    ''' throws, and the buttons after it keep no image.
    ''' </summary>
    Private Sub Carrega_Imagens()

        Try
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
            btn_Nota.Image = frm_Principal.img_Menus.Images(21)
            btn_CancelaNF.Image = frm_Principal.img_Menus.Images(22)
            btn_NFE.Image = frm_Principal.img_Menus.Images(24)
            btn_ConsultaNFE.Image = frm_Principal.img_Menus.Images(27)
            btn_Duplicata.Image = frm_Principal.img_Menus.Images(28)
            btn_Nfe_Detalhes.Image = frm_Principal.img_Menus.Images(30)
            btn_Refaz_Contabilizacao.Image = frm_Principal.img_Menus.Images(11)
            btn_Boleto.Image = frm_Principal.img_Menus.Images(40)
            btn_Receituario.Image = frm_Principal.img_Menus.Images(59)
            btn_Importar_Doc.Image = frm_Principal.img_Menus.Images(60)
            btn_Visualiza.Image = frm_Principal.img_Menus.Images(61)
            btn_Custos.Image = frm_Principal.img_Menus.Images(69)
            btn_Importar_Dados.Image = frm_Principal.img_Menus.Images(71)
            btn_Ajustar.Image = frm_Principal.img_Menus.Images(70)
            btn_Mivorio.Image = frm_Principal.img_Menus.Images(85)
            btn_Copiar.Image = frm_Principal.img_Menus.Images(31)
            btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)
            btn_Gerar_Financeiro.Image = frm_Principal.img_Menus.Images(16)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try

    End Sub

End Class

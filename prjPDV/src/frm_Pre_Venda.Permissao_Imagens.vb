' Holds two helpers for the pre-sale form: one checks the current user's permissions for this form
' against a database view and flags the window title as read-only, the other gives the toolbar
' buttons their icons from the main form's shared image list. Both send any exception to
' Trata_Erros with the method's name.
Imports ADODB
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Design.ViewModels

Partial Public Class frm_Pre_Venda
    Inherits Form

#Region "Variáveis/Componentes"

#End Region

#Region "DECLARAÇßES GLOBAIS"

#End Region

#Region "F(X)"

    Private Function Get_Permissao_User_OLD() As Byte

        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' Lets the status bar repaint before the blocking query runs.
            Application.DoEvents()

            Dim Strbusca As String = ""

#Disable Warning BC42016 ' Conversão de "String" para "Object".
            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Single quotes in the form name are doubled so the literal stays intact, e.g. O'X
                ' becomes 'O''X'.
                Strbusca = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Me.Name.Replace("'", "''") & "') AND (CD_CODUSUARIO = " & Variaveis.Codigo_Usuario & ")"
                Procedures.Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPermissoes, Strbusca)
            End With
#Enable Warning BC42016 ' Conversão de "String" para "Object".

            Strbusca = String.Empty

            ' Only when insert, delete and alter are all False is the suffix added; any single
            ' True keeps the title as is, and each further call appends it again.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Me.Text = Me.Text & " - SOMENTE LEITURA"
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Function

    Private Sub Carrega_Imagens()
        Try
            Me.bar_Menu.ImageList = frm_Principal.img_Menus
            ' Icons are picked by fixed index into img_Menus; an index the list lacks throws, so
            ' buttons after that line keep no image.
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
            Me.btn_Nota.Image = frm_Principal.img_Menus.Images(21)
            Me.btn_Importar_Doc.Image = frm_Principal.img_Menus.Images(60)
            Me.btn_Historico_Alteracoes.Image = frm_Principal.img_Menus.Images(96)
            Me.btn_Copiar.Image = frm_Principal.img_Menus.Images(31)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

End Class

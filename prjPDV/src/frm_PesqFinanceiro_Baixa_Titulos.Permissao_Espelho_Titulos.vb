' Partial form code that loads the toolbar icons, checks the current user's rights on this form
' and prints titles awaiting settlement. The rights check queries a permissions view by form name
' and user code, and adds a read-only mark to the caption when no change rights exist. The print
' routine builds a report selection formula from the user code and a payable/receivable flag. It
' then opens the print settings screen and the report, updating the main form's status text along
' the way.
Imports ADODB
Imports System.Reflection

Partial Public Class frm_PesqFinanceiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

#Region "REGIAO DE PROCEDIMENTOS "

    Private Sub Carrega_Imagens()
        'CARREGA TODAS AS IMAGENS DO PROGRAMA
        Try
            ' Icons are taken by fixed position from frm_Principal.img_Menus, so reordering that
            ' list changes the icons here; an index out of range is reported in a message box.
            nav_Bar.ImageList = frm_Principal.img_Menus
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            btn_Limpar.Image = frm_Principal.img_Menus.Images.Item(23)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
            btn_Imprimir.Image = frm_Principal.img_Menus.Images.Item(4)
            btn_Selecionar_Titulos.Image = frm_Principal.img_Menus.Images.Item(11)
        Catch Ex As System.Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Function Get_Permissao_User() As Byte
        'VERIFICA SE O USUARIO POSSUI PERMISSAO DE ACESSO AO PRESENTE FORM
        Try
            ' DoEvents lets the status text repaint before the query runs.
            frm_Principal.st_Status.Text = ("Aguarde... Verificando Permissões De Acesso.")
            Application.DoEvents()
            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            Dim Ds_Sql As String = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS " & _
                                   "WHERE (DS_NOMEFORM = '" & Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
            Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Name, TbPermissoes, Ds_Sql)
            Ds_Sql = String.Empty
            'VERIFICA AS PERMISSOES DE ACESSO
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                ' The suffix is added only when the insert, delete and update flags are all False;
                ' any single True leaves the caption unchanged.
                Me.Text += " - SOMENTE LEITURA"
            End If
        Catch Ex As System.Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Function

    Private Sub Espelho_Titulos(ByVal X_Contas_APagar As Boolean)
        'CHAMA ANTES A TELA DE DEFINICOES DE IMPRESSAO
        Try
            ' Only the receivables path needs rows in dgv_Contas_AReceber; the payables path goes
            ' on even when there are none.
            If Not X_Contas_APagar Then
                If dgv_Contas_AReceber.RowCount <= 0 Then Exit Sub
            End If
            frm_Principal.st_Status.Text = ("Aguarde... Configurando Relatório.")
            Application.DoEvents()
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
            ' With Codigo_Usuario 5 and X_Contas_APagar True, this gives
            ' "{TMP_FINANCEIRO_TITULOS_ABAIXAR.CD_USUARIO} = 5 AND
            ' {TMP_FINANCEIRO_TITULOS_ABAIXAR.X_CONTAS_CP} = TRUE", assigned before
            ' Centra_Relatorio runs.
            Ds_Formula_Relatorio = "{TMP_FINANCEIRO_TITULOS_ABAIXAR.CD_USUARIO} = " & Codigo_Usuario & IIf(X_Contas_APagar, " AND {TMP_FINANCEIRO_TITULOS_ABAIXAR.X_CONTAS_CP} = TRUE", " AND {TMP_FINANCEIRO_TITULOS_ABAIXAR.X_CONTAS_CP} = FALSE")
            Centra_Relatorio("rel_Financeiro_Titulos_ABaixar.lay", "TITULOS A BAIXAR.", IIf(X_Contas_APagar, "Títulos a Baixar do Contas a Pagar", "Títulos a Baixar do Contas a Receber"), True, 0)
            frm_Principal.st_Status.Text = ("Pronto.")
        Catch Ex As System.Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

#End Region

End Class

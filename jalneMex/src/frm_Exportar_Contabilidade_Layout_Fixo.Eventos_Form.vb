' Form events for a fixed-layout accounting export. On load, the form fills in the company and
' branch codes and names, the date range from the main form's period text and a default system
' flag, and warns when no export configuration exists. The Execute button clears the tree, runs
' ExportarProsoft, then highlights each top-level node whose text starts with "Arquivo Gerado: ".
' Double-clicking such a node opens the path after that prefix. Each handler reports exceptions
' through Trata_Erros, tagged with its own method name.
Imports jalneMex.Funcoes
Imports jalneMex.Variaveis
Imports ADODB
Imports jalneMex.Procedures
Imports System.Data.SqlClient
Partial Public Class frm_Exportar_Contabilidade_Layout_Fixo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The text box is overwritten only when the folder dialog returns OK, so cancelling keeps the
    ''' previous path.
    ''' </summary>
    Private Sub btn_PesqArquivo_Click(sender As Object, e As EventArgs) Handles btn_PesqArquivo.Click
        Try
            If fdb_DestinoArquivo.ShowDialog() = DialogResult.OK Then
                txt_Caminho_Arquivo.Text = fdb_DestinoArquivo.SelectedPath.ToString
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Exportar_Contabilidade_Layout_Fixo_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Escape via Cd_Sair closes the form only when Shift is not held.
            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Exportar_Contabilidade_Layout_Fixo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Exportar_Contabilidade_Layout_Fixo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Carrega_Imagens()

            Carrega_Configuracoes_Formulario(Me)

            ' This is the default export folder until the user picks another with btn_PesqArquivo.
            txt_Caminho_Arquivo.Text = "C:\Exp"

            txt_Empresa.Text = Codigo_Empresa
            txt_Filial.Text = Codigo_Filial

            ' The codes are concatenated straight into WHERE clauses, so each name is looked up
            ' only when its code is numeric. The branch lookup also needs a numeric company code.
            If IsNumeric(txt_Empresa.Text) Then
                lbl_Empresa.Text = Busca_Campo_Tabela(Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & txt_Empresa.Text, "")
                If IsNumeric(txt_Filial.Text) Then
                    lbl_Filial.Text = Busca_Campo_Tabela(Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text, "")
                End If
            End If

            ' The period text is split by position. Characters 1–10 become the initial date, and
            ' up to 24 characters from position 14 become the final date. This assumes two
            ' 10-character dates separated by a 3-character gap.
            txt_DtInicial.Text = Mid(frm_Principal.st_Periodo.Text, 1, 10)
            txt_DtFinal.Text = Mid(frm_Principal.st_Periodo.Text, 14, 24)

            Dim Ds_Dados As New DataSet

            'GET CONFIGURAÇÕES PADRÃO
            Ds_Dados = Funcoes.Get_Configuracoes_Padrao_Sistema()

            ' If the configuration query returns no table or no row, X_Contabiliza_Outra_Filial
            ' keeps whatever value it already had.
            If Ds_Dados.Tables.Count > 0 Then
                If Ds_Dados.Tables(0).Rows.Count > 0 Then
                    X_Contabiliza_Outra_Filial = CBool(Ds_Dados.Tables(0).Rows(0).Item("X_CONTABILIZA_BAIXA_OUTRA_FILIAL").ToString)
                End If
            End If

            ' A missing export configuration only produces a warning. The form still loads.
            If Busca_Count("TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & Codigo_Empresa) = 0 Then
                MsgBox("Configuração de Integração não Configurada!" & vbNewLine & _
                        "Verifique a Configuração [Menu / Gerenciador Empresa / Configuração Exportação Contábil].", _
                        MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Carrega_Imagens()
        Try
            bar_Menu.ImageList = img_Menus

            ' Icons are picked by position in img_Menus, so reordering that list changes these
            ' buttons.
            btn_Ajuda.Image = img_Menus.Images.Item(7)
            btn_Executar.Image = img_Menus.Images.Item(20)
            btn_Sair.Image = img_Menus.Images.Item(9)
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub btn_Executar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Executar.Click
        ' Clearing first means the highlight loop below sees only nodes from this run.
        TreeView.Nodes.Clear()

        ExportarProsoft()

        ' Only top-level nodes are scanned. The 16 characters compared are exactly the length of
        ' "Arquivo Gerado: ".
        For i As Integer = 0 To TreeView.Nodes.Count - 1
            If Mid(TreeView.Nodes(i).Text, 1, 16) = "Arquivo Gerado: " Then
                TreeView.Nodes(i).BackColor = Color.Lavender
            End If
        Next


    End Sub

    Private Sub ckd_SelecionarTodas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckd_SelecionarTodas.Click
        For i As Integer = 0 To ckd_Opcoes_LctoContabil.Items.Count - 1
            If ckd_SelecionarTodas.Checked = True Then
                ckd_Opcoes_LctoContabil.SetItemChecked(i, True)
            Else
                ckd_Opcoes_LctoContabil.SetItemChecked(i, False)
            End If
        Next
    End Sub
    Private Sub TreeView_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles TreeView.DoubleClick
        ' Element 1 of the split is the text after the prefix. It is handed to the shell, which
        ' opens it with its associated program.
        If TreeView.SelectedNode IsNot Nothing AndAlso Mid(TreeView.Nodes(TreeView.SelectedNode.Index).Text, 1, 16) = "Arquivo Gerado: " Then
            System.Diagnostics.Process.Start(Split(TreeView.Nodes(TreeView.SelectedNode.Index).Text, "Arquivo Gerado: ")(1))
        End If
    End Sub

    ''' <summary>
    ''' Returns CD_EMPRESA_MIVORIO for the current company, or 0 when no row matches. If an
    ''' exception occurs, the function returns Integer's default of 0 after reporting the error.
    ''' </summary>
    Private Function Busca_Codigo_Empresa_Mivorio_Filial() As Integer
        Dim Tabela As New ADODB.Recordset
        Try

            st_Status.Text = "Aguarde... Buscando Código da Empresa Mivorio."
            ' DoEvents lets the status text repaint before the query blocks the UI thread.
            Application.DoEvents()

            Dim Mensagem As String 'Agora esta variavel servira para armazenar o comando sql



            Tabela.ActiveConnection = CnBanco
            ' A client-side cursor (3) makes RecordCount an actual row count, and the empty check
            ' below relies on that.
            Tabela.CursorLocation = 3

            Mensagem = "SELECT CD_EMPRESA_MIVORIO FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & Codigo_Empresa & ""
            Tabela.Open(Mensagem, , 2, 1)

            Mensagem = ""

            If Not Tabela.RecordCount > 0 Then
                Busca_Codigo_Empresa_Mivorio_Filial = 0
            Else
                Busca_Codigo_Empresa_Mivorio_Filial = Tabela.Fields("CD_EMPRESA_MIVORIO").Value
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        Finally
            ' The recordset is closed only if it is open (State 1), so a failed Open does not
            ' raise a second error here.
            If Tabela.State = 1 Then Tabela.Close()
        End Try

    End Function

End Class

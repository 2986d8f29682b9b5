' Sets up the NFCe/SAT import form and handles its small UI events. On load it builds the
' repositories, sets the tab order, loads the menu images and reads two settings from the pedido
' and requisição configurations. The folder button fills the path text box, the exit key closes
' the form and key presses go through Enter_Tab. Gravar_Treeview_ArquivoTexto writes the tree's
' top-level node texts to a fixed text file and opens it. Each event handler passes exceptions to
' Trata_Erros along with the current method name.
Imports System.IO
Imports nMivorio.TabOrder.TabOrderManager
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Cadastros
Imports System.ComponentModel
Imports nMivorio.Tools.Extensoes
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios.Notas
Imports Mivorio.Empresarial.Negocios.Requisicoes
Imports Mivorio.Empresarial.Negocios.Pedidos
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio.PDV

Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

    Private Sub btn_PesqArquivo_Click(sender As Object, e As EventArgs) Handles btn_PesqArquivo.Click
        Try
            Dim dlg_Pasta As New FolderBrowserDialog
            dlg_Pasta.Description = "Selecione o Diretório"

            ' The path changes only when the user confirms, so cancelling keeps whatever text was
            ' already there.
            If dlg_Pasta.ShowDialog() = DialogResult.OK Then
                txt_Caminho_Arquivo.Text = dlg_Pasta.SelectedPath
            End If

            ' The error marker is cleared only for a non-blank path, so a blank path that was
            ' flagged stays flagged.
            If Trim(txt_Caminho_Arquivo.Text) <> "" Then
                Provider_Erro(Variaveis.ErrorProvider, txt_Caminho_Arquivo, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Importar_NFCeSAT_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' The exit key is ignored while Shift is held.
            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Importar_NFCeSAT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    'Ao carregar minha tela
    Private Sub frm_Importar_NFCeSAT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim tp_Ordenacao_Tabulacao As TabScheme
        Dim x_Tabulacao As New nMivorio.TabOrder.TabOrderManager(Me)

        ' Each repository wraps the object returned by RepositorioBaseEmpresarial.ObterInstancia.
        ' These lines run before the Try, so an exception here is not passed to Trata_Erros.
        _financeiroRepositorio = New TalneTix.Repositorio.Financeiro.FinanceiroRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
        _faturamentoRepositorio = New TalneTix.Repositorio.Faturamentos.FaturamentoRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
        _materialRepositorio = New TalneTix.Repositorio.Materiais.MaterialRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
        _repositorioPadrao = New TalneTix.Repositorio.Padroes.PadroesRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
        _pdvRepositorio = New TalneTix.Repositorio.PDV.PdvRepositorio(RepositorioBaseEmpresarial.ObterInstancia)

        Try

            tp_Ordenacao_Tabulacao = TabScheme.Columns_LeftToRight 'Tipos de ordenações. 0-Não Utilizar 1-Linhas da Esquerda para Direita 2-Linhas da Direita para Esquerda 3-Colunas de Cima para Baixo 4-Colunas de Baixo para Cima
            x_Tabulacao.SetTabOrder(tp_Ordenacao_Tabulacao)


            Carrega_Imagens()

            Carrega_Configuracoes_Formulario(Me)
            gb_ExcluirDados.Visible = False

            Dim e_aux_requisicao As New System.ComponentModel.CancelEventArgs

            'Função que ira verificar se ira gerar requisição ao gerar o pedido automatico no momento que importa as notas de compra
            Dim ds_Call_Import_TG As New DataSet
            ds_Call_Import_TG = Funcoes.Get_Configuracoes_Pedidos()

            ' Both checks are needed: with no table or no row, X_Gerar_Requisicao_Pedido keeps its
            ' previous value.
            If ds_Call_Import_TG.Tables.Count > 0 Then

                If ds_Call_Import_TG.Tables(0).Rows.Count > 0 Then

                    ' CBool accepts text such as "True" or a number, so "1" gives True and "0"
                    ' gives False. An empty value throws and jumps to the Catch, which skips the
                    ' remaining steps.
                    X_Gerar_Requisicao_Pedido = CBool(ds_Call_Import_TG.Tables(0).Rows(0).Item("X_GERAR_REQUISICAO_IMPORTAR_COTEPE").ToString())

                End If

            End If

            Dim ds_Call_Produto As New DataSet
            ds_Call_Produto = Funcoes.Get_Configuracoes_Requisicao()

            If ds_Call_Produto.Tables.Count > 0 Then

                If ds_Call_Produto.Tables(0).Rows.Count > 0 Then

                    ' CLng turns the text into a number, so "2" gives 2. Non-numeric text throws,
                    ' and HabilitarOpcoesTipoPagamento is then never called.
                    Me.Nr_Metodo_Gerar_Item_Requisicao = CLng(ds_Call_Produto.Tables(0).Rows(0).Item("NR_GERAR_PRODUTOS_FICHA_TECNICA").ToString)

                End If

            End If

            HabilitarOpcoesTipoPagamento()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    'Carrega as imagens do menu
    Private Sub Carrega_Imagens()
        Try
            bar_Menu.ImageList = img_Menus
            ' These are fixed positions in img_Menus. An index out of range throws, and the bare
            ' Catch shows the message, leaving the later buttons without images.
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_Executar.Image = img_Menus.Images(20)
            btn_Sair.Image = img_Menus.Images(9)
            btn_Historico_Alteracoes.Image = img_Menus.Images(96)
            btn_ExcluirDados.Image = img_Menus.Images(2)
            btn_SalvarTreeView.Image = img_Menus.Images(5)

        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub Gravar_Treeview_ArquivoTexto()
        ' The writer is opened before the Try and overwrites any earlier summary file.
        Dim arquivoTxt As New StreamWriter("C:\nMivorioEmp\ArquivoResumo_NFCeCFe.txt")
        Dim no As TreeNode
        Try
            Loading_Inicia()
            no = New TreeNode

            ' Only root nodes are written, so child nodes are left out of the file.
            For Each no In TreeView.Nodes
                arquivoTxt.WriteLine(no.Text)
            Next

            ' The writer is closed before Process.Start so its content is flushed and the file is
            ' released before the associated program opens it.
            arquivoTxt.Close()
            Loading_Fim()

            Process.Start("C:\nMivorioEmp\ArquivoResumo_NFCeCFe.txt")

        Catch ex As Exception
            ' Ends the loading indicator on failure too, since the Try skipped the earlier call.
            Loading_Fim()
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
End Class

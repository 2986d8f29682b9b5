' Event handlers for a file-import form. Load reads two configuration datasets into form-level
' fields, fills the company and branch boxes from shared variables and runs their Validating
' handlers directly, then sets the default choice for each option combo box. The folder button
' puts the chosen directory path in a text box. Key handlers close the form on the configured exit
' key and pass key presses to Enter_Tab. Carrega_Imagens assigns button icons from a shared image
' list by fixed index.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports FirebirdSql.Data.FirebirdClient

Imports jalneMex.Procedures

Imports Mivorio.Empresarial

Partial Public Class frm_Importar_Arquivo_MFD_PDV_Cotepe
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------------------------------------------------------------------------------------
    ' Rotinas do Formulário
    '---------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub btn_PesqArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_PesqArquivo.Click
        Try

            Dim fbdDirBack As New FolderBrowserDialog

            fbdDirBack.Description = "Selecione o Diretório"
            If fbdDirBack.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txt_Caminho_Arquivo.Text = fbdDirBack.SelectedPath
            End If

            ' Runs even when the dialog is cancelled, so a path typed earlier also gets
            ' Provider_Erro called with an empty message.
            If Trim(txt_Caminho_Arquivo.Text) <> "" Then
                Provider_Erro(Variaveis.ErrorProvider, txt_Caminho_Arquivo, "")
            End If

        Catch ex As Exception
            ' Each handler catches its own errors and reports the message with the running
            ' method's name, found by reflection, plus the form name.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Importar_Arquivo_MFD_PDV_Cotepe_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Only the configured exit key with Shift not held closes the form; the Shift
            ' combination is left to other handling.
            If e.KeyCode = Variaveis.Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Importar_Arquivo_MFD_PDV_Cotepe_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key press on the form is passed to Enter_Tab with the form itself.
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Importar_Arquivo_MFD_PDV_Cotepe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            'Abaixo as rotinas para carregar as imagens nos botões e dar-lhes forma mais agradável de visualização
            Carrega_Imagens()

            ' Carrega as configurações realizadas para o formulário de configurações gerais do sistema. """" Configurações Gerais """"
            Carrega_Configuracoes_Formulario(Me)

            'Esconde o groupbox de exclusão dos dados, que só será usada quando selecionado o arquivo texto.
            gb_ExcluirDados.Visible = False

            ' A single CancelEventArgs is created so the Validating handlers can be called from
            ' Load without a real validation event; its Cancel flag is not read afterwards.
            Dim e_Cancel As New System.ComponentModel.CancelEventArgs
            Dim ds As New DataSet

            ds = Funcoes.Get_Configuracoes_Pedidos()

            ' Both the table count and the row count are checked before reading, and only the
            ' first row is used; with no rows the field keeps the value it already had.
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    X_Gerar_Requisicao_Pedido = ds.Tables(0).Rows(0)("X_GERAR_REQUISICAO_IMPORTAR_COTEPE").ToString
                End If
            End If


            Dim ds_Configuracoes_Requisicao As New DataSet

            ds_Configuracoes_Requisicao = Funcoes.Get_Configuracoes_Requisicao()

            If ds_Configuracoes_Requisicao.Tables.Count > 0 Then
                If ds_Configuracoes_Requisicao.Tables(0).Rows.Count > 0 Then

                    Nr_Metodo_Gerar_Item_Requisicao = ds_Configuracoes_Requisicao.Tables(0).Rows(0)("NR_GERAR_PRODUTOS_FICHA_TECNICA").ToString

                End If
            End If
            'Busca a Descrição da Empresa.......................................

            Variaveis.st_Status.Text = "Buscando dados da Empresa."

            txt_Empresa.Text = Variaveis.Codigo_Empresa
            ' Calls the Validating handler directly so the company code set above is looked up as
            ' if the user had typed it.
            txt_Empresa_Validating(Me, e_Cancel)
            ' The shared description value is cleared after each lookup, so the branch lookup
            ' starts with it empty.
            Variaveis.txt_DescCampo = ""
            'Busca a Descrição da Filial........................................
            Variaveis.st_Status.Text = "Buscando dados da Filial."

            txt_Filial.Text = Variaveis.Codigo_Filial
            txt_Filial_Validating(Me, e_Cancel)
            Variaveis.txt_DescCampo = ""

            cmb_GeraFinanceiro.SelectedIndex = 0
            ' The TEF combo starts at its second entry while the others start at their first, so
            ' that list needs at least two items or Load reports an out-of-range error.
            cmb_GeraFinanceiro_TEF.SelectedIndex = 1

            cmb_GeraValenoCaixa.SelectedIndex = 0

            cmb_ValidaProdutos.SelectedIndex = 0

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    '---------------------------------------------------------------------------------------------------------------------------------------------------
    ' Rotinas do Formulário
    '---------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub Carrega_Imagens()
        Try
            bar_Menu.ImageList = Variaveis.img_Menus
            ' Icons are taken by fixed position in the shared image list, so a shorter list throws
            ' here and the handler below shows the error in a message box.
            btn_Ajuda.Image = Variaveis.img_Menus.Images.Item(7)
            btn_Executar.Image = Variaveis.img_Menus.Images.Item(20)
            btn_Sair.Image = Variaveis.img_Menus.Images.Item(9)
            btn_Historico_Alteracoes.Image = Variaveis.img_Menus.Images.Item(96)
            btn_ExcluirDados.Image = Variaveis.img_Menus.Images.Item(2)
            btn_SalvarTreeView.Image = Variaveis.img_Menus.Images.Item(5)
            btn_Importar_Arquivo_Auxiliar.Image = Variaveis.img_Menus.Images.Item(36)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

End Class

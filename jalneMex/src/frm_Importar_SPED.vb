' Lets the user pick a SPED file, check that it exists, run the import, and open the files it
' lists. The chosen path is held in txt_Caminho_Arquivo, which btn_Executar_Click reads. After
' Importar_Arquivo_SPED runs, top-level tree nodes whose text starts with "Arquivo Gerado: " are
' shaded, and double-clicking one opens that file. The exit button and the exit key both close the
' form through the KeyDown handler. Errors from most handlers go to Procedures.Trata_Erros with
' the handler's name.
Partial Public Class frm_Importar_SPED
    Inherits System.Windows.Forms.Form

    Private Sub btn_PesqArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_PesqArquivo.Click

        Try
            Dim xDialogo As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog

            'nome da pasta que deve abrir por padrao
            xDialogo.Title = "Selecione o Documento"
            xDialogo.InitialDirectory = "C:\"
            'filtros a se exibir
            xDialogo.Filter = "Documento (*.SPED) |*.sped"

            ' The text box changes only on OK, so cancelling keeps the previous path.
            If xDialogo.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                'nome do arquivo com o caminho
                Dim xArquivoTxt As String = xDialogo.FileName

                Dim xArqui As System.IO.FileInfo = New System.IO.FileInfo(xArquivoTxt)

                'apresentar o caminho completo do arquivo
                Me.txt_Caminho_Arquivo.Text = xArqui.FullName

            End If

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub frm_Importar_SPED_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try

            ' Only the configured exit key pressed without Shift closes the form.
            If e.KeyCode = Variaveis.Cd_Sair And e.Shift = False Then
                e.Handled = False
                Close()
            End If

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                            "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub frm_Importar_SPED_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Try
            Call Enter_Tab(Me, e)

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                           "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub frm_Importar_SPED_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)

            ' This default is a folder, and File.Exists returns False for folders, so Executar
            ' warns until a real file is chosen.
            Me.txt_Caminho_Arquivo.Text = "C:\Exp"

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
           "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub Carrega_Imagens()

        Try

            bar_Menu.ImageList = Variaveis.img_Menus

            ' These are fixed positions in the shared image list; an index out of range is caught
            ' and its message shown.
            btn_Ajuda.Image = Variaveis.img_Menus.Images(07)

            btn_Executar.Image = Variaveis.img_Menus.Images(20)
            btn_Sair.Image = Variaveis.img_Menus.Images(09)

        Catch
            MsgBox(Err.Description)
        End Try

    End Sub


    Private Sub btn_Executar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Executar.Click

        ' Clearing first means the shading loop below only sees nodes from this run; when the file
        ' is missing, the tree stays empty.
        Me.TreeView.Nodes.Clear()

        If System.IO.File.Exists(txt_Caminho_Arquivo.Text) Then
            Call Importar_Arquivo_SPED()
        Else
            Call MsgBox("Arquivo não existe! Favor informe o caminho correto e tente novamente", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            txt_Caminho_Arquivo.Focus()
        End If

        For i = 0 To Me.TreeView.Nodes.Count - 1
            ' The first 16 characters are compared because the prefix "Arquivo Gerado: " is
            ' exactly 16 characters long; only top-level nodes are checked.
            If Mid(Me.TreeView.Nodes(i).Text, 1, 16) = "Arquivo Gerado: " Then
                Me.TreeView.Nodes(i).BackColor = Color.Lavender
            End If
        Next i

    End Sub

    Private Sub TreeView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView.DoubleClick

        If Me.TreeView.SelectedNode Is Nothing Then Exit Sub

        If Mid(Me.TreeView.Nodes(Me.TreeView.SelectedNode.Index).Text, 1, 16) = "Arquivo Gerado: " Then

            ' Example: "Arquivo Gerado: C:\Exp\a.txt" splits into "" and "C:\Exp\a.txt", and
            ' element 1 is the path.
            Dim xArquivo As String = Split(Me.TreeView.Nodes(Me.TreeView.SelectedNode.Index).Text, "Arquivo Gerado: ")(1)

            If System.IO.File.Exists(xArquivo) Then
                ' Opens the file with the program the shell associates with it.
                System.Diagnostics.Process.Start(xArquivo)
            End If

        End If

    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click

        Try
            ' Sends the exit key itself so that closing runs through the KeyDown handler; no Shift
            ' is sent, so that handler's condition holds.
            Call SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Variaveis.Cd_Sair) & "}")

        Catch Ex As Exception
            Call Procedures.Trata_Erros(Ex.Message & vbNewLine &
                 "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub
End Class

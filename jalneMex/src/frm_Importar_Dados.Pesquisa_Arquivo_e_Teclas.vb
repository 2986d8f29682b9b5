' Handles the form's file-picking button and its keyboard events. Picking a file sets the dialog
' filter from the chosen import type, shows the file's full path, empties Cabecalho and Produtos,
' and parses the file right away only for the XML sales-order type. Each handler sends any error
' to Trata_Erros along with its own name.
Imports System.IO
Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

    Private Sub btn_PesqArquivo_Click(sender As Object, e As EventArgs) Handles btn_PesqArquivo.Click
        Try
            Dim OFD As New OpenFileDialog
            OFD.Title = "Selecione o Documento"
            OFD.InitialDirectory = "C:\"
            ' Filtrar o tipo do arquivo selecionado
            Select Case cmb_TipoArquivo.SelectedIndex
                ' Indexes 6, 8 and any other value leave Filter unset, so the dialog then lists
                ' all files.
                Case 0, 1, 2, 3, 5, 9
                    OFD.Filter = "Documento (*.TXT) |*.txt"
                Case 4 'XML Pedidos de Venda
                    OFD.Filter = "Documento (*.XML) |*.xml"
                Case 7 'Spead LCM & o Outro arquivo de Custos
                    OFD.Filter = "Documento (*.TXT) |*.txt|Documento (*.DAT) |*.dat"
            End Select

            If OFD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                Dim FileName As String = OFD.FileName
                Dim Info As New FileInfo(FileName)
                ' Informações do aquivo
                txt_Caminho_Arquivo.Text = Info.FullName
                ' Limpar o objeto Cabeçalho
                Cabecalho.Clear()
                ' Limpar o objeto Itens
                Produtos.Clear()

                ' Only index 4 is read at this point; other types just get the stored path and the
                ' cleared lists.
                Select Case cmb_TipoArquivo.SelectedIndex
                    Case 4 'XML Pedidos de Venda
                        Ler_Arquivo_XML_Pedidos()
                End Select

            End If

        Catch ex As Exception
            ' GetCurrentMethod gives the running handler's name, so the message shows which event
            ' failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Importar_Dados_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try

            ' Closes the form only when the Cd_Sair key is pressed without Shift.
            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub frm_Importar_Pedido_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try

            ' Every key press is handed to Enter_Tab together with the form.
            Call Enter_Tab(Me, e)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try
    End Sub


End Class

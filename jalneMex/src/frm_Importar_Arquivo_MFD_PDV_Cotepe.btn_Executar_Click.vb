' Imports MFD files from the path in txt_Caminho_Arquivo, either one file or every file in a
' folder, and writes progress and summary lines into TreeView. The button handler checks the
' form's fields through ErrorProvider and asks for confirmation. It then hands each file to
' Importar_Arquivo_MFD or Importar_Arquivo_MFD_Pedido. State such as NomeArquivos, Nr_Arquivos,
' Cod_Log and t_inicioTotal lives in class-level fields shared with those routines.
' Gravar_Treeview_ArquivoTexto exports the tree's root lines to a fixed text file and opens it.
Imports System.IO

Partial Public Class frm_Importar_Arquivo_MFD_PDV_Cotepe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For Each over TreeView.Nodes visits only the root-level collection, so the file gets one
    ''' line per root node and child nodes are not written.
    ''' </summary>
    Private Sub Gravar_Treeview_ArquivoTexto()
        Dim inf_arquivo As StreamWriter = Nothing
        Dim node As TreeNode

        Try
            Loading_Inicia()
            ' Opening the StreamWriter with only a path overwrites any earlier summary at this
            ' location instead of appending.
            inf_arquivo = New StreamWriter("C:\nMivorioEmp\ArquivoResumo_Cotepe.txt")
            node = New TreeNode
            For Each node In TreeView.Nodes
                inf_arquivo.WriteLine(node.Text)
            Next node
            ' The writer is closed before Process.Start so its buffered text is flushed and the
            ' file handle released before the associated program opens the file.
            inf_arquivo.Close()
            Loading_Fim()
            Process.Start("C:\nMivorioEmp\ArquivoResumo_Cotepe.txt")
        Catch ex As Exception
            ' The writer is only closed if its constructor succeeded, and Loading_Fim runs so the
            ' loading indicator does not stay on after an error.
            If inf_arquivo IsNot Nothing Then inf_arquivo.Close()
            Loading_Fim()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click
        Try
            Dim chave As TreeNode

            Nr_Arquivos_Corrente = 0
            ' Clearing the tree and resetting Nr_Arquivos_Corrente makes each run start from an
            ' empty report.
            TreeView.Nodes.Clear()

            ' These six fields only have their error text cleared here and are not checked, so
            ' they cannot block the run.
            Call Provider_Erro(ErrorProvider, txt_Empresa, "")
            Call Provider_Erro(ErrorProvider, txt_Filial, "")
            Call Provider_Erro(ErrorProvider, txt_DtInicial, "")
            Call Provider_Erro(ErrorProvider, txt_DtFinal, "")
            Call Provider_Erro(ErrorProvider, txt_Impressora, "")
            Call Provider_Erro(ErrorProvider, txt_ReducaoZ, "")

            ' The entity code is required only when the second option (index 1) of
            ' cmb_Entidades_COTEPE is chosen.
            If cmb_Entidades_COTEPE.SelectedIndex = 1 Then
                If Not IsNumeric(txt_Entidade.Text) Then
                    Call Provider_Erro(ErrorProvider, txt_Entidade, "O Código da Entidade é Obrigatório.")
                End If
            End If


            ' IsNumeric returns False for blank text, so an empty code field is flagged the same
            ' as non-numeric input.
            If Not IsNumeric(txt_SubGrupo.Text) Then
                Call Provider_Erro(ErrorProvider, txt_SubGrupo, "O Código do SubGrupo é Obrigatório.")
            End If

            If Not IsNumeric(txt_Tipo_Item.Text) Then
                Call Provider_Erro(ErrorProvider, txt_Tipo_Item, "O Código do Tipo de Item é Obrigatório.")
            End If

            If Not IsNumeric(txt_Natureza.Text) Then
                Call Provider_Erro(ErrorProvider, txt_Natureza, "O Código da Natureza é Obrigatório.")
            End If

            If txt_Caminho_Arquivo.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_Caminho_Arquivo, "O Caminho do diretório é obrigatório.")
            End If

            ' If any field was flagged above, nothing is imported and focus moves to the first
            ' field in error.
            If Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            Else

                Loading_Inicia()

                chave = New TreeNode
                ' This header node is added at root level, and the blank node that follows acts as
                ' a spacer line in the report.
                chave = TreeView.Nodes.Add("Informações Arquivo.")
                TreeView.SelectedNode = chave
                TreeView.Nodes.Add("")
                '<------- Marcação de Tempo Inicial -----> 
                t_inicioTotal = Now

                ' File.Exists is False for a directory, so a folder path takes the Else branch; a
                ' path that does not exist also lands there, and Directory.GetFiles then throws
                ' into the outer Catch.
                If File.Exists(txt_Caminho_Arquivo.Text) Then ' Verifica se é um arquivo ou um diretório 

                    If MsgBox("Confirma a Importação dos Dados? ", MsgBoxStyle.YesNo +
                                  MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.No Then
                        Loading_Fim()
                        Exit Sub
                    End If

                    Call Libera_Memoria_SqlServer()
                    NomeArquivos = txt_Caminho_Arquivo.Text
                    ' The single-file branch calls Importar_Arquivo_MFD without consulting
                    ' cmb_Tipo_Geracao_Arquivo.
                    Call Importar_Arquivo_MFD(txt_Caminho_Arquivo.Text)
                Else

                    ' GetFiles without a search option counts only files directly in the folder,
                    ' not in subfolders.
                    Nr_Arquivos = Directory.GetFiles(txt_Caminho_Arquivo.Text).Count

                    If MsgBox("Atenção, Todos os Arquivos do Diretório Serão Importados." & vbNewLine &
                              "Número de Arquivos: " & Nr_Arquivos & vbNewLine &
                              " Confirma a Importação dos Dados? ", MsgBoxStyle.YesNo + MsgBoxStyle.Question,
                              My.Application.Info.Title) = MsgBoxResult.No Then
                        Loading_Fim()
                        Exit Sub
                    End If

                    st_Status.Text = "Aguarde... Buscando Código do Formulário."
                    Application.DoEvents()

                    Dim CD_Formulario As String = Busca_Campo_Tabela(Me.Name, "CD_FORMULARIO", "TBL_FORMULARIOS", "DS_NOMEFORM = '" & "frm_Importar_Arquivo_MFD_PDV_Cotepe" & "'", "")

                    ' The log write has its own Try with an empty Catch, so a logging failure does
                    ' not stop the import.
                    Try

                        ' A log row is written only when X_Database_Log is on and the form code
                        ' came back numeric; single quotes in text values are doubled before
                        ' concatenation.
                        If X_Database_Log = True Then
                            If IsNumeric(CD_Formulario) = True Then
                                st_Status.Text = "Aguarde... Gravando Log de Alterações."
                                Application.DoEvents()
                                CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG " &
                                                    "(    CD_USUARIO, " &
                                                    "        CD_CHAVE_TABELA, " &
                                                    "CD_FORMULARIO, " &
                                                    "          DS_FORMULARIO, " &
                                                    "     DS_NOMEFORM, " &
                                                    "      DS_DATABASE_LOG, " &
                                                    "             DT_LOG, " &
                                                    "    DS_CAMPO, " &
                                                    "                 DS_DADOS_ANTERIORES, " &
                                                    "                                 DS_DADOS_ATUAIS, " &
                                                    "    DS_TABELA, " &
                                                    "               DS_LOGIN)" &
                                                    "VALUES                  (" & Codigo_Usuario & ", " &
                                                    "1, " &
                                                    "          " & CD_Formulario & ", " &
                                                    "'" & Replace(Me.Name, "'", "''") & "', " &
                                                    " '" & Replace(Me.Text, "'", "''") & "', " &
                                                    "'" & Replace(CnBanco.DefaultDatabase, "'", "''") & "', GETDATE(), 'TXT_IMPORTAR_COTEPE_PDV', " &
                                                    "'Número de Arquivos a Importar: " & Nr_Arquivos & "', '', " &
                                                    "                 'IMPORTAR_COTEPE_PDV', '" & Replace(frm_Principal.st_Usuario.Text, "'", "''") & "')")
                            End If
                        End If
                        ' Busca_Identity is called even when no log row was inserted in this run.
                        Cod_Log = Busca_Identity("TBL_LOG")
                    Catch ex As Exception

                    End Try

                    ' The loop assigns each path to the shared NomeArquivos field, and Cod_Log is
                    ' set to 0 before each file is imported.
                    For Each NomeArquivos In Directory.GetFiles(txt_Caminho_Arquivo.Text)
                        Cod_Log = 0

                        If Trim(NomeArquivos) <> "" Then

                            If NomeArquivos.Length <= 0 Then
                                MsgBox("Nenhum Arquivo encontrado no diretório!")
                                Loading_Fim()
                                Exit Sub
                            End If

                            Call Libera_Memoria_SqlServer()

                            ' Index 0 of cmb_Tipo_Geracao_Arquivo imports the file with
                            ' Importar_Arquivo_MFD, and any other selection uses
                            ' Importar_Arquivo_MFD_Pedido.
                            If cmb_Tipo_Geracao_Arquivo.SelectedIndex = 0 Then
                                Call Importar_Arquivo_MFD(NomeArquivos)
                            Else
                                Call Importar_Arquivo_MFD_Pedido(NomeArquivos)
                            End If

                            Call Libera_Memoria()
                        End If
                    Next

                    TreeView.Nodes.Add("")
                    ' t_diferencaTotal is read here but not set in this method; both figures cover
                    ' the whole span, so 90 seconds shows as 1.500000 minutes and 90.000000
                    ' seconds.
                    TreeView.Nodes.Add("Tempo decorrido: " & t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos" & " e " & t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos")
                    TreeView.SelectedNode = chave
                    ' The folder name is concatenated directly after the colon, with no separating
                    ' space.
                    TreeView.Nodes.Add("Os arquivos inválidos foram copiados para a pasta:" & txt_Caminho_Arquivo.Text & "\ArquivosInvalidos\")
                    TreeView.SelectedNode = chave
                    chave = TreeView.Nodes.Add("Operação Concluída com Sucesso.")
                    TreeView.SelectedNode = chave
                    chave = TreeView.Nodes.Add("")
                    TreeView.SelectedNode = chave

                End If
                ' Both the single-file and folder branches reach this point, so the success
                ' message and the "Pronto." status follow either kind of import.
                Loading_Fim()
                MsgBox("Importação do MFD Concluído com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
                st_Status.Text = "Pronto."
            End If

        Catch ex As Exception
            ' Any exception, including one from the import routines, ends the loading indicator
            ' and is reported with this method's name through Trata_Erros.
            Loading_Fim()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


End Class

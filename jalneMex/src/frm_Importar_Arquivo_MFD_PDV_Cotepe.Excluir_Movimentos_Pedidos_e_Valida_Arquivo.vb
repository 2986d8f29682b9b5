' Two routines of the COTEPE/PDV import form work on the same database and screen.
' Excluir_Movimentos_Pedidos removes every pedido with an integration code for one emission date.
' For each one it deletes the child rows first: the items, then the requisition items and
' requisitions, and finally the pedido itself. When X_Database_Log is set and a numeric form code
' is found, it writes an audit row before and after the deletion. Valida_Arquivo checks one file,
' or every file in a folder, for lines starting with each required record code and lists the
' missing blocks in the TreeView. Both report progress through st_Status, run between
' Loading_Inicia and Loading_Fim, and send exceptions to Trata_Erros.
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports jalneMex.Funcoes
Imports System.Runtime.InteropServices.Marshal


Partial Public Class frm_Importar_Arquivo_MFD_PDV_Cotepe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Data_Lancamento is placed as a quoted literal in the DT_EMISSAO filter, with single quotes
    ''' doubled. With the default empty value the filter compares against '', so it matches only
    ''' rows whose DT_EMISSAO equals an empty string.
    ''' </summary>
    Private Sub Excluir_Movimentos_Pedidos(Optional Data_Lancamento As String = "")
        Dim Rst_Pedidos As New ADODB.Recordset
        Dim Rst_Itempedido As New ADODB.Recordset
        Dim Rst_Requisicao As New ADODB.Recordset
        Dim Rst_Itemrequisicao As New ADODB.Recordset
        Try
            Dim str_Erro As String
            Dim str_Observacao As String

            st_Status.Text = "Aguarde... Buscando Código do Formulário."
            Application.DoEvents()
            ' The form's CD_FORMULARIO is looked up by its fixed form name. Despite the variable
            ' name, str_Erro holds that code, and the log insert runs only when it is numeric.
            str_Erro = Busca_Campo_Tabela(Me.Name, "CD_FORMULARIO", "TBL_FORMULARIOS", "DS_NOMEFORM = 'frm_Importar_Arquivo_MFD_PDV_Cotepe'", "")
            If X_Database_Log = True Then
                If IsNumeric(str_Erro) Then
                    st_Status.Text = "Aguarde... Gravando Log de Alterações."
                    Application.DoEvents()
                    ' This first audit row is written before anything is deleted, with empty
                    ' previous and current data. It goes through CnBanco_Log, not CnBanco, and the
                    ' user login text has its quotes doubled.
                    CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG (    CD_USUARIO,         CD_CHAVE_TABELA, CD_FORMULARIO,           DS_FORMULARIO,      DS_NOMEFORM,       DS_DATABASE_LOG,              DT_LOG,     DS_CAMPO,                                  DS_DADOS_ANTERIORES, DS_DADOS_ATUAIS,     DS_TABELA            ,    DS_LOGIN    )" _
                                      & "VALUES                  (" & Codigo_Usuario & ", 1,           " & str_Erro & ", '" & Me.Name & "',  '" & Me.Text & "', '" & CnBanco.DefaultDatabase & "', GETDATE(), 'EXCLUSÃO DADOS COTEPE/PDV CUPONS/PEDIDOS', ''                , '',                  'IMPORTAR_COTEPE_PDV','" & Replace(frm_Principal.st_Usuario.Text, "'", "''") & "')")

                End If
            End If

            Dim Existe_Nota As Boolean

            Existe_Nota = False
            str_Observacao = ""

            ' CursorLocation 3 is ADO's client-side cursor, so the RecordCount checks below return
            ' a real row count. All four recordsets use the same connection and settings.
            Rst_Pedidos.CursorLocation = 3
            Rst_Pedidos.ActiveConnection = CnBanco
            Rst_Itempedido.CursorLocation = 3
            Rst_Itempedido.ActiveConnection = CnBanco
            Rst_Requisicao.CursorLocation = 3
            Rst_Requisicao.ActiveConnection = CnBanco
            Rst_Itemrequisicao.CursorLocation = 3
            Rst_Itemrequisicao.ActiveConnection = CnBanco

            st_Status.Text = "Aguarde... Atribuindo Mudanças no Banco de Dados "
            Application.DoEvents()
            Loading_Inicia()


            With Rst_Pedidos
                st_Status.Text = "Aguarde... Pesquisando Pedidos!"
                Application.DoEvents()
                ' Only pedidos with a non-null CD_INTEGRACAO are selected, so pedidos without an
                ' integration code on that date are left untouched. SqlPesq is not declared in
                ' this method and is cleared after each use.
                SqlPesq = "SELECT CD_PEDIDO, CD_INTEGRACAO FROM SEL_PEDIDOS WHERE CD_INTEGRACAO IS NOT NULL AND DT_EMISSAO = '" & Replace(Data_Lancamento, "'", "''") & "'"
                If .State = 1 Then .Close()
                .Open(SqlPesq, , 2, 2)

                ' str_Observacao starts as the query text, and each processed pedido code is
                ' appended after it. For pedidos 10 and 11 it ends as the query followed by " 10
                ' 11", which becomes DS_DADOS_ATUAIS in the second log row.
                str_Observacao = SqlPesq

                SqlPesq = String.Empty

                If .RecordCount > 0 Then
                    Existe_Nota = True

                    ' The delete trigger on TBL_PEDIDOS_ITENS is disabled only when at least one
                    ' pedido was found. It is enabled again after the loop, and the Catch block
                    ' also enables it, so an error partway through does not leave it off.
                    CnBanco.Execute("ALTER TABLE TBL_PEDIDOS_ITENS DISABLE TRIGGER TRG_TBL_PEDIDOS_ITENS_REGDELETAR")

                    Do Until .EOF = True
                        With Rst_Itempedido
                            st_Status.Text = "Aguarde... Pesquisando Itens Pedido -  " & Rst_Pedidos.Fields("CD_PEDIDO").Value
                            Application.DoEvents()
                            If .State = 1 Then .Close()
                            ' CD_PEDIDO is concatenated without quotes, so it must be numeric for
                            ' this query and the deletes below to parse.
                            SqlPesq = "SELECT CD_PEDIDO FROM DBO.TBL_PEDIDOS_ITENS WHERE CD_PEDIDO = " & Rst_Pedidos.Fields("CD_PEDIDO").Value
                            .Open(SqlPesq, , 2, 2)

                            SqlPesq = String.Empty

                            If .RecordCount > 0 Then
                                Do Until .EOF = True
                                    st_Status.Text = "Aguarde... Excluindo Itens do Pedido -  " & Rst_Pedidos.Fields("CD_PEDIDO").Value
                                    Application.DoEvents()
                                    ' This DELETE removes all items of the pedido at once. Each
                                    ' later row of Rst_Itempedido runs the same statement again,
                                    ' which then matches no rows; the loop only moves through the
                                    ' recordset already loaded.
                                    CnBanco.Execute("DELETE FROM DBO.TBL_PEDIDOS_ITENS WHERE CD_PEDIDO = " & Rst_Itempedido.Fields("CD_PEDIDO").Value)
                                    .MoveNext()
                                Loop
                            End If
                        End With
                        With Rst_Requisicao
                            st_Status.Text = "Aguarde... Pesquisando Requisição!"
                            Application.DoEvents()

                            ' Requisitions are looked up per pedido. The pedido code is appended
                            ' to str_Observacao whether or not any requisition exists.
                            SqlPesq = "SELECT CD_PEDIDO, CD_REQUISICAO FROM TBL_REQUISICAO WHERE CD_PEDIDO = " & Rst_Pedidos.Fields("CD_PEDIDO").Value
                            If .State = 1 Then .Close()
                            .Open(SqlPesq, , 2, 2)

                            str_Observacao = str_Observacao & " " & Rst_Pedidos.Fields("CD_PEDIDO").Value

                            SqlPesq = String.Empty

                            If Rst_Requisicao.RecordCount > 0 Then
                                Do Until .EOF = True
                                    With Rst_Itemrequisicao
                                        st_Status.Text = "Aguarde... Pesquisando Itens Requisição -  " & Rst_Requisicao.Fields("CD_REQUISICAO").Value
                                        Application.DoEvents()
                                        If .State = 1 Then .Close()
                                        ' Requisition items are selected and deleted before their
                                        ' parent requisition is removed, which keeps the
                                        ' child-before-parent order.
                                        SqlPesq = "SELECT CD_REQUISICAO FROM DBO.TBL_REQUISICAO_ITENS WHERE CD_REQUISICAO = " & Rst_Requisicao.Fields("CD_REQUISICAO").Value
                                        .Open(SqlPesq, , 2, 2)

                                        SqlPesq = String.Empty

                                        If .RecordCount > 0 Then
                                            Do Until .EOF = True
                                                st_Status.Text = "Aguarde... Excluindo Itens da Requisição -  " & Rst_Requisicao.Fields("CD_REQUISICAO").Value
                                                Application.DoEvents()
                                                ' As with pedido items, the first DELETE clears
                                                ' every item of the requisition, and later
                                                ' iterations affect nothing.
                                                CnBanco.Execute("DELETE FROM DBO.TBL_REQUISICAO_ITENS WHERE CD_REQUISICAO = " & Rst_Itemrequisicao.Fields("CD_REQUISICAO").Value)
                                                .MoveNext()
                                            Loop
                                        End If
                                    End With
                                    ' This removes every requisition of the pedido, filtered by
                                    ' CD_PEDIDO rather than by the current CD_REQUISICAO. After
                                    ' the first pass, further requisition rows only delete their
                                    ' own items.
                                    CnBanco.Execute("DELETE FROM DBO.TBL_REQUISICAO WHERE CD_PEDIDO = " & Rst_Pedidos.Fields("CD_PEDIDO").Value)
                                    .MoveNext()
                                Loop
                            End If
                        End With

                        ' The pedido itself is deleted last, after its items and requisitions are
                        ' gone.
                        CnBanco.Execute("DELETE FROM DBO.TBL_PEDIDOS WHERE CD_PEDIDO = " & Rst_Pedidos.Fields("CD_PEDIDO").Value)

                        ' This advances Rst_Pedidos: the inner With blocks have ended, so the
                        ' outer With target applies again.
                        .MoveNext()
                    Loop
                    CnBanco.Execute("ALTER TABLE TBL_PEDIDOS_ITENS ENABLE TRIGGER TRG_TBL_PEDIDOS_ITENS_REGDELETAR")
                Else
                    Existe_Nota = False
                End If

                ' The second audit row is written whether or not any pedido was found. When none
                ' matched, str_Observacao holds only the query text.
                st_Status.Text = "Aguarde... Buscando Código do Formulário."
                Application.DoEvents()
                str_Erro = Busca_Campo_Tabela(Me.Name, "CD_FORMULARIO", "TBL_FORMULARIOS", "DS_NOMEFORM = 'frm_Importar_Arquivo_MFD_PDV_Cotepe'", "")
                If X_Database_Log = True Then
                    If IsNumeric(str_Erro) Then
                        st_Status.Text = "Aguarde... Gravando Log de Alterações."
                        Application.DoEvents()
                        ' Single quotes are stripped from str_Observacao rather than doubled,
                        ' because the query text stored in it contains quoted literals.
                        CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG (    CD_USUARIO,         CD_CHAVE_TABELA, CD_FORMULARIO,           DS_FORMULARIO,      DS_NOMEFORM,       DS_DATABASE_LOG,              DT_LOG,     DS_CAMPO,                                   DS_DADOS_ANTERIORES,             DS_DADOS_ATUAIS,                    DS_TABELA,                 DS_LOGIN)" _
                                          & "VALUES                  (" & Codigo_Usuario & ", 1,           " & str_Erro & ", '" & Me.Name & "',  '" & Me.Text & "', '" & CnBanco.DefaultDatabase & "', GETDATE(), 'EXCLUSÃO DADOS COTEPE/PDV CUPONS/PEDIDOS', 'NÚMERO PEDIDOS DELETADOS ', '" & Replace(str_Observacao, "'", "") & "',     'IMPORTAR_COTEPE_PDV', '" & Replace(frm_Principal.st_Usuario.Text, "'", "''") & "')")

                    End If
                End If

            End With

            ' Existe_Nota is True only when the pedido query returned rows. It chooses between
            ' telling the user to import the file again and reporting that nothing was found.
            If Existe_Nota = True Then
                MsgBox("DADOS EXCLUÍDOS COM SUCESSO!" & vbNewLine & vbNewLine & "IMPORTE NOVAMENTE O ARQUIVO.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                MsgBox("NENHUM REGISTRO LOCALIZADO!", MsgBoxStyle.Information, My.Application.Info.Title)
            End If

            Loading_Fim()
        Catch ex As Exception
            ' The trigger is enabled here even if the error happened before it was disabled.
            CnBanco.Execute("ALTER TABLE TBL_PEDIDOS_ITENS ENABLE TRIGGER TRG_TBL_PEDIDOS_ITENS_REGDELETAR")

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name)
        Finally
            ' State 1 is ADO's open state. Each recordset is closed only if open, so this cleanup
            ' works whether the method finished or failed early.
            If Rst_Pedidos.State = 1 Then Rst_Pedidos.Close()
            If Rst_Itempedido.State = 1 Then Rst_Itempedido.Close()
            If Rst_Requisicao.State = 1 Then Rst_Requisicao.Close()
            If Rst_Itemrequisicao.State = 1 Then Rst_Itemrequisicao.Close()
        End Try
    End Sub


    ''' <summary>
    ''' The user must confirm first. An existing file path is checked alone; any other path is read
    ''' as a folder, and each file directly inside it is checked. Only invalid files produce nodes,
    ''' so a run where every file is valid shows just the header.
    ''' </summary>
    Private Sub Valida_Arquivo()
        Try
            Dim Texto As StreamReader
            Dim Mensagem As String
            Dim Localiza As String
            Dim Dados() As String
            Dim x As Integer
            ' The first node is replaced at once by the header node, and Nodo is reused for every
            ' node added later.
            Dim Nodo As TreeNode = New TreeNode()
            Dim Arquivo As String

            If MsgBox("Confirma Validação dos Arquivos? ", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.No Then
                Exit Sub
            End If
            Localiza = ""
            Mensagem = ""

            Loading_Inicia()

            ' Clearing the tree first keeps results from an earlier run from mixing with this one.
            TreeView.Nodes.Clear()
            Nodo = Me.TreeView.Nodes.Add("Informações da Validação.")
            TreeView.SelectedNode = Nodo
            TreeView.Nodes.Add("")

            Dim Existe_E01 As Boolean      'Identificação da Impressora
            Dim Existe_E11 As Boolean      'Posição do Totalizador da Impressora
            Dim Existe_E12 As Boolean      'Redução Z
            Dim Existe_E13 As Boolean      'Redução Z Detalhamento 
            Dim Existe_E14 As Boolean      'Cupons Fiscais
            Dim Existe_E15 As Boolean      'Itens do Cupom Fiscal
            Dim Existe_E18 As Boolean      'Meios de Pagamentos Cadastrados na Impressora
            Dim Existe_E21 As Boolean      'Meios de Pagamentos Utilizados nos Cupons Fiscais

            Existe_E01 = False
            Existe_E11 = False
            Existe_E12 = False
            Existe_E13 = False
            Existe_E14 = False
            Existe_E15 = False
            Existe_E18 = False
            Existe_E21 = False

            ' When the path is neither an existing file nor a folder, Directory.GetFiles in the
            ' Else branch throws, and Trata_Erros handles it.
            If File.Exists(txt_Caminho_Arquivo.Text) Then

                ' The whole file is read line by line. Only the presence of each record type
                ' matters, not how many times it appears or in what order.
                Texto = New StreamReader(txt_Caminho_Arquivo.Text)

                Localiza = Texto.ReadLine
                Do Until Localiza Is Nothing
                    ' The record type is the first three characters. A line shorter than three
                    ' characters gives a shorter string that matches no case and is ignored.
                    Select Case Mid(Localiza, 1, 3)
                        Case "E01"
                            Existe_E01 = True
                        Case "E11"
                            Existe_E11 = True
                        Case "E12"
                            Existe_E12 = True
                        Case "E13"
                            Existe_E13 = True
                        Case "E14"
                            Existe_E14 = True
                        Case "E15"
                            Existe_E15 = True
                        Case "E18"
                            Existe_E18 = True
                        Case "E21"
                            Existe_E21 = True
                    End Select
                    Localiza = Texto.ReadLine
                Loop

                Mensagem = ""

                ' The missing-block texts are joined with no separator. Each ends with "]", and
                ' the splitting below depends on that. For example, if only E12 and E21 are
                ' missing, Split returns three pieces and the loop adds two nodes.
                If Existe_E01 = False Then
                    Mensagem = Mensagem & "Bloco E01 não Localizado [IDENTIFICAÇÃO IMPRESSORA]"
                End If

                If Existe_E11 = False Then
                    Mensagem = Mensagem & "Bloco E11 não Localizado [POSIÇÃO TOTALIZADOR IMPRESSORA]"
                End If

                If Existe_E12 = False Then
                    Mensagem = Mensagem & "Bloco E12 não Localizado [REDUÇÃO Z]"
                End If

                If Existe_E13 = False Then
                    Mensagem = Mensagem & "Bloco E13 não Localizado [REDUÇÃO Z DETALHAMENTO]"
                End If

                If Existe_E14 = False Then
                    Mensagem = Mensagem & "Bloco E14 não Localizado [CUPOM FISCAL]"
                End If

                If Existe_E15 = False Then
                    Mensagem = Mensagem & "Bloco E15 não Localizado [ITENS DO CUPOM FISCAL]"
                End If

                If Existe_E18 = False Then
                    Mensagem = Mensagem & "Bloco E18 não Localizado [REDUÇÃO Z - MEIOS DE PAGAMENTOS CADASTRADOS NA IMPRESSORA]"
                End If

                If Existe_E21 = False Then
                    Mensagem = Mensagem & "Bloco E21 não Localizado [FORMAS DA PAGAMENTOS UTILIZADAS NO CUPOM FISCAL]"
                End If

                ' Mensagem is empty only when all eight record types were seen, so a valid file
                ' adds nothing to the tree.
                If Not Trim(Mensagem) = "" Then

                    TreeView.Nodes.Add("")
                    Nodo = Me.TreeView.Nodes.Add("Arquivo Cotepe [" & txt_Caminho_Arquivo.Text & "] Inválido!")
                    TreeView.SelectedNode = Nodo

                    ' Every message part ends with "]", so splitting on "]" gives one piece per
                    ' missing block plus an empty last piece, which is skipped. The "]" is added
                    ' back when each node is created.
                    Dados = Split(Mensagem, "]")

                    For x = 0 To Dados.Length - 2
                        Nodo = Me.TreeView.Nodes.Add(Dados(x) & "]")
                        TreeView.SelectedNode = Nodo
                    Next
                End If

                ' The reader is closed only on the normal path. An exception while reading goes
                ' straight to the Catch block.
                Texto.Close()

            Else
                'Aqui é um Diretorio
                Nr_Arquivos = Directory.GetFiles(txt_Caminho_Arquivo.Text).Count

                Dim strStr As String = ""
                ' Each file is checked separately with the same rules as the single-file branch. A
                ' failure on one file stops the loop for the remaining files.
                For Each Arquivo In Directory.GetFiles(txt_Caminho_Arquivo.Text)

                    strStr = New String(Arquivo)

                    ' These guards skip blank names and files that no longer exist by the time
                    ' they are reached.
                    If Not Trim(strStr) = "" Then
                        If File.Exists(strStr) Then


                            Texto = New StreamReader(strStr)

                            ' The flags are reset for each file, so a block found in one file does
                            ' not count toward the next.
                            Existe_E01 = False
                            Existe_E11 = False
                            Existe_E12 = False
                            Existe_E13 = False
                            Existe_E14 = False
                            Existe_E15 = False
                            Existe_E18 = False
                            Existe_E21 = False

                            Localiza = Texto.ReadLine
                            Do Until Localiza Is Nothing
                                Select Case Mid(Localiza, 1, 3)
                                    Case "E01"
                                        Existe_E01 = True
                                    Case "E11"
                                        Existe_E11 = True
                                    Case "E12"
                                        Existe_E12 = True
                                    Case "E13"
                                        Existe_E13 = True
                                    Case "E14"
                                        Existe_E14 = True
                                    Case "E15"
                                        Existe_E15 = True
                                    Case "E18"
                                        Existe_E18 = True
                                    Case "E21"
                                        Existe_E21 = True
                                End Select
                                Localiza = Texto.ReadLine
                            Loop

                            Mensagem = ""

                            If Existe_E01 = False Then
                                Mensagem = Mensagem & "Bloco E01 não Localizado [IDENTIFICAÇÃO IMPRESSORA]"
                            End If

                            If Existe_E11 = False Then
                                Mensagem = Mensagem & "Bloco E11 não Localizado [POSIÇÃO TOTALIZADOR IMPRESSORA]"
                            End If

                            If Existe_E12 = False Then
                                Mensagem = Mensagem & "Bloco E12 não Localizado [REDUÇÃO Z]"
                            End If

                            If Existe_E13 = False Then
                                Mensagem = Mensagem & "Bloco E13 não Localizado [REDUÇÃO Z DETALHAMENTO]"
                            End If

                            If Existe_E14 = False Then
                                Mensagem = Mensagem & "Bloco E14 não Localizado [CUPOM FISCAL]"
                            End If

                            If Existe_E15 = False Then
                                Mensagem = Mensagem & "Bloco E15 não Localizado [ITENS DO CUPOM FISCAL]"
                            End If

                            If Existe_E18 = False Then
                                Mensagem = Mensagem & "Bloco E18 não Localizado [REDUÇÃO Z - MEIOS DE PAGAMENTOS CADASTRADOS NA IMPRESSORA]"
                            End If

                            If Existe_E21 = False Then
                                Mensagem = Mensagem & "Bloco E21 não Localizado [FORMAS DA PAGAMENTOS UTILIZADAS NO CUPOM FISCAL]"
                            End If

                            If Not Trim(Mensagem) = "" Then

                                TreeView.Nodes.Add("")
                                ' The header for each invalid file shows its full path, so the
                                ' user can tell which file in the folder is invalid.
                                Nodo = Me.TreeView.Nodes.Add("Arquivo Cotepe [" & strStr & "] Inválido!")
                                TreeView.SelectedNode = Nodo

                                Dados = Split(Mensagem, "]")

                                For x = 0 To Dados.Length - 2
                                    Nodo = Me.TreeView.Nodes.Add(Dados(x) & "]")
                                    TreeView.SelectedNode = Nodo
                                Next
                            End If

                            Texto.Close()
                        End If
                    End If
                Next
            End If

            ' Loading_Fim runs only when validation finishes without an exception.
            Loading_Fim()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name)
        End Try
    End Sub

End Class

' Imports two fixed-width text files into the database: a materials list, and a fiscal-note file
' made of header lines ("H") and item lines ("I"). The user picks the files and fills the Empresa,
' Filial, SubGrupo, Natureza, Tipo_Item and Unidade codes. Each code box's Validating handler
' looks the code up and shows its description. The execute button checks the codes, asks for
' confirmation and runs the checked imports in checklist order. Materials are written with plain
' INSERT statements. Notes, installments, payables, payable installments and note items are added
' through ADO recordsets on the shared CnBanco connection. Every insert is preceded by a lookup,
' so a re-imported file skips rows already stored. Headers whose supplier cannot be found are
' written to a fixed-path log that is opened at the end.
Imports System.IO
Imports ADODB
Imports System.ComponentModel
Public Class frm_Importar_Arquivo_Entrada_MD

    ''' <summary>
    ''' Holds the SELECT text between building it and passing it to a recordset's Open. It is
    ''' cleared right after each Open, so it never carries a query from one block to the next.
    ''' </summary>
    Dim SqlPesq As String = ""

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a quoted SQL literal, e.g. D'AGUA
    ''' becomes D''AGUA. Values that are concatenated without quotes, such as CD_ENTIDADE or the
    ''' text of the code boxes, do not pass through here.
    ''' </summary>
    Private Function Texto_Sql(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Lets the user browse for the materials file and copies the full path into
    ''' txt_Caminho_Arquivo_Materiais. Importar_Arquivo_MD later checks that path with File.Exists.
    ''' A cancelled dialog leaves the box unchanged.
    ''' </summary>
    Private Sub btn_PesqArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesq_Arquivo_Material.Click
        Try

            Dim opfArquivo As New OpenFileDialog
            With opfArquivo
                .Title = "Selecione o Documento"
                .InitialDirectory = "C:\"
                .Filter = "Documento (*.txt) |*.txt"
                If .ShowDialog = DialogResult.OK Then
                    Dim Caminho_Arquivo As String = .FileName
                    Dim fi As New System.IO.FileInfo(Caminho_Arquivo)
                    txt_Caminho_Arquivo_Materiais.Text = fi.FullName
                End If
            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Same browse dialog as the materials button, but the chosen path goes to
    ''' txt_Caminho_Notas_Fiscais, which Importa_Notas_Fiscais_Entrada opens twice.
    ''' </summary>
    Private Sub btn_Pesq_ArquivoNF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesq_ArquivoNF.Click
        Try

            Dim opfArquivo As New OpenFileDialog
            With opfArquivo
                .Title = "Selecione o Documento"
                .InitialDirectory = "C:\"
                .Filter = "Documento (*.txt) |*.txt"
                If .ShowDialog = DialogResult.OK Then
                    Dim Caminho_Arquivo As String = .FileName
                    Dim fi As New System.IO.FileInfo(Caminho_Arquivo)
                    txt_Caminho_Notas_Fiscais.Text = fi.FullName
                End If
            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Closes the form when the key in Cd_Sair is pressed without Shift. btn_Sair_Click sends that
    ''' same key, so the button and the keyboard shortcut share this one exit path.
    ''' </summary>
    Private Sub frm_Importar_Arquivo_Entrada_MD_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Every key press on the form is passed to Enter_Tab together with the form.
    ''' </summary>
    Private Sub frm_Importar_Arquivo_Entrada_MD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the company and branch boxes from the global Codigo_Empresa and Codigo_Filial. It then
    ''' calls their Validating handlers directly, so the description labels and error marks appear
    ''' without the user leaving each box.
    ''' </summary>
    Private Sub frm_Importar_Arquivo_Entrada_MD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            ' One CancelEventArgs is shared by both direct validator calls. Its Cancel flag is
            ' never read afterwards, so a code that is not found does not stop the form from
            ' loading.
            Dim EventArgs As New CancelEventArgs()

            st_Status.Text = "Buscando dados da Empresa."
            txt_Empresa.Text = Codigo_Empresa
            txt_Empresa_Validating(Me, EventArgs)
            ' Each validator exits early when its text equals txt_DescCampo. This value is reset
            ' after each direct call so that its current content does not affect the next one.
            txt_DescCampo = ""

            st_Status.Text = "Buscando dados da Filial."
            txt_Filial.Text = Codigo_Filial
            txt_Filial_Validating(Me, EventArgs)
            txt_DescCampo = ""


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Attaches the menu image list and picks the images for the help, execute and exit buttons by
    ''' fixed index. If any index is missing from img_Menus, the Catch block shows the error.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try

            bar_Menu.ImageList = img_Menus
            btn_Ajuda.Image = img_Menus.Images.Item(7)
            btn_Executar.Image = img_Menus.Images.Item(20)
            btn_Sair.Image = img_Menus.Images.Item(9)

        Catch ex As Exception
            ' Unlike the other handlers, this path shows Err.Description in a plain message box
            ' instead of passing it to Trata_Erros.
            MsgBox(Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the tree, runs the import, then paints with Lavender every root node whose text
    ''' starts with the 16-character marker "Arquivo Gerado: ". TreeView_DoubleClick treats those
    ''' same nodes as files it can open.
    ''' </summary>
    Private Sub btn_Executar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Executar.Click
        TreeView.Nodes.Clear()
        Call Importar_Arquivo_MD()
        For Contador As Integer = 0 To TreeView.Nodes.Count - 1
            ' Mid(text, 1, 16) returns the whole text when it is shorter than 16 characters, so
            ' short node texts simply fail this comparison.
            If Mid(TreeView.Nodes(Contador).Text, 1, 16) = "Arquivo Gerado: " Then
                TreeView.Nodes(Contador).BackColor = Color.Lavender
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs the checks and then the chosen imports. Every non-numeric code box gets an error mark.
    ''' Verifica_ErrorProvider then decides whether to stop, so marks left by the Validating
    ''' handlers also block the run. Only after the user confirms does it walk the checklist.
    ''' </summary>
    Private Sub Importar_Arquivo_MD()
        Try
            ' These checks only add error marks; clearing a mark is left to each box's Validating
            ' handler. A box holding "0" passes here because IsNumeric only tests the form of the
            ' text.
            If Not IsNumeric(txt_Empresa.Text) Then
                Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            End If
            If Not IsNumeric(txt_Filial.Text) Then
                Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            End If

            If Not IsNumeric(txt_SubGrupo.Text) Then
                Call Provider_Erro(ErrorProvider, txt_SubGrupo, "O Código do SubGrupo é Obrigatório.")
            End If
            If Not IsNumeric(txt_Natureza.Text) Then
                Call Provider_Erro(ErrorProvider, txt_Natureza, "O Código da Natureza de Entrada é Obrigatório.")
            End If
            If Not IsNumeric(txt_Tipo_Item.Text) Then
                Call Provider_Erro(ErrorProvider, txt_Tipo_Item, "O Código do Tipo de Item é Obrigatório.")
            End If
            If Not IsNumeric(txt_Unidade.Text) Then
                Call Provider_Erro(ErrorProvider, txt_Unidade, "O Código da Unidade é Obrigatório.")
            End If

            ' When any mark is present, the user is told, focus moves to a marked control through
            ' Seta_Foco_Erro, and nothing is imported.
            If Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            If MsgBox("Confirma Importar Dados? ", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.No Then
                Exit Sub
            End If

            ' Item 0 of the checklist is the materials import and item 1 is the notes import.
            ' Because they run in index order, materials are stored before notes are read. Note
            ' items find their material through TBL_MATERIAIS.CD_IMPORTACAO.
            For Contador As Integer = 0 To ckd_Opcoes.Items.Count - 1
                If ckd_Opcoes.GetItemChecked(Contador) Then

                    'IMPORTAÇÃO DE MATERIAIS

                    If Contador = 0 Then
                        ' A missing file stops the whole run with Exit Sub. If both items are
                        ' checked and only the notes path is wrong, the materials import has
                        ' already finished by the time this message appears.
                        If System.IO.File.Exists(txt_Caminho_Arquivo_Materiais.Text) Then
                            Call Importa_Materiais()
                        Else
                            MsgBox("Arquivo não existe! Favor informe o caminho correto e tente novamente", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            txt_Caminho_Arquivo_Materiais.Focus()
                            Exit Sub
                        End If
                    End If

                    'IMPORTAÇÃO DE NOTAS-FISCAIS DE ENTRADA

                    If Contador = 1 Then
                        If System.IO.File.Exists(txt_Caminho_Notas_Fiscais.Text) Then
                            Call Importa_Notas_Fiscais_Entrada()
                        Else
                            MsgBox("Arquivo não existe! Favor informe o caminho correto e tente novamente", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            txt_Caminho_Notas_Fiscais.Focus()
                            Exit Sub
                        End If
                    End If
                End If
            Next

            ' Reached only when every checked import was called. DoEvents lets the status text
            ' repaint before control returns to the click handler.
            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the materials file twice. The first pass only counts lines to size the progress bar.
    ''' The second pass inserts one TBL_MATERIAIS row for each line whose first six characters are
    ''' not yet stored as CD_IMPORTACAO. Loading_Inicia and Loading_Fim are called as a pair on both
    ''' the success and the error path.
    ''' </summary>
    Private Sub Importa_Materiais()
        Try
            Call Loading_Inicia()

            ' The counter starts at 1 and grows by one per line read, so a three-line file ends
            ' with QtdeRegistros = 4. An empty file leaves it at 1.
            Dim QtdeRegistros As String = 1
            Dim ArquivoEntradaCount As New System.IO.StreamReader(Me.txt_Caminho_Arquivo_Materiais.Text)
            Dim ConteudoDoArquivoCount As String = ""

            ConteudoDoArquivoCount = ArquivoEntradaCount.ReadLine()
            While Not ConteudoDoArquivoCount Is Nothing

                QtdeRegistros = QtdeRegistros + 1
                ConteudoDoArquivoCount = ArquivoEntradaCount.ReadLine()
            End While

            ArquivoEntradaCount.Close()

            ' The maximum is the line count plus one. The loop adds one per line, so with three
            ' lines the bar reaches 3 of 4, and the final assignment after the loop fills it to 4.
            ProgressBar.Value = 0
            ProgressBar.Maximum = QtdeRegistros

            Dim Caminho As String = Me.txt_Caminho_Arquivo_Materiais.Text
            Dim Arquivo = New System.IO.StreamReader(Caminho)
            Dim ConteudoDoArquivoEntrada As String = ""
            ' Every material inserted by this routine receives the same NR_SITTRIBUTARIA_ECF value
            ' "T".
            Dim CD_TRIBUTACAO As String = "T"
            Dim CD_IMPORTACAO As String = ""
            Dim CD_MATERIAL As String = ""
            Dim CD_GENERO As String = ""

            ConteudoDoArquivoEntrada = Arquivo.ReadLine()

            While Not ConteudoDoArquivoEntrada Is Nothing

                ' The description is characters 7 to 86 of the line, trimmed and with every single
                ' quote removed. It is therefore inserted between quotes without Texto_Sql. The
                ' same text fills both DS_MATERIAL and DS_MATERIAL_NF.
                CD_MATERIAL = Replace(Trim(Mid(ConteudoDoArquivoEntrada, 7, 80)), "'", "")

                st_Status.Text = "Aguarde... Pesquisando Material - " & CD_MATERIAL
                Application.DoEvents()

                ' Characters 1 to 6 are the key used to detect duplicates. A line is inserted only
                ' when no TBL_MATERIAIS row has that CD_IMPORTACAO, so running the same file again
                ' adds nothing new.
                If Trim(Busca_Campo_Tabela(Me.Name, "CD_MATERIAL", "TBL_MATERIAIS", "CD_IMPORTACAO ='" & Texto_Sql(Mid(ConteudoDoArquivoEntrada, 1, 6)) & "'", "")) = "" Then

                    st_Status.Text = "Aguarde... Gravando Material - " & CD_MATERIAL
                    Application.DoEvents()

                    ' Characters 87 to 94 are kept untrimmed when not blank; a blank slice becomes
                    ' "00000000". Despite its name, this variable is written to the CD_NCM column
                    ' of the INSERT.
                    If Trim(Mid(ConteudoDoArquivoEntrada, 87, 8)) <> "" Then
                        CD_IMPORTACAO = Mid(ConteudoDoArquivoEntrada, 87, 8)
                    Else
                        CD_IMPORTACAO = ("00000000")
                    End If

                    ' The genre is the first two of those characters. For example, a slice
                    ' starting "84" keeps "84" only if TBL_MATERIAIS_GENERO holds that code. An
                    ' unknown genre, or a blank slice, falls back to "99".
                    If Trim(Mid(ConteudoDoArquivoEntrada, 87, 2)) <> "" Then
                        CD_GENERO = Trim(Mid(ConteudoDoArquivoEntrada, 87, 2))
                        If (Busca_Count("TBL_MATERIAIS_GENERO", "CD_GENERO = '" & Texto_Sql(CD_GENERO) & "'")) <= 0 Then
                            CD_GENERO = "99"
                        End If
                    Else
                        CD_GENERO = "99"
                    End If

                    ' The 13 values follow the column list in order. CD_MATERIAL gets the first
                    ' six characters with dots removed and converted by CDbl, so "000123" is
                    ' stored as 123. CD_IMPORTACAO gets the same six characters as text. CD_NCM
                    ' gets the eight-character code. Unidade and SubGrupo are placed unquoted,
                    ' while Tipo_Item is quoted. If those six characters are not numeric, CDbl
                    ' throws, and the Catch block ends the import at that line.
                    Dim vSql As String = "INSERT INTO DBO.TBL_MATERIAIS " & _
                                        "(    CD_MATERIAL,  " & _
                                        "                                   CD_USUARIO, " & _
                                        "         CD_USUARIOAT, " & _
                                        "         CD_UNIDADE, " & _
                                        "                       DS_MATERIAL, " & _
                                        "          DS_MATERIAL_NF, " & _
                                        "                    CD_SUBGRUPO, " & _
                                        "                CD_TIPO_ITEM, " & _
                                        "                      CD_GENERO, " & _
                                        "             DT_ATUALIZACAO, " & _
                                        "  NR_SITTRIBUTARIA_ECF, " & _
                                        "          CD_IMPORTACAO, " & _
                                        "                  CD_NCM)" & _
                                        "VALUES                        (" & _
                                        CDbl(Replace(Trim(Mid(ConteudoDoArquivoEntrada, 1, 6)), ".", "")) & "," & _
                                        Codigo_Usuario & "," & _
                                        Codigo_Usuario & "," & _
                                        txt_Unidade.Text & ",'" & _
                                        Trim(CD_MATERIAL) & "','" & _
                                        Trim(CD_MATERIAL) & "'," & _
                                        txt_SubGrupo.Text & ",'" & _
                                        txt_Tipo_Item.Text & "',      '" & _
                                        Texto_Sql(CD_GENERO) & "',           GETDATE()  ,'" & _
                                        CD_TRIBUTACAO & "','" & _
                                        Texto_Sql(Mid(ConteudoDoArquivoEntrada, 1, 6)) & "','" & _
                                        Texto_Sql(CD_IMPORTACAO) & "')"

                    ' Each insert is executed on its own as the line is read. An error on a later
                    ' line therefore leaves the materials inserted earlier in place.
                    CnBanco.Execute(vSql)
                End If
                ConteudoDoArquivoEntrada = Arquivo.ReadLine()
                ' The bar advances once per line, whether the line was inserted or skipped as a
                ' duplicate.
                ProgressBar.Value = ProgressBar.Value + 1
            End While

            Arquivo.Close()

            ' Sets the bar to its maximum, which is one step above the value the loop leaves it
            ' at.
            ProgressBar.Value = QtdeRegistros

            st_Status.Text = "Pronto."
            Application.DoEvents()

            Call Loading_Fim()

        Catch ex As Exception
            ' Ends the loading indicator before reporting, so an error never leaves it running.
            Call Loading_Fim()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Walks the note file one line at a time. On an "H" line it first rescans that header's own
    ''' "I" lines with a second reader to decide whether the note qualifies. If it qualifies, it
    ''' stores the note; then, unless the operation code is excluded, it adds installment 1, a
    ''' payable title and that title's installment 1. On an "I" line it stores the item under the
    ''' already stored note. Headers whose supplier is not found go to the log instead.
    ''' </summary>
    Private Sub Importa_Notas_Fiscais_Entrada()
        ' Declared outside the Try so that the Catch block can close the log writer when an error
        ' occurs partway through.
        Dim Arquivo_Erro As StreamWriter = Nothing
        Try
            Call Loading_Inicia()

            ' Same counting pass as the materials import: the bar maximum becomes the line count
            ' plus one.
            Dim QtdeRegistros As String = 1
            Dim ArquivoEntradaCount As New System.IO.StreamReader(Me.txt_Caminho_Notas_Fiscais.Text)
            Dim ConteudoDoArquivoCount As String = ""

            ConteudoDoArquivoCount = ArquivoEntradaCount.ReadLine()
            While Not ConteudoDoArquivoCount Is Nothing

                QtdeRegistros = QtdeRegistros + 1
                ConteudoDoArquivoCount = ArquivoEntradaCount.ReadLine()
            End While

            ArquivoEntradaCount.Close()

            ProgressBar.Value = 0
            ProgressBar.Maximum = QtdeRegistros

            Dim Caminho As String = Me.txt_Caminho_Notas_Fiscais.Text
            ' Main reader that drives the outer loop over header and item lines.
            Dim Arquivo = New System.IO.StreamReader(Caminho)
            Dim ConteudoDoArquivoEntrada As String = ""

            Dim CaminhoItens As String = Me.txt_Caminho_Notas_Fiscais.Text
            ' Second reader on the same file. It is closed and reopened for every header, so each
            ' scan starts again from the first line.
            Dim ArquivoItens = New System.IO.StreamReader(CaminhoItens)

            Dim ConteudoDoArquivoEntradaItens As String = ""
            Dim CD_ENTRADA As String = ""
            ' Read once, this server timestamp is used for every DT_ATUALIZACAO and in every
            ' DS_OBS text written by this run, so all rows from one import share the same value.
            Dim HorarioBanco As String = Busca_DataHora_Servidor(4)
            Dim Temp As String = ""
            Dim Temp2 As String = ""
            Dim Temp_CD_MATERIAL As String = ""
            Dim Temp_CD_ITEM As String = ""
            Dim CD_ENTIDADE As String = ""
            Dim CD_STATUS As String = ""
            Dim RsNotaFiscalEntrada As New ADODB.Recordset
            Dim RsItensEntrada As New ADODB.Recordset
            Dim RsNotaFiscalEntradaParcela As New ADODB.Recordset
            Dim RsFinanceiroTitulosAPagar As New ADODB.Recordset
            Dim RsFinanceiroTitulosAPagarParcelas As New ADODB.Recordset

            ' CursorLocation 3 is the client-side cursor, the same setting the validators name as
            ' adUseClient. This is why RecordCount is used below to test whether a query found any
            ' row.
            With RsNotaFiscalEntrada
                .CursorLocation = 3
                .ActiveConnection = CnBanco
            End With

            With RsItensEntrada
                .CursorLocation = 3
                .ActiveConnection = CnBanco
            End With

            With RsNotaFiscalEntradaParcela
                .CursorLocation = 3
                .ActiveConnection = CnBanco
            End With

            With RsFinanceiroTitulosAPagar
                .CursorLocation = 3
                .ActiveConnection = CnBanco
            End With

            With RsFinanceiroTitulosAPagarParcelas
                .CursorLocation = 3
                .ActiveConnection = CnBanco
            End With

            ' The log has a fixed path and is recreated on each run. If its folder does not exist,
            ' the constructor throws, and the Catch block aborts the import before any line is
            ' read.
            Arquivo_Erro = New StreamWriter("C:\nMivorioEmp\ArquivoInconsistencias_Importacao_ControlaveisMD.txt")

            ' Counts the headers that were logged because their supplier was not found. Only the
            ' comparison with zero at the end uses it.
            Dim Contador_Erros As String = "0"
            Dim Linha_Erro As String = ""
            Dim QtdMaterial As String = ""
            Dim VlTotalMaterial As String = ""
            Dim VlMateriais As String = ""
            Dim Emissao As Date
            Dim Documento As String = ""
            Dim CD_NOP As String = ""
            Dim CNPJ = ""

            ' UF records whether the current header has at least one item flagged 1, 2 or 9 at
            ' position 285. DadosLidos becomes True once the scan has reached that header's line.
            ' Both are reset for every header.
            Dim UF = False
            Dim DadosLidos As Boolean = False



            '========================================================================
            '                           CABEÇALHO LOG DE ERRO 
            '========================================================================

            Linha_Erro = "|" & String.Format("{0,-15}", "DOCUMENTO") & "|" & _
                         String.Format("{0,-10}", "EMISSAO") & "|" & _
                         String.Format("{0,-20}", "CPFCNPJ") & "|"

            ' Writes the fixed-width heading of the log. Document, date and CNPJ are left-aligned
            ' in widths of 15, 10 and 20, matching the rows written for each missing supplier.
            Arquivo_Erro.WriteLine(Linha_Erro)

            ConteudoDoArquivoEntrada = Arquivo.ReadLine()

            While Not ConteudoDoArquivoEntrada Is Nothing

                Select Case Mid(ConteudoDoArquivoEntrada, 1, 1)

                    Case "H"

                        ' Characters 7 to 16 of the header hold the document number, and 17 to 21
                        ' hold the series.
                        Documento = Trim(Mid(ConteudoDoArquivoEntrada, 7, 10))

                        ' Longer numbers are passed through CDbl to drop leading zeros. For
                        ' example, "0000123456" (10 characters) becomes "123456", while "00012345"
                        ' (8 characters) stays as it is. The stored note, its lookups and the item
                        ' lines all use this normalized form.
                        If Len(Documento) > 8 Then
                            Documento = CDbl(Documento)
                        End If

                        UF = False
                        DadosLidos = False

                        'PEGAR O CFOP PARA SABER SE A NOTA É DE TODO ESTADO OU NÃO
                        ArquivoItens.Close()
                        ' Reopens the second reader at the top of the file, so the scan below can
                        ' find this header and read only the items that follow it.
                        ArquivoItens = New System.IO.StreamReader(Me.txt_Caminho_Notas_Fiscais.Text)
                        ConteudoDoArquivoEntradaItens = ArquivoItens.ReadLine()

                        st_Status.Text = "Aguarde... Verificando CFOP dos Itens da Nota."
                        Application.DoEvents()

                        ' Moves through the whole file until it reaches this header, matched by
                        ' exact text. From then on it checks each following line until the next
                        ' "H" line or the end of the file. If the file holds two identical header
                        ' lines, the items after the first one are the ones checked.
                        While Not ConteudoDoArquivoEntradaItens Is Nothing

                            ' Once DadosLidos is set, every later line enters this block, even
                            ' when it differs from the header. This is how the scan keeps going
                            ' through the header's item lines.
                            If ConteudoDoArquivoEntradaItens = ConteudoDoArquivoEntrada Or DadosLidos = True Then

                                If ConteudoDoArquivoEntradaItens = ConteudoDoArquivoEntrada Then
                                    ' On the matching header itself the reader moves one line
                                    ' ahead, so the Select below looks at the first item line and
                                    ' not at the header.
                                    ConteudoDoArquivoEntradaItens = ArquivoItens.ReadLine()
                                End If

                                DadosLidos = True

                                Select Case Mid(ConteudoDoArquivoEntradaItens, 1, 1)

                                    Case "I"

                                        ' A single item flagged 1, 2 or 9 at position 285 is
                                        ' enough to make the whole note qualify. The outer loop
                                        ' applies the same test to decide which item lines to
                                        ' store.
                                        If Mid(ConteudoDoArquivoEntradaItens, 285, 1) = "1" Or Mid(ConteudoDoArquivoEntradaItens, 285, 1) = "2" Or Mid(ConteudoDoArquivoEntradaItens, 285, 1) = "9" Then
                                            UF = True
                                        End If

                                    Case "H"

                                        ' Reaching the next header ends the scan. Items of later
                                        ' notes therefore never affect this note's UF.
                                        Exit While

                                End Select

                            End If

                            ConteudoDoArquivoEntradaItens = ArquivoItens.ReadLine()

                        End While

                        ArquivoItens.Close()

                        ' Characters 37 to 41 of the header line are the operation code checked
                        ' before the installment and payable steps.
                        CD_NOP = Trim(Mid(ConteudoDoArquivoEntrada, 37, 5))

                        ' Notes with no qualifying item are not stored, and they are not logged
                        ' either.
                        If UF Then
                            'IMPORTAÇÃO DE NOTAS DE TODOS ESTADOS

                            With RsNotaFiscalEntrada

                                ' The recordset is reused for every header, so any earlier result
                                ' is closed before the next Open.
                                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                st_Status.Text = "Aguarde... Buscando Fornecedor."
                                Application.DoEvents()

                                CNPJ = Trim(Mid(ConteudoDoArquivoEntrada, 23, 14))

                                ' The supplier is found by comparing the file's 14-character CNPJ
                                ' slice (characters 23 to 36) with NR_CPFCNPJ cleaned by the
                                ' database function DBO.LIMPAR_CNPJ_ALFANUMERICO. The code treats
                                ' an empty result as "no supplier", which leads to the log branch.
                                CD_ENTIDADE = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '" & Texto_Sql(CNPJ) & "'", "")

                                If CD_ENTIDADE <> "" Then
                                    ' A note is identified by document, series and supplier. This
                                    ' query decides whether the header is new or was already
                                    ' imported.
                                    SqlPesq = "SELECT * FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE (NR_DOCUMENTO = '" & Texto_Sql(Documento) & "' AND DS_SERIE = '" & Texto_Sql(Trim(Mid(ConteudoDoArquivoEntrada, 17, 5))) & "' AND CD_FORNECEDOR =" & CD_ENTIDADE & ")"
                                    .Open(SqlPesq, , 2, 2)
                                    SqlPesq = String.Empty
                                    ' An existing note is left unchanged. Its installment and
                                    ' payable are still checked below, so a partly imported note
                                    ' can be completed by running the import again.
                                    If .RecordCount <= 0 Then

                                        st_Status.Text = "Aguarde... Gravando Nota Fiscal de Entrada - " & Documento & " do  Fornecedor - " & CD_ENTIDADE
                                        Application.DoEvents()

                                        .AddNew()

                                        ' The text at characters 162 to 181, once trimmed, decides
                                        ' CD_SINTEGRA: exactly "Eletronico" gives 55, and any
                                        ' other text gives 1.
                                        If Trim(Mid(ConteudoDoArquivoEntrada, 162, 20)) = "Eletronico" Then
                                            .Fields("CD_SINTEGRA").Value = 55
                                        Else
                                            .Fields("CD_SINTEGRA").Value = 1
                                        End If

                                        .Fields("NR_DOCUMENTO").Value = Documento
                                        .Fields("DS_SERIE").Value = Trim(Mid(ConteudoDoArquivoEntrada, 17, 5))
                                        .Fields("CD_FORNECEDOR").Value = CD_ENTIDADE
                                        .Fields("DS_ESPECIE").Value = "NF"
                                        .Fields("NR_CHAVE_NFE").Value = DBNull.Value
                                        ' Emission date comes from characters 62 to 71 and entry
                                        ' date from 52 to 61. Both are assigned as text, and the
                                        ' recordset field converts them.
                                        .Fields("DT_EMISSAO").Value = Mid(ConteudoDoArquivoEntrada, 62, 10)
                                        .Fields("DT_ENTRADA").Value = Mid(ConteudoDoArquivoEntrada, 52, 10)
                                        ' The integer part comes from columns 82-94 and the
                                        ' decimals from columns 95-96. The same pair of slices is
                                        ' reused for the installment, payable and payable
                                        ' installment values.
                                        .Fields("VL_TOTAL").Value = Mid(ConteudoDoArquivoEntrada, 82, 13) & "." & Mid(ConteudoDoArquivoEntrada, 95, 2)
                                        .Fields("VL_DESCONTO").Value = 0
                                        ' Each tax value joins a 13-character integer slice, a dot
                                        ' and a 2-character decimal slice. For example,
                                        ' "0000000000150" and "25" give "0000000000150.25".
                                        .Fields("Vl_ICMS").Value = Mid(ConteudoDoArquivoEntrada, 97, 13) & "." & Mid(ConteudoDoArquivoEntrada, 110, 2)
                                        .Fields("Vl_ICMS_SUBST").Value = Mid(ConteudoDoArquivoEntrada, 125, 13) & "." & Mid(ConteudoDoArquivoEntrada, 139, 2)
                                        .Fields("Vl_IPI").Value = Mid(ConteudoDoArquivoEntrada, 112, 13) & "." & Mid(ConteudoDoArquivoEntrada, 125, 2)
                                        ' Material total, freight, insurance, other charges, tax
                                        ' bases, PIS and COFINS start at zero. The item lines do
                                        ' not change them in this routine.
                                        .Fields("VL_MATERIAIS").Value = 0
                                        .Fields("VL_FRETENF").Value = 0
                                        .Fields("VL_SEGURO").Value = 0
                                        .Fields("VL_OUTRAS").Value = 0
                                        .Fields("VL_BASE_ICMS").Value = 0
                                        .Fields("VL_BASE_ICMS_SUBST").Value = 0
                                        .Fields("VL_PIS").Value = 0
                                        .Fields("VL_COFINS").Value = 0
                                        .Fields("CD_FRETE").Value = 9
                                        .Fields("CD_CARTEIRA").Value = 2
                                        .Fields("CD_FORMA_PAGAMENTO").Value = 2
                                        .Fields("DS_OBS").Value = "Dados Relativos à Importação do Arquivo de Interface de Notas-Fiscais do Controláveis - " & HorarioBanco
                                        .Fields("CD_STATUS").Value = 2
                                        .Fields("CD_FILIAL").Value = txt_Filial.Text
                                        .Fields("CD_EMPRESA").Value = txt_Empresa.Text
                                        .Fields("DT_ATUALIZACAO").Value = HorarioBanco
                                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                        ' Update writes the new row to the database at once, so
                                        ' the CD_ENTRADA lookups that follow can find it.
                                        .Update()

                                    End If

                                Else

                                    ' Adds one to a string variable through implicit conversion.
                                    ' The final "> 0" test also relies on that conversion.
                                    Contador_Erros = Contador_Erros + 1

                                    ' Each logged row holds the normalized document, the emission
                                    ' date slice and the trimmed CNPJ, padded to the same widths
                                    ' as the log heading.
                                    Linha_Erro = "|" & String.Format("{0,-15}", Documento) & "|" & _
                                                 String.Format("{0,-10}", Mid(ConteudoDoArquivoEntrada, 62, 10)) & "|" & _
                                                 String.Format("{0,-20}", Trim(Mid(ConteudoDoArquivoEntrada, 23, 14))) & "|"

                                    Arquivo_Erro.WriteLine(Linha_Erro)

                                End If

                            End With
                        End If
                        ' Runs after every header whenever CD_ENTIDADE is not empty, whatever UF
                        ' was. Operation codes 1.152 and 2.152 skip the installment and payable
                        ' steps altogether.
                        If CD_ENTIDADE <> "" _
                            And Not (CD_NOP = "1.152" Or CD_NOP = "2.152") Then
                            With RsNotaFiscalEntradaParcela
                                ' The note key is looked up again, so this works for a note
                                ' inserted just now as well as for one stored by an earlier run.
                                CD_ENTRADA = Busca_Campo_Tabela(Me.Name, "CD_ENTRADA", "TBL_COMPRAS_NOTAFISCAL_ENTRADA", "(NR_DOCUMENTO = '" & Texto_Sql(Documento) & "' AND DS_SERIE = '" & Texto_Sql(Trim(Mid(ConteudoDoArquivoEntrada, 17, 5))) & "' AND CD_FORNECEDOR =" & CD_ENTIDADE & ")", "")

                                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                ' IsNumeric also guards the empty result of a failed lookup.
                                ' Without a stored note, no installment is written.
                                If IsNumeric(CD_ENTRADA) Then

                                    st_Status.Text = "Aguarde... Pesquisando Parcelas da Nota Fiscal de Entrada - " & Documento & " do  Fornecedor - " & CD_ENTIDADE
                                    Application.DoEvents()

                                    ' Only installment number 1 is ever checked or created. Each
                                    ' note is imported as a single payment for its full total.
                                    SqlPesq = "SELECT * FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS WHERE (CD_ENTRADA = '" & CD_ENTRADA & "') AND (NR_PARCELA = 1 )"
                                    .Open(SqlPesq, , 2, 2)
                                    SqlPesq = String.Empty
                                    If .RecordCount <= 0 Then

                                        st_Status.Text = "Aguarde... Gravando Parcelas da Nota Fiscal de Entrada - " & Documento & " do  Fornecedor - " & CD_ENTIDADE
                                        Application.DoEvents()

                                        .AddNew()
                                        .Fields("CD_ENTRADA").Value = CD_ENTRADA
                                        .Fields("NR_PARCELA").Value = 1
                                        ' The due date at characters 72 to 81 goes through the
                                        ' Date variable, so the text is parsed under the current
                                        ' culture before it reaches the field. A slice that cannot
                                        ' be parsed throws and stops the import.
                                        Emissao = Mid(ConteudoDoArquivoEntrada, 72, 10)
                                        .Fields("DT_VENCIMENTO").Value = Emissao
                                        .Fields("VL_PARCELA").Value = Mid(ConteudoDoArquivoEntrada, 82, 13) & "." & Mid(ConteudoDoArquivoEntrada, 95, 2)
                                        .Fields("DT_ATUALIZACAO").Value = HorarioBanco
                                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                        .Update()
                                    End If
                                End If
                            End With

                            ' Creates the payable title for the note. When the title already
                            ' exists, CD_STATUS stays empty and the payable-installment step below
                            ' is skipped.
                            With RsFinanceiroTitulosAPagar

                                ' Cleared for every header. An identity left over from the
                                ' previous note can therefore never be used as CD_LANCAMENTO.
                                CD_STATUS = ""

                                CD_ENTRADA = Busca_Campo_Tabela(Me.Name, "CD_ENTRADA", "TBL_COMPRAS_NOTAFISCAL_ENTRADA", "(NR_DOCUMENTO = '" & Texto_Sql(Documento) & "' AND DS_SERIE = '" & Texto_Sql(Trim(Mid(ConteudoDoArquivoEntrada, 17, 5))) & "' AND CD_FORNECEDOR =" & CD_ENTIDADE & ")", "")
                                If IsNumeric(CD_ENTRADA) Then

                                    st_Status.Text = "Aguarde... Pesquisando Contas à Pagar do documento " & Trim(Mid(ConteudoDoArquivoEntrada, 7, 10))
                                    Application.DoEvents()

                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                    ' The title is matched on the trimmed raw document text, not
                                    ' on the normalized Documento. For example, "0000123456" is
                                    ' searched and stored here with its zeros, while the note row
                                    ' holds "123456".
                                    SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE (NR_DOCUMENTO = '" & Texto_Sql(Trim(Mid(ConteudoDoArquivoEntrada, 7, 10))) & "' AND CD_FORNECEDOR =" & CD_ENTIDADE & ")"
                                    .Open(SqlPesq, , 2, 2)
                                    SqlPesq = String.Empty
                                    If .RecordCount <= 0 Then

                                        st_Status.Text = "Aguarde... Gravando Contas à Pagar - " & Trim(Mid(ConteudoDoArquivoEntrada, 7, 10))
                                        Application.DoEvents()

                                        .AddNew()
                                        .Fields("CD_FORNECEDOR").Value = CD_ENTIDADE
                                        .Fields("NR_DOCUMENTO").Value = Trim(Mid(ConteudoDoArquivoEntrada, 7, 10))
                                        .Fields("CD_FORMA_PAGAMENTO").Value = 2
                                        .Fields("CD_CARTEIRA").Value = 2
                                        .Fields("DS_REFERENTE").Value = "Nro Título : " & Trim(Mid(ConteudoDoArquivoEntrada, 7, 10))
                                        .Fields("NR_PARCELAS").Value = 1
                                        .Fields("DS_ESPECIE").Value = "NF"
                                        .Fields("VL_TITULO").Value = Mid(ConteudoDoArquivoEntrada, 82, 13) & "." & Mid(ConteudoDoArquivoEntrada, 95, 2)
                                        ' Marks the title as having installments. The single
                                        ' installment is added in the next block.
                                        .Fields("X_GEROU_PARCELAS").Value = 1
                                        .Fields("DT_EMISSAO").Value = Mid(ConteudoDoArquivoEntrada, 62, 10)
                                        .Fields("DT_LANCAMENTO").Value = Mid(ConteudoDoArquivoEntrada, 62, 10)
                                        .Fields("DS_OBS").Value = "Dados Relativos à Importação do Arquivo de Interface de Notas-Fiscais do Controláveis - " & HorarioBanco
                                        .Fields("CD_FILIAL").Value = txt_Filial.Text
                                        .Fields("CD_EMPRESA").Value = txt_Empresa.Text
                                        .Fields("DT_ATUALIZACAO").Value = HorarioBanco
                                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                        .Update()

                                        ' Busca_Identity is called right after Update on the same
                                        ' connection. Its result becomes CD_LANCAMENTO for the
                                        ' title's installment.
                                        CD_STATUS = Busca_Identity("TBL_FINANCEIRO_TITULOS_APAGAR")

                                    End If

                                End If

                            End With

                            With RsFinanceiroTitulosAPagarParcelas

                                st_Status.Text = "Aguarde... Pesquisando Parcelas do Contas à Pagar - " & Documento
                                Application.DoEvents()

                                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                ' Runs only when a title was created in this pass. Its installment
                                ' 1 takes the same due date and full amount as the note's
                                ' installment.
                                If Trim(CD_STATUS) <> "" Then
                                    SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS WHERE (CD_LANCAMENTO = '" & CD_STATUS & "') AND (NR_PARCELA = 1)"
                                    .Open(SqlPesq, , 2, 2)
                                    SqlPesq = String.Empty
                                    If .RecordCount <= 0 Then

                                        st_Status.Text = "Aguarde... Gravando Parcela do Contas à Pagar - " & Documento
                                        Application.DoEvents()

                                        .AddNew()
                                        .Fields("CD_LANCAMENTO").Value = CD_STATUS
                                        .Fields("NR_PARCELA").Value = 1
                                        Emissao = Mid(ConteudoDoArquivoEntrada, 72, 10)
                                        .Fields("DT_VENCIMENTO").Value = Emissao
                                        .Fields("VL_PARCELA").Value = Mid(ConteudoDoArquivoEntrada, 82, 13) & "." & Mid(ConteudoDoArquivoEntrada, 95, 2)
                                        .Fields("DT_ATUALIZACAO").Value = HorarioBanco
                                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                        .Update()
                                    End If
                                End If
                            End With
                        End If

                    ' Item lines are handled as they are read. Their header line comes earlier in
                    ' the file, so its note row is already stored by the time its items arrive.
                    Case "I"

                        ' Items not flagged 1, 2 or 9 at position 285 are ignored. This is the
                        ' same rule that decided whether their note was stored.
                        If Mid(ConteudoDoArquivoEntrada, 285, 1) = "1" Or Mid(ConteudoDoArquivoEntrada, 285, 1) = "2" Or Mid(ConteudoDoArquivoEntrada, 285, 1) = "9" Then
                            'IMPORTAÇÃO DE ITENS DE TODOS OS ESTADOS

                            With RsItensEntrada

                                ' The item line repeats the document, series and CNPJ at the same
                                ' positions as the header. The same over-8-characters
                                ' normalization is applied so that the lookup matches the stored
                                ' note.
                                Documento = Trim(Mid(ConteudoDoArquivoEntrada, 7, 10))

                                If Len(Documento) > 8 Then
                                    Documento = CDbl(Documento)
                                End If

                                CNPJ = Trim(Mid(ConteudoDoArquivoEntrada, 23, 14))

                                CD_ENTIDADE = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '" & Texto_Sql(CNPJ) & "'", "")

                                If CD_ENTIDADE <> "" Then

                                    ' An empty result means the note was never stored, because it
                                    ' did not qualify or its supplier was missing. The item is
                                    ' then skipped by the check below.
                                    CD_ENTRADA = Busca_Campo_Tabela(Me.Name, "CD_ENTRADA", "TBL_COMPRAS_NOTAFISCAL_ENTRADA", "(NR_DOCUMENTO = '" & Texto_Sql(Documento) & "' AND DS_SERIE = '" & Texto_Sql(Trim(Mid(ConteudoDoArquivoEntrada, 17, 5))) & "' AND CD_FORNECEDOR =" & CD_ENTIDADE & ")", "")

                                    ' Characters 37 to 41 of an item line hold its item number, at
                                    ' the same position where a header line holds the operation
                                    ' code.
                                    Temp_CD_ITEM = Trim(Mid(ConteudoDoArquivoEntrada, 37, 5))

                                    st_Status.Text = "Aguarde... Pesquisando Itens da Nota-Fiscal - " & CD_ENTRADA & " - Documento Número - " & Documento & " - Item " & Temp_CD_ITEM
                                    Application.DoEvents()

                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                                    If Trim(CD_ENTRADA) <> "" Then

                                        ' An item already stored under the same entry and item
                                        ' number is not added again.
                                        SqlPesq = "SELECT * FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE (CD_ENTRADA = '" & CD_ENTRADA & "' AND CD_ITEM = '" & Texto_Sql(Trim(Temp_CD_ITEM)) & "')"
                                        .Open(SqlPesq, , 2, 2)
                                        SqlPesq = String.Empty

                                        If .RecordCount <= 0 Then

                                            st_Status.Text = "Aguarde... Buscando Número de Itens da Nota-Fiscal - " & CD_ENTRADA
                                            Application.DoEvents()
                                            ' Busca_MaxItem is given the item column, the items
                                            ' table and this entry. Its result, Temp2, decides the
                                            ' CD_ITEM stored below.
                                            Temp2 = Busca_MaxItem("CD_ITEM", "TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS", "(CD_ENTRADA = " & CD_ENTRADA & ")")

                                            ' Characters 42 to 49 are matched against
                                            ' TBL_MATERIAIS.CD_IMPORTACAO to find the material.
                                            Temp = Trim(Mid(ConteudoDoArquivoEntrada, 42, 8))
                                            st_Status.Text = "Aguarde... Buscando Material do Item da Nota-Fiscal - " & CD_ENTRADA
                                            Application.DoEvents()

                                            Temp_CD_MATERIAL = Busca_Campo_Tabela(Me.Name, "CD_MATERIAL", "TBL_MATERIAIS", "CD_IMPORTACAO = '" & Texto_Sql(Temp) & "'", "")

                                            ' An item is stored only when its material was found
                                            ' and the 15 characters starting at position 70
                                            ' convert to a value above zero. A blank or
                                            ' non-numeric slice makes CDbl throw.
                                            If Trim(Temp_CD_MATERIAL) <> "" And CDbl(Mid(ConteudoDoArquivoEntrada, 70, 15)) > 0 Then


                                                st_Status.Text = "Aguarde... Gravando Itens da Nota-Fiscal - " & CD_ENTRADA & " - Documento Número - " & Documento & " - Item " & Temp_CD_ITEM
                                                Application.DoEvents()

                                                .AddNew()

                                                .Fields("CD_ENTRADA").Value = CD_ENTRADA
                                                .Fields("CD_MATERIAL").Value = Temp_CD_MATERIAL

                                                ' The file's item number is kept only when it equals
                                                ' Temp2; otherwise Temp2 is stored. For example,
                                                ' file item "3" with Temp2 "3" stores 3, and file
                                                ' item "7" with Temp2 "3" also stores 3.
                                                If CDbl(Temp_CD_ITEM) = CDbl(Temp2) Then
                                                    .Fields("CD_ITEM").Value = Temp_CD_ITEM
                                                Else
                                                    .Fields("CD_ITEM").Value = Temp2
                                                End If
                                                ' The description is copied from the material's own
                                                ' row, not taken from the file line.
                                                .Fields("DS_MATERIAL").Value = Busca_Campo_Tabela(Me.Name, "DS_MATERIAL", "TBL_MATERIAIS", "CD_MATERIAL = " & Temp_CD_MATERIAL, "")

                                                ' Quantity is three integer digits and two decimals
                                                ' joined with a comma. CDbl parses it with the
                                                ' current culture's separator; for example, "012"
                                                ' and "50" give "012,50". The comma is then swapped
                                                ' for a dot when the field is filled.
                                                QtdMaterial = Mid(ConteudoDoArquivoEntrada, 65, 3) & "," & Mid(ConteudoDoArquivoEntrada, 68, 2)
                                                ' A zero quantity is replaced with 1. This keeps the
                                                ' unit-price division below from dividing by zero
                                                ' and stores the item as one unit.
                                                If CDbl(QtdMaterial) = 0 Then
                                                    QtdMaterial = 1
                                                End If
                                                .Fields("NR_QUANTIDADE").Value = Replace(QtdMaterial, ",", ".")

                                                .Fields("DS_UNIDADE").Value = txt_Unidade.Text
                                                ' The item total is characters 195 to 207 plus the
                                                ' decimals at 208 to 209. The unit price below is
                                                ' derived from the same slices.
                                                .Fields("VL_TOTAL").Value = Mid(ConteudoDoArquivoEntrada, 195, 13) & "." & Mid(ConteudoDoArquivoEntrada, 208, 2)
                                                .Fields("VL_DESCONTO").Value = 0
                                                .Fields("VL_BASE_ICMS").Value = Mid(ConteudoDoArquivoEntrada, 90, 13) & "." & Mid(ConteudoDoArquivoEntrada, 103, 2)

                                                ' A rate above zero taken from characters 165 to 179
                                                ' is stored as AL_ICMS; a zero rate is replaced with
                                                ' a fixed 17.
                                                If CDbl(Mid(ConteudoDoArquivoEntrada, 165, 13) & "." & Mid(ConteudoDoArquivoEntrada, 178, 2)) > 0 Then
                                                    .Fields("AL_ICMS").Value = Mid(ConteudoDoArquivoEntrada, 165, 13) & "." & Mid(ConteudoDoArquivoEntrada, 178, 2)
                                                Else
                                                    .Fields("AL_ICMS").Value = 17
                                                End If

                                                .Fields("VL_ICMS").Value = Mid(ConteudoDoArquivoEntrada, 105, 13) & "." & Mid(ConteudoDoArquivoEntrada, 118, 2)
                                                .Fields("VL_ICMS_SUBST").Value = Mid(ConteudoDoArquivoEntrada, 50, 13) & "." & Mid(ConteudoDoArquivoEntrada, 63, 2)
                                                ' Unit value = item total / quantity. For example, a
                                                ' total of 150,00 with a quantity of 12,50 gives 12.
                                                ' The same result fills both VL_UNITARIO and
                                                ' VL_CUSTO_COMPRA.
                                                VlMateriais = (((CDbl(Mid(ConteudoDoArquivoEntrada, 195, 13) & "," & Mid(ConteudoDoArquivoEntrada, 208, 2)))) / CDbl(QtdMaterial))
                                                VlTotalMaterial = (((CDbl(Mid(ConteudoDoArquivoEntrada, 195, 13) & "," & Mid(ConteudoDoArquivoEntrada, 208, 2)))) / CDbl(QtdMaterial))
                                                .Fields("VL_UNITARIO").Value = Replace(VlMateriais, ",", ".")
                                                .Fields("VL_CUSTO_COMPRA").Value = Replace(VlTotalMaterial, ",", ".")

                                                ' Only the sign of characters 50 to 64 matters here.
                                                ' Any amount above zero stores the ICMS rate as the
                                                ' substitution rate with situation "060"; otherwise
                                                ' the substitution rate is 0 with situation "000".
                                                If CDbl(Mid(ConteudoDoArquivoEntrada, 50, 15)) > 0 Then
                                                    .Fields("AL_ICMS_SUBST").Value = Mid(ConteudoDoArquivoEntrada, 165, 13) & "." & Mid(ConteudoDoArquivoEntrada, 178, 2)
                                                    .Fields("CD_SITTRIBUTARIA").Value = "060"
                                                Else
                                                    .Fields("AL_ICMS_SUBST").Value = 0
                                                    .Fields("CD_SITTRIBUTARIA").Value = "000"
                                                End If

                                                .Fields("VL_BASE_ICMS_SUBST").Value = 0
                                                .Fields("VL_BASE_IPI").Value = 0
                                                ' The integer part is columns 150-162 and the
                                                ' decimals are columns 163-164.
                                                .Fields("VL_OUTROS").Value = Mid(ConteudoDoArquivoEntrada, 150, 13) & "." & Mid(ConteudoDoArquivoEntrada, 163, 2)
                                                .Fields("AL_IPI").Value = 0
                                                .Fields("VL_IPI").Value = Mid(ConteudoDoArquivoEntrada, 135, 13) & "." & Mid(ConteudoDoArquivoEntrada, 148, 2)
                                                .Fields("VL_PIS").Value = 0
                                                .Fields("AL_PIS").Value = 0
                                                .Fields("VL_COFINS").Value = 0
                                                .Fields("AL_COFINS").Value = 0
                                                ' The five-character operation code at 240 is stored
                                                ' without its dot, e.g. "1.234" becomes "1234".
                                                .Fields("DS_CFOP").Value = Trim(Replace(Mid(ConteudoDoArquivoEntrada, 240, 5), ".", ""))

                                                ' A code starting with 1 is looked up in the
                                                ' DS_CFOP_DENTRO column of TBL_CFOP, and any other
                                                ' start in DS_CFOP_FORA. An empty lookup result is
                                                ' stored as it is.
                                                If CDbl(Mid(ConteudoDoArquivoEntrada, 240, 1)) = 1 Then
                                                    .Fields("DS_NATUREZA").Value = Busca_Campo_Tabela(Me.Name, "DS_NATUREZA_RESUMIDA", "TBL_CFOP", "DS_CFOP_DENTRO = '" & Texto_Sql(Replace(Mid(ConteudoDoArquivoEntrada, 240, 5), ".", "")) & "'", "")
                                                Else
                                                    .Fields("DS_NATUREZA").Value = Busca_Campo_Tabela(Me.Name, "DS_NATUREZA_RESUMIDA", "TBL_CFOP", "DS_CFOP_FORA = '" & Texto_Sql(Replace(Mid(ConteudoDoArquivoEntrada, 240, 5), ".", "")) & "'", "")
                                                End If

                                                ' Natureza code and description come from the form,
                                                ' so every item in a run shares them. lbl_Natureza
                                                ' holds whatever txt_Natureza_Validating last wrote
                                                ' there.
                                                .Fields("CD_CME").Value = txt_Natureza.Text
                                                .Fields("DS_CME").Value = lbl_Natureza.Text
                                                ' Characters 300 to 339 of the item line are kept as
                                                ' the item's observation.
                                                .Fields("DS_OBS").Value = Trim(Mid(ConteudoDoArquivoEntrada, 300, 40))
                                                .Fields("DT_ATUALIZACAO").Value = HorarioBanco
                                                .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                .Update()

                                                ' SP_TOTAL_COMPRAS_NOTAFISCAL_ENTRADA runs with the
                                                ' entry code after every stored item, so it runs
                                                ' once per item rather than once per note.
                                                CnBanco.Execute("SP_TOTAL_COMPRAS_NOTAFISCAL_ENTRADA " & CD_ENTRADA)

                                            End If

                                        End If

                                    End If

                                End If

                            End With

                        End If
                End Select

                ' The main reader is advanced only here. The scan on the second reader never
                ' changes the position of this outer loop.
                ConteudoDoArquivoEntrada = Arquivo.ReadLine()
                ProgressBar.Value = ProgressBar.Value + 1
            End While

            ' Fills the bar to its maximum, one step above where the loop leaves it.
            ProgressBar.Value = QtdeRegistros

            st_Status.Text = "Pronto."
            Application.DoEvents()

            ' The readers and the log are closed before the message box. The log file can then be
            ' opened by Process.Start while the writer no longer holds it.
            Arquivo.Close()
            ArquivoItens.Close()
            Arquivo_Erro.Close()

            Call Loading_Fim()

            ' Any logged supplier problem shows a warning and opens the log with the shell's
            ' default handler. Notes skipped for having no qualifying item are not counted here,
            ' so they can still end with the success message.
            If Contador_Erros > 0 Then
                MsgBox("Atenção, foram encontradas inconsistências no cadastro dos fornecedores!" & vbNewLine & "Algumas notas não foram importadas!" & vbNewLine & _
                       "Verifique o arquivo de tratamento de erros.", MsgBoxStyle.Information, My.Application.Info.Title)
                Process.Start("C:\nMivorioEmp\ArquivoInconsistencias_Importacao_ControlaveisMD.txt")
            Else
                MsgBox("Importação concluída com sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
            End If


        Catch ex As Exception
            ' Closes the log writer after a failure so the file is not held open. The counted
            ' lines and the rows already written remain in the database.
            If Arquivo_Erro IsNot Nothing Then Arquivo_Erro.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the file named in a marked node. The node is read from the root collection by the
    ''' selected node's index.
    ''' </summary>
    Private Sub TreeView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView.DoubleClick
        If TreeView.SelectedNode Is Nothing Then Exit Sub
        If Mid(TreeView.Nodes(TreeView.SelectedNode.Index).Text, 1, 16) = "Arquivo Gerado: " Then
            ' The text after the marker is the path. For example, "Arquivo Gerado: C:\saida.txt"
            ' gives "C:\saida.txt", which is opened only if the file exists.
            Dim Caminho As String = Split(TreeView.Nodes(TreeView.SelectedNode.Index).Text, "Arquivo Gerado: ")(1)
            If System.IO.File.Exists(Caminho) Then
                Call Process.Start(Caminho)
            End If
        End If
    End Sub
    '=================================================================================================================================================================================
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            ' Sends the exit key, whose name Busca_Descricao_Tecla gives for Cd_Sair, in braces.
            ' The form's KeyDown handler then closes the form exactly as the keyboard shortcut
            ' does.
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    '============================================================================================================================================================================
    Private Sub txt_Empresa_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.GotFocus
        ' Each code box calls ComFocus on entry and SemFocus on exit, passing a hint text and a
        ' numeric flag that varies between boxes.
        Call ComFocus(txt_Empresa, "Código da Empresa.", 1)
    End Sub

    Private Sub txt_Empresa_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.LostFocus
        Call SemFocus(txt_Empresa, 1)
    End Sub

    Private Sub txt_Empresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress
        ' The typed character is replaced with the value NumerosP returns for its code. The
        ' SubGrupo, Natureza, Unidade and Tipo_Item boxes use Numeros instead.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Empresa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown
        Try
            ' The key in Cd_Campo_Pesq opens the same company search as the button beside the box.
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Empresa_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the typed company code and shows its name. An unknown code sets an error mark and
    ''' cancels the focus change. Non-numeric text, including an empty box, clears both the label
    ''' and the mark without querying, and Importar_Arquivo_MD then rejects it.
    ''' </summary>
    Private Sub txt_Empresa_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        Try
            ' Skips the query when the text equals txt_DescCampo, the shared value that the Load
            ' handler clears after each direct call.
            If txt_Empresa.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Empresa.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Empresa."
                Application.DoEvents()

                Dim rs As New ADODB.Recordset
                Dim Sql As String
                With rs
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' The code is placed unquoted in the query. The IsNumeric test above is the
                    ' only check on its form.
                    Sql = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & txt_Empresa.Text
                    .Open(Sql, , 2, 1)
                    Sql = String.Empty

                    ' RecordCount is reliable here because of the client-side cursor set just
                    ' above.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Empresa.Text = .Fields("DS_EMPRESA").Value
                        Call Provider_Erro(ErrorProvider, txt_Empresa, "")
                    End If
                    .Close()
                End With
            Else
                lbl_Empresa.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Empresa, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Empresa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Empresa.Click
        Try
            ' frm_Nome is set to this form's name plus a field suffix before the search form is
            ' shown. The suffix differs for each of the six code boxes.
            frm_Nome = Me.Name & "_Empresa_MD"
            Call Centra_Pesquisa(frm_PesqEmpresa, "frm_Importar_Arquivo_Entrada_MD", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Filial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.GotFocus
        Call ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub txt_Filial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.LostFocus
        Call SemFocus(txt_Filial, 1)
    End Sub

    Private Sub txt_Filial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Filial.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Filial.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Filial_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Filial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try
            ' Same flow as the company validator, but against TBL_EMPRESAS_FILIAIS; the status
            ' text it shows reads the same as the company one. The Load handler also calls it
            ' directly with the global branch code.
            If txt_Filial.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Filial.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Empresa."
                Application.DoEvents()

                Dim rs As New ADODB.Recordset
                Dim Sql As String
                With rs
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    Sql = "SELECT CD_FILIAL, DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & txt_Filial.Text
                    .Open(Sql, , 2, 1)
                    Sql = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(ErrorProvider, txt_Filial, "Nenhuma Filial com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Filial.Text = .Fields("DS_FILIAL").Value
                        Call Provider_Erro(ErrorProvider, txt_Filial, "")
                    End If
                    .Close()
                End With
            Else
                lbl_Filial.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Filial, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Filial_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Filial.Click
        Try
            frm_Nome = Me.Name & "_Filial_MD"
            Call Centra_Pesquisa(frm_PesqFilial, "frm_Importar_Arquivo_Entrada_MD", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_SubGrupo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SubGrupo.GotFocus
        Call ComFocus(txt_SubGrupo, "Código do Sub-Grupo.", 1)
    End Sub

    Private Sub txt_SubGrupo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SubGrupo.LostFocus
        Call SemFocus(txt_SubGrupo, 1)
    End Sub

    Private Sub txt_SubGrupo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_SubGrupo.KeyPress
        ' Uses Numeros rather than NumerosP for this box, as do the Natureza, Unidade and
        ' Tipo_Item boxes.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_SubGrupo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_SubGrupo.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_SubGrupo_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub txt_SubGrupo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_SubGrupo.Validating
        Try
            If txt_SubGrupo.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_SubGrupo.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Sub-Grupo."
                Application.DoEvents()

                Dim rs As New ADODB.Recordset
                Dim Sql As String
                With rs
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    Sql = "SELECT CD_SUBGRUPO, DS_SUBGRUPO FROM DBO.TBL_MATERIAIS_SUBGRUPO WHERE CD_SUBGRUPO = " & txt_SubGrupo.Text
                    .Open(Sql, , 2, 1)
                    Sql = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(ErrorProvider, txt_SubGrupo, "Nenhum Sub-Grupo com este Código.")
                        e.Cancel = True
                    Else
                        lbl_SubGrupo.Text = .Fields("DS_SUBGRUPO").Value
                        Call Provider_Erro(ErrorProvider, txt_SubGrupo, "")
                    End If
                    .Close()
                End With
            Else
                lbl_SubGrupo.Text = ""
                Call Provider_Erro(ErrorProvider, txt_SubGrupo, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub btn_SubGrupo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_SubGrupo.Click
        Try
            frm_Nome = Me.Name & "_SubGrupo_MD"
            Call Centra_Pesquisa(frm_PesqMateriais_SubGrupo, "frm_Importar_Arquivo_Entrada_MD", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Natureza_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Natureza.Validating
        Try
            If txt_Natureza.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Natureza.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Natureza."
                Application.DoEvents()

                Dim rs As New ADODB.Recordset
                Dim Sql As String
                With rs
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' Besides matching the code, the query requires CD_TRANSACAO = 1. A code that
                    ' exists with any other transaction value is reported as not found.
                    Sql = "SELECT CD_CME, DS_CME, CD_TRANSACAO FROM DBO.TBL_CME WHERE CD_CME = " & txt_Natureza.Text & " AND  CD_TRANSACAO = 1"
                    .Open(Sql, , 2, 1)
                    Sql = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(ErrorProvider, txt_Natureza, "Nenhuma Natureza com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Natureza.Text = .Fields("DS_CME").Value
                        Call Provider_Erro(ErrorProvider, txt_Natureza, "")
                    End If
                    .Close()
                End With
            Else
                lbl_Natureza.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Natureza, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Natureza_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Natureza.Click
        Try
            ' This suffix, unlike the others, does not repeat the field name. It is the frm_Nome
            ' value set before frm_PesqCME opens.
            frm_Nome = Me.Name & "_Importar_Entrada_MD"
            Call Centra_Pesquisa(frm_PesqCME, "frm_Importar_Arquivo_Entrada_MD", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Natureza_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Natureza.GotFocus
        Call ComFocus(txt_Natureza, "Código da Natureza do Material.", 0)
    End Sub

    Private Sub txt_Natureza_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Natureza.LostFocus
        Call SemFocus(txt_Natureza, 1)
    End Sub

    Private Sub txt_Natureza_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Natureza.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Natureza_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Natureza_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Natureza.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Unidade_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Unidade.Validating
        Try
            If txt_Unidade.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Unidade.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Unidade."
                Application.DoEvents()

                Dim rs As New ADODB.Recordset
                Dim Sql As String
                With rs
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    Sql = "SELECT CD_UNIDADE, DS_UNIDADE FROM DBO.TBL_MATERIAIS_UNIDADE WHERE CD_UNIDADE = " & txt_Unidade.Text
                    .Open(Sql, , 2, 1)
                    Sql = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(ErrorProvider, txt_Unidade, "Nenhuma Unidade com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Unidade.Text = .Fields("DS_UNIDADE").Value
                        Call Provider_Erro(ErrorProvider, txt_Unidade, "")
                    End If
                    .Close()
                End With
            Else
                lbl_Unidade.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Unidade, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Unidade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Unidade.Click
        Try
            frm_Nome = Me.Name & "_Unidade_MD"
            ' Uses frm_PesqPadrao, as the Tipo_Item button does. Only the frm_Nome suffix differs
            ' between the two calls.
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_Arquivo_Entrada_MD", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Unidade_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Unidade.GotFocus
        ' The hint text here is the same as the one given for the Natureza box.
        Call ComFocus(txt_Unidade, "Código da Natureza do Material.", 0)
    End Sub

    Private Sub txt_Unidade_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Unidade.LostFocus
        Call SemFocus(txt_Unidade, 1)
    End Sub

    Private Sub txt_Unidade_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Unidade.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Unidade_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Unidade_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Unidade.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub


    Private Sub txt_Tipo_Item_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tipo_Item.GotFocus
        Call ComFocus(txt_Tipo_Item, "Código do Tipo de Item.", 0)
    End Sub
    Private Sub txt_Tipo_Item_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tipo_Item.LostFocus
        Call SemFocus(txt_Tipo_Item, 1)
    End Sub

    Private Sub txt_Tipo_Item_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Tipo_Item.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Tipo_Item_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Tipo_Item_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Tipo_Item.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Tipo_Item_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Tipo_Item.Validating
        Try
            If txt_Tipo_Item.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Tipo_Item.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Tipo de Item."
                Application.DoEvents()

                Dim rs As New ADODB.Recordset
                Dim Sql As String
                With rs
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' Unlike the other validators, this one wraps the code in quotes, comparing
                    ' CD_TIPOITEM as text. The same quoted form is used when the code is inserted
                    ' into TBL_MATERIAIS.
                    Sql = "SELECT DS_TIPOITEM " & _
                          "FROM DBO.TBL_MATERIAIS_TIPO_ITEM " & _
                          "WHERE CD_TIPOITEM = '" & txt_Tipo_Item.Text & "'"
                    .Open(Sql, , 2, 1)
                    Sql = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(ErrorProvider, txt_Tipo_Item, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Tipo_Item.Text = .Fields("DS_TIPOITEM").Value
                        Call Provider_Erro(ErrorProvider, txt_Tipo_Item, "")
                    End If
                    .Close()
                End With
            Else
                lbl_Tipo_Item.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Tipo_Item, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Tipo_Item_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Tipo_Item.Click
        Try
            frm_Nome = Me.Name & "_Tipo_Item_MD"
            ' Shares frm_PesqPadrao with the Unidade button. The "_Tipo_Item_MD" suffix is the
            ' only value set here that differs between the two calls.
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_Arquivo_Entrada_MD", False)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


End Class

' Imports bank statement files into TBL_FINANCEIRO_EXTRATO_BANCARIO for a chosen company, branch
' and checking account. Executar validates the header fields and then dispatches on
' cmb_Tipo_Arquivo.SelectedIndex to one reader: OFX, one of three fixed-width text layouts, or one
' of three spreadsheet layouts read through the Jet OLE DB provider. The text and OFX readers
' count the file's lines to size the progress bar, optionally compare the file's agency or account
' with the account's row in TBL_FINANCEIRO_CONTA_CORRENTE, and add each movement through an ADODB
' recordset, skipping it when a matching row already exists. The spreadsheet readers format INSERT
' statements as text and run them on CnBanco. Every reader ends by appending a summary of path,
' count and elapsed time to the TreeView, and the spreadsheet readers measure that time from
' dtInicioImportacao, which must be set before they run.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports TalneTix.Utilitarios

Public Class frm_Importar_Extrato_Bancario


    ''' <summary>
    ''' Form-wide text of the most recent query. Each reader overwrites it before opening a
    ''' recordset, and several blank it right after, so no method may rely on a value left by
    ''' another. The Validating handlers declare their own local of the same name and do not touch
    ''' this one.
    ''' </summary>
    Dim SqlPesq As String = ""
    ''' <summary>
    ''' Start time of the current import. Importar_Arquivo_Extrato_Bancario resets it just before
    ''' dispatching, and ControlarProgressBar subtracts it from Now, so the spreadsheet readers
    ''' report reading and inserting time only. The text and OFX readers keep their own local start
    ''' time instead.
    ''' </summary>
    Dim dtInicioImportacao As Date = Now

    ''' <summary>
    ''' Lets the user pick any file; only the resulting path is kept, in txt_Caminho_Arquivo, which
    ''' is what every reader opens later, so a path typed by hand is treated the same way.
    ''' </summary>
    Private Sub btn_PesqArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_PesqArquivo.Click
        Try

            Dim ofd_Arquivo As New OpenFileDialog
            ofd_Arquivo.Title = "Selecione o Documento"
            ofd_Arquivo.InitialDirectory = "C:\"
            ofd_Arquivo.Filter = "Documento (*.*) |*.*"

            If ofd_Arquivo.ShowDialog() = Windows.Forms.DialogResult.OK Then

                Dim strArquivo As String
                strArquivo = ofd_Arquivo.FileName

                ' FileInfo turns the chosen name into its full path before it is shown.
                Dim chkarquivo As New FileInfo(strArquivo)
                txt_Caminho_Arquivo.Text = chkarquivo.FullName

            End If

        Catch ex As System.Exception
            ' Errors go to Trata_Erros with the message plus the current method's name, the same
            ' pattern used throughout this form.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Closing shortcut: the key held in Cd_Sair, pressed without Shift, closes the form.
    ''' btn_Sair_Click reaches this same path by sending that key.
    ''' </summary>
    Private Sub frm_Importar_Extrato_Bancario_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Importar_Extrato_Bancario_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fills company and branch from the session codes and runs their Validating handlers by hand,
    ''' so the description labels and any ErrorProvider marks are in place before the user acts. A
    ''' fresh CancelEventArgs is passed and its Cancel flag is not looked at afterwards.
    ''' </summary>
    Private Sub frm_Importar_Extrato_Bancario_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)

            cmb_Consiliar_Auto.Enabled = False

            Dim c As New System.ComponentModel.CancelEventArgs

            st_Status.Text = "Buscando dados da Empresa."
            txt_Empresa.Text = Codigo_Empresa
            ' The Validating handlers exit early when the box text equals txt_DescCampo, so that
            ' shared value is cleared after each manual call before the next field is checked.
            Call txt_Empresa_Validating(Me, c)
            txt_DescCampo = ""

            st_Status.Text = "Buscando dados da Filial."
            txt_Filial.Text = Codigo_Filial
            Call txt_Filial_Validating(Me, c)
            txt_DescCampo = ""

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#Region "Carrega Imagem"
    ''' <summary>
    ''' Icons are taken from img_Menus by fixed index, so reordering that image list changes which
    ''' picture each button shows.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try

            bar_Menu.ImageList = img_Menus
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_Executar.Image = img_Menus.Images(20)
            btn_Sair.Image = img_Menus.Images(9)


        Catch
            MsgBox(Err.Description)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Validates the header fields, runs the import, then highlights result nodes. isXls is True
    ''' only while the generic spreadsheet type is selected, but Importar_Arquivo_Extrato_Bancario
    ''' also requires the account and file path for every type.
    ''' </summary>
    Private Sub btn_Executar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Executar.Click

        ' Cleared first so the nodes afterwards describe only this run.
        Me.TreeView.Nodes.Clear()

        If Not IsNumeric(txt_Empresa.Text) Then
            Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        If Not IsNumeric(txt_Filial.Text) Then
            Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        If isXls Then

            If Not IsNumeric(txt_Conta_Corrente.Text) Then
                Call Provider_Erro(ErrorProvider, txt_Conta_Corrente, "O Código da Conta Corrente é Obrigatório.")
            End If

        End If

        ' If Verifica_ErrorProvider returns True the run stops here, before any file is opened or
        ' any row written.
        If Verifica_ErrorProvider(Me, ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Call Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        Else

            Call Importar_Arquivo_Extrato_Bancario()

        End If

        Dim i As Integer = 0

        ' Nodes whose text starts with the 16-character prefix Arquivo Gerado: followed by a space
        ' are tinted Lavender; TreeView_DoubleClick relies on the same prefix to open the path
        ' that follows it.
        For i = 0 To TreeView.Nodes.Count - 1

            If Mid(TreeView.Nodes(i).Text, 1, 16) = "Arquivo Gerado: " Then
                TreeView.Nodes(i).BackColor = Color.Lavender

            End If

        Next

    End Sub

    ''' <summary>
    ''' Opens the path carried by an Arquivo Gerado node with the shell's default program, but only
    ''' if that file still exists.
    ''' </summary>
    Private Sub TreeView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView.DoubleClick


        If TreeView.SelectedNode Is Nothing Then Exit Sub

        ' The summary nodes are all added at root level, where SelectedNode.Index is also the
        ' node's position in TreeView.Nodes.
        If Mid(TreeView.Nodes(TreeView.SelectedNode.Index).Text, 1, 16) = "Arquivo Gerado: " Then

            ' Splitting on the prefix gives an empty first element and the path as the second, so
            ' element 1 is everything after the prefix.
            Dim strPath As String = _
                Split(TreeView.Nodes(TreeView.SelectedNode.Index).Text, "Arquivo Gerado: ")(1)

            If System.IO.File.Exists(strPath) Then

                System.Diagnostics.Process.Start(strPath)


            End If

        End If


    End Sub

    ''' <summary>
    ''' Exit goes through the form's KeyDown handler by sending the Cd_Sair key in SendKeys brace
    ''' syntax, rather than closing the form directly.
    ''' </summary>
    Private Sub btn_Sair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Sair.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Second validation pass, then dispatch by file type. Unlike btn_Executar_Click, the account
    ''' code and file path are required here whatever type is selected.
    ''' </summary>
    Private Sub Importar_Arquivo_Extrato_Bancario()

        Try

            If Not IsNumeric(txt_Empresa.Text) Then
                Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            End If

            If Not IsNumeric(txt_Filial.Text) Then
                Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            End If

            If Not IsNumeric(txt_Conta_Corrente.Text) Then
                Call Provider_Erro(ErrorProvider, txt_Conta_Corrente, "O Código da Conta Corrente é Obrigatório.")
            End If


            If txt_Caminho_Arquivo.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_Caminho_Arquivo, "O Caminho do arquivo é obrigatório.")
            End If

            If Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            ' A missing file only shows a message and puts focus back on the path box; nothing is
            ' read or written.
            If System.IO.File.Exists(txt_Caminho_Arquivo.Text) Then

                ' Reset just before dispatch; ControlarProgressBar reads it when a spreadsheet
                ' reader finishes.
                dtInicioImportacao = Now
                ' The combo's item order is the contract: 0 OFX, 1 not available, 2 generic
                ' spreadsheet, 3 to 5 fixed-width text layouts, 6 and 7 bank-specific
                ' spreadsheets. Reordering the items changes which reader runs, and
                ' cmb_Tipo_Arquivo_SelectedIndexChanged also hardcodes index 2.
                Select Case cmb_Tipo_Arquivo.SelectedIndex


                    Case 0
                        Call Importar_Arquivo_Extrato_OFX()

                    Case 1
                        MsgBox("FUNCIONALIDADE NÃO HABILITADA PARA ESTA VERSÃO", MsgBoxStyle.Information, My.Application.Info.Title)

                    Case 2
                        ImportarExtratoXlsOrXlsx()

                    Case 3
                        Call Importar_Arquivo_Extrato_HSBC()

                    Case 4
                        Call Importar_Arquivo_Extrato_RealSantander()

                    Case 5
                        Call Importar_Arquivo_Extrato_RealSantander_240_Posicoes()

                    Case 6
                        ImportarAquivoExtratoPlural(txt_Conta_Corrente.Text)

                    Case 7
                        ImportarAquivoExtratoDaycoval(txt_Conta_Corrente.Text)

                End Select
            Else
                MsgBox("Arquivo não existe! Favor informe o caminho correto e tente novamente", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_Caminho_Arquivo.Focus()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Prepares a value for a quoted SQL literal by doubling each single quote, so O'K becomes
    ''' O''K. A Nothing value comes back as an empty string through Convert.ToString, and the caller
    ''' still supplies the surrounding quotes.
    ''' </summary>
    Private Function TextoSql(ByVal valor As Object) As String
        Return Convert.ToString(valor).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Spreadsheet reader using a forward-only OleDbDataReader. The year comes from the fifth
    ''' physical row, movements start at the eleventh, and each movement with a debit or credit
    ''' amount becomes one INSERT. No existing row is looked up, so every qualifying movement is
    ''' inserted.
    ''' </summary>
    Private Sub ImportarAquivoExtratoDaycoval(ByVal contaCorrente As String)

        Try

            ' VerificarXlsOuXlsx returns the Jet provider version. 0 (unknown extension, already
            ' reported by its message) and 12.0 (.xlsx) both end the method here, so only .xls
            ' continues, with provider 4.0.
            Dim stringConexao As String = VerificarXlsOuXlsx()

            If stringConexao = "0" OrElse stringConexao = "12.0" Then
                Exit Sub
            End If

            Dim intCodigoFilial As Integer = CInt(txt_Filial.Text)
            Dim intContaCorrente As Integer = CInt(txt_Conta_Corrente.Text)
            Dim nrIdentificador As String = ""
            Dim nrDocumento As String = ""
            Dim valorImportado As String = ""
            Dim strObservacao As String = ""
            Dim tipoMovimentacao As Char
            Dim historico As String = ""
            Dim dataLancamento As String = ""
            Dim intQuantidadeRegistros As Integer = 0
            Dim ano As String = String.Empty

            Dim rstContaCorrente As New ADODB.Recordset
            rstContaCorrente.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            rstContaCorrente.ActiveConnection = CnBanco

            ' The account code is joined into the query as typed;
            ' Importar_Arquivo_Extrato_Bancario has already required it to be numeric.
            SqlPesq = "SELECT NR_AGENCIA, NR_AGENCIA_DV FROM TBL_FINANCEIRO_CONTA_CORRENTE WHERE CD_CONTA_CORRENTE = " & txt_Conta_Corrente.Text

            rstContaCorrente.Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

            ' With no matching account row, reading Fields fails and control passes to the Catch,
            ' so the import stops before the spreadsheet is opened.
            If Not String.IsNullOrEmpty(rstContaCorrente.Fields("NR_AGENCIA").Value.ToString) Then
                Dim agencia As String = rstContaCorrente.Fields("NR_AGENCIA").Value.ToString

            End If

            If Not String.IsNullOrEmpty(rstContaCorrente.Fields("NR_AGENCIA_DV").Value.ToString) Then
                Dim agenciaDigitoVerificador As String = rstContaCorrente.Fields("NR_AGENCIA_DV").Value.ToString

            End If

            rstContaCorrente.Close()

            Dim sheetName = ""
            Dim countLinha As Integer = 0
            ' VerificarXlsOuXlsx runs again here, yielding 4.0 for .xls. HDR=NO makes the first
            ' sheet row data rather than column names, so the row counts below are physical rows;
            ' IMEX=1 reads mixed columns as text, which the string handling below expects.
            Dim connString As String = _
                "provider=Microsoft.Jet.OLEDB." & VerificarXlsOuXlsx() & ";Data Source='" & txt_Caminho_Arquivo.Text & "';" & _
                "Extended Properties='Excel 8.0;HDR=NO;IMEX=1;'"

            Call Loading_Inicia()

            st_Status.Text = "Processando"
            Application.DoEvents()

            Using conn As New OleDbConnection(connString)

                Using cmd As OleDbCommand = conn.CreateCommand()

                    conn.Open()

                    ' Every table name containing a dollar sign overwrites sheetName, so the last
                    ' matching entry of the schema table is the one read.
                    For Each schemaRow As DataRow In _
                        conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing).Rows
                        If schemaRow("TABLE_NAME").ToString.Contains("$") Then
                            sheetName = schemaRow("TABLE_NAME").ToString
                        End If

                    Next

                    cmd.CommandType = CommandType.Text

                    cmd.CommandText = String.Format("SELECT * FROM [{0}]", sheetName)

                    Using myReader As OleDbDataReader = cmd.ExecuteReader

                        If myReader.HasRows = True Then


                            While myReader.Read

                                ' countLinha counts every physical row from 0. Row 4, the fifth,
                                ' holds the period text from which ObterAnoDaycoval takes the
                                ' year; it is read before any movement because every date is built
                                ' from it.
                                If countLinha = 4 Then

                                    ano = ObterAnoDaycoval(myReader.Item(0).ToString)

                                End If

                                ' Rows 0 to 9 are heading material, so movements start at the
                                ' eleventh row. A row counts as a movement when column 3 with
                                ' dashes removed, or column 4, is non-empty; a row with only
                                ' dashes in column 3 and an empty column 4 is skipped.
                                If countLinha > 9 Then

                                    If Not String.IsNullOrEmpty(myReader.Item(3).ToString.Replace("-", "")) OrElse Not String.IsNullOrEmpty(myReader.Item(4).ToString) Then

                                        dataLancamento = ObterDataExcelDaycoval(myReader.Item(0).ToString, ano)

                                        nrDocumento = myReader.Item(1).ToString

                                        ' Column 3 is read as the debit amount and column 4 as the
                                        ' credit amount; the first non-empty one wins, and the
                                        ' same test sets tipoMovimentacao below.
                                        valorImportado = If(Not String.IsNullOrEmpty(myReader.Item(3).ToString.Replace("-", "")), myReader.Item(3).ToString, myReader.Item(4).ToString)

                                        ' Converts the cell to dot-decimal text: thousands dots
                                        ' removed, comma becomes dot, minus dropped, so -1.234,56
                                        ' becomes 1234.56. The sign is carried by tipoMovimentacao
                                        ' instead.
                                        valorImportado = valorImportado.Replace(".", "").Replace(",", ".").Replace("-", "")

                                        ' Identifier joins the description in column 2 and the
                                        ' document in column 1, so description X with document 123
                                        ' gives X - 123.
                                        nrIdentificador = String.Format("{0} - {1}", myReader.Item(2), nrDocumento)

                                        ' D when the amount came from column 3, C when it came
                                        ' from column 4.
                                        tipoMovimentacao = If(String.IsNullOrEmpty(myReader.Item(3).ToString.Replace("-", "")), "C", "D")

                                        ' The duplicate option only chooses the DS_OBS text in
                                        ' this reader.
                                        If cmb_Importar_Reg_Duplicados.SelectedIndex = 0 Then

                                            strObservacao = "Importação efetuada extrato bancário com opção de não importar registros duplicados do arquivo selecionado."
                                        Else

                                            strObservacao = "Importação efetuada extrato bancário com opção de importar registros duplicados do arquivo selecionado."

                                        End If

                                        ' An empty description becomes the literal text NULL. It
                                        ' is quoted in the INSERT, so it is stored as those four
                                        ' letters, not as a database NULL. Longer texts are cut to
                                        ' 90 characters.
                                        historico = If(Not String.IsNullOrEmpty(myReader.Item(2).ToString), myReader.Item(2).ToString, "NULL")
                                        historico = If(historico.Length > 90, historico.Substring(0, 90), historico)

                                        Dim stb As New StringBuilder

                                        ' Values are matched to columns by position: historico
                                        ' goes to NR_IDENTIFICADOR, valorImportado to
                                        ' VL_LANCAMENTO, strObservacao to DS_OBS, tipoMovimentacao
                                        ' to DS_NATUREZA_OPERACAO, nrIdentificador to DS_BANCARIA,
                                        ' and NR_SEQUENCIA gets an empty string. Moving a column
                                        ' in the list without moving its value shifts every later
                                        ' one. Each row is its own statement, so a failure
                                        ' mid-sheet leaves the earlier rows inserted.
                                        stb.AppendLine("INSERT INTO TBL_FINANCEIRO_EXTRATO_BANCARIO")
                                        stb.AppendLine("            (CD_EMPRESA, CD_FILIAL, CD_USUARIO, CD_USUARIOAT, DT_CADASTRO, DT_ATUALIZACAO, CD_CONTA_CORRENTE, NR_DOCUMENTO, ")
                                        stb.AppendLine("            NR_IDENTIFICADOR, VL_LANCAMENTO, DS_OBS, DS_NATUREZA_OPERACAO, X_IMPORTADO, DS_BANCARIA, X_LANCAMENTO_CONCILIADO,")
                                        stb.AppendLine("            DT_LANCAMENTO, NR_SEQUENCIA)")
                                        stb.AppendLine(String.Format("	  VALUES ({0}, {1}, {2}, {3}, GETDATE(), GETDATE(), {4}, '{5}',", Codigo_Empresa, intCodigoFilial, Codigo_Usuario, Codigo_Usuario, intContaCorrente, TextoSql(nrDocumento)))
                                        stb.AppendLine(String.Format("            '{0}', '{1}', '{2}', '{3}', {4}, '{5}', 0,", TextoSql(historico), TextoSql(valorImportado), strObservacao, tipoMovimentacao, 1, TextoSql(nrIdentificador)))
                                        ' The date is year-month-day text from
                                        ' ObterDataExcelDaycoval, converted on the server by
                                        ' CONVERT(DATE, ...).
                                        stb.AppendLine(String.Format("            CONVERT(DATE, '{0}'), '')", TextoSql(dataLancamento)))
                                        CnBanco.Execute(stb.ToString)

                                        ' Moves the bar one step per inserted row and sets it back
                                        ' to 0 once it reaches Maximum, because this reader never
                                        ' sizes the bar to the sheet.
                                        ProgressBar.Value = IIf(ProgressBar.Value = ProgressBar.Maximum, ProgressBar.Value = 0, ProgressBar.Value + 1)
                                        intQuantidadeRegistros += 1


                                    End If

                                End If

                                countLinha += 1

                            End While

                        End If
                    End Using

                    conn.Close()

                End Using
            End Using

            ' Writes the summary nodes, timing from dtInicioImportacao; the count passed is
            ' inserted movements only.
            Call ControlarProgressBar(intQuantidadeRegistros)

            st_Status.Text = "Concluído"
            Application.DoEvents()

            Call Loading_Fim()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try


    End Sub

    ''' <summary>
    ''' Takes the third space-separated token and returns its third slash-separated part, so text
    ''' shaped like a b dd/mm/yyyy yields yyyy. On a text with fewer parts the error is reported and
    ''' the function returns Nothing, which then formats as an empty year in every date of the file.
    ''' </summary>
    Private Function ObterAnoDaycoval(ByVal descricaoPeriodo As String) As String

        Try

            Dim ano As String = descricaoPeriodo.Split(" ")(2).Split("/")(2)

            Return ano

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try

    End Function

    ''' <summary>
    ''' Turns a day-month cell such as 07-mar into year-month-day text using lowercase Portuguese
    ''' month abbreviations, so with year yyyy it returns yyyy-03-07. The day is kept exactly as
    ''' written. An abbreviation not in the list gives month 00, and a cell without a dash is
    ''' reported and returns Nothing.
    ''' </summary>
    Private Function ObterDataExcelDaycoval(ByVal dataArquivo As String, ByVal ano As String) As String

        Try

            Dim meses As String() = {"jan", "fev", "mar", "abr", "mai", "jun", "jul", "ago", "set", "out", "nov", "dez"}

            Dim dia As String = dataArquivo.Split("-")(0)

            ' IndexOf is zero-based, so jan at position 0 becomes month 1 and an unknown
            ' abbreviation, -1, becomes 0.
            Dim mes As Integer = Array.IndexOf(meses, dataArquivo.Split("-")(1)) + 1

            Dim dataLancamento As String = String.Format("{0}-{1:00}-{2}", ano, mes, dia)

            Return dataLancamento

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try

    End Function

    ''' <summary>
    ''' Spreadsheet reader that loads the first sheet into a DataSet, skips the first two data rows,
    ''' empty descriptions and balance lines, and inserts one row per movement, with a minus sign in
    ''' column 2 meaning debit. Only .xls passes the provider check.
    ''' </summary>
    Private Sub ImportarAquivoExtratoPlural(ByVal contaCorrente As String)

        Dim stringConexao As String = VerificarXlsOuXlsx()

        If stringConexao = "0" OrElse stringConexao = "12.0" Then
            Exit Sub
        End If

        ' These conversions and the provider check run before the Try, so a failure here is
        ' reported by Importar_Arquivo_Extrato_Bancario's handler instead.
        Dim intCodigoFilial As Integer = CInt(txt_Filial.Text)
        Dim intContaCorrente As Integer = CInt(txt_Conta_Corrente.Text)
        Dim nrIdentificador As String = ""
        Dim nrDocumento As String = ""
        Dim valorImportado As String = ""
        Dim strObservacao As String = ""
        Dim tipoMovimentacao As Char
        Dim historico As String = ""
        Dim dataLancamento As String = String.Empty

        Call Loading_Inicia()

        st_Status.Text = "Processando"
        Application.DoEvents()

        ' No HDR setting is given, so Jet uses its default and treats the first sheet row as
        ' column names; objDs rows therefore start at the second physical row.
        Dim strConexao As String = String.Format("Provider=Microsoft.Jet.OLEDB.{0};Data Source={1};Extended Properties=Excel 8.0", stringConexao, txt_Caminho_Arquivo.Text)
        Dim objConexao As New OleDbConnection(strConexao)

        Dim rstContaCorrente As New ADODB.Recordset
        rstContaCorrente.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rstContaCorrente.ActiveConnection = CnBanco

        SqlPesq = "SELECT NR_AGENCIA, NR_AGENCIA_DV FROM dbo.TBL_FINANCEIRO_CONTA_CORRENTE WHERE CD_CONTA_CORRENTE = " & txt_Conta_Corrente.Text

        Try

            objConexao.Open()

            rstContaCorrente.Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

            ' Reads whichever table GetSchema(Tables) lists first.
            Dim sheet0Name As Object = objConexao.GetSchema("Tables").Rows(0)("TABLE_NAME")
            Dim objComando As New OleDbCommand(String.Format("SELECT * FROM [{0}]", sheet0Name), objConexao)
            Dim oleDA As New OleDbDataAdapter
            oleDA.SelectCommand = objComando
            oleDA.TableMappings.Add("Table", "ExtratoXLS")
            Dim objDs As New DataSet
            oleDA.Fill(objDs)

            ' An empty or null agency becomes an empty string. A missing account row makes the
            ' Fields read fail, sending control to the Catch before any insert.
            Dim agencia As String = If(String.IsNullOrEmpty(rstContaCorrente.Fields("NR_AGENCIA").Value.ToString), "", rstContaCorrente.Fields("NR_AGENCIA").Value.ToString)
            Dim agenciaDigitoVerificador As String = If(String.IsNullOrEmpty(rstContaCorrente.Fields("NR_AGENCIA_DV").Value.ToString), "", rstContaCorrente.Fields("NR_AGENCIA_DV").Value.ToString)

            rstContaCorrente.Close()
            Dim countLinha = 0

            ' The bar doubles as the row counter for the skip test below, so it must start at 0;
            ' its Maximum is the sheet's row count.
            ProgressBar.Value = 0
            ProgressBar.Maximum = objDs.Tables(0).Rows.Count

            For Each row As DataRow In objDs.Tables(0).Rows

                ' Rows read while the bar is at 0 and 1, the first two data rows, are skipped, as
                ' are rows with an empty description and the balance lines SALDO C/C and SALDO
                ' ANTERIOR, which are matched exactly and case-sensitively.
                If ProgressBar.Value > 1 AndAlso Not String.IsNullOrEmpty(row(1).ToString) AndAlso Not {"SALDO C/C", "SALDO ANTERIOR"}.Contains(row(1).ToString) Then

                    nrDocumento = ""
                    historico = row(1).ToString
                    historico = If(historico.Length > 50, historico.Substring(0, 50), historico)

                    ' Column 0 must convert through Convert.ToDateTime, which follows the current
                    ' culture for text cells; the yyyy-MM-dd form is what CONVERT(DATE) receives.
                    dataLancamento = Convert.ToDateTime(row(0)).ToString("yyyy-MM-dd")

                    valorImportado = row(2).ToString

                    ' AjustaValorImportado strips the currency sign, thousands dots and minus, so
                    ' -1.234,56 becomes 1234.56. The sign is taken from the raw text on the next
                    ' line.
                    valorImportado = AjustaValorImportado(valorImportado)

                    ' Any minus anywhere in the raw amount marks a debit.
                    tipoMovimentacao = If(row(2).ToString.Contains("-"), "D", "C")

                    If cmb_Importar_Reg_Duplicados.SelectedIndex = 0 Then

                        strObservacao = "Importação efetuada extrato bancário com opção de não importar registros duplicados do arquivo selecionado."
                    Else

                        strObservacao = "Importação efetuada extrato bancário com opção de importar registros duplicados do arquivo selecionado."

                    End If

                    historico = If(Not String.IsNullOrEmpty(row(1).ToString), row(1).ToString, "NULL")
                    historico = If(historico.Length > 90, historico.Substring(0, 90), historico)

                    Dim stb As New StringBuilder

                    ' Same column order as the other reader's INSERT: the description goes to
                    ' NR_IDENTIFICADOR and nrIdentificador, which this method never assigns, goes
                    ' empty to DS_BANCARIA; NR_DOCUMENTO is always empty.
                    stb.AppendLine(" INSERT INTO TBL_FINANCEIRO_EXTRATO_BANCARIO")
                    stb.AppendLine("             (CD_EMPRESA, CD_FILIAL, CD_USUARIO, CD_USUARIOAT, DT_CADASTRO, DT_ATUALIZACAO, CD_CONTA_CORRENTE, NR_DOCUMENTO, ")
                    stb.AppendLine("			 NR_IDENTIFICADOR, VL_LANCAMENTO, DS_OBS, DS_NATUREZA_OPERACAO, X_IMPORTADO, DS_BANCARIA, X_LANCAMENTO_CONCILIADO,")
                    stb.AppendLine("			 DT_LANCAMENTO, NR_SEQUENCIA)")
                    stb.AppendLine("	   VALUES")
                    stb.AppendLine(String.Format("			({0},{1},{2},{3},GETDATE(), GETDATE(),{4}, '{5}',", Codigo_Empresa, intCodigoFilial, Codigo_Usuario, Codigo_Usuario, intContaCorrente, TextoSql(nrDocumento)))
                    stb.AppendLine(String.Format("            '{0}','{1}','{2}','{3}',{4}, '{5}', 0,", TextoSql(historico), TextoSql(valorImportado), strObservacao, tipoMovimentacao, 1, TextoSql(nrIdentificador)))
                    stb.AppendLine(String.Format("            CONVERT(DATE,'{0}'), '')", dataLancamento))
                    CnBanco.Execute(stb.ToString)

                End If

                ' Moves the bar once per data row, inserted or skipped, which is the count the
                ' skip test at the top of the loop relies on.
                ProgressBar.Value = IIf(ProgressBar.Value = ProgressBar.Maximum, ProgressBar.Value = 0, ProgressBar.Value + 1)
                ' Counts every data row, skipped ones included, and this is the figure the summary
                ' reports as imported.
                countLinha += 1

            Next

            Call ControlarProgressBar(countLinha)

            st_Status.Text = "Concluído"
            Application.DoEvents()

            Call Loading_Fim()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        Finally
            ' The spreadsheet connection is disposed on success and on failure alike.
            objConexao.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Turns an amount in comma-decimal format into dot-decimal text: R$1.234,56 becomes 1234.56
    ''' and -50,00 becomes 50.00. Spaces are not removed. Null or empty input returns an empty
    ''' string.
    ''' </summary>
    Private Function AjustaValorImportado(ByVal valorImportado As String) As String
        If String.IsNullOrEmpty(valorImportado) Then
            Return ""
        End If

        Return valorImportado.Replace(".", "").Replace("R$", "").Replace(",", ".").Replace("-", "")
    End Function

    ''' <summary>
    ''' Tries column 3, then column 4, as a number under the current culture and returns the first
    ''' that parses, as text; if neither parses it returns an empty string.
    ''' </summary>
    Private Function AjustaValorImportadoDaycoval(registro As System.Data.DataRow) As String

        Dim valorImportado As Decimal = Nothing
        Dim valor As String = registro.Item(3).ToString

        If Double.TryParse(valor, valorImportado) Then

            Return valorImportado

        Else

            valor = registro.Item(4).ToString

            If Double.TryParse(valor, valorImportado) Then
                Return valorImportado

            Else
                Return ""

            End If

        End If

    End Function

    ''' <summary>
    ''' Builds a statement entity from a sheet row (column 3 as amount, column 2 as observation) and
    ''' an account, stamped with the session company, branch and user and the local time. If
    ''' building it fails, the error is reported and Nothing is returned.
    ''' </summary>
    Private Function ObterDados(registro As System.Data.DataRow, conta As TalneTix.Entities.Financeiro.ContaCorrente) As TalneTix.Dominio.Entidades.FinanceiroExtratoBancario

        Dim extratoBancario As TalneTix.Dominio.Entidades.FinanceiroExtratoBancario

        Try

            extratoBancario = New TalneTix.Dominio.Entidades.FinanceiroExtratoBancario With _
                {.cdEmpresa = CInt(Codigo_Empresa),
                 .cdFilial = CInt(Codigo_Filial),
                 .cdContaCorrente = conta.CodigoConta,
                 .nrDocumento = String.Empty,
                 .nrIdentificador = String.Empty,
                 .vlLancamento = registro.Item(3).ToString,
                 .dsNaturezaOperacao = String.Empty,
                 .dsObs = registro.Item(2).ToString,
                 .cdUsuario = CInt(Codigo_Usuario),
                 .cdUsuarioat = CInt(Codigo_Usuario),
                 .dtCadastro = Date.Now,
                 .dtAtualizacao = Date.Now,
                 .dsBancaria = String.Format("{0}{1}", IIf(String.IsNullOrEmpty(conta.NumeroAgencia), 0, conta.NumeroAgenciaDV), IIf(String.IsNullOrEmpty(conta.NumeroAgenciaDV), 0, conta.NumeroAgenciaDV)),
                 .xLancamentoConciliado = False
                }

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento:  " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try

        Return extratoBancario

    End Function

    ''' <summary>
    ''' Maps the chosen file's extension to a Jet provider version string: .xls gives 4.0, .xlsx
    ''' gives 12.0, and anything else shows a message and gives 0. Callers use the string both as a
    ''' gate and inside the connection string.
    ''' </summary>
    Private Function VerificarXlsOuXlsx() As String

        Dim extencao As String = System.IO.Path.GetExtension(txt_Caminho_Arquivo.Text)
        Dim retorno As String = "0"

        If extencao = ".xls" Then

            retorno = "4.0"

        ElseIf extencao = ".xlsx" Then

            retorno = "12.0"

        Else
            MsgBox(String.Format("O arquivo possui formato diferente do selecionado! {0} .XLS não da suporte para .XLSX", vbCrLf), MsgBoxStyle.Exclamation, My.Application.Info.Title)

        End If

        Return retorno

    End Function

    ''' <summary>
    ''' Appends the closing nodes for the spreadsheet readers: path, count, elapsed time since
    ''' dtInicioImportacao, and a success line.
    ''' </summary>
    Private Function ControlarProgressBar(quantidadeRegistrosImportados As Integer)

        Dim tvNo As New TreeNode
        tvNo = TreeView.Nodes.Add("Informações Arquivo: " & txt_Caminho_Arquivo.Text)
        TreeView.SelectedNode = tvNo

        Dim dtInicial As Date = dtInicioImportacao
        Static dtFinal As Date

        Dim tsTempo As TimeSpan

        dtFinal = Now()
        tsTempo = dtFinal.Subtract(dtInicial)

        tvNo = TreeView.Nodes.Add("Número de Registros importados: " & quantidadeRegistrosImportados)
        TreeView.SelectedNode = tvNo

        ' Minutes and seconds are both totals of the same span, so a 90-second import shows
        ' 1.500000 minutes and 90.000000 seconds.
        TreeView.Nodes.Add("Tempo decorrido: " & tsTempo.TotalMinutes.ToString("0.000000") & " minutos e " & _
            tsTempo.TotalSeconds.ToString("0.000000") & " segundos")

        tvNo = TreeView.Nodes.Add("Operação Concluída com Sucesso.")

    End Function

    ''' <summary>
    ''' Generic spreadsheet layout: column 1 date, column 2 document and description, column 3
    ''' amount with comma decimal, column 4 movement type. Only rows with text in column 2 are
    ''' inserted, each carrying the agency plus agency check digit in DS_BANCARIA. No duplicate
    ''' lookup is made, and only .xls passes the provider check.
    ''' </summary>
    Private Sub ImportarExtratoXlsOrXlsx()

        Dim stringConexao As String = VerificarXlsOuXlsx()

        If stringConexao = "0" OrElse stringConexao = "12.0" Then
            Exit Sub
        End If

        Dim intCodigoFilial As Integer = CInt(txt_Filial.Text)
        Dim intContaCorrente As Integer = CInt(txt_Conta_Corrente.Text)

        Call Loading_Inicia()

        st_Status.Text = "Processando"
        Application.DoEvents()

        Dim strConexao As String = String.Format("Provider=Microsoft.Jet.OLEDB.{0};Data Source={1};Extended Properties=Excel 8.0", stringConexao, txt_Caminho_Arquivo.Text)
        Dim objConexao As New OleDbConnection(strConexao)

        Dim rstContaCorrente As New ADODB.Recordset
        rstContaCorrente.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rstContaCorrente.ActiveConnection = CnBanco

        SqlPesq = "SELECT NR_AGENCIA, NR_AGENCIA_DV FROM dbo.TBL_FINANCEIRO_CONTA_CORRENTE WHERE CD_CONTA_CORRENTE = " & txt_Conta_Corrente.Text

        Try

            objConexao.Open()

            rstContaCorrente.Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

            Dim sheet0Name As Object = objConexao.GetSchema("Tables").Rows(0)("TABLE_NAME")
            Dim objComando As New OleDbCommand(String.Format("SELECT * FROM [{0}]", sheet0Name), objConexao)
            Dim oleDA As New OleDbDataAdapter
            oleDA.SelectCommand = objComando
            oleDA.TableMappings.Add("Table", "ExtratoXLS")
            Dim objDs As New DataSet
            oleDA.Fill(objDs)

            ' An empty agency or digit becomes 0, so the joined code is never empty; agency 123
            ' with no digit gives 1230.
            Dim agencia As String = rstContaCorrente.Fields("NR_AGENCIA").Value.ToString
            If String.IsNullOrEmpty(agencia) Then
                agencia = "0"
            End If

            Dim agenciaDigitoVerificador As String = rstContaCorrente.Fields("NR_AGENCIA_DV").Value.ToString
            If String.IsNullOrEmpty(agenciaDigitoVerificador) Then
                agenciaDigitoVerificador = "0"
            End If

            ' Computed once per file and written to DS_BANCARIA through the last quoted
            ' placeholder of every INSERT.
            Dim nrIdentificador As String = String.Concat(agencia, agenciaDigitoVerificador)
            rstContaCorrente.Close()
            Dim countLinha = 0

            ProgressBar.Value = 0
            ProgressBar.Maximum = objDs.Tables(0).Rows.Count

            For Each row As DataRow In objDs.Tables(0).Rows

                ' Rows with an empty column 2, blank rows included, are skipped but still counted
                ' in countLinha.
                If Not String.IsNullOrEmpty(row(2).ToString) Then


                    Dim nrDocumento As String = row(2).ToString
                    Dim historico As String = row(2).ToString

                    Dim valorImportado As Object = Nothing
                    If Not String.IsNullOrEmpty(row(3).ToString) Then

                        valorImportado = row(3).ToString()
                        ' Only the comma changes; dots already present stay, so 1234,56 becomes
                        ' 1234.56.
                        valorImportado = valorImportado.Replace(",", ".")

                    End If

                    Dim tipoMovimentacao As Char = Nothing
                    If Not String.IsNullOrEmpty(row(4).ToString) Then

                        ' Assigning text to a Char keeps its first character, so a cell reading
                        ' Debito stores D; an empty cell leaves Chr(0).
                        tipoMovimentacao = row(4).ToString

                    End If

                    Dim dataLancamento As String = Nothing
                    If Not String.IsNullOrEmpty(row(1).ToString) Then

                        dataLancamento = row(1).ToString()

                    Else

                        ' The statement below writes this without quotes, so the date is stored
                        ' as a database NULL.
                        dataLancamento = "NULL"

                    End If

                    Dim stb As New StringBuilder

                    stb.AppendLine(" INSERT INTO TBL_FINANCEIRO_EXTRATO_BANCARIO")
                    stb.AppendLine("             (CD_EMPRESA, CD_FILIAL, CD_USUARIO, CD_USUARIOAT, DT_CADASTRO, DT_ATUALIZACAO, CD_CONTA_CORRENTE, NR_DOCUMENTO, ")
                    stb.AppendLine("			 NR_IDENTIFICADOR, VL_LANCAMENTO, DT_LANCAMENTO, DS_NATUREZA_OPERACAO, X_IMPORTADO, DS_BANCARIA, X_LANCAMENTO_CONCILIADO)")
                    stb.AppendLine("	   VALUES")
                    stb.AppendLine(String.Format("			({0},{1},{2},{3},GETDATE(), GETDATE(),{4}, '{5}',", Codigo_Empresa, intCodigoFilial, Codigo_Usuario, Codigo_Usuario, intContaCorrente, TextoSql(nrDocumento)))
                    ' Column order here differs from the other spreadsheet readers: DT_LANCAMENTO
                    ' comes third in this VALUES line, with no DS_OBS or NR_SEQUENCIA. The
                    ' placeholders feed NR_IDENTIFICADOR (description), VL_LANCAMENTO,
                    ' DT_LANCAMENTO, DS_NATUREZA_OPERACAO, X_IMPORTADO and DS_BANCARIA in that
                    ' order. The date cell text is sent as written, so the server must be able to
                    ' convert it implicitly.
                    stb.AppendLine(String.Format("            '{0}','{1}',{2},'{3}',{4}, '{5}', 0)", TextoSql(historico), TextoSql(valorImportado), If(dataLancamento = "NULL", "NULL", "'" & TextoSql(dataLancamento) & "'"), TextoSql(tipoMovimentacao), 1, TextoSql(nrIdentificador)))
                    CnBanco.Execute(stb.ToString)

                End If

                ProgressBar.Value = IIf(ProgressBar.Value = ProgressBar.Maximum, ProgressBar.Value = 0, ProgressBar.Value + 1)
                countLinha += 1

            Next

            Call ControlarProgressBar(countLinha)

            st_Status.Text = "Concluído"
            Application.DoEvents()

            Call Loading_Fim()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        Finally
            objConexao.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Fixed-width text reader: a 1 in column 1 marks a detail line, position 42 tells the account
    ''' line (0) from a movement line (1), and a line starting with 9 ends the read. Positions are
    ''' 1-based Mid offsets counted after Trim.
    ''' </summary>
    Private Sub Importar_Arquivo_Extrato_RealSantander()

        Try

            Call Loading_Inicia()

            ' The line total is kept as text and converted wherever it is used. Starting at 1
            ' makes Maximum the line count plus one, matching one increment per ReadLine including
            ' the last one, which returns Nothing; a 3-line file gives Maximum 4.
            Dim intTotalLinhas As String

            intTotalLinhas = 1

            ' se tiver cabeçalho, é somado +1 assumindo que a cada iteração incrementará em +1 até chegar ao final.
            Dim objRead_Cont As New System.IO.StreamReader(txt_Caminho_Arquivo.Text)

            Dim strLinha_Cont As String
            strLinha_Cont = ""

            strLinha_Cont = objRead_Cont.ReadLine

            Do While Not strLinha_Cont Is Nothing
                intTotalLinhas = intTotalLinhas + 1
                strLinha_Cont = objRead_Cont.ReadLine
            Loop

            strLinha_Cont = ""
            objRead_Cont.Close()
            ' fim do comando q conta as linhas

            ProgressBar.Value = 0
            ' INICIA O PROGRESS BAR PASSANDO O VALOR MÁXIMO
            ProgressBar.Maximum = intTotalLinhas

            Dim rst_Ext As New ADODB.Recordset
            Dim rstContaCorrente As New ADODB.Recordset

            Dim objRead As New System.IO.StreamReader(txt_Caminho_Arquivo.Text)

            Dim strLinha As String
            strLinha = ""
            Dim strDtPagamento As String = ""
            Dim DtAtualiza As String = Busca_DataHora_Servidor(4)
            Dim strConta As String = ""
            Dim strAgencia As String = ""
            Dim qt_Imp As String = "0"

            'declaração de variaveis
            Dim dtInicial As Date = Now
            Static dtFinal As Date

            Dim tsTempo As TimeSpan
            Dim tvNo As TreeNode

            rst_Ext.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            rst_Ext.ActiveConnection = CnBanco

            rstContaCorrente.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            rstContaCorrente.ActiveConnection = CnBanco



            ' The first line is read and counted before the loop; the loop reads each next line at
            ' its end.
            strLinha = Trim(objRead.ReadLine)
            ProgressBar.Value = ProgressBar.Value + 1


            tvNo = New TreeNode
            tvNo = TreeView.Nodes.Add("Informações Arquivo: " & txt_Caminho_Arquivo.Text)
            TreeView.SelectedNode = tvNo

            Do While Not strLinha Is Nothing

                'le linha do arquivo CNAB
                Dim strSw As String = ""
                strSw = Mid(strLinha, 1, 1)

                If strSw = "1" Then
                    ' On each account line the stored agency and account are fetched again. If the
                    ' lookup finds no row, strAgencia and strConta keep their earlier values,
                    ' empty at first, and with the check on CDbl of empty text fails into the
                    ' Catch.
                    If Mid(strLinha, 42, 1) = "0" Then

                        If rstContaCorrente.State = 1 Then rstContaCorrente.Close()

                        SqlPesq = "SELECT NR_AGENCIA, NR_AGENCIA_DV, NR_CONTACORRENTE, NR_CONTACORRENTE_DV " & _
                        "FROM dbo.TBL_FINANCEIRO_CONTA_CORRENTE " & _
                        "WHERE CD_CONTA_CORRENTE = " & txt_Conta_Corrente.Text

                        rstContaCorrente.Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                        ' fim do comando sql

                        SqlPesq = ""

                        If rstContaCorrente.RecordCount > 0 Then

                            ' A non-numeric stored value becomes 0, so the comparison below
                            ' rejects any real agency or account in the file.
                            If IsNumeric(rstContaCorrente.Fields("NR_AGENCIA").Value) Then
                                strAgencia = rstContaCorrente.Fields("NR_AGENCIA").Value
                            Else
                                strAgencia = "0"
                            End If

                            If IsNumeric(rstContaCorrente.Fields("NR_CONTACORRENTE").Value) Then
                                strConta = rstContaCorrente.Fields("NR_CONTACORRENTE").Value
                            Else
                                strConta = "0"
                            End If

                        End If

                        ' Index 1 turns the account check on. CDbl on both sides ignores leading
                        ' zeros, so 0123 in the file matches 123 stored. On a mismatch the reader,
                        ' the account recordset and the loading indicator are closed before
                        ' leaving; rows already added from earlier lines stay.
                        If cmb_Verificar_ContaCorrente.SelectedIndex = 1 Then

                            ' Agency is file positions 18 to 21, account 22 to 28.
                            If CDbl(Mid(strLinha, 18, 4)) <> CDbl(strAgencia) Then
                                MsgBox("Importação não pode ser concluída! A Agência informada na Conta Corrente não condiz com a Conta Corrente do Arquivo!" & vbCrLf & _
                                "Verifique o cadastro da conta corrente no Menu FINANCEIRO - CADASTROS - CONTA CORRENTE", MsgBoxStyle.Information, My.Application.Info.Title)
                                Call Loading_Fim()
                                objRead.Close()
                                rstContaCorrente.Close()
                                Exit Sub
                            End If

                            If CDbl(Mid(strLinha, 22, 7)) <> CDbl(strConta) Then
                                MsgBox("Importação não pode ser concluída! o Número da Conta informada na Conta Corrente não condiz com o Número da Conta do Arquivo!" & vbCrLf & _
                                "Verifique o cadastro da conta corrente no Menu FINANCEIRO - CADASTROS - CONTA CORRENTE", MsgBoxStyle.Information, My.Application.Info.Title)
                                Call Loading_Fim()
                                objRead.Close()
                                rstContaCorrente.Close()
                                Exit Sub
                            End If

                        End If

                    End If


                    ' Movement line. The recordset is closed and reopened for each line because
                    ' each line brings its own query.
                    If Mid(strLinha, 42, 1) = "1" Then

                        If rst_Ext.State = 1 Then rst_Ext.Close()

                        ' With index 0, an existing row with the same document (positions 75 to
                        ' 83), account and amount text suppresses the insert. The other branch
                        ' asks for CD_EXTRATO_BANCARIO = 0 only to get an updatable recordset with
                        ' the table's columns, normally empty, so every line is inserted.
                        If cmb_Importar_Reg_Duplicados.SelectedIndex = 0 Then

                            ' caso esteja escolhido para não importar, faz o comando abaixo
                            SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO " & _
                            "WHERE (NR_DOCUMENTO ='" & TextoSql(Trim(Mid(strLinha, 75, 9))) & "') AND (CD_CONTA_CORRENTE = " & txt_Conta_Corrente.Text & ") AND (VL_LANCAMENTO = '" & TextoSql(Trim(Mid(strLinha, 87, 16)) & "." & Trim(Mid(strLinha, 103, 2))) & "')"

                            ' fim do comando sql

                        Else
                            ' caso esteja para importar, faz o comando abaixo
                            SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO " & _
                            "WHERE CD_EXTRATO_BANCARIO = 0"

                        End If

                        rst_Ext.Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                        SqlPesq = ""

                        ' Zero rows means no duplicate was found, or duplicates are allowed;
                        ' AddNew then writes into this same recordset and Update sends the row.
                        If rst_Ext.RecordCount <= 0 Then

                            'prepara e funde as instruções SQL para poder aparecer no form principal, para mensagem de status da operação
                            st_Status.Text = "Aguarde... Gravando Movimento - " & Trim(Mid(strLinha, 75, 9))
                            Application.DoEvents()

                            rst_Ext.AddNew()

                            rst_Ext.Fields("CD_CONTA_CORRENTE").Value = txt_Conta_Corrente.Text

                            ' Six digits at positions 81 to 86, read as ddmmyy and stored as
                            ' dd/mm/yy text, leaving the two-digit year to the database.
                            strDtPagamento = Trim(Mid(strLinha, 81, 6))

                            rst_Ext.Fields("DT_LANCAMENTO").Value = Mid(strDtPagamento, 1, 2) & "/" & Mid(strDtPagamento, 3, 2) & "/" & Mid(strDtPagamento, 5, 2)
                            rst_Ext.Fields("NR_SEQUENCIA").Value = Trim(Mid(strLinha, 195, 6))
                            rst_Ext.Fields("NR_DOCUMENTO").Value = Trim(Mid(strLinha, 75, 9))
                            ' Identifier joins positions 43 to 45 and 46 to 48 with a dash; the
                            ' sequence comes from 195 to 200.
                            rst_Ext.Fields("NR_IDENTIFICADOR").Value = Trim(Mid(strLinha, 43, 3)) & "-" & Trim(Mid(strLinha, 46, 3))

                            ' Only D at position 105 makes a debit; anything else, blank included,
                            ' is recorded as credit.
                            If Trim(Mid(strLinha, 105, 1)) = "D" Then
                                rst_Ext.Fields("DS_NATUREZA_OPERACAO").Value = "D"
                            Else
                                rst_Ext.Fields("DS_NATUREZA_OPERACAO").Value = "C"
                            End If

                            ' Integer part at 87 to 102 and cents at 103 to 104 are joined with a
                            ' dot, so 0000000000001234 and 56 give 0000000000001234.56. The
                            ' duplicate query builds the same text, so both stay in step.
                            ' DS_BANCARIA is positions 50 to 74.
                            rst_Ext.Fields("VL_LANCAMENTO").Value = Trim(Mid(strLinha, 87, 16)) & "." & Trim(Mid(strLinha, 103, 2))
                            rst_Ext.Fields("DS_BANCARIA").Value = Trim(Mid(strLinha, 50, 25))
                            rst_Ext.Fields("X_LANCAMENTO_CONCILIADO").Value = 0
                            rst_Ext.Fields("X_IMPORTADO").Value = 1

                            ' Company and branch come from the text boxes here, while the
                            ' spreadsheet readers use Codigo_Empresa for the company.
                            rst_Ext.Fields("CD_EMPRESA").Value = txt_Empresa.Text
                            rst_Ext.Fields("CD_FILIAL").Value = txt_Filial.Text
                            rst_Ext.Fields("DT_ATUALIZACAO").Value = DtAtualiza
                            rst_Ext.Fields("CD_USUARIO").Value = Codigo_Usuario
                            rst_Ext.Fields("CD_USUARIOAT").Value = Codigo_Usuario

                            If cmb_Importar_Reg_Duplicados.SelectedIndex = 0 Then
                                rst_Ext.Fields("DS_OBS").Value = "Importação efetuada extrato bancário com opção de não importar registros duplicados do arquivo selecionado."
                            Else
                                rst_Ext.Fields("DS_OBS").Value = "Importação efetuada extrato bancário com opção de importar registros duplicados do arquivo selecionado."
                            End If

                            rst_Ext.Update()

                            ' qt_Imp is text; CDbl and the assignment convert it on each
                            ' increment.
                            qt_Imp = CDbl(qt_Imp) + 1
                        End If

                    End If

                ElseIf strSw = "9" Then
                    Exit Do
                End If

                strLinha = objRead.ReadLine
                ' VB's Trim turns Nothing into an empty string, which would keep the loop running,
                ' so the Nothing returned at end of file is left untouched.
                If strLinha IsNot Nothing Then strLinha = Trim(strLinha)
                ProgressBar.Value = ProgressBar.Value + 1

            Loop

            ' Fills the bar, since leaving early on a trailer line stops it short.
            ProgressBar.Value = intTotalLinhas

            objRead.Close()

            dtFinal = Now()
            tsTempo = dtFinal.Subtract(dtInicial)

            ' These nodes mirror ControlarProgressBar but time from the local start taken when
            ' this reader began.
            tvNo = TreeView.Nodes.Add("Número de Registros importados: " & qt_Imp)
            TreeView.SelectedNode = tvNo

            TreeView.Nodes.Add("Tempo decorrido: " & tsTempo.TotalMinutes.ToString("0.000000") & " minutos e " & _
            tsTempo.TotalSeconds.ToString("0.000000") & " segundos")

            tvNo = TreeView.Nodes.Add("Operação Concluída com Sucesso.")

            'finaliza operação e emite mensagem
            Call Loading_Fim()

            st_Status.Text = "Pronto."
            Application.DoEvents()

            ' Shown whenever the loop ends normally, even if every line was a duplicate and qt_Imp
            ' is 0.
            MsgBox("Arquivo de Extrato importado com sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)

        Catch Exc As Exception
            ' The loading indicator started at the top is also closed on failure.
            Call Loading_Fim()
            Call Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the previous text reader, but the record type is at position 8: 1 lines carry
    ''' agency (53 to 57) and account (59 to 71), 3 lines are movements, and 9 ends the read. The
    ''' account lookup and check run on every type-1 line.
    ''' </summary>
    Private Sub Importar_Arquivo_Extrato_HSBC()

        Try

            Call Loading_Inicia()

            Dim intTotalLinhas As String

            intTotalLinhas = 1

            ' se tiver cabeçalho, é somado +1 assumindo que a cada iteração incrementará em +1 até chegar ao final.

            Dim objRead_Cont As New System.IO.StreamReader(txt_Caminho_Arquivo.Text)

            Dim strLinha_Cont As String

            strLinha_Cont = ""
            strLinha_Cont = objRead_Cont.ReadLine

            Do While Not strLinha_Cont Is Nothing
                intTotalLinhas = intTotalLinhas + 1
                strLinha_Cont = objRead_Cont.ReadLine
            Loop

            strLinha_Cont = ""
            objRead_Cont.Close()
            ' fim do comando q conta as linhas


            ProgressBar.Value = 0

            ProgressBar.Maximum = intTotalLinhas

            Dim rst_Ext As New ADODB.Recordset
            Dim rstContaCorrente As New ADODB.Recordset

            Dim objRead As New System.IO.StreamReader(txt_Caminho_Arquivo.Text)

            Dim strLinha As String = ""
            Dim strDtPagamento As String = ""
            Dim DtAtualiza As String = Busca_DataHora_Servidor(4)
            Dim strConta As String = ""
            Dim strAgencia As String = ""
            Dim qt_Imp As String = "0"

            'declaração de variaveis
            Dim dtInicial As Date = Now
            Static dtFinal As Date
            Dim tsTempo As TimeSpan
            Dim tvNo As TreeNode

            rst_Ext.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            rst_Ext.ActiveConnection = CnBanco

            rstContaCorrente.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            rstContaCorrente.ActiveConnection = CnBanco

            tvNo = New TreeNode
            tvNo = TreeView.Nodes.Add("Informações Arquivo: " & txt_Caminho_Arquivo.Text)
            TreeView.SelectedNode = tvNo

            strLinha = Trim(objRead.ReadLine)
            ProgressBar.Value = ProgressBar.Value + 1
            Do While Not strLinha Is Nothing

                'le linha do arquivo CNAB
                Dim strSw As String = ""
                ' Lines whose position 8 is not 1, 3 or 9 are read and counted but otherwise
                ' ignored.
                strSw = Mid(strLinha, 8, 1)

                If strSw = "1" Then

                    If rstContaCorrente.State = 1 Then rstContaCorrente.Close()


                    'prepara e funde a instrução SQL
                    ' começa o comando SQL
                    SqlPesq = "SELECT NR_AGENCIA, NR_AGENCIA_DV, NR_CONTACORRENTE, NR_CONTACORRENTE_DV " & _
                    "FROM dbo.TBL_FINANCEIRO_CONTA_CORRENTE " & _
                    "WHERE CD_CONTA_CORRENTE = " & txt_Conta_Corrente.Text

                    rstContaCorrente.Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                    ' fim do comando sql

                    SqlPesq = ""


                    If rstContaCorrente.RecordCount > 0 Then

                        If IsNumeric(rstContaCorrente.Fields("NR_AGENCIA").Value) Then
                            strAgencia = rstContaCorrente.Fields("NR_AGENCIA").Value
                        Else
                            strAgencia = "0"
                        End If

                        If IsNumeric(rstContaCorrente.Fields("NR_CONTACORRENTE").Value) Then
                            strConta = rstContaCorrente.Fields("NR_CONTACORRENTE").Value
                        Else
                            strConta = "0"
                        End If

                    End If

                    If cmb_Verificar_ContaCorrente.SelectedIndex = 1 Then

                        ' Numeric comparison, as in the other text readers; the mismatch message
                        ' also shows the agency text found in the file.
                        If CDbl(Mid(strLinha, 53, 5)) <> CDbl(strAgencia) Then
                            MsgBox("Importação não pode ser concluída! A Agência informada na Conta Corrente não condiz com a Conta Corrente do Arquivo!" & vbCrLf & _
                            "Verifique o cadastro da conta corrente no Menu FINANCEIRO - CADASTROS - CONTA CORRENTE!" & vbCrLf & _
                            "Agência Informada no Arquivo: " & Mid(strLinha, 53, 5), MsgBoxStyle.Information, My.Application.Info.Title)
                            Call Loading_Fim()

                            objRead.Close()
                            rstContaCorrente.Close()
                            Exit Sub
                        End If

                        If CDbl(Mid(strLinha, 59, 13)) <> CDbl(strConta) Then
                            MsgBox("Importação não pode ser concluída! o Número da Conta informada na Conta Corrente não condiz com o Número da Conta do Arquivo!" & vbCrLf & _
                            "Verifique o cadastro da conta corrente no Menu FINANCEIRO - CADASTROS - CONTA CORRENTE", MsgBoxStyle.Information, My.Application.Info.Title)
                            Call Loading_Fim()
                            objRead.Close()
                            rstContaCorrente.Close()
                            Exit Sub
                        End If

                    End If


                ElseIf strSw = "3" Then

                    If rst_Ext.State = 1 Then rst_Ext.Close()


                    ' Document is positions 202 to 240, amount 151 to 166 plus cents at 167 to
                    ' 168. Here the amount parts are not trimmed, in the query or in the stored
                    ' value, so both keep the same spacing.
                    If cmb_Importar_Reg_Duplicados.SelectedIndex = 0 Then

                        ' caso esteja escolhido para não importar, faz o comando abaixo
                        SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO " & _
                        "WHERE (NR_DOCUMENTO ='" & TextoSql(Trim(Mid(strLinha, 202, 39))) & "') AND (CD_CONTA_CORRENTE = " & txt_Conta_Corrente.Text & ") AND (VL_LANCAMENTO= '" & TextoSql(Mid(strLinha, 151, 16) & "." & Mid(strLinha, 167, 2)) & "')"
                        ' fim do comando sql

                    Else

                        ' caso esteja para importar, faz o comando abaixo
                        SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO " & _
                        "WHERE CD_EXTRATO_BANCARIO = 0"
                        ' fim do comando sql

                    End If

                    rst_Ext.Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    SqlPesq = ""

                    If rst_Ext.RecordCount <= 0 Then

                        'prepara e funde as instruções SQL para poder aparecer no form principal, para mensagem de status da operação

                        st_Status.Text = "Aguarde... Gravando Movimento - " & Trim(Mid(strLinha, 202, 39))
                        Application.DoEvents()

                        rst_Ext.AddNew()


                        rst_Ext.Fields("CD_CONTA_CORRENTE").Value = txt_Conta_Corrente.Text

                        ' Eight digits at 143 to 150, read as ddmmyyyy and stored as dd/mm/yyyy.
                        strDtPagamento = Trim(Mid(strLinha, 143, 8))

                        rst_Ext.Fields("DT_LANCAMENTO").Value = Mid(strDtPagamento, 1, 2) & "/" & Mid(strDtPagamento, 3, 2) & "/" & Mid(strDtPagamento, 5, 4)
                        ' Sequence is positions 170 to 172; identifier joins 173 to 176 and 177 to
                        ' 180 with a dash; DS_BANCARIA below is 181 to 201.
                        rst_Ext.Fields("NR_SEQUENCIA").Value = Trim(Mid(strLinha, 170, 3))
                        rst_Ext.Fields("NR_DOCUMENTO").Value = Trim(Mid(strLinha, 202, 39))
                        rst_Ext.Fields("NR_IDENTIFICADOR").Value = Trim(Mid(strLinha, 173, 4)) & "-" & Trim(Mid(strLinha, 177, 4))

                        ' Nature is position 169; anything but D is recorded as credit.
                        If Trim(Mid(strLinha, 169, 1)) = "D" Then
                            rst_Ext.Fields("DS_NATUREZA_OPERACAO").Value = "D"
                        Else
                            rst_Ext.Fields("DS_NATUREZA_OPERACAO").Value = "C"
                        End If

                        rst_Ext.Fields("VL_LANCAMENTO").Value = Mid(strLinha, 151, 16) & "." & Mid(strLinha, 167, 2)
                        rst_Ext.Fields("DS_BANCARIA").Value = Trim(Mid(strLinha, 181, 21))
                        rst_Ext.Fields("X_LANCAMENTO_CONCILIADO").Value = 0
                        rst_Ext.Fields("X_IMPORTADO").Value = 1

                        rst_Ext.Fields("CD_EMPRESA").Value = txt_Empresa.Text
                        rst_Ext.Fields("CD_FILIAL").Value = txt_Filial.Text
                        rst_Ext.Fields("DT_ATUALIZACAO").Value = DtAtualiza
                        rst_Ext.Fields("CD_USUARIO").Value = Codigo_Usuario
                        rst_Ext.Fields("CD_USUARIOAT").Value = Codigo_Usuario

                        If cmb_Importar_Reg_Duplicados.SelectedIndex = 0 Then
                            ' caso esteja selecionado para não importar duplicados, faz abaixo
                            rst_Ext.Fields("DS_OBS").Value = "Importação efetuada extrato bancário com opção de não importar registros duplicados do arquivo selecionado."
                        Else
                            '   caso não esteja selecionado para não importar duplicados faz abaixo
                            rst_Ext.Fields("DS_OBS").Value = "Importação efetuada extrato bancário com opção de importar registros duplicados do arquivo selecionado."
                        End If

                        rst_Ext.Update()

                        qt_Imp = CDbl(qt_Imp) + 1
                    End If

                ElseIf strSw = "9" Then
                    Exit Do
                End If

                strLinha = objRead.ReadLine
                If strLinha IsNot Nothing Then strLinha = Trim(strLinha)
                ProgressBar.Value = ProgressBar.Value + 1
            Loop

            ProgressBar.Value = intTotalLinhas
            objRead.Close()

            dtFinal = Now()
            tsTempo = dtFinal.Subtract(dtInicial)

            tvNo = TreeView.Nodes.Add("Número de Registros importados: " & qt_Imp)
            TreeView.SelectedNode = tvNo

            TreeView.Nodes.Add("Tempo decorrido: " & tsTempo.TotalMinutes.ToString("0.000000") & " minutos e " & _
            tsTempo.TotalSeconds.ToString("0.000000") & " segundos")

            tvNo = TreeView.Nodes.Add("Operação Concluída com Sucesso.")


            Call Loading_Fim()

            st_Status.Text = "Pronto."
            Application.DoEvents()

            MsgBox("Arquivo de Extrato importado com sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)


        Catch Exc As Exception
            Call Loading_Fim()
            Call Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Reads an OFX statement line by line. A BANKID containing 748 switches how document numbers
    ''' are extracted, ACCTID is checked against the stored account, and inside BANKTRANLIST each
    ''' STMTTRN block fills the six-slot Grupo array, which is written as one row when
    ''' &lt;/STMTTRN&gt; is reached. Tags are found by comparing the start of each trimmed line with
    ''' the exact tag text, so each tag must start its own line.
    ''' </summary>
    Private Sub Importar_Arquivo_Extrato_OFX()

        ' The encoding is detected and the reader opened before the Try, so failures here are
        ' caught by Importar_Arquivo_Extrato_Bancario's handler instead.
        Dim codificacao As System.Text.Encoding = DetectarEncodingOFX(txt_Caminho_Arquivo.Text)
        Dim objRead As New System.IO.StreamReader(txt_Caminho_Arquivo.Text, codificacao)

        Try

            Call Loading_Inicia()


            Dim intTotalLinhas As String

            intTotalLinhas = 1

            ' se tiver cabeçalho, é somado +1 assumindo que a cada iteração incrementará em +1 até chegar ao final.
            Dim objRead_Cont As New System.IO.StreamReader(txt_Caminho_Arquivo.Text, codificacao)

            Dim strLinha_Cont As String
            strLinha_Cont = ""

            strLinha_Cont = objRead_Cont.ReadLine

            Do While Not strLinha_Cont Is Nothing
                intTotalLinhas = intTotalLinhas + 1
                strLinha_Cont = objRead_Cont.ReadLine
            Loop

            strLinha_Cont = ""
            objRead_Cont.Close()
            ' fim do comando q conta as linhas


            ProgressBar.Value = 0
            ProgressBar.Maximum = intTotalLinhas

            Dim rst_Ext As New ADODB.Recordset

            Dim strLinha As String = ""
            Dim strLinhaAux As String = ""
            Dim strSw As String = ""
            Dim strTotalCredito As String = ""

            Dim DtPagamento As String = ""
            Dim DtFimPeriodo As String = ""
            ' The update time here is the local clock, not Busca_DataHora_Servidor as in the text
            ' readers.
            Dim DtAtualiza As String = Now
            ' Grupo slots: 0 TRNTYPE, 1 DTPOSTED as dd/mm/yyyy, 2 TRNAMT with comma decimal, 3
            ' FITID, 4 document number, 5 MEMO.
            Dim Grupo(5) As String
            Dim qt_Imp As String = "0"

            'declaração de variaveis
            Dim dtInicial As Date = Now
            Static dtFinal As Date
            Dim tsTempo As TimeSpan
            Dim tvNo As TreeNode

            Dim strValor As String = ""
            Dim strConsiderarDoArquivoItau As Boolean = False
            Dim rstContaCorrente As New ADODB.Recordset
            Dim strNumeroConta As String = ""

            rstContaCorrente.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            rstContaCorrente.ActiveConnection = CnBanco


            SqlPesq = "SELECT NR_AGENCIA, NR_AGENCIA_DV, NR_CONTACORRENTE, NR_CONTACORRENTE_DV " & _
            "FROM dbo.TBL_FINANCEIRO_CONTA_CORRENTE " & _
            "WHERE CD_CONTA_CORRENTE = " & txt_Conta_Corrente.Text

            If rstContaCorrente.State = 1 Then rstContaCorrente.Close()
            rstContaCorrente.Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

            ' fim do comando sql

            SqlPesq = ""

            ' Only the account number is checked for OFX; a non-numeric stored number becomes 0,
            ' and with no row strNumeroConta stays empty.
            If rstContaCorrente.RecordCount > 0 Then

                If IsNumeric(rstContaCorrente.Fields("NR_CONTACORRENTE").Value) Then
                    strNumeroConta = rstContaCorrente.Fields("NR_CONTACORRENTE").Value
                Else
                    strNumeroConta = "0"
                End If


            End If

            tvNo = New TreeNode
            tvNo = TreeView.Nodes.Add("Informações Arquivo: " & txt_Caminho_Arquivo.Text)
            TreeView.SelectedNode = tvNo

            rst_Ext.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            rst_Ext.ActiveConnection = CnBanco


            ' gravação arquivo OFX
            strLinha = objRead.ReadLine()

            strLinha = Replace(UtilitarioTexto.RemoverAcentos(strLinha), vbTab, "")

            strLinha = Trim(strLinha)
            ProgressBar.Value = ProgressBar.Value + 1


            ' The line read before this loop is never compared with <OFX>: the loop reads the next
            ' line before testing, so <OFX> is recognised only from the second line on.
            Do While Not strLinha Is Nothing


                strLinha = Trim(UtilitarioTexto.RemoverAcentos(objRead.ReadLine))
                ProgressBar.Value = ProgressBar.Value + 1

                If strLinha = "<OFX>" Then

                    ' strLinhaAux starts as empty text, so this inner loop runs until the </OFX>
                    ' line sets it to Nothing.
                    Do While Not strLinhaAux Is Nothing
                        strLinhaAux = Trim(Replace(objRead.ReadLine(), vbTab, ""))

                        strSw = Mid(Trim(strLinhaAux), 1, 8)

                        ' <BANKID> is 8 characters, so Mid from 9 is the value with any closing
                        ' tag still attached; Contains tolerates that.
                        If strSw = "<BANKID>" Then
                            Dim codigoBanco As String = Mid(Trim(strLinhaAux), 9)
                            ' A bank id containing 748 selects the CHECKNUM/REFNUM digit
                            ' extraction further down; any other id keeps the plain CHECKNUM path.
                            If codigoBanco.Contains("748") Then
                                strConsiderarDoArquivoItau = True
                            End If

                        End If

                        If strSw = "<ACCTID>" Then

                            ' The ACCTID value is split on dashes, and the part before the first
                            ' dash, with any closing tag removed, is compared with the stored
                            ' number as text, so 012345-6 does not match 12345. The text readers
                            ' compare numerically instead.
                            Dim partesConta() As String = Split(Mid(Trim(strLinhaAux), 9), "-")

                            If cmb_Verificar_ContaCorrente.SelectedIndex = 1 AndAlso Not (strNumeroConta = Replace(partesConta(0), "</ACCTID>", "")) Then

                                MsgBox("Importação não pode ser Concluída! O número da Conta Corrente informada não condiz com o número da Conta Corrente do Arquivo!" & _
                                    vbCrLf & "Verifique o Cadastro da Conta Corrente no Menu FINANCEIRO - CADASTROS - CONTA CORRENTE", MsgBoxStyle.Information, My.Application.Info.Title)
                                Call Loading_Fim()
                                objRead.Close()
                                Exit Sub
                            End If


                        End If

                        ' <BANKTRANLIST> is 14 characters, hence the 14-character prefix.
                        strSw = Mid(Trim(strLinhaAux), 1, 14)
                        If strSw = Chr(60) & "BANKTRANLIST" & Chr(62) Then

                            Do While Not strSw = Chr(60) & "/BANKTRANLIST" & Chr(62)


                                ' At the top of each pass strSw still holds the previous line's
                                ' 15-character prefix, so a line carrying </STMTTRN> and the next
                                ' <STMTTRN together resets Grupo here.
                                If strSw = Chr(60) & "/STMTTRN" & Chr(62) & Chr(60) & "STMT" Then
                                    ReDim Grupo(5)
                                End If
                                strLinhaAux = Trim(Replace(objRead.ReadLine(), vbTab, ""))
                                ProgressBar.Value = ProgressBar.Value + 1
                                strSw = Mid(Trim(strLinhaAux), 1, 9)

                                ' <DTSTART> is 9 characters; the value is reordered from yyyymmdd
                                ' to dd/mm/yyyy, and <DTEND> below gets the same treatment.
                                If strSw = Chr(60) & "DTSTART" & Chr(62) Then

                                    DtPagamento = Mid(Trim(strLinhaAux), 10)
                                    DtPagamento = Mid(Trim(DtPagamento), 7, 2) & "/" & Mid(Trim(DtPagamento), 5, 2) & "/" & Mid(Trim(DtPagamento), 1, 4)
                                End If

                                strSw = Mid(Trim(strLinhaAux), 1, 7)

                                If strSw = Chr(60) & "DTEND" & Chr(62) Then

                                    DtFimPeriodo = Mid(Trim(strLinhaAux), 8)
                                    DtFimPeriodo = Mid(Trim(DtFimPeriodo), 7, 2) & "/" & Mid(Trim(DtFimPeriodo), 5, 2) & "/" & Mid(Trim(DtFimPeriodo), 1, 4)
                                End If

                                strSw = Mid(Trim(strLinhaAux), 1, 9)

                                ' A new transaction resets all six slots, so a field missing from
                                ' this block stays Nothing instead of keeping the previous
                                ' transaction's value.
                                If strSw = Chr(60) & "STMTTRN" & Chr(62) Then

                                    ReDim Grupo(5)
                                End If

                                strSw = Mid(Trim(strLinhaAux), 1, 9)
                                If strSw = Chr(60) & "TRNTYPE" & Chr(62) Then
                                    Grupo(0) = Mid(Replace(Trim(strLinhaAux), Chr(60) & "/TRNTYPE" & Chr(62), ""), 10)
                                End If

                                strSw = Mid(Trim(strLinhaAux), 1, 10)
                                If strSw = Chr(60) & "DTPOSTED" & Chr(62) Then
                                    strTotalCredito = Mid(Trim(strLinhaAux), 11)
                                    strTotalCredito = Mid(Trim(strTotalCredito), 7, 2) & "/" & Mid(Trim(strTotalCredito), 5, 2) & "/" & Mid(Trim(strTotalCredito), 1, 4)
                                    Grupo(1) = strTotalCredito
                                End If

                                strSw = Mid(Trim(strLinhaAux), 1, 8)
                                If strSw = Chr(60) & "TRNAMT" & Chr(62) Then

                                    ' TRNAMT keeps its sign; the dot becomes a comma for the
                                    ' culture-dependent CDbl at the end of the transaction.
                                    Grupo(2) = Mid(Replace(Trim(strLinhaAux), Chr(60) & "/TRNAMT" & Chr(62), ""), 9)
                                    Grupo(2) = Replace(Grupo(2), ".", ",")
                                End If

                                strSw = Mid(Trim(strLinhaAux), 1, 7)

                                If strSw = Chr(60) & "FITID" & Chr(62) Then

                                    Grupo(3) = Mid(Replace(Trim(UtilitarioTexto.RemoverAcentos(strLinhaAux)), Chr(60) & "/FITID" & Chr(62), ""), 8)
                                End If


                                strSw = Mid(Trim(strLinhaAux), 1, 10)
                                ' In the BANKID-flagged case, CHECKNUM or REFNUM (the later one
                                ' wins) is cut to 10 characters, reduced to digits and stripped of
                                ' leading zeros, with 0 when nothing is left: 000012AB34 gives
                                ' 1234.
                                If strConsiderarDoArquivoItau Then

                                    If strSw.Contains("<CHECKNUM>") OrElse strSw.Contains("<REFNUM>") Then

                                        ' After ReDim Grupo(0) at the end of a transaction the
                                        ' array has one slot, so this guard skips slot 4 until the
                                        ' next <STMTTRN> restores six.
                                        If Grupo.Length >= 5 Then

                                            Dim nrDocumentoItau As String = strLinhaAux.Replace("<CHECKNUM>", "").Replace("</CHECKNUM>", "").Replace("<REFNUM>", "").Replace("</REFNUM>", "").Replace(" ", "")

                                            If nrDocumentoItau.Length > 10 Then

                                                nrDocumentoItau = nrDocumentoItau.Substring(0, 10)

                                            End If

                                            Dim regexNaoDigitos As New Regex("[^\d]")
                                            nrDocumentoItau = regexNaoDigitos.Replace(nrDocumentoItau, "")

                                            nrDocumentoItau = nrDocumentoItau.TrimStart("0")

                                            If String.IsNullOrEmpty(nrDocumentoItau) Then

                                                nrDocumentoItau = "0"

                                            End If

                                            If nrDocumentoItau.Length > 20 Then

                                                nrDocumentoItau = nrDocumentoItau.Substring(0, 20)

                                            End If

                                            Grupo(4) = nrDocumentoItau

                                        End If

                                    End If
                                Else

                                    If Not strConsiderarDoArquivoItau Then

                                        ' Otherwise only CHECKNUM is used: tags removed, trimmed
                                        ' and stripped of leading zeros, so 000123 gives 123.
                                        If strSw.Contains("<CHECKNUM>") AndAlso Grupo.Length >= 5 Then

                                            Dim checknum = strLinhaAux.Replace("<CHECKNUM>", "").Replace("</CHECKNUM>", "").Replace("\t", "")

                                            Grupo(4) = checknum.Trim.TrimStart("0")

                                        End If

                                    End If

                                End If

                                strSw = Mid(Trim(strLinhaAux), 1, 6)

                                If strSw = Chr(60) & "MEMO" & Chr(62) Then
                                    Grupo(5) = Mid(Replace(Trim(strLinhaAux), Chr(60) & "/MEMO" & Chr(62), ""), 7)
                                End If

                                strSw = Mid(Trim(strLinhaAux), 1, 10)

                                ' End of a transaction: the row is built from the slots collected
                                ' since <STMTTRN>.
                                If strSw = Chr(60) & "/STMTTRN" & Chr(62) Then

                                    If rst_Ext.State = 1 Then rst_Ext.Close()

                                    strValor = String.Empty

                                    ' CDbl follows the current culture, so the comma form parses
                                    ' as a decimal where comma is the decimal separator. The
                                    ' absolute value is kept because the sign goes into
                                    ' DS_NATUREZA_OPERACAO: -150,25 gives 150,25, sent to SQL as
                                    ' 150.25.
                                    strValor = CDbl(Replace(Grupo(2), ".", ","))

                                    If strValor < 0 Then
                                        strValor = strValor * -1
                                    End If

                                    ' For OFX the duplicate key is document, account, posting date
                                    ' (CONVERT style 103 reads dd/mm/yyyy) and the absolute amount
                                    ' compared as a number rather than as quoted text.
                                    If cmb_Importar_Reg_Duplicados.SelectedIndex = 0 Then

                                        ' caso esteja escolhido para não importar, faz o comando abaixo

                                        SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO " & _
                                        "WHERE (NR_DOCUMENTO = '" & TextoSql(Grupo(4)) & "') AND (CD_CONTA_CORRENTE= " & txt_Conta_Corrente.Text & ") AND (DT_LANCAMENTO = CONVERT(DATETIME, '" & TextoSql(Grupo(1)) & "',103)) AND (VL_LANCAMENTO=" & Replace(strValor, ",", ".") & ")"

                                        ' fim do comando sql

                                    Else

                                        ' caso esteja para importar, faz o comando abaixo
                                        SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO " & _
                                        "WHERE CD_EXTRATO_BANCARIO = 0"

                                        ' fim do comando sql

                                    End If

                                    rst_Ext.Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                                    SqlPesq = ""

                                    If rst_Ext.RecordCount <= 0 Then

                                        'prepara e funde as instruções SQL para poder aparecer no form principal, para mensagem de status da operação

                                        st_Status.Text = "Aguarde... Gravando Movimento - " & Grupo(4)
                                        Application.DoEvents()

                                        rst_Ext.AddNew()

                                        rst_Ext.Fields("CD_CONTA_CORRENTE").Value = txt_Conta_Corrente.Text
                                        rst_Ext.Fields("DT_LANCAMENTO").Value = Grupo(1)
                                        rst_Ext.Fields("NR_SEQUENCIA").Value = Grupo(4)
                                        rst_Ext.Fields("NR_DOCUMENTO").Value = Grupo(4)
                                        rst_Ext.Fields("NR_IDENTIFICADOR").Value = Grupo(3)

                                        ' Debit if TRNTYPE is DEBIT or the amount is negative, so
                                        ' a negative amount with another type is still D.
                                        If Grupo(0) = "DEBIT" Or CDbl(Grupo(2)) < 0 Then
                                            rst_Ext.Fields("DS_NATUREZA_OPERACAO").Value = "D"
                                        Else
                                            rst_Ext.Fields("DS_NATUREZA_OPERACAO").Value = "C"
                                        End If

                                        strValor = String.Empty

                                        strValor = CDbl(Replace(Grupo(2), ".", ","))

                                        If strValor < 0 Then
                                            strValor = strValor * -1
                                        End If
                                        rst_Ext.Fields("VL_LANCAMENTO").Value = Replace(strValor, ",", ".")
                                        ' Memo is cut to 50 characters for DS_BANCARIA;
                                        ' NR_SEQUENCIA and NR_DOCUMENTO both took the extracted
                                        ' document number, and NR_IDENTIFICADOR the FITID.
                                        rst_Ext.Fields("DS_BANCARIA").Value = Mid(Grupo(5), 1, 50)
                                        rst_Ext.Fields("X_LANCAMENTO_CONCILIADO").Value = 0
                                        rst_Ext.Fields("X_IMPORTADO").Value = 1

                                        rst_Ext.Fields("CD_EMPRESA").Value = txt_Empresa.Text
                                        rst_Ext.Fields("CD_FILIAL").Value = txt_Filial.Text
                                        rst_Ext.Fields("DT_ATUALIZACAO").Value = DtAtualiza
                                        rst_Ext.Fields("CD_USUARIO").Value = Codigo_Usuario
                                        rst_Ext.Fields("CD_USUARIOAT").Value = Codigo_Usuario

                                        If cmb_Importar_Reg_Duplicados.SelectedIndex = 0 Then
                                            ' caso esteja selecionado para não importar duplicados, faz abaixo
                                            rst_Ext.Fields("DS_OBS").Value = "Importação efetuada extrato bancário com opção de não importar registros duplicados do arquivo selecionado."
                                        Else
                                            '   caso não esteja selecionado para não importar duplicados faz abaixo
                                            rst_Ext.Fields("DS_OBS").Value = "Importação efetuada extrato bancário com opção de importar registros duplicados do arquivo selecionado."
                                        End If


                                        rst_Ext.Update()

                                        qt_Imp = CDbl(qt_Imp) + 1
                                    End If

                                    ' Shrinking to one slot marks the transaction as written.
                                    ReDim Grupo(0)

                                End If

                                strSw = Mid(Trim(strLinhaAux), 1, 15)

                                ' Leaves the transaction loop at </BANKTRANLIST> or any line
                                ' starting with </BANKTRAN; the enclosing loop then keeps reading
                                ' until </OFX>.
                                If strSw.Contains("</BANKTRAN") Then
                                    Exit Do
                                End If
                            Loop
                        End If

                        strSw = Mid(Trim(strLinhaAux), 1, 6)
                        ' </OFX> sets both line variables to Nothing, ending the inner and the
                        ' outer loop together.
                        If strSw = Chr(60) & "/OFX" & Chr(62) Then
                            strLinhaAux = Nothing
                            strLinha = Nothing
                        End If


                    Loop
                End If

            Loop

            ProgressBar.Value = intTotalLinhas
            objRead.Close()

            dtFinal = Now()
            tsTempo = dtFinal.Subtract(dtInicial)

            tvNo = TreeView.Nodes.Add("Número de Registros importados: " & qt_Imp)
            TreeView.SelectedNode = tvNo

            TreeView.Nodes.Add("Tempo decorrido: " & tsTempo.TotalMinutes.ToString("0.000000") & " minutos e " & _
            tsTempo.TotalSeconds.ToString("0.000000") & " segundos")

            tvNo = TreeView.Nodes.Add("Operação Concluída com Sucesso.")

            Call Loading_Fim()


            st_Status.Text = "Pronto."
            Application.DoEvents()

            MsgBox("Arquivo de Extrato importado com sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)

        Catch Exc As Exception
            ' The reader is closed here on failure because it was opened outside the Try.
            Call Loading_Fim()
            Call Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
            objRead.Close()
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Layout in which a line counts only if its first character is 0. On those lines position 8 =
    ''' 3 is a movement, where both the account check and the insert run, and position 8 = 9, or a
    ''' leading 9, ends the read. This reader always looks for an existing row with the same
    ''' document, account and amount; cmb_Importar_Reg_Duplicados only chooses the DS_OBS text.
    ''' </summary>
    Private Sub Importar_Arquivo_Extrato_RealSantander_240_Posicoes()

        Try

            Call Loading_Inicia()

            Dim intTotalLinhas As String
            intTotalLinhas = 1

            ' se tiver cabeçalho, é somado +1 assumindo que a cada iteração incrementará em +1 até chegar ao final.

            Dim objRead_Cont As New System.IO.StreamReader(txt_Caminho_Arquivo.Text)

            Dim strLinha_Cont As String
            strLinha_Cont = ""

            strLinha_Cont = objRead_Cont.ReadLine

            Do While Not strLinha_Cont Is Nothing
                intTotalLinhas = intTotalLinhas + 1
                strLinha_Cont = objRead_Cont.ReadLine
            Loop

            strLinha_Cont = ""
            objRead_Cont.Close()
            ' fim do comando q conta as linhas

            ProgressBar.Value = 0
            ProgressBar.Maximum = intTotalLinhas

            Dim rst_Ext As New ADODB.Recordset
            Dim rstContaCorrente As New ADODB.Recordset

            Dim objRead As New System.IO.StreamReader(txt_Caminho_Arquivo.Text)

            Dim strLinha As String
            strLinha = ""
            Dim strDtPagamento As String = ""
            Dim DtAtualiza As String = Busca_DataHora_Servidor(4)
            Dim strConta As String = ""
            Dim strAgencia As String = ""
            Dim qt_Imp As String = "0"

            'declaração de variaveis
            Dim dtInicial As Date = Now
            Static dtFinal As Date
            Dim tsTempo As TimeSpan
            Dim tvNo As TreeNode

            rst_Ext.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            rst_Ext.ActiveConnection = CnBanco

            rstContaCorrente.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            rstContaCorrente.ActiveConnection = CnBanco
            strLinha = Trim(objRead.ReadLine)
            ProgressBar.Value = ProgressBar.Value + 1

            tvNo = New TreeNode
            tvNo = TreeView.Nodes.Add("Informações Arquivo: " & txt_Caminho_Arquivo.Text)
            TreeView.SelectedNode = tvNo

            Do While Not strLinha Is Nothing

                'le linha do arquivo CNAB
                Dim strSw As String = ""
                strSw = Mid(strLinha, 1, 1)

                ' Lines starting with anything other than 0 or 9 are counted on the bar but not
                ' parsed.
                If strSw = "0" Then
                    If Mid(strLinha, 8, 1) = "3" Then

                        If rstContaCorrente.State = 1 Then rstContaCorrente.Close()

                        SqlPesq = "SELECT NR_AGENCIA, NR_AGENCIA_DV, NR_CONTACORRENTE, NR_CONTACORRENTE_DV " & _
                        "FROM dbo.TBL_FINANCEIRO_CONTA_CORRENTE " & _
                        "WHERE CD_CONTA_CORRENTE = " & txt_Conta_Corrente.Text

                        rstContaCorrente.Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                        SqlPesq = ""

                        If rstContaCorrente.RecordCount > 0 Then


                            If IsNumeric(rstContaCorrente.Fields("NR_AGENCIA").Value) Then
                                strAgencia = rstContaCorrente.Fields("NR_AGENCIA").Value
                            Else
                                strAgencia = "0"
                            End If

                            If IsNumeric(rstContaCorrente.Fields("NR_CONTACORRENTE").Value) Then
                                strConta = rstContaCorrente.Fields("NR_CONTACORRENTE").Value
                            Else
                                strConta = "0"
                            End If


                        End If

                        If cmb_Verificar_ContaCorrente.SelectedIndex = 1 Then

                            ' Agency is positions 53 to 56 and account 59 to 65, compared
                            ' numerically; the stored account is fetched again for every movement
                            ' line.
                            If CDbl(Mid(strLinha, 53, 4)) <> CDbl(strAgencia) Then
                                MsgBox("Importação não pode ser concluída! A Agência informada na Conta Corrente não condiz com a Conta Corrente do Arquivo!" & vbCrLf & _
                                "Verifique o cadastro da conta corrente no Menu FINANCEIRO - CADASTROS - CONTA CORRENTE", MsgBoxStyle.Information, My.Application.Info.Title)
                                Call Loading_Fim()
                                objRead.Close()
                                rstContaCorrente.Close()
                                Exit Sub
                            End If

                            If CDbl(Mid(strLinha, 59, 7)) <> CDbl(strConta) Then
                                MsgBox("Importação não pode ser concluída! o Número da Conta informada na Conta Corrente não condiz com o Número da Conta do Arquivo!" & vbCrLf & _
                                "Verifique o cadastro da conta corrente no Menu FINANCEIRO - CADASTROS - CONTA CORRENTE", MsgBoxStyle.Information, My.Application.Info.Title)
                                Call Loading_Fim()
                                objRead.Close()
                                rstContaCorrente.Close()
                                Exit Sub
                            End If

                        End If

                    End If

                    If Mid(strLinha, 8, 1) = "3" Then

                        If rst_Ext.State = 1 Then rst_Ext.Close()

                        ' Document is positions 202 to 240 and amount 151 to 166 plus cents at 167
                        ' to 168, trimmed the same way here and in the stored value.
                        SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_EXTRATO_BANCARIO " & _
                        "WHERE (NR_DOCUMENTO ='" & TextoSql(Trim(Mid(strLinha, 202, 39))) & "') AND (CD_CONTA_CORRENTE = " & txt_Conta_Corrente.Text & ") AND (VL_LANCAMENTO = '" & TextoSql(Trim(Mid(strLinha, 151, 16)) & "." & Trim(Mid(strLinha, 167, 2))) & "')"

                        rst_Ext.Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                        SqlPesq = ""

                        If rst_Ext.RecordCount <= 0 Then

                            'prepara e funde as instruções SQL para poder aparecer no form principal, para mensagem de status da operação

                            st_Status.Text = "Aguarde... Gravando Movimento - " & Trim(Mid(strLinha, 202, 39))
                            Application.DoEvents()

                            rst_Ext.AddNew()

                            rst_Ext.Fields("CD_CONTA_CORRENTE").Value = txt_Conta_Corrente.Text
                            strDtPagamento = Trim(Mid(strLinha, 143, 8))

                            rst_Ext.Fields("DT_LANCAMENTO").Value = Mid(strDtPagamento, 1, 2) & "/" & Mid(strDtPagamento, 3, 2) & "/" & Mid(strDtPagamento, 5, 4)
                            ' Sequence comes from positions 9 to 13, identifier from 173 to 176
                            ' and DS_BANCARIA from 177 to 201; date, nature and amount use the
                            ' same positions as the other type-3 layout.
                            rst_Ext.Fields("NR_SEQUENCIA").Value = Trim(Mid(strLinha, 9, 5))
                            rst_Ext.Fields("NR_DOCUMENTO").Value = Trim(Mid(strLinha, 202, 39))
                            rst_Ext.Fields("NR_IDENTIFICADOR").Value = Trim(Mid(strLinha, 173, 4))

                            If Trim(Mid(strLinha, 169, 1)) = "D" Then
                                rst_Ext.Fields("DS_NATUREZA_OPERACAO").Value = "D"
                            Else
                                rst_Ext.Fields("DS_NATUREZA_OPERACAO").Value = "C"
                            End If

                            rst_Ext.Fields("VL_LANCAMENTO").Value = Trim(Mid(strLinha, 151, 16)) & "." & Trim(Mid(strLinha, 167, 2))
                            rst_Ext.Fields("DS_BANCARIA").Value = Trim(Mid(strLinha, 177, 25))
                            rst_Ext.Fields("X_LANCAMENTO_CONCILIADO").Value = 0
                            rst_Ext.Fields("X_IMPORTADO").Value = 1

                            rst_Ext.Fields("CD_EMPRESA").Value = txt_Empresa.Text
                            rst_Ext.Fields("CD_FILIAL").Value = txt_Filial.Text
                            rst_Ext.Fields("DT_ATUALIZACAO").Value = DtAtualiza
                            rst_Ext.Fields("CD_USUARIO").Value = Codigo_Usuario
                            rst_Ext.Fields("CD_USUARIOAT").Value = Codigo_Usuario

                            If cmb_Importar_Reg_Duplicados.SelectedIndex = 0 Then
                                rst_Ext.Fields("DS_OBS").Value = "Importação efetuada extrato bancário com opção de não importar registros duplicados do arquivo selecionado."
                            Else
                                rst_Ext.Fields("DS_OBS").Value = "Importação efetuada extrato bancário com opção de importar registros duplicados do arquivo selecionado."
                            End If

                            rst_Ext.Update()

                            qt_Imp = CDbl(qt_Imp) + 1
                        End If

                    End If

                    ' A line starting with 0 and carrying 9 at position 8 also ends the read.
                    If Mid(strLinha, 8, 1) = "9" Then
                        Exit Do
                    End If

                ElseIf strSw = "9" Then
                    Exit Do
                End If

                strLinha = objRead.ReadLine
                If strLinha IsNot Nothing Then strLinha = Trim(strLinha)
                ProgressBar.Value = ProgressBar.Value + 1

            Loop

            ProgressBar.Value = intTotalLinhas
            objRead.Close()

            dtFinal = Now()
            tsTempo = dtFinal.Subtract(dtInicial)

            tvNo = TreeView.Nodes.Add("Número de Registros importados: " & qt_Imp)
            TreeView.SelectedNode = tvNo

            TreeView.Nodes.Add("Tempo decorrido: " & tsTempo.TotalMinutes.ToString("0.000000") & " minutos e " & _
            tsTempo.TotalSeconds.ToString("0.000000") & " segundos")

            tvNo = TreeView.Nodes.Add("Operação Concluída com Sucesso.")

            Call Loading_Fim()

            st_Status.Text = "Pronto."
            Application.DoEvents()

            MsgBox("Arquivo de Extrato importado com sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)

        Catch Exc As Exception
            Call Loading_Fim()
            Call Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Decodes the whole file with a UTF-8 decoder that throws on invalid bytes. If that succeeds a
    ''' UTF-8 encoding is returned; any failure falls back to Windows-1252. ReadAllBytes sits
    ''' outside the Try, so a missing file is not turned into the fallback.
    ''' </summary>
    Private Function DetectarEncodingOFX(ByVal caminho As String) As System.Text.Encoding
        Dim bytes As Byte() = File.ReadAllBytes(caminho)

        Try
            ' Only the exception matters; the decoded text itself is not used.
            Dim conteudoUTF8 As String = New System.Text.UTF8Encoding(encoderShouldEmitUTF8Identifier:=False, throwOnInvalidBytes:=True).GetString(bytes)
            Return New System.Text.UTF8Encoding(encoderShouldEmitUTF8Identifier:=False)
        Catch ex As Exception
            Return System.Text.Encoding.GetEncoding("Windows-1252")
        End Try

    End Function

    Private Sub txt_Empresa_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.GotFocus
        Call ComFocus(txt_Empresa, "Código da Empresa.", 1)
    End Sub

    Private Sub txt_Empresa_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.LostFocus
        Call SemFocus(txt_Empresa, 1)
    End Sub

    ''' <summary>
    ''' The character code goes through NumerosP and its result replaces the typed character, so
    ''' that helper alone decides what reaches the box.
    ''' </summary>
    Private Sub txt_Empresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' The search key Cd_Campo_Pesq opens the same lookup as the button next to the field.
    ''' </summary>
    Private Sub txt_Empresa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown
        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Empresa_Click(sender, e)
            End If

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the company by code and shows its name. An unknown code sets an ErrorProvider mark
    ''' and cancels, keeping focus in the box. Non-numeric text, empty included, clears both label
    ''' and mark, leaving the required-field check to btn_Executar_Click.
    ''' </summary>
    Private Sub txt_Empresa_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        Try


            If txt_Empresa.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Empresa.Text) Then

                st_Status.Text = "Aguarde... Pesquisando Empresa."
                Application.DoEvents()

                Dim RSC As New ADODB.Recordset
                Dim SqlPesq As String

                'prepara e funde a instrução SQL
                RSC.ActiveConnection = CnBanco
                ' A client-side cursor gives a usable RecordCount, which the zero test below
                ' depends on; the readers set the same cursor location for the same reason.
                RSC.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                SqlPesq = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS " & _
                "WHERE CD_EMPRESA = " & txt_Empresa.Text

                RSC.Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SqlPesq = ""

                If RSC.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                    e.Cancel = True
                Else
                    lbl_Empresa.Text = RSC.Fields("DS_EMPRESA").Value
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "")
                End If

                RSC.Close()
                RSC = Nothing

            Else

                lbl_Empresa.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Empresa, "")

            End If
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Empresa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Empresa.Click

        Try

            ' frm_Nome is assigned before Centra_Pesquisa is called, with a suffix that differs by
            ' field: _Extrato for company and branch, _Conta_Corrente for the account.
            frm_Nome = Me.Name & "_Extrato"
            Call Centra_Pesquisa(frm_PesqEmpresa, "frm_Importar_Extrato_Bancario", False)

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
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

            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Filial_Click(sender, e)
            End If

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the company check, against TBL_EMPRESAS_FILIAIS and matched on the branch
    ''' code alone.
    ''' </summary>
    Private Sub txt_Filial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try

            If txt_Filial.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Filial.Text) Then

                st_Status.Text = "Aguarde... Pesquisando Empresa."
                Application.DoEvents()

                Dim RSC As New ADODB.Recordset
                Dim SqlPesq As String

                'prepara e funde a instrução SQL
                RSC.ActiveConnection = CnBanco
                RSC.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                SqlPesq = "SELECT CD_FILIAL, DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS " & _
                "WHERE CD_FILIAL = " & txt_Filial.Text

                RSC.Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SqlPesq = ""

                If RSC.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Filial, "Nenhuma Filial com este Código.")
                    e.Cancel = True
                Else
                    lbl_Filial.Text = RSC.Fields("DS_FILIAL").Value
                    Call Provider_Erro(ErrorProvider, txt_Filial, "")
                End If

                RSC.Close()
                RSC = Nothing

            Else

                lbl_Filial.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Filial, "")

            End If
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Filial_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Filial.Click
        Try

            frm_Nome = Me.Name & "_Extrato"
            Call Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Conta_Corrente_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Conta_Corrente.GotFocus
        Call ComFocus(txt_Conta_Corrente, "Código da Conta Corrente.", 1)
    End Sub

    Private Sub txt_Conta_Corrente_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Conta_Corrente.LostFocus
        Call SemFocus(txt_Conta_Corrente, 1)
    End Sub

    Private Sub txt_Conta_Corrente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Conta_Corrente.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Conta_Corrente_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Conta_Corrente.KeyDown
        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Conta_Corrente_Click(sender, e)
            End If

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Only checks that the account exists and shows its description; the agency and account
    ''' numbers the readers compare are fetched again at import time.
    ''' </summary>
    Private Sub txt_Conta_Corrente_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Conta_Corrente.Validating
        Try

            If txt_Conta_Corrente.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Conta_Corrente.Text) Then

                st_Status.Text = "Aguarde... Pesquisando Empresa."
                Application.DoEvents()

                Dim RSC As New ADODB.Recordset
                Dim SqlPesq As String

                'prepara e funde a instrução SQL
                RSC.ActiveConnection = CnBanco
                RSC.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                SqlPesq = "SELECT CD_CONTA_CORRENTE, DS_CONTA_CORRENTE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE " & _
                "WHERE CD_CONTA_CORRENTE = " & txt_Conta_Corrente.Text

                RSC.Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SqlPesq = ""

                If RSC.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Conta_Corrente, "Nenhuma Conta Corrente com este Código.")
                    e.Cancel = True
                Else
                    lbl_Conta_Corrente.Text = RSC.Fields("DS_CONTA_CORRENTE").Value
                    Call Provider_Erro(ErrorProvider, txt_Conta_Corrente, "")
                End If

                RSC.Close()
                RSC = Nothing

            Else

                lbl_Conta_Corrente.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Conta_Corrente, "")

            End If
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Conta_Corrente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Conta_Corrente.Click
        Try

            frm_Nome = Me.Name & "_Conta_Corrente"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_Extrato_Bancario", False)

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Set by the file-type combo and read only by btn_Executar_Click to decide whether the account
    ''' code is required there.
    ''' </summary>
    Dim isXls As Boolean = False
    Private Sub cmb_Tipo_Arquivo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Tipo_Arquivo.SelectedIndexChanged

        ' Index 2, the generic spreadsheet reader, never compares agency or account, so the
        ' account-check choice is disabled for it and re-enabled for every other type.
        If cmb_Tipo_Arquivo.SelectedIndex = 2 Then
            cmb_Verificar_ContaCorrente.Enabled = False
            Label3.Enabled = False
            isXls = True
        Else
            cmb_Verificar_ContaCorrente.Enabled = True
            Label3.Enabled = True
            isXls = False
        End If
    End Sub
End Class

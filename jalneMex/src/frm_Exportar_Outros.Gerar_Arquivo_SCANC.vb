' Builds a comma-separated text export for one company, branch and date range by running a fixed
' series of view queries and writing one record line per returned row. A single method drives it
' all: it validates form fields through the ErrorProvider, opens the output file, then runs blocks
' in order for record type 10 (one establishment line), type 20 (participants), four type 40
' passes and three type 45 passes, each adding to its own counter. The closing type 90 line is
' built from those counters, so it must come after every block. The filter text, the per-row digit
' strings and the company type are shared across all blocks.
Imports dalroLor_Objetos
Imports System.Text

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

#Region "Geração Arquivo SCANC"
    ''' <summary>
    ''' Reads every input from form controls rather than parameters: the two dates, the company and
    ''' branch codes, and the output folder. It returns nothing. Progress goes to the status label,
    ''' the progress bar and the TreeView. Any exception raised inside the Try below goes to
    ''' Trata_Erros and does not reach the caller. Code before the Try, such as building the file
    ''' name, is not covered by that handler.
    ''' </summary>
    Private Sub Gerar_Arquivo_SCANC()
        ' The name comes from the server's current month and year, not from the chosen date range.
        ' The month is not zero-padded, so the seventh month gives "SCANC_7_" followed by the
        ' year. Exporting an earlier period in the same month overwrites the same file.
        Dim vNomeArquivo As String = "SCANC_" & DateAndTime.Month(Funcoes.Busca_DataHora_Servidor(Enumeradores.Intervalo.Mês)) & "_" & DateAndTime.Year(Funcoes.Busca_DataHora_Servidor(Enumeradores.Intervalo.Mês))
        ' The folder text and the file name are joined with "\".
        Dim vArquivoTXT As String = Me.txt_Caminho_Arquivo.Text & "\" & vNomeArquivo & ".txt"

        'Verifica Status dos Campos.-------------------------------------------------------------------------------------------------------------------------------------------------------------
        If Not IsDate(Me.txt_DtInicial.Text) Then
            ' Each failing field is marked on its own control. All four checks run before the
            ' decision, so every invalid field is flagged at once.
            Call Procedures.Provider_Erro(ErrorProvider, Me.txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If
        ' IsDate succeeds exactly when CDate would, so these checks guarantee that the CDate calls
        ' on both date fields further down do not fail. A final date earlier than the initial one
        ' still passes. The BETWEEN filters then match no rows, and the file holds only the type
        ' 10 line and the totals line.
        If Not IsDate(Me.txt_DtFinal.Text) Then
            Call Procedures.Provider_Erro(ErrorProvider, Me.txt_DtFinal, "O Data Final é Obrigatória.")
        End If
        ' The company code is concatenated directly into the type 10 filter, the dated filter and
        ' the Busca_Campo_Tabela condition. A non-numeric value would therefore corrupt each of
        ' those SQL texts, which is why this check has to run before any of them.
        If Not IsNumeric(Me.txt_Empresa.Text) Then
            Call Procedures.Provider_Erro(ErrorProvider, Me.txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If
        ' The branch code goes into the same two filters. Both numeric checks accept any text that
        ' IsNumeric treats as a number, and that text reaches the queries exactly as typed.
        If Not IsNumeric(Me.txt_Filial.Text) Then
            Call Procedures.Provider_Erro(ErrorProvider, Me.txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        ' If any control still carries an error, the export stops before the folder or file is
        ' touched.
        If Funcoes.Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            ' MsgBox is modal, so the focus change on the next line happens only after the user
            ' closes the message.
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Call Procedures.Seta_Foco_Erro(ErrorProvider, Me)
            ' This exit comes before any writer or recordset below is created, so this path has
            ' nothing to close or clean up.
            Exit Sub
        End If

        ' It is declared outside the Try and starts as Nothing, so the Catch can tell whether the
        ' writer was ever opened. If the constructor throws, the variable stays Nothing and the
        ' Catch skips Close.
        Dim vWomField As System.IO.StreamWriter = Nothing
        ' The recordsets are created before the Try so the Catch can reach them. This one is
        ' opened only once, on the type 10 view, and only its current row after opening is read.
        Dim TBL_TIPO_10 As New ADODB.Recordset
        ' Opened only once, on the four-view union that produces the type 20 lines.
        Dim TBL_TIPO_20 As New ADODB.Recordset
        ' This one recordset serves all four type 40 passes in turn. Each later pass closes it
        ' before reopening it, so at any moment it holds only the rows of the pass being written.
        Dim TBL_TIPO_40_NOTAS_FATURAMENTO As New ADODB.Recordset
        ' Serves the three type 45 passes in the same way, in the order sales, entries and other
        ' entries.
        Dim TBL_TIPO_45_NOTAS_FATURAMENTO As New ADODB.Recordset
        Dim TBL_TIPO_45_NOTASENTRADA As New ADODB.Recordset
        Dim TBL_TIPO_45_OUTRASENTRADAS As New ADODB.Recordset

        ' One Try covers every block. An exception in any query or row jumps straight to the
        ' Catch, so the remaining blocks and the totals line are not written.
        Try
            ' CreateDirectory also creates any missing parent folders in the path.
            If Not System.IO.Directory.Exists(Me.txt_Caminho_Arquivo.Text) Then
                System.IO.Directory.CreateDirectory(Me.txt_Caminho_Arquivo.Text)
            End If

            ' Append is False, so an existing file with the same name is overwritten. ASCII encoding
            ' writes '?' in place of any character outside ASCII, which includes accented letters in
            ' names and addresses. The writer is created inside the Try, so a failure to open the file
            ' is handled by the Catch below.
            vWomField = New System.IO.StreamWriter(vArquivoTXT, False, Encoding.ASCII)

            ' Starts empty, so the sales and purchase blocks use the ST-base branch unless the
            ' lookup returns exactly the text "5".
            Dim vTipoEmpresa As String = String.Empty

            ' The company type is read as text and compared with "5" to choose which ICMS base the
            ' sales and purchase records report.
            vTipoEmpresa = Funcoes.Busca_Campo_Tabela(Me.Name, "NR_TIPO_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & Me.txt_Empresa.Text, "")

            Dim TBL_Pavimentacao As New ADODB.Recordset
            Dim TBL_ESTQ_SAIDA As New ADODB.Recordset
            Dim TBL_ESTQ_SAIDA_ITENS As New ADODB.Recordset

            ' Holds one query at a time. Each block assigns it, opens its recordset and then
            ' clears it, because the text is not needed once the rows are loaded.
            Dim vSQL As String

            ' Built twice. It first holds only company and branch for type 10, and is then rebuilt
            ' with the date range and reused unchanged by every later query.
            Dim vWhere As String
            ' The digit strings below are reassigned near the top of each row, so their values do
            ' not carry from one row or block into the next.
            Dim vNrIE As String = ""
            Dim vNrIEST As String = ""
            Dim vNrCNPJ As String = ""
            Dim vNrCNPJEmpresa As String = ""
            Dim vNrCEP As String = ""
            Dim vEndereco As String = ""

            Dim vContTIPO10 As Int64 = 0
            Dim vContTIPO20 As Int64 = 0
            ' All four type 40 passes share this counter, so the totals line reports their sum.
            ' For example, 3 sales, 1 other exit, 0 other entries and 2 purchases give 6.
            Dim vContTipo40 As Int64 = 0
            ' The three type 45 passes share this counter in the same way, and none of them resets
            ' it.
            Dim vContTipo45 As Int64 = 0
            ' Types 60, 62, 70 and 80 are never written in this method, so their counts stay zero
            ' and appear as zero in the totals line.
            Dim vContTipo60 As Int64 = 0
            Dim vContTipo62 As Int64 = 0
            Dim vContTipo70 As Int64 = 0
            Dim vContTipo80 As Int64 = 0
            ' Starts at 1 because the totals line written at the end is itself a type 90 record
            ' and is counted in the grand total.
            Dim vContTIPO90 As Int64 = 1

            ' Taken after validation, after the file is created and after the company-type lookup.
            ' The elapsed time shown at the end therefore covers the queries and the writing only.
            Dim vHoraInicial As DateTime = Now
            ' Static keeps the value between calls, but it is always assigned before it is read,
            ' so an earlier run's time never appears.
            Static vHoraFinal As DateTime
            Dim vTempoDecorrido As TimeSpan

            ' A client-side cursor makes RecordCount return the real row count. Every "RecordCount
            ' > 0" test and progress-bar Maximum below depends on this. A server-side cursor can
            ' report -1.
            With TBL_TIPO_10
                ' Every recordset here uses the same CnBanco, and the blocks run one after
                ' another, so only one of these queries is executing at a time.
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            With TBL_TIPO_20
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            With TBL_TIPO_40_NOTAS_FATURAMENTO
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            With TBL_TIPO_45_NOTAS_FATURAMENTO
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            With TBL_TIPO_45_NOTASENTRADA
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            With TBL_TIPO_45_OUTRASENTRADAS
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            With TBL_Pavimentacao
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            With TBL_ESTQ_SAIDA
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            With TBL_ESTQ_SAIDA_ITENS
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' The type 10 filter uses only company and branch, with no dates. The typed values go
            ' straight into the SQL text after passing IsNumeric.
            vWhere = "(CD_FILIAL > 0)"
            ' VB concatenates with + here because both operands are strings. With branch 2 and
            ' company 1, the result is "(CD_FILIAL > 0) AND (CD_FILIAL = 2) AND CD_EMPRESA = (1)".
            vWhere = vWhere & " AND (CD_FILIAL = " & Me.txt_Filial.Text & ") AND CD_EMPRESA = (" + Me.txt_Empresa.Text & ")"

            'Gera Registro Tipo 10.----------------------------------------------------------------------------------------------------------------------------------------------------
            With TBL_TIPO_10
                ' DoEvents lets the status text appear before the query blocks the UI thread.
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Registro Tipo 10."
                Application.DoEvents()
                ' SELECT * means every column read below must exist in the view under exactly that
                ' name, or the first Fields lookup raises an error that ends the whole export.
                vSQL = "SELECT * FROM DBO.SEL_EXPORTAR_SCANC_TIPO10 WHERE (" & vWhere & ")"
                ' With a client-side cursor, ADO provides a static snapshot whatever cursor type
                ' is requested, so the rows cannot change while the file is being written.
                .Open(vSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                vSQL = String.Empty

                ' Called before each block, while Loading_Fim is called only once, either at the
                ' end or in the Catch.
                Call Procedures.Loading_Inicia()

                ' Only the first row of the type 10 view is used, so the file always has at most
                ' one establishment header. A freshly opened client-side recordset already sits on
                ' its first row, which is why no MoveFirst is needed here.
                If .RecordCount > 0 Then
                    Variaveis.st_Status.Text = "Aguarde... Gerando Registro Tipo 10."
                    Application.DoEvents()

                    Me.ProgressBar.Value = 0
                    Me.ProgressBar.Visible = True
                    ' Value is reset to 0 and Maximum is set to this block's row count, so the bar
                    ' fills once per block. Value rises by one per written row, and going past
                    ' Maximum would throw.
                    Me.ProgressBar.Maximum = .RecordCount

                    'Busca dados Empresa.------------------------------------------------------------------------------------------------------------------------------------------
                    vNrIE = Replace(.Fields("NR_IE").Value, "/", "", 1, -1, CompareMethod.Binary)
                    ' Removing '/', '-' and '.' leaves only the digits, for example "12.345.678-9"
                    ' becomes "123456789".
                    vNrIE = Replace(vNrIE, "-", "", 1, -1, CompareMethod.Binary)
                    vNrIE = Replace(vNrIE, ".", "", 1, -1, CompareMethod.Binary)
                    ' NR_IEST may be null and is guarded. The other fields of this row are read
                    ' with no null check, so the view must return them.
                    If Not IsDBNull(.Fields("NR_IEST").Value) Then
                        vNrIEST = Replace(Replace(Replace(.Fields("NR_IEST").Value, "/", "", 1, -1, CompareMethod.Binary), "-", "", 1, -1, CompareMethod.Binary), ".", "", 1, -1, CompareMethod.Binary)
                    End If

                    ' The digits are kept separately because the type 90 totals line repeats the
                    ' company CNPJ.
                    vNrCNPJEmpresa = Replace(.Fields("NR_CPFCNPJ").Value, "/", "", 1, -1, CompareMethod.Binary)
                    vNrCNPJEmpresa = Replace(vNrCNPJEmpresa, "-", "", 1, -1, CompareMethod.Binary)
                    vNrCNPJEmpresa = Replace(vNrCNPJEmpresa, ".", "", 1, -1, CompareMethod.Binary)

                    ' Type 10 layout: record type, CNPJ without quotes, quoted IE, UF, name cut to
                    ' 60 characters, then UF and IE again.
                    vWomField.Write("10")
                    vWomField.Write(",")
                    vWomField.Write(vNrCNPJEmpresa)
                    vWomField.Write(",")
                    ' In VB, """" is a string holding one double-quote character. An IE of
                    ' 123456789 is therefore written as "123456789", including the quotes.
                    vWomField.Write("""" & vNrIE & """")
                    vWomField.Write(",")
                    ' The UF is quoted here and written again, quoted, near the end of the same
                    ' line.
                    vWomField.Write("""" & .Fields("DS_UF").Value & """")
                    vWomField.Write(",")
                    ' Mid keeps at most the first 60 characters, and shorter names are written
                    ' whole.
                    vWomField.Write("""" & Mid(.Fields("DS_ENTIDADE").Value, 1, 60) & """")
                    vWomField.Write(",")
                    vWomField.Write("""" & .Fields("DS_UF").Value & """")
                    vWomField.Write(",")
                    vWomField.Write("""" & vNrIE & """")
                    ' WriteLine with no argument ends the record with the writer's line
                    ' terminator.
                    vWomField.WriteLine()

                    ' Only the current row is written, so this counter ends at 0 or 1. The totals
                    ' line reports that value.
                    vContTIPO10 = vContTIPO10 + 1

                    ' DoEvents lets the form repaint the bar and status while the loop keeps the
                    ' UI thread busy.
                    Me.ProgressBar.Value = Me.ProgressBar.Value + 1
                    Application.DoEvents()
                End If
            End With

            'Gera Registro Tipo 20.-----------------------------------------------------------------------------------------------------------------------------------------------
            vWhere = "(CD_FILIAL > 0)"
            ' Restarts from the same company and branch text as type 10. The next line appends the
            ' date range, and the combined text then serves every type 20, 40 and 45 query.
            vWhere = vWhere & " AND (CD_FILIAL = " & Me.txt_Filial.Text & ") AND CD_EMPRESA = (" + Me.txt_Empresa.Text & ")"
            ' Dates are sent in year-month-day order so the query does not depend on the client's
            ' regional date order. BETWEEN includes both ends, and the end is midnight of the
            ' final day. This filter is reused unchanged by every type 20, 40 and 45 query below.
            vWhere = vWhere & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            With TBL_TIPO_20
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Registro Tipo 20."
                Application.DoEvents()
                ' UNION drops rows that are identical in all fourteen columns, so a participant
                ' found in sales, exits, entries and purchases yields one type 20 line. A
                ' difference in any selected column gives a second line, and that includes
                ' DS_EMAIL and CD_STATUS, which are never written.
                vSQL = "SELECT DS_ENTIDADE, " &
                        "DS_ENDERECO, " &
                        "DS_BAIRRO, " &
                        "NR_CEP, " &
                        "DS_EMAIL, " &
                        "NR_CPFCNPJ, " &
                        "NR_IE, " &
                        "NR_IEST, " &
                        "DS_CIDADE, " &
                        "DS_UF, " &
                        "CD_STATUS, " &
                        "NR_NUMERO, " &
                        "DS_COMPLEMENTO, " &
                        "DS_CATEGORIA_ESTABELECIMENTO " &
                            "FROM DBO.SEL_EXPORTAR_SCANC_TIPO20_NOTAS_FATURAMENTO " &
                                "WHERE (" & vWhere & ") " &
                                "UNION " &
                           "SELECT DS_ENTIDADE, " &
                                "DS_ENDERECO, " &
                                "DS_BAIRRO, " &
                                "NR_CEP, " &
                                "DS_EMAIL, " &
                                "NR_CPFCNPJ, " &
                                "NR_IE, " &
                                "NR_IEST, " &
                                "DS_CIDADE, " &
                                "DS_UF, " &
                                "CD_STATUS, " &
                                "NR_NUMERO, " &
                                "DS_COMPLEMENTO, " &
                                "DS_CATEGORIA_ESTABELECIMENTO " &
                            "FROM DBO.SEL_EXPORTAR_SCANC_TIPO20_OUTRAS_SAIDAS     " &
                                "WHERE (" & vWhere & ") " &
                                "UNION " &
                           "SELECT DS_ENTIDADE, " &
                                "DS_ENDERECO, " &
                                "DS_BAIRRO, " &
                                "NR_CEP, " &
                                "DS_EMAIL, " &
                                "NR_CPFCNPJ, " &
                                "NR_IE, " &
                                "NR_IEST, " &
                                "DS_CIDADE, " &
                                "DS_UF, " &
                                "CD_STATUS, " &
                                "NR_NUMERO, " &
                                "DS_COMPLEMENTO, " &
                                "DS_CATEGORIA_ESTABELECIMENTO " &
                            "FROM DBO.SEL_EXPORTAR_SCANC_TIPO20_OUTRAS_ENTRADAS   " &
                                "WHERE (" & vWhere & ") " &
                                "UNION " &
                           "SELECT DS_ENTIDADE, " &
                                "DS_ENDERECO, " &
                                "DS_BAIRRO, " &
                                "NR_CEP, " &
                                "DS_EMAIL, " &
                                "NR_CPFCNPJ, " &
                                "NR_IE, " &
                                "NR_IEST, " &
                                "DS_CIDADE, " &
                                "DS_UF, " &
                                "CD_STATUS, " &
                                "NR_NUMERO, " &
                                "DS_COMPLEMENTO, " &
                                "DS_CATEGORIA_ESTABELECIMENTO " &
                            "FROM DBO.SEL_EXPORTAR_SCANC_TIPO20_NOTAS_COMPRA      " &
                                "WHERE (" & vWhere & ") GROUP BY DS_ENTIDADE, " &
                                                                   "DS_ENDERECO, " &
                                                                   "DS_BAIRRO, " &
                                                                   "NR_CEP, " &
                                                                   "DS_EMAIL, " &
                                                                   "NR_CPFCNPJ, " &
                                                                   "NR_IE, " &
                                                                   "NR_IEST, " &
                                                                   "DS_CIDADE, " &
                                                                   "DS_UF, " &
                                                                   "CD_STATUS, " &
                                                                   "NR_NUMERO, " &
                                                                   "DS_COMPLEMENTO, " &
                                                                   "DS_CATEGORIA_ESTABELECIMENTO "
                ' The GROUP BY binds only to the last SELECT. Duplicates across all four views are
                ' removed by UNION itself. There is no ORDER BY, so type 20 lines come out in
                ' whatever order the server returns.
                .Open(vSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                ' Cleared once the recordset is open, because the query text is not read again.
                vSQL = String.Empty

                Call Procedures.Loading_Inicia()

                ' When no participant matches, the whole block is skipped and vContTIPO20 stays 0.
                ' The later blocks still run.
                If .RecordCount > 0 Then
                    Variaveis.st_Status.Text = "Aguarde... Gerando Registro Tipo 20."
                    Application.DoEvents()
                    ' RecordCount > 0 guarantees a current row here. MoveFirst on an empty ADO
                    ' recordset raises an error, which is why the call sits inside this test.
                    .MoveFirst()

                    Me.ProgressBar.Value = 0
                    Me.ProgressBar.Visible = True
                    ' The bar's range is this block's row count, so it starts empty and shows the
                    ' progress of type 20 alone.
                    Me.ProgressBar.Maximum = .RecordCount

                    ' This replaces the block-specific status at once. The earlier text shows only
                    ' during the DoEvents between the two assignments.
                    Variaveis.st_Status.Text = "Gerando Arquivo."
                    Application.DoEvents()

                    ' The loop reaches EOF only through the MoveNext at the bottom. Without it,
                    ' the same row would be written again until the progress bar's value passed
                    ' its maximum and threw.
                    While Not .EOF
                        ' Replace needs a string, and a null field cannot convert to one. NR_IE,
                        ' NR_CPFCNPJ and NR_CEP must therefore be non-null in every type 20 view,
                        ' unlike the address parts that are tested with IsDBNull.
                        vNrIE = Replace(.Fields("NR_IE").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, "-", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCNPJ = Replace(.Fields("NR_CPFCNPJ").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)

                        ' The CEP keeps only its digits, for example "12345-678" becomes
                        ' "12345678".
                        vNrCEP = Replace(.Fields("NR_CEP").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, ".", "", 1, -1, CompareMethod.Binary)

                        ' Type 20 layout: record type, CNPJ, IE, an empty field, name, address,
                        ' district, city, UF, CEP, an empty field and the establishment category.
                        vWomField.Write("20")
                        vWomField.Write(",")
                        ' The CNPJ is written bare, while the IE beside it is quoted. The same
                        ' split holds in every record type in this file.
                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")
                        vWomField.Write("""" & vNrIE & """")
                        vWomField.Write(",")
                        ' An empty quoted field keeps the column position, so the fields after it
                        ' stay in place.
                        vWomField.Write("""""")
                        vWomField.Write(",")
                        ' The name is cut to 60 characters with Mid, as in type 10, and is not
                        ' tested for null.
                        vWomField.Write("""" & Mid(.Fields("DS_ENTIDADE").Value, 1, 60) & """")
                        vWomField.Write(",")

                        ' The street is cut to 35 characters, the number is appended as is, and
                        ' the complement is cut to 20, all with no separator. For example "RUA A",
                        ' 100 and "SALA 2" become "RUA A100SALA 2".
                        vEndereco = String.Empty
                        ' Each address part is added only when present. If all three are null, the
                        ' field is written as an empty quoted value.
                        If Not IsDBNull(.Fields("DS_ENDERECO").Value) Then
                            vEndereco = Mid(.Fields("DS_ENDERECO").Value, 1, 35)
                        End If
                        If Not IsDBNull(.Fields("NR_NUMERO").Value) Then
                            ' The number is appended as it converts to text and is not cut, unlike
                            ' the street and the complement.
                            vEndereco = vEndereco & .Fields("NR_NUMERO").Value
                        End If
                        If Not IsDBNull(.Fields("DS_COMPLEMENTO").Value) Then
                            vEndereco = vEndereco & Mid(.Fields("DS_COMPLEMENTO").Value, 1, 20)
                        End If

                        vWomField.Write("""" & vEndereco & """")
                        vWomField.Write(",")
                        ' The district is cut to 30 characters and the city below to 35.
                        vWomField.Write("""" & Mid(.Fields("DS_BAIRRO").Value, 1, 30) & """")
                        vWomField.Write(",")
                        vWomField.Write("""" & Mid(.Fields("DS_CIDADE").Value, 1, 35) & """")
                        vWomField.Write(",")
                        vWomField.Write("""" & .Fields("DS_UF").Value & """")
                        vWomField.Write(",")
                        ' The CEP is quoted, unlike the CNPJ in the second field.
                        vWomField.Write("""" & vNrCEP & """")
                        vWomField.Write(",")
                        ' A second empty quoted field keeps the category in its expected position.
                        vWomField.Write("""""")
                        vWomField.Write(",")
                        ' The category is written as stored, with no length cut and no null test,
                        ' and it is the last field of the line.
                        vWomField.Write("""" & .Fields("DS_CATEGORIA_ESTABELECIMENTO").Value & """")
                        vWomField.WriteLine()

                        ' One increment per written line, which keeps the type 20 pair in the
                        ' totals line equal to the number of type 20 lines.
                        vContTIPO20 = vContTIPO20 + 1

                        ' Maximum equals RecordCount and Value rises once per row, so the bar
                        ' reaches its maximum exactly when the loop ends.
                        Me.ProgressBar.Value = Me.ProgressBar.Value + 1
                        Application.DoEvents()

                        .MoveNext()
                    End While
                End If
            End With

            'Gera Registro Tipo 40 - Vendas.-------------------------------------------------------------------------------------------------------------------------------------
            With TBL_TIPO_40_NOTAS_FATURAMENTO
                ' The four type 40 passes (sales, other exits, other entries and purchases) share
                ' one recordset and almost the same layout. They differ only in the company-type
                ' branch and the trailer plates.
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Registro Tipo 40 - Venda."
                Application.DoEvents()
                ' Reuses the dated vWhere built for type 20, so this view must expose CD_FILIAL,
                ' CD_EMPRESA and DT_EMISSAO under those names.
                vSQL = "SELECT * FROM DBO.SEL_EXPORTAR_SCANC_TIPO40_NOTAS_FATURAMENTO WHERE (" & vWhere & ")"
                .Open(vSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                vSQL = String.Empty

                Call Procedures.Loading_Inicia()

                ' An empty sales view skips only this pass. vContTipo40 keeps its value, and the
                ' next type 40 pass still runs.
                If .RecordCount > 0 Then
                    Variaveis.st_Status.Text = "Aguarde... Gerando Registro Tipo 40 - Venda."
                    Application.DoEvents()
                    ' MoveFirst runs only when rows exist, for the same reason as in the type 20
                    ' block.
                    .MoveFirst()

                    Me.ProgressBar.Value = 0
                    Me.ProgressBar.Visible = True
                    Me.ProgressBar.Maximum = .RecordCount

                    Variaveis.st_Status.Text = "Gerando Arquivo."
                    Application.DoEvents()

                    ' Each row becomes one line of 24 comma-separated fields that ends with
                    ' DS_UF_CONSUMO_MATERIAL. The other three type 40 passes write the same 24
                    ' positions, so any change to the layout has to be repeated in all four.
                    While Not .EOF
                        vNrIE = Replace(.Fields("NR_IE").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, "-", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCNPJ = Replace(.Fields("NR_CPFCNPJ").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCEP = Replace(.Fields("NR_CEP").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, ".", "", 1, -1, CompareMethod.Binary)

                        ' The record type is the first field, and this same "40" marks the lines
                        ' from the other exits, entries and purchases passes too.
                        vWomField.Write("40")
                        vWomField.Write(",")
                        ' The period is the start date's month as two digits followed by the
                        ' four-digit year, for example month 7 gives "07" and then the year. A
                        ' range spanning months still reports only the start month.
                        vWomField.Write(Format(DateAndTime.Month(CDate(Me.txt_DtInicial.Text)), "00") & DateAndTime.Year(CDate(Me.txt_DtInicial.Text)))
                        vWomField.Write(",")
                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")
                        vWomField.Write("""" & vNrIE & """")
                        vWomField.Write(",")
                        vWomField.Write("""" & .Fields("DS_UF").Value & """")
                        vWomField.Write(",")
                        ' The issue date is written as eight digits, year first.
                        vWomField.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "yyyyMMdd"))
                        vWomField.Write(",")
                        ' CDbl and then "00" pad to two digits, for example 1 becomes "01". Larger
                        ' values are written in full and fractions are rounded.
                        vWomField.Write(Format(CDbl(.Fields("CD_SINTEGRA").Value), "00"))
                        vWomField.Write(",")
                        ' The series is padded to three digits and quoted, for example 1 becomes
                        ' "001".
                        vWomField.Write("""" & Format(CDbl(.Fields("NR_SERIE").Value), "000") & """")
                        vWomField.Write(",")
                        ' The document number is padded to six digits, for example 1234 becomes
                        ' "001234". Longer numbers are written in full, not truncated.
                        vWomField.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000"))
                        vWomField.Write(",")
                        ' Dots are removed from the CFOP, for example "5.656" becomes "5656".
                        vWomField.Write(Replace(.Fields("DS_CFOP").Value, ".", "", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        ' The freight code is written raw, with no quotes, padding or null test.
                        vWomField.Write(.Fields("CD_FRETE").Value)
                        vWomField.Write(",")
                        ' With no carrier, fourteen zeros take the place of the CNPJ so the field
                        ' is never empty. vNrCNPJ is overwritten here, but it is recomputed at the
                        ' top of each row.
                        If Not IsDBNull(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value) Then
                            vNrCNPJ = Replace(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value, "/", "", 1, -1, CompareMethod.Binary)
                            vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                            vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)
                        Else
                            vNrCNPJ = "00000000000000"
                        End If
                        ' This field is written unquoted whether it holds the carrier's digits or
                        ' the zero fallback, the same as the participant CNPJ.
                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")
                        ' The comma after this If is written in both cases, so a missing carrier
                        ' UF still leaves every later field in its position.
                        If Not IsDBNull(.Fields("DS_UF_TRANSPORTADOR").Value) Then
                            vWomField.Write("""" & .Fields("DS_UF_TRANSPORTADOR").Value & """")
                        Else
                            vWomField.Write("""""")
                        End If
                        vWomField.Write(",")

                        ' Each plate field is followed by a comma whether or not it is present. A
                        ' null plate becomes an empty quoted field.
                        If Not IsDBNull(.Fields("NR_PLACA").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        If Not IsDBNull(.Fields("NR_PLACA_REBOQUE").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA_REBOQUE").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        If Not IsDBNull(.Fields("NR_PLACA_REBOQUE_EXTRA").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA_REBOQUE_EXTRA").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        ' The ANP code is quoted and has no null test, so the view must supply it
                        ' for every row.
                        vWomField.Write("""" & .Fields("CD_MATERIAL_INFORMANTE_ANP").Value & """")
                        vWomField.Write(",")
                        ' Format follows the current culture, so under a comma-decimal culture
                        ' 1234.5 becomes "1234,500". Replacing the comma gives "1234.500". The
                        ' pattern has no thousands grouping, so the decimal mark is the only comma
                        ' that can appear.
                        vWomField.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        ' Two decimals with a dot as the separator, for example 99.999 becomes
                        ' "100.00".
                        vWomField.Write(Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        ' Formatted like NR_QUANTIDADE, with three decimals and the decimal comma
                        ' replaced by a dot.
                        vWomField.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE_GASOLINA_A").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        ' Written as the field value converts to text, without Format or separator
                        ' replacement, unlike the other numeric fields.
                        vWomField.Write(.Fields("NR_BASE_ICMSST_SCANC").Value)
                        vWomField.Write(",")

                        ' Companies of type "5" report the entity's pauta base and a tax of 12% of
                        ' it, for example a base of 1000.00 gives 120.00. All other types report
                        ' the ST base and the sum of ICMS and ICMS ST, for example 100.00 plus
                        ' 50.00 gives 150.00.
                        If vTipoEmpresa = "5" Then
                            vWomField.Write(Replace(Format(CDbl(.Fields("VL_BASE_ICMS_PAUTA_ENTIDADE").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                            vWomField.Write(",")
                            ' The 12% is computed in Double before Format rounds it. A base of
                            ' 1234.56 gives 148.1472, which is written as "148.15".
                            vWomField.Write(Replace(Format(CDbl(.Fields("VL_BASE_ICMS_PAUTA_ENTIDADE").Value) * 12 / 100, "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        Else
                            vWomField.Write(Replace(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                            vWomField.Write(",")
                            ' The two taxes are added first and only the sum is rounded. For
                            ' example, 10.004 plus 5.004 gives 15.008, written as "15.01".
                            ' Rounding each value first would give 15.00.
                            vWomField.Write(Replace(Format(CDbl(.Fields("VL_ICMS").Value) + CDbl(.Fields("VL_ICMS_SUBST").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        End If

                        ' Both branches write two fields with a comma between them. This comma
                        ' follows whichever pair was written.
                        vWomField.Write(",")

                        ' When present, this value is written without quotes. When it is null, an
                        ' empty quoted field is written.
                        If Not IsDBNull(.Fields("DS_UF_CONSUMO_MATERIAL").Value) Then
                            vWomField.Write(.Fields("DS_UF_CONSUMO_MATERIAL").Value)
                        Else
                            vWomField.Write("""""")
                        End If

                        vWomField.WriteLine()

                        ' vContTipo40 keeps growing across the four passes and is not reset
                        ' between them.
                        vContTipo40 = vContTipo40 + 1

                        Me.ProgressBar.Value = Me.ProgressBar.Value + 1
                        Application.DoEvents()

                        .MoveNext()
                    End While
                End If
            End With

            'Gera Registro Tipo 40 - Outras Saídas.-------------------------------------------------------------------------------------------------------------------------------------
            With TBL_TIPO_40_NOTAS_FATURAMENTO
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Registro Tipo 40 - Outras Saídas."
                Application.DoEvents()
                ' State 1 means the recordset is open. Opening an ADO recordset that is already
                ' open raises an error, so the previous pass's set is closed first.
                If .State = 1 Then .Close()

                ' Other exits use the same dated filter. The rows from the sales pass are
                ' discarded by the Close above.
                vSQL = "SELECT * FROM DBO.SEL_EXPORTAR_SCANC_TIPO40_OUTRAS_SAIDAS WHERE (" & vWhere & ")"
                .Open(vSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                vSQL = String.Empty

                Call Procedures.Loading_Inicia()

                ' An empty result skips this pass only, and the other-entries pass still runs.
                If .RecordCount > 0 Then
                    Variaveis.st_Status.Text = "Aguarde... Gerando Registro Tipo 40 - Outras Saídas."
                    Application.DoEvents()
                    .MoveFirst()

                    Me.ProgressBar.Value = 0
                    Me.ProgressBar.Visible = True
                    Me.ProgressBar.Maximum = .RecordCount

                    Variaveis.st_Status.Text = "Gerando Arquivo."
                    Application.DoEvents()

                    While Not .EOF
                        vNrIE = Replace(.Fields("NR_IE").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, "-", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCNPJ = Replace(.Fields("NR_CPFCNPJ").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCEP = Replace(.Fields("NR_CEP").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, ".", "", 1, -1, CompareMethod.Binary)

                        vWomField.Write("40")
                        vWomField.Write(",")
                        ' In every type 40 and 45 line, the period field comes from the initial
                        ' date and not from the row's own issue date.
                        vWomField.Write(Format(DateAndTime.Month(CDate(Me.txt_DtInicial.Text)), "00") & DateAndTime.Year(CDate(Me.txt_DtInicial.Text)))
                        vWomField.Write(",")
                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")
                        vWomField.Write("""" & vNrIE & """")
                        vWomField.Write(",")
                        vWomField.Write("""" & .Fields("DS_UF").Value & """")
                        vWomField.Write(",")
                        vWomField.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "yyyyMMdd"))
                        vWomField.Write(",")
                        vWomField.Write(Format(CDbl(.Fields("CD_SINTEGRA").Value), "00"))
                        vWomField.Write(",")
                        vWomField.Write("""" & Format(CDbl(.Fields("NR_SERIE").Value), "000") & """")
                        vWomField.Write(",")
                        vWomField.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000"))
                        vWomField.Write(",")
                        vWomField.Write(Replace(.Fields("DS_CFOP").Value, ".", "", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(.Fields("CD_FRETE").Value)
                        vWomField.Write(",")

                        ' Same rule as in the sales pass: the carrier's digits when present, and
                        ' otherwise fourteen zeros.
                        If Not IsDBNull(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value) Then
                            vNrCNPJ = Replace(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value, "/", "", 1, -1, CompareMethod.Binary)
                            vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                            vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)
                        Else
                            vNrCNPJ = "00000000000000"
                        End If

                        ' Written unquoted, like the participant CNPJ earlier in the line.
                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("DS_UF_TRANSPORTADOR").Value) Then
                            vWomField.Write("""" & .Fields("DS_UF_TRANSPORTADOR").Value & """")
                        Else
                            vWomField.Write("""""")
                        End If

                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("NR_PLACA").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        If Not IsDBNull(.Fields("NR_PLACA_REBOQUE").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA_REBOQUE").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        If Not IsDBNull(.Fields("NR_PLACA_REBOQUE_EXTRA").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA_REBOQUE_EXTRA").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        ' Other exits also read CD_MATERIAL_INFORMANTE_ANP, quoted and without a
                        ' null test.
                        vWomField.Write("""" & .Fields("CD_MATERIAL_INFORMANTE_ANP").Value & """")
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE_GASOLINA_A").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(.Fields("NR_BASE_ICMSST_SCANC").Value)
                        vWomField.Write(",")
                        ' Other exits have no company-type branch. They always report the ST base
                        ' and ICMS plus ICMS ST.
                        vWomField.Write(Replace(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("VL_ICMS").Value) + CDbl(.Fields("VL_ICMS_SUBST").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("DS_UF_CONSUMO_MATERIAL").Value) Then
                            vWomField.Write(.Fields("DS_UF_CONSUMO_MATERIAL").Value)
                        Else
                            vWomField.Write("""""")
                        End If

                        vWomField.WriteLine()

                        ' Adds to the same total as the sales lines, so the totals line does not
                        ' tell the two passes apart.
                        vContTipo40 = vContTipo40 + 1

                        Me.ProgressBar.Value = Me.ProgressBar.Value + 1
                        Application.DoEvents()

                        .MoveNext()
                    End While
                End If
            End With

            'Gera Registro Tipo 40 - Entrada.------------------------------------------------------------------------------------------------------------------------------------
            With TBL_TIPO_40_NOTAS_FATURAMENTO
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Registro Tipo 40 - Outras Entradas."
                Application.DoEvents()
                ' This block reuses the type 40 recordset for the other-entries view, and the
                ' previous set is closed first.
                If .State = 1 Then .Close()

                ' Opened with the same filter, so a row appears only if it matches company, branch
                ' and the issue-date range.
                vSQL = "SELECT * FROM DBO.SEL_EXPORTAR_SCANC_TIPO40_OUTRAS_ENTRADAS WHERE (" & vWhere & ")"
                .Open(vSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                vSQL = String.Empty

                Call Procedures.Loading_Inicia()

                ' With no rows, the block is skipped and the recordset stays open until the
                ' purchases pass closes it.
                If .RecordCount > 0 Then
                    Variaveis.st_Status.Text = "Aguarde... Gerando Registro Tipo 40 - Outras Entradas."
                    Application.DoEvents()
                    .MoveFirst()

                    Me.ProgressBar.Value = 0
                    Me.ProgressBar.Visible = True
                    Me.ProgressBar.Maximum = .RecordCount

                    Variaveis.st_Status.Text = "Gerando Arquivo."
                    Application.DoEvents()

                    ' Same 24-field layout as the two passes above, field for field.
                    While Not .EOF
                        vNrIE = Replace(.Fields("NR_IE").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, "-", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCNPJ = Replace(.Fields("NR_CPFCNPJ").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCEP = Replace(.Fields("NR_CEP").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, ".", "", 1, -1, CompareMethod.Binary)

                        vWomField.Write("40")
                        vWomField.Write(",")
                        vWomField.Write(Format(DateAndTime.Month(CDate(Me.txt_DtInicial.Text)), "00") & DateAndTime.Year(CDate(Me.txt_DtInicial.Text)))
                        vWomField.Write(",")
                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")
                        vWomField.Write("""" & vNrIE & """")
                        vWomField.Write(",")
                        vWomField.Write("""" & .Fields("DS_UF").Value & """")
                        vWomField.Write(",")
                        vWomField.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "yyyyMMdd"))
                        vWomField.Write(",")
                        vWomField.Write(Format(CDbl(.Fields("CD_SINTEGRA").Value), "00"))
                        vWomField.Write(",")
                        vWomField.Write("""" & Format(CDbl(.Fields("NR_SERIE").Value), "000") & """")
                        vWomField.Write(",")
                        vWomField.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000"))
                        vWomField.Write(",")
                        vWomField.Write(Replace(.Fields("DS_CFOP").Value, ".", "", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(.Fields("CD_FRETE").Value)
                        vWomField.Write(",")

                        ' Same carrier rule again: fourteen zeros replace a null carrier CNPJ.
                        If Not IsDBNull(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value) Then
                            vNrCNPJ = Replace(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value, "/", "", 1, -1, CompareMethod.Binary)
                            vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                            vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)
                        Else
                            vNrCNPJ = "00000000000000"
                        End If

                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("DS_UF_TRANSPORTADOR").Value) Then
                            vWomField.Write("""" & .Fields("DS_UF_TRANSPORTADOR").Value & """")
                        Else
                            vWomField.Write("""""")
                        End If

                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("NR_PLACA").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        If Not IsDBNull(.Fields("NR_PLACA_REBOQUE").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA_REBOQUE").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        If Not IsDBNull(.Fields("NR_PLACA_REBOQUE_EXTRA").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA_REBOQUE_EXTRA").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        vWomField.Write("""" & .Fields("CD_MATERIAL_INFORMANTE_ANP").Value & """")
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE_GASOLINA_A").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(.Fields("NR_BASE_ICMSST_SCANC").Value)
                        vWomField.Write(",")
                        ' Like other exits, other entries always report the ST base and ICMS plus
                        ' ICMS ST, whatever the company type.
                        vWomField.Write(Replace(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("VL_ICMS").Value) + CDbl(.Fields("VL_ICMS_SUBST").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("DS_UF_CONSUMO_MATERIAL").Value) Then
                            vWomField.Write(.Fields("DS_UF_CONSUMO_MATERIAL").Value)
                        Else
                            vWomField.Write("""""")
                        End If

                        vWomField.WriteLine()

                        ' Other-entry lines count toward the same type 40 total.
                        vContTipo40 = vContTipo40 + 1

                        Me.ProgressBar.Value = Me.ProgressBar.Value + 1
                        Application.DoEvents()

                        .MoveNext()
                    End While
                End If
            End With

            'Gera Registro Tipo 40 - Compras.------------------------------------------------------------------------------------------------------------------------------------
            With TBL_TIPO_40_NOTAS_FATURAMENTO
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Registro Tipo 40 - Compras."
                Application.DoEvents()
                ' This block reuses the type 40 recordset for the purchases view, and the previous
                ' set is closed first.
                If .State = 1 Then .Close()

                ' Purchases come from their own view but use the same filter and the 24-field
                ' layout. They differ in the empty trailer plates and the branch pauta base.
                vSQL = "SELECT * FROM DBO.SEL_EXPORTAR_SCANC_TIPO40_NOTAS_COMPRA WHERE (" & vWhere & ")"
                .Open(vSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                vSQL = String.Empty

                Call Procedures.Loading_Inicia()

                ' An empty purchases view leaves vContTipo40 at whatever the first three passes
                ' produced.
                If .RecordCount > 0 Then
                    Variaveis.st_Status.Text = "Aguarde... Gerando Registro Tipo 40 - Compras."
                    Application.DoEvents()
                    .MoveFirst()

                    Me.ProgressBar.Value = 0
                    Me.ProgressBar.Visible = True
                    Me.ProgressBar.Maximum = .RecordCount

                    Variaveis.st_Status.Text = "Gerando Arquivo."
                    Application.DoEvents()

                    While Not .EOF
                        vNrIE = Replace(.Fields("NR_IE").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, "-", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCNPJ = Replace(.Fields("NR_CPFCNPJ").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCEP = Replace(.Fields("NR_CEP").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, ".", "", 1, -1, CompareMethod.Binary)

                        vWomField.Write("40")
                        vWomField.Write(",")
                        vWomField.Write(Format(DateAndTime.Month(CDate(Me.txt_DtInicial.Text)), "00") & DateAndTime.Year(CDate(Me.txt_DtInicial.Text)))
                        vWomField.Write(",")
                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")
                        vWomField.Write("""" & vNrIE & """")
                        vWomField.Write(",")
                        vWomField.Write("""" & .Fields("DS_UF").Value & """")
                        vWomField.Write(",")
                        vWomField.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "yyyyMMdd"))
                        vWomField.Write(",")
                        vWomField.Write(Format(CDbl(.Fields("CD_SINTEGRA").Value), "00"))
                        vWomField.Write(",")
                        vWomField.Write("""" & Format(CDbl(.Fields("NR_SERIE").Value), "000") & """")
                        vWomField.Write(",")
                        vWomField.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000"))
                        vWomField.Write(",")
                        vWomField.Write(Replace(.Fields("DS_CFOP").Value, ".", "", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(.Fields("CD_FRETE").Value)
                        vWomField.Write(",")

                        ' The carrier CNPJ follows the same digits-or-zeros rule as in the other
                        ' three passes.
                        If Not IsDBNull(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value) Then
                            vNrCNPJ = Replace(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value, "/", "", 1, -1, CompareMethod.Binary)
                            vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                            vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)
                        Else
                            vNrCNPJ = "00000000000000"
                        End If

                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("DS_UF_TRANSPORTADOR").Value) Then
                            vWomField.Write("""" & .Fields("DS_UF_TRANSPORTADOR").Value & """")
                        Else
                            vWomField.Write("""""")
                        End If

                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("NR_PLACA").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        ' Purchases always write the two trailer plates as empty fields, even if
                        ' the view has values for them.
                        vWomField.Write("""""")
                        vWomField.Write(",")
                        vWomField.Write("""""")
                        vWomField.Write(",")
                        ' The ANP code here is read from the same column as in the other type 40
                        ' passes.
                        vWomField.Write("""" & .Fields("CD_MATERIAL_INFORMANTE_ANP").Value & """")
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("VL_TOTAL").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE_GASOLINA_A").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        ' Written raw, as in the other passes, without Format or separator
                        ' replacement.
                        vWomField.Write(.Fields("NR_BASE_ICMSST_SCANC").Value)
                        vWomField.Write(",")

                        ' The purchase block uses the branch's pauta base
                        ' (VL_BASE_ICMS_PAUTA_FILIAL) where sales use the entity's. The 12% rule
                        ' is the same: a base of 1000.00 gives 120.00.
                        If vTipoEmpresa = "5" Then
                            vWomField.Write(Replace(Format(CDbl(.Fields("VL_BASE_ICMS_PAUTA_FILIAL").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                            vWomField.Write(",")
                            ' Same 12% as in sales, but applied to VL_BASE_ICMS_PAUTA_FILIAL. A
                            ' base of 2500.00 gives 300.00.
                            vWomField.Write(Replace(Format(CDbl(.Fields("VL_BASE_ICMS_PAUTA_FILIAL").Value) * 12 / 100, "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        Else
                            vWomField.Write(Replace(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                            vWomField.Write(",")
                            vWomField.Write(Replace(Format(CDbl(.Fields("VL_ICMS").Value) + CDbl(.Fields("VL_ICMS_SUBST").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        End If

                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("DS_UF_CONSUMO_MATERIAL").Value) Then
                            vWomField.Write(.Fields("DS_UF_CONSUMO_MATERIAL").Value)
                        Else
                            vWomField.Write("""""")
                        End If

                        vWomField.WriteLine()

                        ' After this pass, vContTipo40 holds the lines of all four type 40 passes.
                        vContTipo40 = vContTipo40 + 1

                        Me.ProgressBar.Value = Me.ProgressBar.Value + 1
                        Application.DoEvents()

                        .MoveNext()
                    End While
                End If
            End With

            'Gera Registro Tipo 45 - Vendas.-------------------------------------------------------------------------------------------------------------------------------------
            With TBL_TIPO_45_NOTAS_FATURAMENTO
                ' This recordset has never been opened yet, so the check finds it closed and skips
                ' the Close.
                If .State = 1 Then .Close()

                ' Type 45 starts here, and every later block writes into the same open file, after
                ' all the type 40 lines.
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Registro Tipo 45 - Venda."
                Application.DoEvents()
                ' Uses the same dated filter as type 40. Its rows add diesel A, biodiesel and rate
                ' fields, plus an optional origin group.
                vSQL = "SELECT * FROM DBO.SEL_EXPORTAR_SCANC_TIPO45_NOTAS_FATURAMENTO WHERE (" & vWhere & ")"
                .Open(vSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                vSQL = String.Empty

                Call Procedures.Loading_Inicia()

                ' An empty type 45 sales view skips only this pass, and the entries pass still
                ' runs.
                If .RecordCount > 0 Then
                    Variaveis.st_Status.Text = "Aguarde... Gerando Registro Tipo 45 - Venda."
                    Application.DoEvents()
                    .MoveFirst()

                    Me.ProgressBar.Value = 0
                    Me.ProgressBar.Visible = True
                    Me.ProgressBar.Maximum = .RecordCount

                    Variaveis.st_Status.Text = "Gerando Arquivo."
                    Application.DoEvents()

                    While Not .EOF
                        vNrIE = Replace(.Fields("NR_IE").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, "-", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCNPJ = Replace(.Fields("NR_CPFCNPJ").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCEP = Replace(.Fields("NR_CEP").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, ".", "", 1, -1, CompareMethod.Binary)

                        ' A type 45 line has 25 fixed fields ending with UF_CONSUMO, and 28 when
                        ' the product code is in the list further down.
                        vWomField.Write("45")
                        vWomField.Write(",")
                        ' The first sixteen fields, up to the extra trailer plate, follow the type
                        ' 40 order and formatting exactly.
                        vWomField.Write(Format(DateAndTime.Month(CDate(Me.txt_DtInicial.Text)), "00") & DateAndTime.Year(CDate(Me.txt_DtInicial.Text)))
                        vWomField.Write(",")
                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")
                        vWomField.Write("""" & vNrIE & """")
                        vWomField.Write(",")
                        vWomField.Write("""" & .Fields("DS_UF").Value & """")
                        vWomField.Write(",")
                        vWomField.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "yyyyMMdd"))
                        vWomField.Write(",")
                        vWomField.Write(Format(CDbl(.Fields("CD_SINTEGRA").Value), "00"))
                        vWomField.Write(",")
                        vWomField.Write("""" & Format(CDbl(.Fields("NR_SERIE").Value), "000") & """")
                        vWomField.Write(",")
                        vWomField.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000"))
                        vWomField.Write(",")
                        vWomField.Write(Replace(.Fields("DS_CFOP").Value, ".", "", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(.Fields("CD_FRETE").Value)
                        vWomField.Write(",")

                        ' The carrier CNPJ again falls back to fourteen zeros when it is null.
                        If Not IsDBNull(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value) Then
                            vNrCNPJ = Replace(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value, "/", "", 1, -1, CompareMethod.Binary)
                            vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                            vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)
                        Else
                            vNrCNPJ = "00000000000000"
                        End If

                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("DS_UF_TRANSPORTADOR").Value) Then
                            vWomField.Write("""" & .Fields("DS_UF_TRANSPORTADOR").Value & """")
                        Else
                            vWomField.Write("""""")
                        End If
                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("NR_PLACA").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        If Not IsDBNull(.Fields("NR_PLACA_REBOQUE").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA_REBOQUE").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        If Not IsDBNull(.Fields("NR_PLACA_REBOQUE_EXTRA").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA_REBOQUE_EXTRA").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        ' Type 45 reads CD_MATERIAL_ANP, where type 40 reads
                        ' CD_MATERIAL_INFORMANTE_ANP.
                        vWomField.Write("""" & .Fields("CD_MATERIAL_ANP").Value & """")
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        ' Diesel A and biodiesel quantities are written separately with three
                        ' decimals, using a dot as the separator.
                        vWomField.Write(Replace(Format(CDbl(.Fields("QT_DIESEL_A").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE_BIODIESEL").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        ' The rate is written with four decimals, for example 1.1 becomes
                        ' "1.1000". The other ICMS values use two and the quantities use three.
                        vWomField.Write(Replace(Format(CDbl(.Fields("AL_ADREM").Value), "0.0000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        ' Both ICMS amounts use two decimals with a dot, like the money fields in
                        ' type 40.
                        vWomField.Write(Replace(Format(CDbl(.Fields("VL_ICMS_DIESEL_A").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("VL_ICMS_BIODIESEL").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        ' TP_ICMS_NF is written raw, without quotes or formatting.
                        vWomField.Write(.Fields("TP_ICMS_NF").Value)
                        vWomField.Write(",")

                        ' UF_CONSUMO is the last fixed field and has no comma after it. The
                        ' optional origin group below writes its own leading comma.
                        If Not IsDBNull(.Fields("UF_CONSUMO").Value) Then
                            ' UF_CONSUMO is quoted here, while DS_UF_CONSUMO_MATERIAL in type 40
                            ' is written bare.
                            vWomField.Write("""" & .Fields("UF_CONSUMO").Value & """")
                        Else
                            vWomField.Write("""""")
                        End If

                        ' Only these five material codes get three more fields: origin, origin UF
                        ' and the originating percentage. Every other product ends after
                        ' UF_CONSUMO, so type 45 lines do not all have the same number of fields.
                        If .Fields("CD_MATERIAL_ANP").Value = "820101001" Or .Fields("CD_MATERIAL_ANP").Value = "820101012" Or .Fields("CD_MATERIAL_ANP").Value = "820101013" Or
                           .Fields("CD_MATERIAL_ANP").Value = "820101033" Or .Fields("CD_MATERIAL_ANP").Value = "820101034" Then

                            ' The leading comma attaches the optional group to the UF_CONSUMO
                            ' field.
                            vWomField.Write(",")
                            ' CD_ORIGEM is written raw and has no null test, unlike the origin UF
                            ' that follows it.
                            vWomField.Write(.Fields("CD_ORIGEM").Value)
                            vWomField.Write(",")

                            ' A null origin UF becomes an empty quoted field, and the percentage
                            ' still follows after the next comma.
                            If Not IsDBNull(.Fields("UF_ORIGEM_MATERIAL").Value) Then
                                vWomField.Write("""" & .Fields("UF_ORIGEM_MATERIAL").Value & """")
                            Else
                                vWomField.Write("""""")
                            End If

                            vWomField.Write(",")
                            ' The originating percentage is written with two decimals, using a dot
                            ' as the separator.
                            vWomField.Write(Replace(Format(CDbl(.Fields("PR_ORIGINARIO_UF").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        End If

                        vWomField.WriteLine()
                        ' One increment per line, whether the line has 25 fields or 28.
                        vContTipo45 = vContTipo45 + 1

                        Me.ProgressBar.Value = Me.ProgressBar.Value + 1
                        Application.DoEvents()

                        .MoveNext()
                    End While
                End If
            End With

            'Gera Registro Tipo 45 - Entradas.-----------------------------------------------------------------------------------------------------------------------------------
            With TBL_TIPO_45_NOTAS_FATURAMENTO
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Registro Tipo 45 - Entradas."
                Application.DoEvents()
                ' This block reuses the type 45 sales recordset, so it has to be closed before it
                ' is reopened on the entries view.
                If .State = 1 Then .Close()

                ' The entries view feeds the same type 45 layout. Only the product-code list for
                ' the origin group differs from the sales pass.
                vSQL = "SELECT * FROM DBO.SEL_EXPORTAR_SCANC_TIPO45_NOTAFISCAL_ENTRADA WHERE (" & vWhere & ")"
                .Open(vSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                vSQL = String.Empty

                Call Procedures.Loading_Inicia()

                ' An empty entries view skips only this pass.
                If .RecordCount > 0 Then
                    Variaveis.st_Status.Text = "Aguarde... Gerando Registro Tipo 45 - Entradas."
                    Application.DoEvents()
                    .MoveFirst()

                    Me.ProgressBar.Value = 0
                    Me.ProgressBar.Visible = True
                    Me.ProgressBar.Maximum = .RecordCount

                    Variaveis.st_Status.Text = "Gerando Arquivo."
                    Application.DoEvents()

                    While Not .EOF
                        vNrIE = Replace(.Fields("NR_IE").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, "-", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCNPJ = Replace(.Fields("NR_CPFCNPJ").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCEP = Replace(.Fields("NR_CEP").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, ".", "", 1, -1, CompareMethod.Binary)

                        ' Same layout of 25 or 28 fields as the type 45 sales pass.
                        vWomField.Write("45")
                        vWomField.Write(",")
                        vWomField.Write(Format(DateAndTime.Month(CDate(Me.txt_DtInicial.Text)), "00") & DateAndTime.Year(CDate(Me.txt_DtInicial.Text)))
                        vWomField.Write(",")
                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")
                        vWomField.Write("""" & vNrIE & """")
                        vWomField.Write(",")
                        vWomField.Write("""" & .Fields("DS_UF").Value & """")
                        vWomField.Write(",")
                        vWomField.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "yyyyMMdd"))
                        vWomField.Write(",")
                        vWomField.Write(Format(CDbl(.Fields("CD_SINTEGRA").Value), "00"))
                        vWomField.Write(",")
                        vWomField.Write("""" & Format(CDbl(.Fields("NR_SERIE").Value), "000") & """")
                        vWomField.Write(",")
                        vWomField.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000"))
                        vWomField.Write(",")
                        vWomField.Write(Replace(.Fields("DS_CFOP").Value, ".", "", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(.Fields("CD_FRETE").Value)
                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value) Then
                            vNrCNPJ = Replace(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value, "/", "", 1, -1, CompareMethod.Binary)
                            vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                            vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)
                        Else
                            vNrCNPJ = "00000000000000"
                        End If

                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("DS_UF_TRANSPORTADOR").Value) Then
                            vWomField.Write("""" & .Fields("DS_UF_TRANSPORTADOR").Value & """")
                        Else
                            vWomField.Write("""""")
                        End If
                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("NR_PLACA").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        If Not IsDBNull(.Fields("NR_PLACA_REBOQUE").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA_REBOQUE").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        If Not IsDBNull(.Fields("NR_PLACA_REBOQUE_EXTRA").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA_REBOQUE_EXTRA").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        ' As in sales, the ANP code is quoted here and also decides the optional
                        ' group below.
                        vWomField.Write("""" & .Fields("CD_MATERIAL_ANP").Value & """")
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("QT_DIESEL_A").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE_BIODIESEL").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("AL_ADREM").Value), "0.0000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("VL_ICMS_DIESEL_A").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("VL_ICMS_BIODIESEL").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(.Fields("TP_ICMS_NF").Value)
                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("UF_CONSUMO").Value) Then
                            vWomField.Write("""" & .Fields("UF_CONSUMO").Value & """")
                        Else
                            vWomField.Write("""""")
                        End If

                        ' Entries test a longer list than sales: the same five codes plus twelve
                        ' more. A product in the longer list gets origin fields on entry lines but
                        ' not on sale lines.
                        If .Fields("CD_MATERIAL_ANP").Value = "820101001" Or .Fields("CD_MATERIAL_ANP").Value = "820101012" Or .Fields("CD_MATERIAL_ANP").Value = "820101013" Or
                           .Fields("CD_MATERIAL_ANP").Value = "820101033" Or .Fields("CD_MATERIAL_ANP").Value = "820101034" Or .Fields("CD_MATERIAL_ANP").Value = "320102001" Or
                           .Fields("CD_MATERIAL_ANP").Value = "320102002" Or .Fields("CD_MATERIAL_ANP").Value = "320102003" Or .Fields("CD_MATERIAL_ANP").Value = "320102005" Or
                           .Fields("CD_MATERIAL_ANP").Value = "320103001" Or .Fields("CD_MATERIAL_ANP").Value = "320103002" Or .Fields("CD_MATERIAL_ANP").Value = "320103003" Or
                           .Fields("CD_MATERIAL_ANP").Value = "320301001" Or .Fields("CD_MATERIAL_ANP").Value = "320301002" Or .Fields("CD_MATERIAL_ANP").Value = "810102001" Or
                           .Fields("CD_MATERIAL_ANP").Value = "810102003" Or .Fields("CD_MATERIAL_ANP").Value = "810102004" Then

                            ' The leading comma joins the origin group to UF_CONSUMO, as in the
                            ' sales pass.
                            vWomField.Write(",")
                            vWomField.Write(.Fields("CD_ORIGEM").Value)
                            vWomField.Write(",")

                            If Not IsDBNull(.Fields("UF_ORIGEM_MATERIAL").Value) Then
                                vWomField.Write("""" & .Fields("UF_ORIGEM_MATERIAL").Value & """")
                            Else
                                vWomField.Write("""""")
                            End If

                            vWomField.Write(",")
                            vWomField.Write(Replace(Format(CDbl(.Fields("PR_ORIGINARIO_UF").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        End If

                        vWomField.WriteLine()

                        ' Entry lines add to the same type 45 total as the sales lines.
                        vContTipo45 = vContTipo45 + 1

                        Me.ProgressBar.Value = Me.ProgressBar.Value + 1
                        Application.DoEvents()

                        .MoveNext()
                    End While
                End If
            End With

            'Gera Registro Tipo 45 - Outras Entradas.----------------------------------------------------------------------------------------------------------------------------
            With TBL_TIPO_45_NOTAS_FATURAMENTO
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Registro Tipo 45 - Outras Entradas."
                Application.DoEvents()
                ' This block reuses the same recordset again for the other-entries view, so the
                ' close comes first.
                If .State = 1 Then .Close()

                ' Other entries use the same filter and the same type 45 layout as the entries
                ' pass.
                vSQL = "SELECT * FROM DBO.SEL_EXPORTAR_SCANC_TIPO45_OUTRAS_NOTAS_ENTRADA WHERE (" & vWhere & ")"
                .Open(vSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                vSQL = String.Empty

                Call Procedures.Loading_Inicia()

                ' An empty result skips this last data pass, and control goes straight to the
                ' totals line.
                If .RecordCount > 0 Then
                    Variaveis.st_Status.Text = "Aguarde... Gerando Registro Tipo 45 - Outras Entradas."
                    Application.DoEvents()
                    .MoveFirst()

                    Me.ProgressBar.Value = 0
                    Me.ProgressBar.Visible = True
                    Me.ProgressBar.Maximum = .RecordCount

                    Variaveis.st_Status.Text = "Gerando Arquivo."
                    Application.DoEvents()

                    While Not .EOF
                        vNrIE = Replace(.Fields("NR_IE").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, "-", "", 1, -1, CompareMethod.Binary)
                        vNrIE = Replace(vNrIE, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCNPJ = Replace(.Fields("NR_CPFCNPJ").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)

                        vNrCEP = Replace(.Fields("NR_CEP").Value, "/", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, "-", "", 1, -1, CompareMethod.Binary)
                        vNrCEP = Replace(vNrCEP, ".", "", 1, -1, CompareMethod.Binary)

                        vWomField.Write("45")
                        vWomField.Write(",")
                        vWomField.Write(Format(DateAndTime.Month(CDate(Me.txt_DtInicial.Text)), "00") & DateAndTime.Year(CDate(Me.txt_DtInicial.Text)))
                        vWomField.Write(",")
                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")
                        vWomField.Write("""" & vNrIE & """")
                        vWomField.Write(",")
                        vWomField.Write("""" & .Fields("DS_UF").Value & """")
                        vWomField.Write(",")
                        vWomField.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "yyyyMMdd"))
                        vWomField.Write(",")
                        vWomField.Write(Format(CDbl(.Fields("CD_SINTEGRA").Value), "00"))
                        vWomField.Write(",")
                        vWomField.Write("""" & Format(CDbl(.Fields("NR_SERIE").Value), "000") & """")
                        vWomField.Write(",")
                        vWomField.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000"))
                        vWomField.Write(",")
                        vWomField.Write(Replace(.Fields("DS_CFOP").Value, ".", "", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(.Fields("CD_FRETE").Value)
                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value) Then
                            vNrCNPJ = Replace(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value, "/", "", 1, -1, CompareMethod.Binary)
                            vNrCNPJ = Replace(vNrCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                            vNrCNPJ = Replace(vNrCNPJ, ".", "", 1, -1, CompareMethod.Binary)
                        Else
                            vNrCNPJ = "00000000000000"
                        End If

                        vWomField.Write(vNrCNPJ)
                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("DS_UF_TRANSPORTADOR").Value) Then
                            vWomField.Write("""" & .Fields("DS_UF_TRANSPORTADOR").Value & """")
                        Else
                            vWomField.Write("""""")
                        End If

                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("NR_PLACA").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        If Not IsDBNull(.Fields("NR_PLACA_REBOQUE").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA_REBOQUE").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        If Not IsDBNull(.Fields("NR_PLACA_REBOQUE_EXTRA").Value) Then
                            vWomField.Write("""" & .Fields("NR_PLACA_REBOQUE_EXTRA").Value & """")
                            vWomField.Write(",")
                        Else
                            vWomField.Write("""""")
                            vWomField.Write(",")
                        End If

                        ' The ANP code is quoted and is tested against the same longer list as in
                        ' the entries pass.
                        vWomField.Write("""" & .Fields("CD_MATERIAL_ANP").Value & """")
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("QT_DIESEL_A").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("NR_QUANTIDADE_BIODIESEL").Value), "0.000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("AL_ADREM").Value), "0.0000"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("VL_ICMS_DIESEL_A").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(Replace(Format(CDbl(.Fields("VL_ICMS_BIODIESEL").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        vWomField.Write(",")
                        vWomField.Write(.Fields("TP_ICMS_NF").Value)
                        vWomField.Write(",")

                        If Not IsDBNull(.Fields("UF_CONSUMO").Value) Then
                            vWomField.Write("""" & .Fields("UF_CONSUMO").Value & """")
                        Else
                            vWomField.Write("""""")
                        End If

                        ' Same code list as the entries block. Keep the two lists identical if
                        ' either one changes.
                        If .Fields("CD_MATERIAL_ANP").Value = "820101001" Or .Fields("CD_MATERIAL_ANP").Value = "820101012" Or .Fields("CD_MATERIAL_ANP").Value = "820101013" Or
                           .Fields("CD_MATERIAL_ANP").Value = "820101033" Or .Fields("CD_MATERIAL_ANP").Value = "820101034" Or .Fields("CD_MATERIAL_ANP").Value = "320102001" Or
                           .Fields("CD_MATERIAL_ANP").Value = "320102002" Or .Fields("CD_MATERIAL_ANP").Value = "320102003" Or .Fields("CD_MATERIAL_ANP").Value = "320102005" Or
                           .Fields("CD_MATERIAL_ANP").Value = "320103001" Or .Fields("CD_MATERIAL_ANP").Value = "320103002" Or .Fields("CD_MATERIAL_ANP").Value = "320103003" Or
                           .Fields("CD_MATERIAL_ANP").Value = "320301001" Or .Fields("CD_MATERIAL_ANP").Value = "320301002" Or .Fields("CD_MATERIAL_ANP").Value = "810102001" Or
                           .Fields("CD_MATERIAL_ANP").Value = "810102003" Or .Fields("CD_MATERIAL_ANP").Value = "810102004" Then

                            vWomField.Write(",")
                            vWomField.Write(.Fields("CD_ORIGEM").Value)
                            vWomField.Write(",")

                            ' A null origin UF becomes an empty quoted field, as in the other two
                            ' type 45 passes.
                            If Not IsDBNull(.Fields("UF_ORIGEM_MATERIAL").Value) Then
                                vWomField.Write("""" & .Fields("UF_ORIGEM_MATERIAL").Value & """")
                            Else
                                vWomField.Write("""""")
                            End If

                            vWomField.Write(",")
                            vWomField.Write(Replace(Format(CDbl(.Fields("PR_ORIGINARIO_UF").Value), "0.00"), ",", ".", 1, -1, CompareMethod.Binary))
                        End If

                        vWomField.WriteLine()

                        ' After this pass, vContTipo45 holds the lines of all three type 45
                        ' passes.
                        vContTipo45 = vContTipo45 + 1

                        Me.ProgressBar.Value = Me.ProgressBar.Value + 1
                        Application.DoEvents()

                        .MoveNext()
                    End While
                End If

            End With

            ' Totals record: the company CNPJ, then pairs of record type and count for 10, 20, 40,
            ' 45, 60, 62, 70, 80 and 90, then 99 with the grand total. Every counter must be
            ' incremented exactly once per line written, or these figures stop matching the body
            ' of the file.
            vWomField.Write("90")
            ' The totals line has 22 fields: "90", the company CNPJ, nine type-and-count pairs,
            ' then "99" and the grand total.
            vWomField.Write(",")
            ' Holds the digits taken from the type 10 row. When the type 10 view returns no row it
            ' is still empty, and this field is written empty.
            vWomField.Write(vNrCNPJEmpresa)
            vWomField.Write(",")
            vWomField.Write("10")
            vWomField.Write(",")
            ' Int64 counts are written as plain digits with no padding, so 3 becomes "3".
            vWomField.Write(vContTIPO10)
            vWomField.Write(",")
            vWomField.Write("20")
            vWomField.Write(",")
            vWomField.Write(vContTIPO20)
            vWomField.Write(",")
            vWomField.Write("40")
            vWomField.Write(",")
            ' The combined count of the four type 40 passes.
            vWomField.Write(vContTipo40)
            vWomField.Write(",")
            vWomField.Write("45")
            vWomField.Write(",")
            ' The combined count of the three type 45 passes.
            vWomField.Write(vContTipo45)
            vWomField.Write(",")
            vWomField.Write("60")
            vWomField.Write(",")
            ' Zero on every run, because no type 60 line is written.
            vWomField.Write(vContTipo60)
            vWomField.Write(",")
            vWomField.Write("62")
            vWomField.Write(",")
            vWomField.Write(vContTipo62)
            vWomField.Write(",")
            vWomField.Write("70")
            vWomField.Write(",")
            vWomField.Write(vContTipo70)
            vWomField.Write(",")
            vWomField.Write("80")
            vWomField.Write(",")
            vWomField.Write(vContTipo80)
            vWomField.Write(",")
            vWomField.Write("90")
            vWomField.Write(",")
            ' Always 1 here, for this totals line itself.
            vWomField.Write(vContTIPO90)
            vWomField.Write(",")
            vWomField.Write("99")
            vWomField.Write(",")
            ' Total of all record lines in the file, the type 90 line included. For example, 1
            ' type 10, 3 type 20, 10 type 40 and 4 type 45 records, with zeros for 60 to 80 and 1
            ' for type 90, give 19.
            vWomField.Write(vContTIPO10 + vContTIPO20 + vContTipo40 + vContTipo45 + vContTipo60 + vContTipo62 + vContTipo70 + vContTipo80 + vContTIPO90)
            ' The totals line ends with a line terminator, like every other record.
            vWomField.WriteLine()

            ' It is read only on the next line, right after being set.
            vHoraFinal = Now
            vTempoDecorrido = vHoraFinal.Subtract(vHoraInicial)
            ' Nodes are appended and this method never clears them, so each run adds five more
            ' below the earlier ones.
            Me.TreeView.Nodes.Add("Informações Arquivo.")
            Me.TreeView.Nodes.Add("Arquivo Gerado: " & Me.txt_Caminho_Arquivo.Text & "\" & vNomeArquivo & ".txt")
            ' TotalMinutes and TotalSeconds each give the whole duration, not a split into parts.
            ' For example, 90 seconds shows 1.500000 minutes and 90.000000 seconds.
            Me.TreeView.Nodes.Add("Tempo decorrido: " & vTempoDecorrido.TotalMinutes.ToString("0.000000") & " minutos e " & vTempoDecorrido.TotalSeconds.ToString("0.000000") & " segundos")
            Me.TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            ' The empty node separates this run's entries from those of a later run.
            Me.TreeView.Nodes.Add("")

            vHoraInicial = Now
            vTempoDecorrido = vHoraInicial.Subtract(vHoraInicial)
            vTempoDecorrido = Nothing

            'Limpa Variáveis da Memoria.-----------------------------------------------------------------------------------------------------------------------------------------
            vNomeArquivo = String.Empty
            vArquivoTXT = String.Empty

            ' Closing flushes the writer's buffer. Until this line the file on disk may be missing
            ' its last lines, the totals record included.
            vWomField.Close()

            ' Closing a recordset that is not open raises an error, hence the State check before
            ' each Close.
            If TBL_TIPO_10.State = 1 Then TBL_TIPO_10.Close()
            ' The references are dropped after closing. The IsNot Nothing tests in the Catch cover
            ' a failure that happens after this point.
            TBL_TIPO_10 = Nothing
            If TBL_TIPO_20.State = 1 Then TBL_TIPO_20.Close()
            TBL_TIPO_20 = Nothing
            If TBL_TIPO_40_NOTAS_FATURAMENTO.State = 1 Then TBL_TIPO_40_NOTAS_FATURAMENTO.Close()
            TBL_TIPO_40_NOTAS_FATURAMENTO = Nothing
            If TBL_TIPO_45_NOTAS_FATURAMENTO.State = 1 Then TBL_TIPO_45_NOTAS_FATURAMENTO.Close()
            TBL_TIPO_45_NOTAS_FATURAMENTO = Nothing
            If TBL_TIPO_45_NOTASENTRADA.State = 1 Then TBL_TIPO_45_NOTASENTRADA.Close()
            TBL_TIPO_45_NOTASENTRADA = Nothing
            If TBL_TIPO_45_OUTRASENTRADAS.State = 1 Then TBL_TIPO_45_OUTRASENTRADAS.Close()
            TBL_TIPO_45_OUTRASENTRADAS = Nothing
            If TBL_Pavimentacao.State = 1 Then TBL_Pavimentacao.Close()
            TBL_Pavimentacao = Nothing
            If TBL_ESTQ_SAIDA.State = 1 Then TBL_ESTQ_SAIDA.Close()
            TBL_ESTQ_SAIDA = Nothing
            If TBL_ESTQ_SAIDA_ITENS.State = 1 Then TBL_ESTQ_SAIDA_ITENS.Close()
            TBL_ESTQ_SAIDA_ITENS = Nothing

            vSQL = String.Empty
            vWhere = String.Empty
            vNrCNPJ = String.Empty
            vNrIEST = String.Empty
            vNrIE = String.Empty

            ' The bar is hidden only on success. On the error path it keeps its last state.
            Me.ProgressBar.Visible = False

            ' The only Loading_Fim on the success path, after every block has finished.
            Call Procedures.Loading_Fim()

            ' Set last, after the file is closed and the bar is hidden.
            Variaveis.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' The loading indicator is ended on the error path too, so the form does not stay in
            ' its busy state.
            Call Procedures.Loading_Fim()
            ' Closing here flushes whatever was written before the error. The partial file stays
            ' on disk under the same name.
            If vWomField IsNot Nothing Then vWomField.Close()

            ' The IsNot Nothing guard matters when the failure comes after the success path has
            ' already set these references to Nothing.
            If TBL_TIPO_10 IsNot Nothing AndAlso TBL_TIPO_10.State = 1 Then TBL_TIPO_10.Close()
            If TBL_TIPO_20 IsNot Nothing AndAlso TBL_TIPO_20.State = 1 Then TBL_TIPO_20.Close()
            If TBL_TIPO_40_NOTAS_FATURAMENTO IsNot Nothing AndAlso TBL_TIPO_40_NOTAS_FATURAMENTO.State = 1 Then TBL_TIPO_40_NOTAS_FATURAMENTO.Close()
            If TBL_TIPO_45_NOTAS_FATURAMENTO IsNot Nothing AndAlso TBL_TIPO_45_NOTAS_FATURAMENTO.State = 1 Then TBL_TIPO_45_NOTAS_FATURAMENTO.Close()

            ' GetCurrentMethod.Name adds this method's name to the message, so the error shows
            ' where the export failed.
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
#End Region
End Class

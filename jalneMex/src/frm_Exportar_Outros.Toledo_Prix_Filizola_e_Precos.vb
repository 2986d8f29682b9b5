' Exports active, non-service materials to three text files in the folder typed in
' txt_Caminho_Arquivo. TXITENS.txt and CADTXT.txt are fixed-width, and PRICETAB.txt is
' pipe-delimited. Each generator runs the same steps in order: create the folder if missing,
' truncate the file, build SQL from the form's filter fields, and open a client-side ADO recordset
' on the shared CnBanco connection. It stops with a message if no rows come back; otherwise it
' writes one line per row while advancing ProgressBar, then logs the path and elapsed time to
' TreeView. The two fixed-width generators price each row through BuscarValorVenda, which prefers
' an active promotional value, while cmb_UsarTabelaPreco chooses between the material's own sale
' price and a price table.
Imports ADODB
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FileIO
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Interfaces
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Materiais

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

#Region "Código Genérico"

    ''' <summary>
    ''' Writes TXITENS.txt with one 70-character line per material: "01", "01", the X_INTEIRA flag
    ''' (1), the material code (6), the price (6), the validity days (3) and the description (50). A
    ''' single query supplies the validity days and, at cmb_UsarTabelaPreco index 1, the price-table
    ''' price.
    ''' </summary>
    Private Sub Gerar_Arquivo_Toledo_Prix()

        Dim ST_ARQUIVO As String = "TXITENS"
        Dim ST_NOME_COMPLETO_ARQUIVO As String = txt_Caminho_Arquivo.Text + "\" + ST_ARQUIVO + ".txt"

        Dim SW_ARQUIVO As StreamWriter = Nothing
        Dim RS_CADASTROS As ADODB.Recordset = New ADODB.Recordset

        Try

            If Not Directory.Exists(txt_Caminho_Arquivo.Text) Then
                System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            End If

            ' The file is created or truncated here, before any query, so a run that finds no rows
            ' leaves an empty TXITENS.txt. ASCII encoding writes any non-ASCII character of a
            ' description as "?".
            SW_ARQUIVO = New StreamWriter(ST_NOME_COMPLETO_ARQUIVO, False, System.Text.Encoding.ASCII)

            Dim DA_START_EXECUCAO As Date = Now
            ' Static keeps this value between calls, but each run assigns it before reading it, so
            ' an earlier run never affects the elapsed time.
            Static DA_END_EXECUCAO As Date
            Dim DA_DIFF_EXECUCAO As TimeSpan
            Dim ST_FILTRO As String
            Dim ST_SQL As String
            Dim ST_EAN As String = String.Empty

            'Código específico

            RS_CADASTROS.ActiveConnection = CnBanco
            RS_CADASTROS.CursorLocation = CursorLocationEnum.adUseClientBatch

            With RS_CADASTROS

                ' Every later filter clause is ANDed onto this base, so only active, non-service
                ' materials can be exported.
                ST_FILTRO = "(TBL_MATERIAIS.X_ATIVO = 1) AND (TBL_MATERIAIS.X_SERVICO = 0)"

                ' Each list field keeps only digits and semicolons, and each semicolon becomes an
                ' OR on the same column inside the parentheses; for "12;34" this appends " AND
                ' (TBL_MATERIAIS.CD_MATERIAL = 12 OR TBL_MATERIAIS.CD_MATERIAL = 34)".
                If Trim$(txt_Produto.Text) <> "" Then
                    ST_FILTRO &= String.Format(" AND (TBL_MATERIAIS.CD_MATERIAL = {0})", Replace(Regex.Replace(Me.txt_Produto.Text, "[^0-9;]", ""), ";", " OR TBL_MATERIAIS.CD_MATERIAL = "))
                End If

                If Trim$(txt_SubGrupo.Text) <> "" Then
                    ST_FILTRO &= String.Format(" AND (TBL_MATERIAIS.CD_SUBGRUPO = {0})", Replace(Regex.Replace(Me.txt_SubGrupo.Text, "[^0-9;]", ""), ";", " OR  dbo.TBL_MATERIAIS.CD_SUBGRUPO = "))
                End If

                If Trim$(txt_Marca.Text) <> "" Then
                    ST_FILTRO &= String.Format(" AND (TBL_MATERIAIS.CD_MARCA = {0})", Replace(Regex.Replace(Me.txt_Marca.Text, "[^0-9;]", ""), ";", " OR dbo.TBL_MATERIAIS.CD_MARCA = "))
                End If

                If Not String.IsNullOrEmpty(txt_Unidade.Text.Trim()) Then
                    ST_FILTRO &= String.Format(" AND (TBL_MATERIAIS_UNIDADE.CD_UNIDADE = {0})", Replace(Regex.Replace(Me.txt_Unidade.Text, "[^0-9;]", ""), ";", " OR dbo.TBL_MATERIAIS_UNIDADE.CD_UNIDADE = "))
                End If

                ' Company and branch filters are added only at index 1, the only case in which the
                ' price-table joins below exist.
                If cmb_UsarTabelaPreco.SelectedIndex = 1 Then

                    If Trim$(txt_Empresa.Text) <> "" Then
                        ST_FILTRO &= String.Format(" AND (TBL_TABELA_PRECOS.CD_EMPRESA = {0})", Replace(Regex.Replace(Me.txt_Empresa.Text, "[^0-9;]", ""), ";", " OR TBL_TABELA_PRECOS.CD_EMPRESA = "))
                    End If

                    If Trim$(txt_Filial.Text) <> "" Then
                        ST_FILTRO &= String.Format(" AND (TBL_TABELA_PRECOS.CD_FILIAL = {0})", Replace(Regex.Replace(Me.txt_Filial.Text, "[^0-9;]", ""), ";", " OR TBL_TABELA_PRECOS.CD_FILIAL = "))
                    End If

                End If
                Dim sql As New StringBuilder
                sql.AppendLine("SELECT TBL_MATERIAIS.CD_MATERIAL,")
                sql.AppendLine("       TBL_MATERIAIS.DS_MATERIAL,")
                sql.AppendLine("       TBL_MATERIAIS.CD_UNIDADE,")
                sql.AppendLine("       TBL_MATERIAIS.VL_VENDA,")
                ' The CASE turns X_INTEIRA into the text '0' or '1', which is written unchanged as
                ' the one-character flag of each line.
                sql.AppendLine("       CASE TBL_MATERIAIS_UNIDADE.X_INTEIRA")
                sql.AppendLine("           WHEN 0 THEN '0'")
                sql.AppendLine("           ELSE '1'")
                sql.AppendLine("       END AS X_INTEIRA,")
                ' ISNULL gives 0 for a material with no additional-data row, so the validity
                ' branch below writes "000" for it.
                sql.AppendLine("       ISNULL(TBL_MATERIAIS_DADOS_ADICIONAIS.NR_DIAS_VALIDADE, 0) AS NR_DIAS_VALIDADE,")
                ' ISNULL makes a material with no price-table item come through as 0.
                ' BuscarValorVenda turns that into "0000000" unless a promotion exists. The base
                ' price joins no price-table item, so a material in several tables comes once.
                sql.AppendLine(IIf(cmb_UsarTabelaPreco.SelectedIndex = 1, "       ISNULL(TBL_TABELA_PRECOS_ITENS.VL_UNITARIO,0) AS VL_UNITARIO", "       0 AS VL_UNITARIO"))
                sql.AppendLine("FROM TBL_MATERIAIS")
                sql.AppendLine("JOIN TBL_MATERIAIS_UNIDADE ON TBL_MATERIAIS.CD_UNIDADE = TBL_MATERIAIS_UNIDADE.CD_UNIDADE")
                sql.AppendLine("LEFT JOIN TBL_MATERIAIS_DADOS_ADICIONAIS ON TBL_MATERIAIS.CD_MATERIAL = TBL_MATERIAIS_DADOS_ADICIONAIS.CD_MATERIAL")

                ' These joins must stay under the same condition as the company and branch filters,
                ' because those filters name TBL_TABELA_PRECOS and need it.
                If cmb_UsarTabelaPreco.SelectedIndex = 1 Then
                    sql.AppendLine("LEFT JOIN TBL_TABELA_PRECOS_ITENS ON dbo.TBL_MATERIAIS.CD_MATERIAL = TBL_TABELA_PRECOS_ITENS.CD_MATERIAL")
                    sql.AppendLine("LEFT JOIN TBL_TABELA_PRECOS ON TBL_TABELA_PRECOS.CD_TABELA_PRECO = TBL_TABELA_PRECOS_ITENS.CD_TABELA_PRECO")
                End If

                ' ST_FILTRO always starts with the active and non-service conditions, so this
                ' WHERE is never empty.
                sql.AppendLine(String.Format(" WHERE({0})", ST_FILTRO))

                ' With a client-side cursor, RecordCount holds the real row count, which both the
                ' empty check and the progress bar maximum depend on.
                .Open(sql.ToString(), , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                Dim valor = String.Empty

                ' The writer and the recordset are closed so the empty file is released before
                ' leaving. Loading and the progress bar have not been started yet, so nothing else
                ' needs undoing.
                If (.RecordCount = 0) Then
                    MsgBox("Atenção! Nenhum Registro Encontrado.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    SW_ARQUIVO.Close()
                    .Close()
                    Exit Sub
                End If

                ' Loading_Inicia is paired with the Loading_Fim call near the end of the Try
                ' block.
                Loading_Inicia()

                If .RecordCount > 0 Then

                    .MoveFirst()
                    Me.ProgressBar.Value = 0
                    Me.ProgressBar.Visible = True
                    ' The maximum equals the row count, so one increment per row ends exactly at
                    ' the maximum.
                    Me.ProgressBar.Maximum = .RecordCount

                    st_Status.Text = "Gerando Arquivo."
                    Application.DoEvents()

                    Dim valorDecimal As String

                    Do While Not .EOF
                        ' Index 0 prices from the material's own VL_VENDA; otherwise VL_UNITARIO
                        ' is used, which the query fills from the price table at index 1.
                        If cmb_UsarTabelaPreco.SelectedIndex = 0 Then
                            valorDecimal = BuscarValorVenda(.Fields("CD_MATERIAL").Value, .Fields("VL_VENDA").Value)
                        Else
                            valorDecimal = BuscarValorVenda(.Fields("CD_MATERIAL").Value, .Fields("VL_UNITARIO").Value)
                        End If

                        ' BuscarValorVenda returns at least seven digits and only the last six are
                        ' kept; "0001250" becomes "001250", and a value of 1000000 or more keeps
                        ' only its lower six digits.
                        valorDecimal = valorDecimal.Substring(valorDecimal.Length - 6, 6)

                        ' These two fixed pairs open every line and take its first four
                        ' characters.
                        SW_ARQUIVO.Write("01") 'Não sei o que é isso
                        SW_ARQUIVO.Write("01") 'Não sei o que é isso

                        SW_ARQUIVO.Write(RS_CADASTROS.Fields("X_INTEIRA").Value)

                        ' The material code is zero-padded to six digits, so 42 becomes "000042";
                        ' Format does not cut longer codes, so a seven-digit code makes the line
                        ' one character longer.
                        SW_ARQUIVO.Write(Format(CDbl(RS_CADASTROS.Fields("CD_MATERIAL").Value), "000000"))

                        SW_ARQUIVO.Write(valorDecimal.PadLeft(6, "0"c))

                        If RS_CADASTROS.Fields("NR_DIAS_VALIDADE").Value = 0 Then
                            SW_ARQUIVO.Write("000")
                        Else
                            ' Validity days are written as three digits, so 30 becomes "030".
                            SW_ARQUIVO.Write(Format(CDbl(RS_CADASTROS.Fields("NR_DIAS_VALIDADE").Value), "000"))
                        End If

                        ' Mid cuts the description to 50 characters and {0,-50} pads shorter ones
                        ' with trailing spaces, so this field is always 50 wide.
                        SW_ARQUIVO.Write(String.Format("{0,-50}", Mid(RS_CADASTROS.Fields("DS_MATERIAL").Value, 1, 50)))

                        SW_ARQUIVO.WriteLine()

                        Me.ProgressBar.Value = Me.ProgressBar.Value + 1

                        'DoEvents
                        Application.DoEvents()

                        .MoveNext()

                    Loop

                End If

            End With

            ' The measured time runs from just after the file was opened until the write loop
            ' ends.
            DA_END_EXECUCAO = Now
            DA_DIFF_EXECUCAO = DA_END_EXECUCAO.Subtract(DA_START_EXECUCAO)

            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & ST_ARQUIVO & ".txt")
            ' TotalMinutes and TotalSeconds each measure the whole span, so a 90-second run shows
            ' "1.500000 minutos e 90.000000 segundos".
            TreeView.Nodes.Add("Tempo decorrido: " & DA_DIFF_EXECUCAO.TotalMinutes.ToString("0.000000") & " minutos e " & DA_DIFF_EXECUCAO.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            DA_START_EXECUCAO = Now
            DA_DIFF_EXECUCAO = DA_START_EXECUCAO.Subtract(DA_START_EXECUCAO)
            DA_DIFF_EXECUCAO = Nothing

            'KILL
            ST_ARQUIVO = String.Empty
            ST_NOME_COMPLETO_ARQUIVO = String.Empty

            ' Closing the writer flushes its buffered text to disk; until then the file on disk
            ' may be incomplete.
            SW_ARQUIVO.Close()

            ' State 1 is adStateOpen, so the recordset is closed only while it is still open.
            If RS_CADASTROS.State = 1 Then
                RS_CADASTROS.Close()
            End If

            RS_CADASTROS = Nothing
            ST_EAN = String.Empty
            ST_FILTRO = String.Empty
            ST_SQL = String.Empty


            '----------------------------------------------------------------


            ProgressBar.Visible = False

            Loading_Fim()

            st_Status.Text = "Pronto."

            Application.DoEvents()

        Catch ex As Exception

            ' The writer is closed so the file is released, keeping whatever lines were written
            ' before the error.
            If SW_ARQUIVO IsNot Nothing Then SW_ARQUIVO.Close()
            If RS_CADASTROS IsNot Nothing AndAlso RS_CADASTROS.State = 1 Then RS_CADASTROS.Close()

            ' Trata_Erros receives the message together with this method's name from reflection,
            ' plus the form name.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Writes CADTXT.txt with one line per material: code (6), the letter from X_INTEIRA (1),
    ''' description (22), the full BuscarValorVenda price (seven digits or more) and validity days
    ''' (3). Unlike TXITENS, validity comes from a separate query run for each row.
    ''' </summary>
    Private Sub Gerar_Arquivo_Balanca_Filizola()

        Dim ST_ARQUIVO As String = "CADTXT"
        Dim ST_NOME_COMPLETO_ARQUIVO As String = txt_Caminho_Arquivo.Text + "\" + ST_ARQUIVO + ".txt"

        Dim SW_ARQUIVO As StreamWriter = Nothing
        Dim RS_CADASTROS As ADODB.Recordset = New ADODB.Recordset
        Dim RS_DADOS As ADODB.Recordset = New ADODB.Recordset

        Try

            If Not Directory.Exists(txt_Caminho_Arquivo.Text) Then
                System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            End If

            SW_ARQUIVO = New StreamWriter(ST_NOME_COMPLETO_ARQUIVO, False, System.Text.Encoding.ASCII)

            Dim DA_START_EXECUCAO As Date = Now
            Static DA_END_EXECUCAO As Date
            Dim DA_DIFF_EXECUCAO As TimeSpan
            Dim ST_FILTRO As String
            Dim ST_SQL As String
            Dim ST_EAN As String
            Dim IN_CODIGO_TABELA_PRECO As Integer = 0
            'Código específico

            RS_CADASTROS.ActiveConnection = CnBanco
            RS_CADASTROS.CursorLocation = CursorLocationEnum.adUseClientBatch

            RS_DADOS.ActiveConnection = CnBanco
            RS_DADOS.CursorLocation = CursorLocationEnum.adUseClientBatch

            With RS_CADASTROS

                ST_FILTRO = "(dbo.TBL_MATERIAIS.CD_MATERIAL > 0)"
                ST_FILTRO &= " AND (dbo.TBL_MATERIAIS.X_ATIVO = 1)"
                ST_FILTRO &= " AND (dbo.TBL_MATERIAIS.X_SERVICO = 0)"
                ' Only materials whose unit has X_INTEIRA = 0 pass, so the CASE in either query
                ' yields 'P' on every exported line.
                ST_FILTRO &= " AND (TBL_MATERIAIS_UNIDADE.X_INTEIRA = 0)"

                'SUBGRUPO DE ESTOCAGEM
                If Trim$(txt_SubGrupo.Text) <> "" Then
                    ' This uses the same digit-and-semicolon expansion as the other filters, so
                    ' "3;5" appends " AND (CD_SUBGRUPO = 3 OR CD_SUBGRUPO = 5)".
                    ST_FILTRO &= " AND (CD_SUBGRUPO = " & Replace(Regex.Replace(Me.txt_SubGrupo.Text, "[^0-9;]", ""), ";", " OR CD_SUBGRUPO = ") & ")"
                End If

                If Trim$(txt_Unidade.Text) <> "" Then
                    ST_FILTRO &= " AND (dbo.TBL_MATERIAIS_UNIDADE.CD_UNIDADE = " & Replace(Regex.Replace(Me.txt_Unidade.Text, "[^0-9;]", ""), ";", " OR dbo.TBL_MATERIAIS_UNIDADE.CD_UNIDADE = ") & ")"
                End If

                ' Index 0 uses the base sale price; any other index looks up the branch's price
                ' table.
                If cmb_UsarTabelaPreco.SelectedIndex = 0 Then

                    ST_SQL = " SELECT " & _
                             "dbo.TBL_MATERIAIS.CD_MATERIAL, " & _
                             "dbo.TBL_MATERIAIS.DS_MATERIAL, " & _
                             "dbo.TBL_MATERIAIS.CD_UNIDADE, " & _
                             "dbo.TBL_MATERIAIS.VL_VENDA, " & _
                             "CASE dbo.TBL_MATERIAIS_UNIDADE.X_INTEIRA WHEN 0 THEN 'P' ELSE 'U' END AS X_INTEIRA " & _
                             "FROM dbo.TBL_MATERIAIS " & _
                             "INNER JOIN dbo.TBL_MATERIAIS_UNIDADE ON dbo.TBL_MATERIAIS.CD_UNIDADE = dbo.TBL_MATERIAIS_UNIDADE.CD_UNIDADE " & _
                             "  WHERE (" & ST_FILTRO & ")"
                Else

                    ' Busca_Campo_Tabela reads CD_TABELA_PRECO from TBL_EMPRESAS_FILIAIS for the
                    ' branch in txt_Filial, so a single price table is used for the whole file.
                    IN_CODIGO_TABELA_PRECO = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_TABELA_PRECO", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Regex.Replace(txt_Filial.Text, "[^0-9;]", ""), "")

                    ST_FILTRO &= " AND (CD_TABELA_PRECO = " & IN_CODIGO_TABELA_PRECO & ")"

                    ' The INNER JOIN on price-table items drops any material that has no item in
                    ' that table, unlike the LEFT JOIN used for TXITENS.
                    ST_SQL = "SELECT " & _
                             "dbo.TBL_MATERIAIS.CD_MATERIAL, " & _
                             "dbo.TBL_MATERIAIS.DS_MATERIAL, " & _
                             "dbo.TBL_MATERIAIS.CD_UNIDADE, " & _
                             "dbo.TBL_MATERIAIS.VL_VENDA, " & _
                             "CASE dbo.TBL_MATERIAIS_UNIDADE.X_INTEIRA WHEN 0 THEN 'P' ELSE 'U' END AS X_INTEIRA, " & _
                             "dbo.TBL_TABELA_PRECOS_ITENS.VL_UNITARIO, " & _
                             "dbo.TBL_TABELA_PRECOS_ITENS.CD_TABELA_PRECO " & _
                             "FROM  dbo.TBL_MATERIAIS " & _
                             "INNER JOIN dbo.TBL_MATERIAIS_UNIDADE ON dbo.TBL_MATERIAIS.CD_UNIDADE = dbo.TBL_MATERIAIS_UNIDADE.CD_UNIDADE " & _
                             "INNER JOIN  dbo.TBL_TABELA_PRECOS_ITENS ON dbo.TBL_MATERIAIS.CD_MATERIAL = dbo.TBL_TABELA_PRECOS_ITENS.CD_MATERIAL " & _
                             "  WHERE (" & ST_FILTRO & ")"
                End If

                ' A client-side cursor makes RecordCount reliable for the empty check and the
                ' progress bar maximum.
                .Open(ST_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                ST_SQL = String.Empty

                If (.RecordCount = 0) Then

                    MsgBox("Atenção! Nenhum Registro Encontrado.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    SW_ARQUIVO.Close()
                    .Close()
                    Exit Sub
                End If

                Loading_Inicia()

                If .RecordCount > 0 Then

                    .MoveFirst()
                    Me.ProgressBar.Value = 0
                    Me.ProgressBar.Visible = True
                    Me.ProgressBar.Maximum = .RecordCount

                    st_Status.Text = "Gerando Arquivo."
                    Application.DoEvents()

                    Do While Not .EOF

                        ' The code is zero-padded to six digits, so 42 becomes "000042".
                        SW_ARQUIVO.Write(Format(CDbl(.Fields("CD_MATERIAL").Value), "000000"))

                        SW_ARQUIVO.Write(.Fields("X_INTEIRA").Value)

                        ' The description is cut or padded to exactly 22 characters.
                        SW_ARQUIVO.Write(String.Format("{0,-22}", Mid(.Fields("DS_MATERIAL").Value, 1, 22)))

                        If cmb_UsarTabelaPreco.SelectedIndex = 0 Then
                            ' Here the price is written in full, with no cut to six digits, so
                            ' 12.5 appears as "0001250" in a comma-decimal culture.
                            SW_ARQUIVO.Write(BuscarValorVenda(.Fields("CD_MATERIAL").Value, .Fields("VL_VENDA").Value))
                        Else
                            SW_ARQUIVO.Write(BuscarValorVenda(.Fields("CD_MATERIAL").Value, .Fields("VL_UNITARIO").Value))
                        End If

                        With RS_DADOS

                            ' One extra query per material fetches its validity days, reusing
                            ' RS_DADOS on every pass.
                            ST_SQL = "SELECT NR_DIAS_VALIDADE FROM TBL_MATERIAIS_DADOS_ADICIONAIS WHERE CD_MATERIAL = " & RS_CADASTROS.Fields("CD_MATERIAL").Value & ""

                            .Open(ST_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                            ST_SQL = String.Empty

                            ' A material with no additional-data row gets "000"; otherwise only
                            ' the first row's value is used, formatted to three digits.
                            If .RecordCount > 0 Then
                                .MoveFirst()
                                SW_ARQUIVO.Write(Format(CDbl(.Fields("NR_DIAS_VALIDADE").Value), "000"))
                            Else
                                SW_ARQUIVO.Write("000")
                            End If

                            ' WriteLine ends the record after the validity field.
                            SW_ARQUIVO.WriteLine()

                        End With

                        ' RS_DADOS must be closed here, because an ADO recordset cannot be opened
                        ' again while it is still open, and the next row reopens it.
                        RS_DADOS.Close()

                        Me.ProgressBar.Value = Me.ProgressBar.Value + 1

                        'DoEvents
                        Application.DoEvents()

                        .MoveNext()

                    Loop

                End If

            End With

            DA_END_EXECUCAO = Now
            DA_DIFF_EXECUCAO = DA_END_EXECUCAO.Subtract(DA_START_EXECUCAO)

            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & ST_ARQUIVO & ".txt")
            TreeView.Nodes.Add("Tempo decorrido: " & DA_DIFF_EXECUCAO.TotalMinutes.ToString("0.000000") & " minutos e " & DA_DIFF_EXECUCAO.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            DA_START_EXECUCAO = Now
            DA_DIFF_EXECUCAO = DA_START_EXECUCAO.Subtract(DA_START_EXECUCAO)
            DA_DIFF_EXECUCAO = Nothing

            'KILL
            ST_ARQUIVO = String.Empty
            ST_NOME_COMPLETO_ARQUIVO = String.Empty

            SW_ARQUIVO.Close()

            If RS_CADASTROS.State = 1 Then
                RS_CADASTROS.Close()
            End If

            RS_CADASTROS = Nothing
            ST_EAN = String.Empty
            ST_FILTRO = String.Empty
            ST_SQL = String.Empty


            '----------------------------------------------------------------


            ProgressBar.Visible = False

            Loading_Fim()

            st_Status.Text = "Pronto."

            Application.DoEvents()

        Catch ex As Exception

            If SW_ARQUIVO IsNot Nothing Then SW_ARQUIVO.Close()
            If RS_CADASTROS IsNot Nothing AndAlso RS_CADASTROS.State = 1 Then RS_CADASTROS.Close()
            ' This closes RS_DADOS when the error happened while a per-row query was open.
            If RS_DADOS.State = 1 Then RS_DADOS.Close()

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Returns the price to write as an integer string of at least seven digits, preferring an
    ''' active promotion. Either value is formatted with "Standard" (two decimals, culture
    ''' separators), stripped of commas and reformatted with "0000000", so the result depends on the
    ''' current culture's separators.
    ''' </summary>
    Private Function BuscarValorVenda(ByVal codigoMaterial As String, ByVal valorAtual As String) As String

        ' A new repository is built on every call, and both generators call this once per exported
        ' row.
        Dim materialRepositorio = New MaterialRepositorio(RepositorioBaseEmpresarial.ObterInstancia)

        ' The promotion lookup uses the current date and time, so the file reflects the promotions
        ' active at export time.
        Dim valorPromocao = materialRepositorio.ObterValorMaterialPromocionalAtivo(CInt(codigoMaterial), Date.Now)

        ' A promotional value of zero or less counts as no promotion, and the value passed in is
        ' used instead.
        If valorPromocao > 0 Then
            ' Where the decimal separator is a comma, 12.5 becomes "12,50", then "1250", then
            ' "0001250", the price in hundredths.
            BuscarValorVenda = (Format(CDbl(Replace(Format(Convert.ToDouble(valorPromocao), "Standard"), ",", "")), "0000000"))
        Else
            ' valorAtual arrives as a string and CDbl parses it by the current culture; a value of
            ' 0 gives "0,00", then "000", then "0000000".
            BuscarValorVenda = (Format(CDbl(Replace(Format(CDbl(valorAtual), "Standard"), ",", "")), "0000000"))
        End If

    End Function

    ''' <summary>
    ''' Writes PRICETAB.txt, one pipe-delimited line per active non-service material: a 13-digit
    ''' code, the first 20 characters of the description and VL_VENDA, each followed by "|". It
    ''' applies none of the form's filters, ignores cmb_UsarTabelaPreco and does not check
    ''' promotions.
    ''' </summary>
    Private Sub Gerar_Arquivo_Precos()

        Dim ST_ARQUIVO As String = "PRICETAB"
        Dim ST_NOME_COMPLETO_ARQUIVO As String = txt_Caminho_Arquivo.Text + "\" + ST_ARQUIVO + ".txt"

        Dim SW_ARQUIVO As StreamWriter = Nothing
        Dim RS_CADASTROS As ADODB.Recordset = New ADODB.Recordset

        Try

            If Not Directory.Exists(txt_Caminho_Arquivo.Text) Then
                System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            End If

            SW_ARQUIVO = New StreamWriter(ST_NOME_COMPLETO_ARQUIVO, False, System.Text.Encoding.ASCII)

            Dim DA_START_EXECUCAO As Date = Now
            Static DA_END_EXECUCAO As Date
            Dim DA_DIFF_EXECUCAO As TimeSpan
            Dim ST_FILTRO As String
            Dim ST_SQL As String
            Dim ST_EAN As String

            'Código específico

            RS_CADASTROS.ActiveConnection = CnBanco
            RS_CADASTROS.CursorLocation = CursorLocationEnum.adUseClientBatch

            With RS_CADASTROS

                ' The columns are unqualified because only TBL_MATERIAIS is queried.
                ST_FILTRO = "(CD_MATERIAL > 0) AND (X_ATIVO = 1) AND (X_SERVICO = 0)"

                ' SELECT * brings in CD_CODBARRA, DS_MATERIAL and VL_VENDA, which the loop reads.
                ST_SQL = "SELECT * FROM DBO.TBL_MATERIAIS WHERE (" & ST_FILTRO & ")"

                .Open(ST_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                ST_SQL = String.Empty

                If (.RecordCount = 0) Then
                    MsgBox("Atenção! Nenhum Registro Encontrado.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    SW_ARQUIVO.Close()
                    .Close()
                    Exit Sub
                End If

                Loading_Inicia()

                If .RecordCount > 0 Then

                    .MoveFirst()
                    Me.ProgressBar.Value = 0
                    Me.ProgressBar.Visible = True
                    Me.ProgressBar.Maximum = .RecordCount

                    st_Status.Text = "Gerando Arquivo."
                    Application.DoEvents()

                    Do While Not .EOF

                        ' A numeric barcode is zero-padded to 13 digits, so 123 becomes
                        ' "0000000000123"; a missing or non-numeric barcode falls back to the
                        ' material code in the same width.
                        If IsNumeric(RS_CADASTROS.Fields("CD_CODBARRA").Value) Then
                            SW_ARQUIVO.Write(Format(CDbl(RS_CADASTROS.Fields("CD_CODBARRA").Value), "0000000000000"))
                        Else
                            SW_ARQUIVO.Write(Format(CDbl(RS_CADASTROS.Fields("CD_MATERIAL").Value), "0000000000000"))
                        End If

                        SW_ARQUIVO.Write("|")

                        ' The description is cut to 20 characters but not padded, so the field
                        ' width varies from line to line.
                        SW_ARQUIVO.Write(Mid(RS_CADASTROS.Fields("DS_MATERIAL").Value, 1, 20))

                        SW_ARQUIVO.Write("|")

                        ' "standard" gives two decimals with the culture's separators and no zero
                        ' padding, so 12.5 becomes "12,50" in a comma-decimal culture.
                        SW_ARQUIVO.Write(Format(RS_CADASTROS.Fields("VL_VENDA").Value, "standard"))

                        SW_ARQUIVO.Write("|")

                        ' The trailing "|" comes just before the line end, so each line has three
                        ' pipes, as in "0000000000123|description|12,50|".
                        SW_ARQUIVO.WriteLine()

                        Me.ProgressBar.Value = Me.ProgressBar.Value + 1

                        .MoveNext()

                    Loop

                End If

            End With

            DA_END_EXECUCAO = Now
            DA_DIFF_EXECUCAO = DA_END_EXECUCAO.Subtract(DA_START_EXECUCAO)

            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & ST_ARQUIVO & ".txt")
            TreeView.Nodes.Add("Tempo decorrido: " & DA_DIFF_EXECUCAO.TotalMinutes.ToString("0.000000") & " minutos e " & DA_DIFF_EXECUCAO.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            DA_START_EXECUCAO = Now
            DA_DIFF_EXECUCAO = DA_START_EXECUCAO.Subtract(DA_START_EXECUCAO)
            DA_DIFF_EXECUCAO = Nothing

            'KILL
            ST_ARQUIVO = String.Empty
            ST_NOME_COMPLETO_ARQUIVO = String.Empty

            ' Closing the writer flushes the last lines to disk before the log and status are
            ' updated.
            SW_ARQUIVO.Close()

            If RS_CADASTROS.State = 1 Then
                RS_CADASTROS.Close()
            End If

            RS_CADASTROS = Nothing
            ST_EAN = String.Empty
            ST_FILTRO = String.Empty
            ST_SQL = String.Empty


            '----------------------------------------------------------------


            ProgressBar.Visible = False

            Loading_Fim()

            st_Status.Text = "Pronto."

            Application.DoEvents()

        Catch ex As Exception

            If SW_ARQUIVO IsNot Nothing Then SW_ARQUIVO.Close()
            If RS_CADASTROS IsNot Nothing AndAlso RS_CADASTROS.State = 1 Then RS_CADASTROS.Close()

            ' The error goes to Trata_Erros with this method's name and the form name, after the
            ' file and recordset are released.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

#End Region


End Class

' Exports sales or stock data from the database into semicolon-separated CSV files, with a header
' row of column names followed by one line per record. Gerar_Arquivo_MichelinV2 checks the form
' fields and then calls either the sales (faturamento) or the stock (estoque) generator. Each
' generator builds a WHERE fragment from the form's filter boxes, runs the query through an ADODB
' recordset on CnBanco, and buffers the formatted lines in memory before writing them after the
' header from AdicionarNomeLista. DataSql and ListaNumerica check user text before it is placed
' inside SQL strings, and ObterSQLEstoque assembles the stock query. Progress, status text and a
' summary in the TreeView are updated as the generators run.
Imports System.Globalization
Imports System.Text
Imports ADODB

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

#Region "MICHELIN"

#Region "Gerar Arquivo V2"

    ''' <summary>
    ''' Entry point for both exports: contador 0 produces the sales file and any other value
    ''' produces the stock file. Bad fields are flagged through the ErrorProvider instead of
    ''' stopping at the first problem, so every invalid field is marked before the single check
    ''' below. The final date is not checked here; if it is badly formed, DataSql throws inside the
    ''' generator and that method's own catch reports the error.
    ''' </summary>
    Private Sub Gerar_Arquivo_MichelinV2(ByVal contador As Integer)
        '0 - Faturamento
        '1 - Estoque

        If Not IsDate(txt_DtInicial.Text) Then
            Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If

        If Not IsNumeric(txt_Empresa.Text) Then
            Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        If Not IsNumeric(txt_Filial.Text) Then
            Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        If Not IsNumeric(txt_Cod_Revenda.Text) Then
            Call Provider_Erro(ErrorProvider, txt_Cod_Revenda, "O Código da Revenda é Obrigatório.")
        End If

        ' When no option is selected, the method returns without any message or marking.
        If ckd_Opcoes.SelectedItem = "" Then
            Exit Sub
        End If

        ' This collects the marks set by the checks above, so a user sees every invalid field at
        ' once and focus moves to the first one.
        If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Call Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        Try
            If contador = 0 Then
                GerarArquivoFaturamento()

            Else
                GerarArquivoEstoque()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Sales export: builds the filter, runs the sales query, turns each row into a 27-field line
    ''' that matches the header for comando 1, then writes the file and logs the elapsed time in the
    ''' TreeView.
    ''' </summary>
    Private Sub GerarArquivoFaturamento()
        Dim sw As System.IO.StreamWriter = Nothing
        Dim DbCmd As ADODB.Recordset = Nothing
        Try

            Dim DtInicial As Date = Now
            Static Dim DtFinal As Date

            Dim Result_Fim As TimeSpan

            ' Characters 1–2, 4–5 and 7–10 of the start date are used as written, so revenda 123
            ' and start date 05/03/2024 give "12305032024- Venda".
            Dim nomeArquivoComExtensao As String = txt_Cod_Revenda.Text & Mid(txt_DtInicial.Text, 1, 2) & Mid(txt_DtInicial.Text, 4, 2) & Mid(txt_DtInicial.Text, 7, 4) & "- Venda"

            Dim caminhoFinal As String = txt_Caminho_Arquivo.Text & "\" & nomeArquivoComExtensao & ".csv"

            If Not System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) Then
                System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            End If

            ' Passing False overwrites any earlier file with the same name instead of appending to
            ' it.
            sw = New System.IO.StreamWriter(caminhoFinal, False, System.Text.Encoding.UTF8)

            Dim Campos, Sql_Consulta As String
            Campos = String.Empty
            Sql_Consulta = String.Empty

            Dim listaGeral As List(Of String)
            listaGeral = New List(Of String)

            Dim linha As String
            Dim Final As String = String.Empty

            st_Status.Text = "Aguarde... Gerando Arquivo."
            Call System.Windows.Forms.Application.DoEvents()

            Dim filtro As StringBuilder = New StringBuilder()

            ' The fragment starts with a bare condition because it is inserted after WHERE. Only
            ' status 2 rows with an emission date inside the typed range are selected, and both
            ' dates are converted by DataSql into digit-only yyyymmdd literals.
            filtro.Append(String.Format(" CD_EMPRESA = {0} AND CD_FILIAL = {1} AND CD_STATUS = 2", txt_Empresa.Text, txt_Filial.Text))
            filtro.AppendLine(String.Format(" AND (DT_EMISSAO BETWEEN '{0}'", DataSql(txt_DtInicial.Text)))
            filtro.AppendLine(String.Format(" AND '{0}')", DataSql(txt_DtFinal.Text)))
            ' ListaNumerica rejects any non-numeric item, then each ";" becomes an OR, so "10;20"
            ' turns into " AND (CD_MATERIAL = 10 OR CD_MATERIAL = 20)".
            If Trim(txt_Produto.Text) <> "" Then filtro.AppendLine(String.Format(" AND (CD_MATERIAL = {0})", Replace(ListaNumerica(txt_Produto.Text), ";", " OR CD_MATERIAL = ")))
            If Trim(txt_SubGrupo.Text) <> "" Then filtro.AppendLine(String.Format(" AND (CD_SUBGRUPO = {0})", Replace(ListaNumerica(txt_SubGrupo.Text), ";", " OR CD_SUBGRUPO = ")))
            If Trim(txt_Marca.Text) <> "" Then filtro.AppendLine(String.Format(" AND (CD_MARCA = {0})", Replace(ListaNumerica(txt_Marca.Text), ";", " OR CD_MARCA = ")))
            If Not txt_Grupo.Text.Trim() = "" Then filtro.AppendLine($" AND (TBL_MATERIAIS_GRUPO.CD_GRUPO = {Replace(ListaNumerica(txt_Grupo.Text), ";", " OR TBL_MATERIAIS_GRUPO.CD_GRUPO = ")})")

            DbCmd = New ADODB.Recordset

            DbCmd.ActiveConnection = CnBanco
            ' A client-side cursor makes RecordCount available before the loop, and the progress
            ' bar maximum depends on it.
            DbCmd.CursorLocation = CursorLocationEnum.adUseClient
            If DbCmd.State = 1 Then DbCmd.Close()

            Sql_Consulta = ObterSqlFaturamento(filtro.ToString)

            DbCmd.Open(Sql_Consulta, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Campos = String.Empty

            If DbCmd.RecordCount > 0 Then
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = DbCmd.RecordCount

                Dim cnpj As String

                While Not DbCmd.EOF
                    ' Dots, dashes and slashes are stripped so the document number is digits only;
                    ' this digit count then decides the customer type below.
                    cnpj = Replace(DbCmd.Fields.Item("NR_CPFCNPJ").Value.ToString, ".", "")
                    cnpj = Replace(cnpj, "-", "")
                    cnpj = Replace(cnpj, "/", "")

                    Dim builder = New StringBuilder()

                    builder.Append(String.Format("{0};{1};{2};{3};", txt_Cod_Revenda.Text, DbCmd.Fields.Item("DIA").Value, DbCmd.Fields.Item("MES").Value, DbCmd.Fields.Item("ANO").Value))
                    builder.Append(String.Format("{0};{1};", DbCmd.Fields.Item("CD_IDENTIFICACAO").Value, CInt(DbCmd.Fields.Item("NR_QUANTIDADE").Value)))
                    ' Format uses the current culture, so the comma is replaced to force a dot:
                    ' 12.5 becomes "12.50". A stripped number longer than 11 digits (14-digit
                    ' company numbers) gives "J", and anything shorter or equal gives "F".
                    builder.Append(String.Format("{0};{1};{2};", Format(CDbl(DbCmd.Fields.Item("VL_UNITARIO").Value), "0.00").Replace(",", "."), If(Len(cnpj) > 11, "J", "F"), cnpj))
                    builder.Append(String.Format("{0};{1};", Mid(Trim(DbCmd.Fields.Item("DS_ENTIDADE").Value), 1, 100), DbCmd.Fields.Item("DS_ESTADO").Value))
                    builder.Append(String.Format("{0};{1};", DbCmd.Fields.Item("CIDADE").Value, DbCmd.Fields.Item("CEP").Value))
                    builder.Append(String.Format("{0};{1};", Trim(DbCmd.Fields.Item("DS_ENDERECO").Value), Trim(DbCmd.Fields.Item("DS_COMPLEMENTO").Value)))
                    ' The fixed "55" fills PHONE_COUNTRY_CODE_CUSTOMER here and
                    ' CELLPHONE_COUTRY_CODE_CUSTOMER on the next line, so the field order lines up
                    ' with the header.
                    builder.Append(String.Format("{0};{1};", Trim(DbCmd.Fields.Item("DS_BAIRRO").Value), "55"))
                    builder.Append(String.Format("{0};{1};{2};", DbCmd.Fields.Item("NR_DDD").Value, DbCmd.Fields.Item("NR_TELEFONE").Value.Replace("-", ""), "55"))
                    builder.Append(String.Format("{0};{1};", DbCmd.Fields.Item("NR_DDD_CELULAR").Value, DbCmd.Fields.Item("NR_CELULAR").Value.Replace("-", "")))
                    ' Semicolons inside free text are replaced with spaces so they cannot open
                    ' extra columns. Name, email and seller are cut to 100 characters.
                    builder.Append(String.Format("{0};{1};", Mid(Trim(DbCmd.Fields.Item("DS_EMAIL").Value).ToString.Replace(";", " "), 1, 100), Mid(DbCmd.Fields.Item("VENDEDOR").Value.ToString.Replace(";", " "), 1, 100)))
                    ' Line breaks in OBS become spaces so each record stays on one physical line,
                    ' and the text is cut to 500 characters. DOCUMENTO and CD_ITEM close the line
                    ' with no trailing separator.
                    builder.Append(String.Format("{0};{1};{2}", Mid(Trim(DbCmd.Fields.Item("OBS").Value).ToString.Replace(";", " ").Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(",", "."), 1, 500), DbCmd.Fields.Item("DOCUMENTO").Value, DbCmd.Fields.Item("CD_ITEM").Value))
                    linha = builder.ToString()

                    listaGeral.Add(linha)

                    ProgressBar.Value += 1
                    DbCmd.MoveNext()

                End While
            End If

            ' The header is written only after every row is buffered, and it is still written when
            ' the query returns nothing, which leaves a header-only file.
            sw.WriteLine(String.Join(";", AdicionarNomeLista(1)))

            For Each nota In listaGeral
                sw.WriteLine(nota)
            Next

            If DbCmd.State = 1 Then DbCmd.Close()
            DbCmd = Nothing

            sw.Close()
            listaGeral.Clear()

            DtFinal = Now
            ' TotalMinutes and TotalSeconds both express the whole span, so 90 seconds is logged
            ' as "1.500000 minutos e 90.000000 segundos".
            Result_Fim = DtFinal.Subtract(DtInicial)

            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & nomeArquivoComExtensao & ".csv")
            TreeView.Nodes.Add("Tempo decorrido: " & Result_Fim.TotalMinutes.ToString("0.000000") & " minutos e " & Result_Fim.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")

            Result_Fim = Nothing

            st_Status.Text = "Pronto."
            Call System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        Finally
            ' This runs on success and on failure. Closing the writer a second time after the
            ' earlier Close has no effect.
            If sw IsNot Nothing Then sw.Close()
            If DbCmd IsNot Nothing AndAlso DbCmd.State = 1 Then DbCmd.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Stock export: it mirrors the sales flow but produces 7-field lines with the current balance
    ''' and minimum stock of each material, as of the final date.
    ''' </summary>
    Private Sub GerarArquivoEstoque()
        Dim sw As System.IO.StreamWriter = Nothing

        Try

            Dim DtInicial As Date = Now
            Static Dim DtFinal As Date

            Dim Result_Fim As TimeSpan

            Dim nomeArquivoComExtensao As String = txt_Cod_Revenda.Text & Mid(txt_DtInicial.Text, 1, 2) & Mid(txt_DtInicial.Text, 4, 2) & Mid(txt_DtInicial.Text, 7, 4) & "- Estoque"

            Dim caminhoFinal As String = txt_Caminho_Arquivo.Text & "\" & nomeArquivoComExtensao & ".csv"

            If Not System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) Then
                System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            End If

            sw = New System.IO.StreamWriter(caminhoFinal, False, System.Text.Encoding.UTF8)

            Dim Campos, Sql_Consulta As String
            Campos = String.Empty
            Sql_Consulta = String.Empty

            Dim listaGeral As List(Of String)
            listaGeral = New List(Of String)

            Dim linha As String
            Dim Final As String = String.Empty

            st_Status.Text = "Aguarde... Gerando Arquivo."
            Call System.Windows.Forms.Application.DoEvents()

            ' The final date is converted once and passed into the query as the cutoff for stock
            ' movements; an invalid date throws here, before any query runs.
            Dim DtFinalOriginal = DataSql(txt_DtFinal.Text)

            Dim filtro As StringBuilder = New StringBuilder()

            ' Unlike the sales filter, there is no status or date condition here; the date applies
            ' only inside ObterSQLEstoque's subquery.
            filtro.Append(String.Format(" CD_EMPRESA = {0} AND CD_FILIAL = {1}", txt_Empresa.Text, txt_Filial.Text))
            If Trim(txt_Produto.Text) <> "" Then filtro.AppendLine(String.Format(" AND (CD_MATERIAL = {0})", Replace(ListaNumerica(txt_Produto.Text), ";", " OR CD_MATERIAL = ")))
            If Trim(txt_SubGrupo.Text) <> "" Then filtro.AppendLine(String.Format(" AND (CD_SUBGRUPO = {0})", Replace(ListaNumerica(txt_SubGrupo.Text), ";", " OR CD_SUBGRUPO = ")))
            If Trim(txt_Marca.Text) <> "" Then filtro.AppendLine(String.Format(" AND (CD_MARCA = {0})", Replace(ListaNumerica(txt_Marca.Text), ";", " OR CD_MARCA = ")))
            ' Here CD_GRUPO is written without a table prefix because the stock query reads only
            ' from SEL_MATERIAIS_ESTOQUE.
            If Not Trim(txt_Grupo.Text) = "" Then filtro.AppendLine(String.Format(" AND (CD_GRUPO = {0})", Replace(ListaNumerica(txt_Grupo.Text), ";", " OR CD_GRUPO = ")))

            Dim DbCmd As ADODB.Recordset
            DbCmd = New ADODB.Recordset

            DbCmd.ActiveConnection = CnBanco
            DbCmd.CursorLocation = CursorLocationEnum.adUseClient
            If DbCmd.State = 1 Then DbCmd.Close()

            Sql_Consulta = ObterSQLEstoque(filtro.ToString, DtFinalOriginal)

            DbCmd.Open(Sql_Consulta, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Campos = String.Empty

            If DbCmd.RecordCount > 0 Then
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = DbCmd.RecordCount

                While Not DbCmd.EOF
                    Dim builder = New StringBuilder()
                    ' Every line carries the same final date: day and month come from character
                    ' positions of txt_DtFinal and the year from Year(), so 31/12/2024 gives
                    ' "31;12;2024".
                    builder.Append(String.Format("{0};{1};{2};{3};", txt_Cod_Revenda.Text, Mid$(txt_DtFinal.Text, 1, 2), Mid$(txt_DtFinal.Text, 4, 2), Year(txt_DtFinal.Text)))
                    ' CInt rounds fractional quantities to whole numbers, with halves going to the
                    ' even value, so 2.5 becomes 2 and 3.5 becomes 4.
                    builder.Append(String.Format("{0};{1};", DbCmd.Fields.Item("CD_IDENTIFICACAO").Value, CInt(DbCmd.Fields.Item("NR_ESTOQUE_DISPONIVEL").Value)))
                    builder.Append(String.Format("{0}", CInt(DbCmd.Fields.Item("NR_ESTOQUE_MINIMO").Value)))
                    linha = builder.ToString()
                    listaGeral.Add(linha)

                    ProgressBar.Value += 1
                    DbCmd.MoveNext()

                End While
            End If

            sw.WriteLine(String.Join(";", AdicionarNomeLista(2)))
            For Each estoque In listaGeral
                sw.WriteLine(estoque)
            Next
            If DbCmd.State = 1 Then DbCmd.Close()
            DbCmd = Nothing
            sw.Close()
            listaGeral.Clear()

            DtFinal = Now
            Result_Fim = DtFinal.Subtract(DtInicial)

            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & nomeArquivoComExtensao & ".csv")
            TreeView.Nodes.Add("Tempo decorrido: " & Result_Fim.TotalMinutes.ToString("0.000000") & " minutos e " & Result_Fim.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")

            Result_Fim = Nothing

            st_Status.Text = "Pronto."
            Call System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        Finally
            ' Only the writer is closed here, because the recordset is declared inside the Try and
            ' is out of scope in Finally.
            If sw IsNot Nothing Then sw.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Returns the header names in the same order that the row builders write their fields. A value
    ''' of 1 gives the 27 sales columns, and any other value gives the 7 stock columns.
    ''' </summary>
    Private Function AdicionarNomeLista(comando As Integer) As List(Of String)
        Try
            Dim nomeColunas As List(Of String) = New List(Of String)
            If comando = 1 Then
                nomeColunas.Add("ID_ERP_RESELL")
                nomeColunas.Add("DAY_SELL")
                nomeColunas.Add("MONTH_SELL")
                nomeColunas.Add("YEAR_SELL")
                nomeColunas.Add("ID_CAI_PRODUCT")
                nomeColunas.Add("QUANTITY_SELL")
                nomeColunas.Add("UNIT_PRICE_PRODUCT")
                nomeColunas.Add("TP_CUSTOMER")
                nomeColunas.Add("ID_CUSTOMER")
                nomeColunas.Add("NM_CUSTOMER")
                nomeColunas.Add("STATE_CUSTOMER")
                nomeColunas.Add("CITY_CUSTOMER")
                nomeColunas.Add("ZIPCODE_CUSTOMER")
                nomeColunas.Add("ADDRESS_CUSTOMER")
                nomeColunas.Add("ADDRESS_EXTRA_CUSTOMER")
                nomeColunas.Add("NEIGHBORHOOD_CUSTOMER")
                nomeColunas.Add("PHONE_COUNTRY_CODE_CUSTOMER")
                nomeColunas.Add("PHONE_AREA_CODE_CUSTOMER")
                nomeColunas.Add("PHONE_CUSTOMER")
                nomeColunas.Add("CELLPHONE_COUTRY_CODE_CUSTOMER")
                nomeColunas.Add("CELLPHONE_AREA_CODE_CUSTOMER")
                nomeColunas.Add("CELLPHONE_CUSTOMER")
                nomeColunas.Add("EMAIL_CUSTOMER")
                nomeColunas.Add("NM_SELLER")
                nomeColunas.Add("ADDITIONAL")
                nomeColunas.Add("NR_RECEIPT")
                nomeColunas.Add("NR_RECEIPT_ITEM")

                Return nomeColunas

            Else
                nomeColunas.Add("ID_ERP_RESELL")
                nomeColunas.Add("DAY_INVENTORY")
                nomeColunas.Add("MONTH_INVENTORY")
                nomeColunas.Add("YEAR_INVENTORY")
                nomeColunas.Add("ID_CAI_PRODUCT")
                nomeColunas.Add("QUANTITY_STOCK")
                nomeColunas.Add("QUANTITY_MINIMUM_STOCK")

                Return nomeColunas
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Function

    ''' <summary>
    ''' Turns a dd/mm/yyyy text into yyyymmdd by character position, so "05/03/2024" gives
    ''' "20240305". Any non-digit in the result throws, so only digits are placed inside the quoted
    ''' SQL literal. For example, "1/2/2024" picks "/2" as the month and is rejected.
    ''' </summary>
    Private Function DataSql(texto As String) As String
        Dim valor As String = Mid$(texto, 7, 4) & Mid$(texto, 4, 2) & Mid$(texto, 1, 2)
        For Each c As Char In valor
            If Not Char.IsDigit(c) Then Throw New FormatException("Data inválida: " & texto)
        Next
        Return valor
    End Function

    ''' <summary>
    ''' Checks that each ";"-separated item parses as an invariant-culture decimal, allowing
    ''' surrounding spaces, a sign and a dot, then returns the original text unchanged. A trailing
    ''' ";" leaves an empty item, which fails and throws.
    ''' </summary>
    Private Function ListaNumerica(texto As String) As String
        Dim numero As Decimal
        For Each item As String In texto.Split(";"c)
            If Not Decimal.TryParse(item, NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, numero) Then
                Throw New FormatException("Código inválido: " & item)
            End If
        Next
        Return texto
    End Function

    ''' <summary>
    ''' Builds the stock query. filtros must begin with a condition because it follows WHERE
    ''' directly, and dtFinal is expected in DataSql's yyyymmdd form.
    ''' </summary>
    Private Function ObterSQLEstoque(filtros As String, dtFinal As String) As String
        Dim stbDados As StringBuilder = New StringBuilder()

        stbDados.AppendLine("SELECT")
        stbDados.AppendLine(vbTab & "ISNULL(CD_IDENTIFICACAO, '') AS CD_IDENTIFICACAO, ")
        ' The available stock is the balance from the most recent kardex entry (the highest
        ' CD_CONTADOR above zero) dated on or before the cutoff for the same company, branch and
        ' material. If no such entry exists, ISNULL gives 0.
        stbDados.AppendLine("    ISNULL((SELECT TOP 1 NR_SALDO              ")
        stbDados.AppendLine(vbTab & vbTab & "        FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE   ")
        stbDados.AppendLine(vbTab & vbTab & vbTab & vbTab & "WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) AND  ")
        stbDados.AppendLine(vbTab & vbTab & vbTab & vbTab & $"      (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <= '{dtFinal}') AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0) AS NR_ESTOQUE_DISPONIVEL,")
        stbDados.AppendLine(vbTab & "SEL_MATERIAIS_ESTOQUE.NR_ESTOQUE_MINIMO    ")
        stbDados.AppendLine("FROM DBO.SEL_MATERIAIS_ESTOQUE")
        stbDados.AppendLine($"WHERE {filtros}")

        Return stbDados.ToString()
    End Function

#End Region

#End Region

End Class

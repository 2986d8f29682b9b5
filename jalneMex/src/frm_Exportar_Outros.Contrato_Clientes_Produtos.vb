' Builds two semicolon-delimited ASCII text exports into the folder typed in txt_Caminho_Arquivo:
' a client file of "A" records and a product file of "B" records. Each export method takes the
' same path. It creates the folder if needed, opens a writer that overwrites the file, opens a
' client-side ADODB recordset on CnBanco and writes one line per row while advancing ProgressBar.
' It then logs the path and elapsed time in TreeView and closes the writer and recordset.
' Lista_Codigos turns the semicolon-separated code boxes into OR chains for the product filter.
' Errors caught inside the Try close the writer and are reported through Procedures.Trata_Erros.
Imports System.Reflection

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

#Region "Contrato"

    ''' <summary>
    ''' Writes Clientes.txt from SEL_ENTIDADES for rows with X_CLIENTE = 1 whose NR_CPFCNPJ is not
    ''' the zeroed CPF mask and whose DT_CADASTRO falls between the two date boxes.
    ''' </summary>
    Private Sub Gerar_Arquivo_Clientes()

        'Declarar Variáveis
        Dim oFileStreamWriter As System.IO.StreamWriter = Nothing
        Dim oRecordset As ADODB.Recordset = Nothing
        Dim Str_Qry_Customizada As String = Nothing
        Dim Str_Where_Qry_Customizada As String = Nothing
        'Valores Obrigatórios
        Dim Nome_Arquivo_Saida As String = "Clientes"
        ' The TreeView log further down rebuilds this same path text instead of reading this
        ' variable, so a change to the name or separator must be made in both places.
        Dim Caminho_Completo As String = txt_Caminho_Arquivo.Text & "\" & Nome_Arquivo_Saida & ".txt"
        Dim Str_Telefone As String = String.Empty

        ' This check and the writer creation run before the Try, so a failure here reaches the
        ' caller instead of Trata_Erros.
        If IO.Directory.Exists(txt_Caminho_Arquivo.Text) = False Then
            IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If

        ' Passing False for append overwrites any existing file, and ASCII encoding writes
        ' characters outside 7-bit ASCII, such as accented letters, as "?".
        oFileStreamWriter = New IO.StreamWriter(Caminho_Completo, False, System.Text.Encoding.ASCII)

        Dim Str_CNPJ As String

        Try
            oRecordset = New ADODB.Recordset

            Dim Dte_Hr_Inic As Date = Now

            With oRecordset
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount return the real row count, which the zero
                ' check and ProgressBar.Maximum rely on.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            With oRecordset
                Str_Where_Qry_Customizada = "(NR_CPFCNPJ <> '000.000.000-00') AND (X_CLIENTE = 1)"
                ' CDate parses the box text with the current culture and throws into the Catch if
                ' it is not a date. Format then gives yyyy-MM-dd text for CONVERT style 102. Both
                ' bounds are midnight, so a DT_CADASTRO on the final day is included only if its
                ' time part is zero.
                Str_Where_Qry_Customizada = Str_Where_Qry_Customizada & " AND (DT_CADASTRO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                Str_Qry_Customizada = "SELECT CD_ENTIDADE, DS_ENTIDADE, DS_BAIRRO, NR_CEP, NR_NUMERO, DS_HOME_PAGE, DS_EMAIL, NR_DDD, NR_TELEFONE, NR_FAX, NR_CELULAR, NR_CPFCNPJ, NR_IE, DS_UF, DS_CIDADE, CD_CIDADE, CD_ATIVIDADE_FEDERAL, DS_ENDERECO, NR_CAIXAPOSTAL, DS_COMPLEMENTO, DS_OBS, X_PRODUTOR_RURAL, CD_RAIS FROM  DBO.SEL_ENTIDADES WHERE (" & Str_Where_Qry_Customizada & ")"

                .Open(Str_Qry_Customizada, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            End With

            Str_Qry_Customizada = String.Empty

            ' The writer has already created the file, so this early return leaves an empty
            ' Clientes.txt on disk.
            If oRecordset.RecordCount = 0 Then
                MsgBox("Nenhum Cliente Encontrado. Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Critical, My.Application.Info.Title)
                oFileStreamWriter.Close()
                oRecordset.Close()
                Return
            End If

            ' Paired with Loading_Fim both at the end of the Try and in the Catch.
            Call Procedures.Loading_Inicia()

            ' After the early return above, this test always holds here.
            If oRecordset.RecordCount > 0 Then

                st_Status.Text = "Aguarde... Gerando Clientes."
                ' The loop runs on the UI thread, so DoEvents lets the status label repaint before
                ' it starts.
                Application.DoEvents()

                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ' One increment per row brings Value exactly to Maximum. Setting Value above
                ' Maximum would throw ArgumentOutOfRangeException.
                ProgressBar.Maximum = oRecordset.RecordCount

                While Not oRecordset.EOF

                    ' Stripping the punctuation leaves only the digits, and the digit count
                    ' decides the person type below. Example: "12.345.678/0001-90" becomes 14
                    ' digits and gives "1". "123.456.789-09" becomes 11 digits and gives "2".
                    Str_CNPJ = Replace(oRecordset.Fields("NR_CPFCNPJ").Value, ".", "")
                    Str_CNPJ = Replace(Str_CNPJ, "-", "")
                    Str_CNPJ = Replace(Str_CNPJ, "/", "")

                    ' Reset for every row so that a null phone writes an empty field instead of
                    ' repeating the previous client's number.
                    Str_Telefone = String.Empty
                    ' Hyphens are removed and only the first 8 characters are kept. Example:
                    ' "3333-4444" becomes "33334444", and "98888-7777" becomes "988887777" and
                    ' then "98888777".
                    If Not IsDBNull(oRecordset.Fields("NR_TELEFONE").Value) Then : Str_Telefone = Mid(Replace(oRecordset.Fields("NR_TELEFONE").Value, "-", ""), 1, 8) : End If

                    ' Each line is the record letter followed by the fields in layout order. Every
                    ' field, the last one included, ends with ";", so reordering these writes
                    ' changes the column positions.
                    oFileStreamWriter.Write("A")
                    oFileStreamWriter.Write(";")
                    'CD_CLIENTE 3 Alfanumério
                    oFileStreamWriter.Write(oRecordset.Fields("CD_ENTIDADE").Value)
                    oFileStreamWriter.Write(";")
                    'DS_NOME_CLIENTE 50 Alfanumério
                    oFileStreamWriter.Write(Strings.Left(oRecordset.Fields("DS_ENTIDADE").Value, 50))
                    oFileStreamWriter.Write(";")
                    'TP_PESSOA_CLIENTE 1 2 Física e 1 Juridica Numérico
                    oFileStreamWriter.Write(IIf(Len(Str_CNPJ) = 14, "1", "2"))
                    oFileStreamWriter.Write(";")
                    'CNPJ_CPF_CLIENTE 14 Numérico Preencher dígitos verificadores
                    oFileStreamWriter.Write(Str_CNPJ)
                    oFileStreamWriter.Write(";")
                    'DS_FANTASIA_CLIENTE 40 Alfanumério
                    oFileStreamWriter.Write(" ")
                    oFileStreamWriter.Write(";")
                    'DS_LOGRADOURO_CLIENTE 40 Alfanumério
                    oFileStreamWriter.Write(Strings.Left(oRecordset.Fields("DS_ENDERECO").Value, 40))
                    oFileStreamWriter.Write(";")
                    'NR_ENDERECO_CLIENTE 6 Alfanumérico  Controle do contribunte
                    oFileStreamWriter.Write(oRecordset.Fields("NR_NUMERO").Value)
                    oFileStreamWriter.Write(";")
                    'DS_COMPLEMENTO_CLIENTE 20 Alfanumério
                    If Not IsDBNull(oRecordset.Fields("DS_COMPLEMENTO").Value) Then : oFileStreamWriter.Write(Strings.Left(oRecordset.Fields("DS_COMPLEMENTO").Value, 20)) : End If
                    oFileStreamWriter.Write(";")
                    'DS_BAIRRO_CLIENTE 15 Alfanumério
                    oFileStreamWriter.Write(Strings.Left(oRecordset.Fields("DS_BAIRRO").Value, 15))
                    oFileStreamWriter.Write(";")
                    'CD_UF_CLIENTE 2 Alfanumérico Código ISO
                    oFileStreamWriter.Write(Strings.Left(oRecordset.Fields("DS_UF").Value, 2))
                    oFileStreamWriter.Write(";")
                    'DS_CIDADE_CLIENTE 50 Alfanumério
                    oFileStreamWriter.Write(Strings.Left(oRecordset.Fields("DS_CIDADE").Value, 50))
                    oFileStreamWriter.Write(";")
                    'CD_CEP_CLIENTE 10 Alfanumérico
                    oFileStreamWriter.Write(oRecordset.Fields("NR_CEP").Value)
                    oFileStreamWriter.Write(";")
                    'NR_CODDDD_CLIENTE 2 Numérico
                    oFileStreamWriter.Write(oRecordset.Fields("NR_DDD").Value)
                    oFileStreamWriter.Write(";")
                    'NR_FONE_CLIENTE 9 Numérico
                    oFileStreamWriter.Write(Str_Telefone)
                    oFileStreamWriter.Write(";")
                    'DS_EXCLUIDO_CLIENTE 1 Alfanumérico ‘S’ ou ‘N’ – se Produtor Rural
                    oFileStreamWriter.Write(IIf(oRecordset.Fields("X_PRODUTOR_RURAL").Value = True, "S", "N"))
                    oFileStreamWriter.Write(";")
                    'DS_DISTRITO_CLIENTE 20 Alfanumério
                    oFileStreamWriter.Write(" ")
                    oFileStreamWriter.Write(";")
                    'nr_insc_estadual 20 Alfanumério
                    oFileStreamWriter.Write(oRecordset.Fields("NR_IE").Value)
                    oFileStreamWriter.Write(";")
                    'DS_EMAIL_CLIENTE 100 Alfanumério
                    If Not IsDBNull(oRecordset.Fields("DS_EMAIL").Value) Then : oFileStreamWriter.Write(Strings.Left(oRecordset.Fields("DS_EMAIL").Value, 100)) : End If
                    oFileStreamWriter.Write(";")
                    'DS_URL_CLIENTE 100 Alfanumério
                    If Not IsDBNull(oRecordset.Fields("DS_HOME_PAGE").Value) Then : oFileStreamWriter.Write(Strings.Left(oRecordset.Fields("DS_HOME_PAGE").Value, 100)) : End If
                    oFileStreamWriter.Write(";")
                    'nr_cnae_fiscal 13 Alfanumério
                    oFileStreamWriter.Write(oRecordset.Fields("CD_RAIS").Value)
                    oFileStreamWriter.Write(";")
                    ' Ends the record with the platform newline, after the trailing ";".
                    oFileStreamWriter.WriteLine()

                    ProgressBar.Value += 1

                    ' Without this call EOF never becomes true and the loop never ends.
                    oRecordset.MoveNext()

                End While
            End If

            Dim Dte_Hr_Final As Date = Now

            Dim Tempo As TimeSpan = Dte_Hr_Final.Subtract(Dte_Hr_Inic)

            'Grava no Tree View as informações sobre geração de arquivo em disco.
            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & Nome_Arquivo_Saida & ".txt")
            ' TotalMinutes and TotalSeconds each express the whole duration rather than a
            ' minutes-plus-seconds split. For example, 90 s logs "1.500000 minutos e 90.000000
            ' segundos".
            TreeView.Nodes.Add("Tempo decorrido: " & Tempo.TotalMinutes.ToString("0.000000") & " minutos e " & Tempo.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            Dte_Hr_Inic = Now
            Tempo = Dte_Hr_Inic.Subtract(Dte_Hr_Inic)
            Tempo = Nothing
            'Mata variáveis com valores.
            Nome_Arquivo_Saida = String.Empty
            Caminho_Completo = String.Empty
            'Mata variáveis
            oFileStreamWriter.Close()
            ' The state check avoids calling Close on a recordset that is not open.
            If oRecordset.State = ADODB.ObjectStateEnum.adStateOpen Then : oRecordset.Close() : End If
            oRecordset = Nothing
            Str_Qry_Customizada = String.Empty
            Str_Where_Qry_Customizada = String.Empty
            Str_CNPJ = String.Empty

            ProgressBar.Visible = False

            Call Procedures.Loading_Fim()

            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            'Mata variáveis
            oFileStreamWriter.Close()
            If oRecordset IsNot Nothing AndAlso oRecordset.State = ADODB.ObjectStateEnum.adStateOpen Then : oRecordset.Close() : End If
            ProgressBar.Visible = False
            Call Procedures.Loading_Fim()
            ' Because GetCurrentMethod is called inside this method, the message names
            ' Gerar_Arquivo_Clientes.
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Writes Produtos.txt from SEL_MATERIAIS_ESTOQUE, ordered by CD_MATERIAL and narrowed by any
    ''' of the product, subgroup, brand and group boxes that are filled.
    ''' </summary>
    Private Sub Gerar_Arquivo_Produtos()

        'Declarar Variáveis
        Dim oFileStreamWriter As System.IO.StreamWriter = Nothing
        Dim oRecordset As ADODB.Recordset = Nothing
        Dim Str_Qry_Customizada As String = Nothing
        Dim Str_Where_Qry_Customizada As String = Nothing
        'Valores Obrigatórios
        Dim Nome_Arquivo_Saida As String = "Produtos"
        Dim Caminho_Completo As String = txt_Caminho_Arquivo.Text & "\" & Nome_Arquivo_Saida & ".txt"

        If IO.Directory.Exists(txt_Caminho_Arquivo.Text) = False Then
            IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If

        oFileStreamWriter = New IO.StreamWriter(Caminho_Completo, False, System.Text.Encoding.ASCII)

        Try
            oRecordset = New ADODB.Recordset

            Dim Dte_Hr_Inic As Date = Now

            With oRecordset

                .ActiveConnection = CnBanco

                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

            End With

            With oRecordset

                ' This always-present condition lets each optional filter below be appended with "
                ' AND" without checking whether it is the first.
                Str_Where_Qry_Customizada = "(CD_MATERIAL > 0)"
                ' Lista_Codigos turns "10;20" into "10 OR CD_MATERIAL = 20", so the clause becomes
                ' "(CD_MATERIAL = 10 OR CD_MATERIAL = 20)". The parentheses keep the OR inside the
                ' AND. A non-numeric code throws FormatException into the Catch.
                If Trim(txt_Produto.Text) <> "" Then : Str_Where_Qry_Customizada = Str_Where_Qry_Customizada & " AND (CD_MATERIAL = " & Lista_Codigos(txt_Produto.Text, "CD_MATERIAL") & ")" : End If
                If Trim(txt_SubGrupo.Text) <> "" Then : Str_Where_Qry_Customizada = Str_Where_Qry_Customizada & " AND (CD_SUBGRUPO = " & Lista_Codigos(txt_SubGrupo.Text, "CD_SUBGRUPO") & ")" : End If
                If Trim(txt_Marca.Text) <> "" Then : Str_Where_Qry_Customizada = Str_Where_Qry_Customizada & " AND (CD_MARCA = " & Lista_Codigos(txt_Marca.Text, "CD_MARCA") & ")" : End If
                If Trim(txt_Grupo.Text) <> "" Then : Str_Where_Qry_Customizada = Str_Where_Qry_Customizada & " AND (CD_GRUPO = " & Lista_Codigos(txt_Grupo.Text, "CD_GRUPO") & ")" : End If

                Str_Qry_Customizada = "SELECT CD_MATERIAL, DS_MATERIAL, NR_ESTOQUE_DISPONIVEL, VL_CUSTO_MEDIO, VL_VENDA, CD_NCM  " & _
                                      "FROM DBO.SEL_MATERIAIS_ESTOQUE " & _
                                      "WHERE " & Str_Where_Qry_Customizada & " " & _
                                      "ORDER BY CD_MATERIAL"

                .Open(Str_Qry_Customizada, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            End With

            ' There is no early return for zero rows, so an empty Produtos.txt is still logged as
            ' concluded.
            If oRecordset.RecordCount > 0 Then

                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = oRecordset.RecordCount
                st_Status.Text = "Aguarde... Gerando Registro B - Cadastro de Produtos."
                Application.DoEvents()

                Do While Not oRecordset.EOF

                    oFileStreamWriter.Write("B")
                    oFileStreamWriter.Write(";")
                    'CD_PRODUTO 20 Alfanumérico
                    oFileStreamWriter.Write(oRecordset.Fields("CD_MATERIAL").Value)
                    oFileStreamWriter.Write(";")
                    'NR_ESTOQUE_PRODUTO 20 Numérico
                    oFileStreamWriter.Write(oRecordset.Fields("NR_ESTOQUE_DISPONIVEL").Value)
                    oFileStreamWriter.Write(";")
                    'VL_CUSTO_MEDIO_PRODUTO 17 Numérico
                    oFileStreamWriter.Write(oRecordset.Fields("VL_CUSTO_MEDIO").Value)
                    oFileStreamWriter.Write(";")
                    'VL_VENDA 17 Numérico
                    oFileStreamWriter.Write(oRecordset.Fields("VL_VENDA").Value)
                    oFileStreamWriter.Write(";")
                    'DS_PRODUTO 100 Alfanumérico
                    oFileStreamWriter.Write(oRecordset.Fields("DS_MATERIAL").Value)
                    oFileStreamWriter.Write(";")
                    'NCM 10 Alfanumérico
                    If Not IsDBNull(oRecordset.Fields("CD_NCM").Value) Then : oFileStreamWriter.Write(Mid(oRecordset.Fields("CD_NCM").Value, 1, 2) & "." & Mid(oRecordset.Fields("CD_NCM").Value, 3, 3) & "." & Mid(oRecordset.Fields("CD_NCM").Value, 6, 3)) : End If
                    oFileStreamWriter.Write(";")
                    oFileStreamWriter.WriteLine()

                    ProgressBar.Value += 1

                    oRecordset.MoveNext()

                Loop
            End If

            'Fim do cálculo
            Dim Dte_Hr_Final As Date = Now

            'Calcula tempo decorrido.
            Dim Tempo As TimeSpan = Dte_Hr_Final.Subtract(Dte_Hr_Inic)
            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & Nome_Arquivo_Saida & ".txt")
            TreeView.Nodes.Add("Tempo decorrido: " & Tempo.TotalMinutes.ToString("0.000000") & " minutos e " & Tempo.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            Dte_Hr_Inic = Now

            Tempo = Dte_Hr_Inic.Subtract(Dte_Hr_Inic)

            Tempo = Nothing

            'Mata variáveis com valores.
            Nome_Arquivo_Saida = String.Empty
            Caminho_Completo = String.Empty

            'Mata variáveis
            oFileStreamWriter.Close()
            If oRecordset.State = ADODB.ObjectStateEnum.adStateOpen Then : oRecordset.Close() : End If
            oRecordset = Nothing
            Str_Qry_Customizada = String.Empty
            Str_Where_Qry_Customizada = String.Empty


            ProgressBar.Visible = False

            ' Ends the loading indicator on the success path.
            Call Procedures.Loading_Fim()

            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception

            'Mata variáveis
            oFileStreamWriter.Close()

            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try
    End Sub

    ''' <summary>
    ''' Splits the text on ";", trims each part and requires Long.TryParse to accept it. Each part
    ''' is then rewritten from the parsed number, so " 007 " becomes "7". An empty part, as in
    ''' "10;", fails the parse and throws FormatException. A single code such as "7" returns "7"
    ''' with no OR.
    ''' </summary>
    Private Function Lista_Codigos(ByVal Texto As String, ByVal Campo As String) As String
        Dim Partes() As String = Split(Texto, ";")
        For Idx As Integer = 0 To UBound(Partes)
            Dim Valor As Long
            If Not Long.TryParse(Trim(Partes(Idx)), Valor) Then
                Throw New FormatException("Código inválido: " & Partes(Idx))
            End If
            Partes(Idx) = Valor.ToString()
        Next
        ' The separator repeats the column comparison between codes. With Campo "CD_GRUPO", the
        ' parts "1" and "2" give "1 OR CD_GRUPO = 2". The caller supplies the leading "CD_GRUPO ="
        ' and the parentheses.
        Return Join(Partes, " OR " & Campo & " = ")
    End Function

#End Region

End Class

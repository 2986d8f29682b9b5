' Builds five fixed-width ASCII text files in the folder typed in txt_Caminho_Arquivo: sales
' movement, stock, clients, sales force and products, in that order. Each file is filled from SQL
' Server views read through one ADODB recordset on CnBanco. The form fields are validated first,
' then turned into one WHERE clause, Filtro_Operacao_Estadual, that every later query reuses. The
' stock file also depends on rows this user inserts into TMP_INVENTARIO. One StreamWriter variable
' is reopened for each file, and the status bar, progress bar and TreeView are updated as the
' files are written. A failure at any stage jumps to the Catch and skips the files not yet
' written.
Imports System.IO
Imports ADODB
Imports FirebirdSql.Data.FirebirdClient
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO

Partial Public Class frm_Exportar_Outros

    Inherits System.Windows.Forms.Form


#Region "Rotina_Arquivo De Movimento Genexis"

    
    ''' <summary>
    ''' Takes no arguments: dates, company, branch, product, subgroup, client and output folder all
    ''' come from form controls. It must run on the UI thread, because it writes to controls and
    ''' pumps messages with Application.DoEvents between steps.
    ''' </summary>
    Private Sub Gerar_Arquivo_Genexis()
        ' Local clock with milliseconds. Only its last three characters, the milliseconds, are
        ' used, as the tail of each file name.
        Dim HR_Inicio_Medio As String = Format(Now, "dd/MM/yyyy HH:mm:ss.fff")
        Dim Arquivo_Texto As String

        Dim HR_Inicio As String
        ' Static, so it keeps its value between calls. It is always reassigned from Now before it
        ' is read, so the carried value never affects a result.
        Static HR_Final As DateTime
        Dim Arquivo_Texto_Arquivo As String

        Dim Sw As StreamWriter

        Dim SQL As String

        ' The three document-number variables hold CPF/CNPJ text with dots, slashes and dashes
        ' removed, which leaves only the digits for the fixed-width fields.
        Dim Nr_Cnpj_Forçeadaor As String
        Dim Nr_Cnpj_Filial As String
        Dim Nr_Cnpj_Cliente As String

        Dim Filtro_Operacao_Estadual As String
        Dim Filtro_Material As String
        ' Elapsed time measured from Dt_Inicial. It is recomputed after each file closes.
        Dim Diferenca_Hora As TimeSpan


        ' Whatever text Busca_DataHora_Servidor(4) returns is stripped of slashes, dashes, colons,
        ' dots and spaces, so only its digits go into the file name.
        HR_Inicio = Replace(Busca_DataHora_Servidor(4), "/", "")
        HR_Inicio = Replace(HR_Inicio, "-", "")
        HR_Inicio = Replace(HR_Inicio, ":", "")
        HR_Inicio = Replace(HR_Inicio, ".", "")
        HR_Inicio = Replace(HR_Inicio, " ", "")

        ' The file name is prefix + server digits + local milliseconds, for example "VENDASGNX"
        ' followed by the server digits and then "123" when the local clock reads .123. The later
        ' files repeat this pattern with their own prefixes.
        Arquivo_Texto_Arquivo = "VENDASGNX" & HR_Inicio & Strings.Right(HR_Inicio_Medio, 3)
        Arquivo_Texto_Arquivo = Trim(Arquivo_Texto_Arquivo)

        ' The folder is concatenated as typed, with a backslash added. It must already exist, or
        ' the StreamWriter constructor throws into the Catch.
        Arquivo_Texto = txt_Caminho_Arquivo.Text & "\" & Arquivo_Texto_Arquivo & ".txt"

        Try

            ' With append set to False, an existing file of the same name is overwritten. ASCII
            ' encoding writes any non-ASCII character, such as an accented letter in a name, as
            ' '?'.
            Sw = New StreamWriter(Arquivo_Texto, False, System.Text.Encoding.ASCII)

            ' Each check only flags its control through Provider_Erro and execution continues, so
            ' all invalid fields are marked in one pass before the decision below.
            If IsDate(txt_DtInicial.Text) = False Then Call Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If IsDate(txt_DtFinal.Text) = False Then Call Provider_Erro(Variaveis.ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            If IsNumeric(txt_Empresa.Text) = False Then Call Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If IsNumeric(txt_Filial.Text) = False Then Call Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

            If Trim(txt_Produto.Text) <> "" Then
                ' Multiple product codes are separated by semicolons. In "10;2x", the part "2x" is
                ' not numeric and flags txt_Produto.
                For Each Codigo As String In Split(txt_Produto.Text, ";")
                    If IsNumeric(Codigo) = False Then Call Provider_Erro(Variaveis.ErrorProvider, txt_Produto, "O Código do Produto é Inválido.")
                Next
            End If
            If Trim(txt_SubGrupo.Text) <> "" Then
                For Each Codigo As String In Split(txt_SubGrupo.Text, ";")
                    If IsNumeric(Codigo) = False Then Call Provider_Erro(Variaveis.ErrorProvider, txt_SubGrupo, "O Código do SubGrupo é Inválido.")
                Next
            End If

            ' The order check runs only when both dates parse, so an unparsable date is reported
            ' once and CDate never throws here.
            If IsDate(txt_DtInicial.Text) = True And IsDate(txt_DtFinal.Text) = True Then
                If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                    Call Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
                End If
            End If

            ' If Verifica_ErrorProvider returns True, the user is warned, focus goes to the
            ' flagged field and the routine leaves before any query runs. The sales file has
            ' already been created empty at this point.
            If Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Call Seta_Foco_Erro(Variaveis.ErrorProvider, Me) : Exit Sub
            End If

            ' Branch, company and emission-date range form the base filter. The dates are rendered
            ' as yyyy-MM-dd for CONVERT style 102, so the text sent to the server does not depend
            ' on the client's date format.
            Filtro_Operacao_Estadual = "(CD_FILIAL = " & txt_Filial.Text & ") AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
            Filtro_Operacao_Estadual += " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            ' Semicolons become OR terms. For txt_Produto "10;20" this appends " AND (CD_MATERIAL
            ' = 10 OR CD_MATERIAL = 20)". Subgroups are handled the same way on the next line.
            If Trim(txt_Produto.Text) <> "" Then Filtro_Operacao_Estadual += " AND (CD_MATERIAL = " & Replace(txt_Produto.Text, ";", " OR CD_MATERIAL = ") & ")"
            If Trim(txt_SubGrupo.Text) <> "" Then Filtro_Operacao_Estadual += " AND (CD_SUBGRUPO = " & Replace(txt_SubGrupo.Text, ";", " OR CD_SUBGRUPO = ") & ")"
            ' The client filter is optional and is added only when txt_Entidade holds a number.
            ' Every view queried with this filter must expose CD_FILIAL, CD_EMPRESA, DT_EMISSAO,
            ' CD_MATERIAL, CD_SUBGRUPO and CD_CLIENTE.
            If IsNumeric(txt_Entidade.Text) = True Then Filtro_Operacao_Estadual += " AND (CD_CLIENTE = " & txt_Entidade.Text & ")"

            st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()

            ' Clears only this user's rows in TMP_INVENTARIO. The stock step inserts fresh rows
            ' for Codigo_Usuario and reads them back by the same key, so leftovers from an earlier
            ' run would be duplicated.
            CnBanco.Execute("DELETE FROM DBO.TMP_INVENTARIO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            SQL = ""
            Nr_Cnpj_Forçeadaor = ""
            Nr_Cnpj_Filial = ""
            Nr_Cnpj_Cliente = ""

            ' Set once for the whole run. Every "Tempo decorrido" entry below is therefore
            ' cumulative from here, not the time spent on that one file.
            Dim Dt_Inicial As DateTime = Now
            ' Records whether the sales query already wrote the "H" header, so the other-notes
            ' pass does not write a second one.
            Dim flag_NF_Generada As Boolean = False
            Dim RC_Recordset As New ADODB.Recordset
            RC_Recordset.ActiveConnection = CnBanco
            ' A client-side cursor makes RecordCount return the real row count, which the progress
            ' bar maximum and the "> 0" checks rely on.
            RC_Recordset.CursorLocation = CursorLocationEnum.adUseClient

            st_Status.Text = "Aguarde... Pesquisando NF Vendas."
            Application.DoEvents()
            With RC_Recordset
                ' State 1 means open. ADO refuses to Open a recordset that is already open, so
                ' each query closes the previous one first.
                If .State = 1 Then .Close()

                SQL = "SELECT *" & _
                      " FROM DBO.SEL_EXPORTAR_GENEXIS_VENDAS" & _
                      " WHERE (" & Filtro_Operacao_Estadual & ")" & _
                      " ORDER BY DT_EMISSAO"

                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty
            End With

            With RC_Recordset
                ' With no sales rows, neither the header nor any "D" line is written here. The
                ' flag stays False so the next pass writes the header.
                If .RecordCount > 0 Then
                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount
                    flag_NF_Generada = True

                    ' The supplier CNPJ for the header comes from the first row only, so this
                    ' assumes all rows share one supplier.
                    Nr_Cnpj_Forçeadaor = Replace(.Fields("NR_CPFCNPJ_FORNECEDOR").Value, ".", "")
                    Nr_Cnpj_Forçeadaor = Replace(Nr_Cnpj_Forçeadaor, "/", "")
                    Nr_Cnpj_Forçeadaor = Replace(Nr_Cnpj_Forçeadaor, "-", "")

                    st_Status.Text = "Aguarde... Gerando Cabeçalho NF Vendas."
                    Application.DoEvents()
                    ' Header line: "H", the 7-character type "VENDA10" and the supplier CNPJ under
                    ' a 14-zero pattern, giving 22 characters.
                    Sw.Write("H")
                    Sw.Write(String.Format("{0,-7}", "VENDA10"))
                    Sw.Write(Format(Nr_Cnpj_Forçeadaor, "00000000000000"))
                    Sw.WriteLine()

                    Do While .EOF = False

                        st_Status.Text = "Aguarde... Gerando Movimento de Vendas."
                        Application.DoEvents()

                        ' Punctuation is stripped before formatting. For example,
                        ' "11.222.333/0001-44" becomes "11222333000144", which fills the 14-digit
                        ' field exactly.
                        Nr_Cnpj_Filial = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                        Nr_Cnpj_Filial = Replace(Nr_Cnpj_Filial, "/", "")
                        Nr_Cnpj_Filial = Replace(Nr_Cnpj_Filial, "-", "")

                        Nr_Cnpj_Cliente = Replace(.Fields("NR_CPFCNPJ_CLIENTE").Value, ".", "")
                        Nr_Cnpj_Cliente = Replace(Nr_Cnpj_Cliente, "/", "")
                        Nr_Cnpj_Cliente = Replace(Nr_Cnpj_Cliente, "-", "")

                        ' Detail layout after the "D": branch CNPJ (14), client CPF/CNPJ
                        ' left-aligned (18), emission date (8), document number (20), barcode
                        ' (14), quantity (8), unit price, seller code (20), 10 blanks, origin
                        ' flag, CEP and 21 trailing blanks.
                        Sw.Write("D")
                        Sw.Write(Format(Nr_Cnpj_Filial, "00000000000000"))
                        ' The alignment pads to 18 characters but does not cut. A CPF of 11 digits
                        ' gets 7 trailing spaces.
                        Sw.Write(String.Format("{0,-18}", Nr_Cnpj_Cliente))
                        Sw.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "yyyyMMdd"))
                        ' CDbl followed by a 20-zero pattern left-pads the document number. For
                        ' example, 4521 becomes 16 zeros followed by 4521.
                        Sw.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "00000000000000000000"))

                        ' A barcode is cut to 14 characters and padded on the right with spaces. A
                        ' NULL barcode is written as 14 zeros instead, so the field width stays
                        ' constant.
                        If IsDBNull(.Fields("CD_CODBARRA").Value) = False Then
                            Sw.Write(String.Format("{0,-14}", Mid(.Fields("CD_CODBARRA").Value, 1, 14)))
                        Else
                            Sw.Write("00000000000000")
                        End If

                        ' CInt rounds to the nearest integer, with halves going to the even
                        ' neighbour: 2.5 becomes 2 and 3.5 becomes 4. The result is then
                        ' zero-padded to 8 digits.
                        Sw.Write(Format(CInt(.Fields("NR_QUANTIDADE").Value), "00000000"))
                        ' The pattern forces at least five integer digits and two decimals. 12.5
                        ' formats as "00012,50" under a comma-decimal culture, and the Replace
                        ' turns it into "00012.50".
                        Sw.Write(Replace(Format(CDbl(.Fields("VL_UNITARIO").Value), "#####00000.00"), ",", "."))
                        Sw.Write(Format(CDbl(.Fields("CD_VENDEDOR").Value), "00000000000000000000"))
                        Sw.Write(Space(10))
                        ' "N" marks rows from the sales view. The other-notes pass writes "B" in
                        ' the same position.
                        Sw.Write("N")
                        ' The CEP is rebuilt as five digits, a dash and three digits. Both
                        ' "12345678" and "12345-678" give "12345-678", because only the first five
                        ' and last three characters are used.
                        Sw.Write(Mid(.Fields("NR_CEP_CLIENTE").Value, 1, 5) + "-" + Strings.Right(.Fields("NR_CEP_CLIENTE").Value, 3))
                        Sw.Write(Space(13))
                        Sw.Write(Space(6))
                        Sw.Write(Space(2))
                        Sw.WriteLine()
                        ProgressBar.Value = ProgressBar.Value + 1
                        ' MoveNext must stay inside the loop body after the write, or EOF never
                        ' becomes True.
                        .MoveNext()
                    Loop
                End If
            End With

            st_Status.Text = "Aguarde... Pesquisando NF Outras."
            Application.DoEvents()

            With RC_Recordset
                If .State = 1 Then .Close()

                ' Same filter and ordering, this time against the other-notes view. Its rows are
                ' appended to the same open sales file.
                SQL = "SELECT *" & _
                      " FROM DBO.SEL_EXPORTAR_GENEXIS_NOTAS_EMITIDAS" & _
                      " WHERE (" & Filtro_Operacao_Estadual & ")" & _
                      " ORDER BY DT_EMISSAO"

                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty
            End With

            With RC_Recordset
                If .RecordCount > 0 Then
                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount


                    ' This overwrites the supplier CNPJ with the one from this query's first row.
                    ' The value is only used when the sales pass wrote no header.
                    Nr_Cnpj_Forçeadaor = Replace(.Fields("NR_CPFCNPJ_FORNECEDOR").Value, ".", "")
                    Nr_Cnpj_Forçeadaor = Replace(Nr_Cnpj_Forçeadaor, "/", "")
                    Nr_Cnpj_Forçeadaor = Replace(Nr_Cnpj_Forçeadaor, "-", "")

                    st_Status.Text = "Aguarde... Gerando Cabeçalho NF Outras."
                    Application.DoEvents()

                    ' This guarantees at most one "H" line per sales file, whichever of the two
                    ' views has rows.
                    If flag_NF_Generada = False Then
                        Sw.Write("H")
                        Sw.Write(String.Format("{0,-7}", "VENDA10"))
                        Sw.Write(Format(Nr_Cnpj_Forçeadaor, "00000000000000"))
                        Sw.WriteLine()
                    End If

                    ' The body matches the sales loop field for field, except for the origin flag
                    ' written below.
                    Do While .EOF = False

                        st_Status.Text = "Aguarde... Gerando Movimento de Outras."
                        Application.DoEvents()

                        Nr_Cnpj_Filial = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                        Nr_Cnpj_Filial = Replace(Nr_Cnpj_Filial, "/", "")
                        Nr_Cnpj_Filial = Replace(Nr_Cnpj_Filial, "-", "")

                        Nr_Cnpj_Cliente = Replace(.Fields("NR_CPFCNPJ_CLIENTE").Value, ".", "")
                        Nr_Cnpj_Cliente = Replace(Nr_Cnpj_Cliente, "/", "")
                        Nr_Cnpj_Cliente = Replace(Nr_Cnpj_Cliente, "-", "")

                        Sw.Write("D")
                        Sw.Write(Format(Nr_Cnpj_Filial, "00000000000000"))
                        Sw.Write(String.Format("{0,-18}", Nr_Cnpj_Cliente))
                        Sw.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "yyyyMMdd"))
                        Sw.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "00000000000000000000"))

                        If IsDBNull(.Fields("CD_CODBARRA").Value) = False Then
                            Sw.Write(String.Format("{0,-14}", Mid(.Fields("CD_CODBARRA").Value, 1, 14)))
                        Else
                            Sw.Write("00000000000000")
                        End If

                        Sw.Write(Format(CInt(.Fields("NR_QUANTIDADE").Value), "00000000"))
                        Sw.Write(Replace(Format(CDbl(.Fields("VL_UNITARIO").Value), "#####00000.00"), ",", "."))
                        Sw.Write(Format(CDbl(.Fields("CD_VENDEDOR").Value), "00000000000000000000"))
                        Sw.Write(Space(10))
                        Sw.Write("B")
                        Sw.Write(Mid(.Fields("NR_CEP_CLIENTE").Value, 1, 5) + "-" + Strings.Right(.Fields("NR_CEP_CLIENTE").Value, 3))
                        Sw.Write(Space(13))
                        Sw.Write(Space(6))
                        Sw.Write(Space(2))
                        Sw.WriteLine()
                        ProgressBar.Value = ProgressBar.Value + 1
                        .MoveNext()
                    Loop
                End If
            End With

            ' Closing flushes the buffered lines to disk before the file is reported in the
            ' TreeView.
            Sw.Close()

            HR_Final = Now
            Diferenca_Hora = HR_Final.Subtract(Dt_Inicial)

            TreeView.Nodes.Add("Informações Arquivo de Movimentação de Notas.")
            TreeView.Nodes.Add("Arquivo Gerado: " + txt_Caminho_Arquivo.Text + "\" + Arquivo_Texto_Arquivo + ".txt")
            ' TotalMinutes and TotalSeconds each express the whole span in their own unit. For
            ' example, 90 seconds shows as "1.500000 minutos e 90.000000 segundos".
            TreeView.Nodes.Add("Tempo decorrido: " + Diferenca_Hora.TotalMinutes.ToString("0.000000") + " minutos e " + Diferenca_Hora.TotalSeconds.ToString("0.000000") + " segundos")
            ' RecordCount belongs to whichever query the recordset opened last. For this file,
            ' that is the other-notes query.
            TreeView.Nodes.Add("Número de Produtos Gerados: " & RC_Recordset.RecordCount)
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            st_Status.Text = "Aguarde... Pesquisando Estoque."
            Application.DoEvents()

            ' A fresh local timestamp and server read give the stock file its own name suffix.
            HR_Inicio_Medio = Format(Now, "dd/MM/yyyy HH:mm:ss.fff")
            HR_Inicio = Replace(Busca_DataHora_Servidor(4), "/", "")
            HR_Inicio = Replace(HR_Inicio, "-", "")
            HR_Inicio = Replace(HR_Inicio, ":", "")
            HR_Inicio = Replace(HR_Inicio, ".", "")
            HR_Inicio = Replace(HR_Inicio, " ", "")

            Arquivo_Texto_Arquivo = "ESTOQUEGNX" & HR_Inicio & Strings.Right(HR_Inicio_Medio, 3)
            Arquivo_Texto_Arquivo = Trim(Arquivo_Texto_Arquivo)

            Arquivo_Texto = txt_Caminho_Arquivo.Text & "\" & Arquivo_Texto_Arquivo & ".txt"

            ' Sw now points to a new writer. The sales writer was already closed above.
            Sw = New StreamWriter(Arquivo_Texto, False, System.Text.Encoding.ASCII)

            With RC_Recordset
                If .State = 1 Then .Close()

                ' The sales view is queried again only to find out whether it has rows and to take
                ' the supplier CNPJ for the stock header.
                SQL = "SELECT *" & _
                      " FROM DBO.SEL_EXPORTAR_GENEXIS_VENDAS" & _
                      " WHERE (" & Filtro_Operacao_Estadual & ")" & _
                      " ORDER BY DT_EMISSAO"

                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty
            End With

            With RC_Recordset
                ' The whole stock build is nested here, so it runs only when the sales view
                ' returns rows. Otherwise the ESTOQUEGNX file is closed empty and still reported.
                If .RecordCount > 0 Then
                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount

                    Nr_Cnpj_Forçeadaor = Replace(.Fields("NR_CPFCNPJ_FORNECEDOR").Value, ".", "")
                    Nr_Cnpj_Forçeadaor = Replace(Nr_Cnpj_Forçeadaor, "/", "")
                    Nr_Cnpj_Forçeadaor = Replace(Nr_Cnpj_Forçeadaor, "-", "")

                    st_Status.Text = "Aguarde... Gerando Cabeçalho Estoque."
                    Application.DoEvents()
                    Sw.Write("H")
                    ' The stock header adds the final date after the supplier CNPJ: "H" +
                    ' "ESTOQ09" + 14 digits + yyyyMMdd.
                    Sw.Write(String.Format("{0,-7}", "ESTOQ09"))
                    Sw.Write(Format(Nr_Cnpj_Forçeadaor, "00000000000000"))
                    Sw.Write(Format(CDate(txt_DtFinal.Text), "yyyyMMdd"))
                    Sw.WriteLine()

                    st_Status.Text = "Aguarde... Gerando Gerando Filtro Estoque."
                    Application.DoEvents()

                    ' Reopening the same recordset inside the outer With replaces the sales rows.
                    ' From here on, .EOF and .MoveNext in the loop below walk the material list.
                    With RC_Recordset
                        If .State = 1 Then .Close()

                        ' UNION merges the material codes from both views and removes duplicates,
                        ' so each material appears once in the filter.
                        SQL = "SELECT CD_MATERIAL" & _
                              " FROM DBO.SEL_EXPORTAR_GENEXIS_VENDAS         WHERE (" & Filtro_Operacao_Estadual & ")" & _
                              " UNION SELECT CD_MATERIAL" & _
                              " FROM DBO.SEL_EXPORTAR_GENEXIS_NOTAS_EMITIDAS WHERE (" & Filtro_Operacao_Estadual & ")" & _
                              " GROUP BY CD_MATERIAL"

                        .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        SQL = String.Empty
                    End With

                    ' The filter gets one OR term per material. Materials 5 and 7 under branch 1,
                    ' company 2 give "(CD_FILIAL = 1) AND (CD_EMPRESA = 2) AND (CD_MATERIAL = 5 OR
                    ' CD_MATERIAL = 7 OR ".
                    Filtro_Material = "(CD_FILIAL = " & txt_Filial.Text & ") AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    Filtro_Material += " AND ("

                    Do While .EOF = False

                        Filtro_Material = Filtro_Material & "CD_MATERIAL = " & RC_Recordset.Fields("CD_MATERIAL").Value & " OR "

                        .MoveNext()

                    Loop

                    ' Cutting the last three characters removes the dangling "OR " before the
                    ' closing parenthesis, giving "... OR CD_MATERIAL = 7 )".
                    Filtro_Material = Mid(Filtro_Material, 1, Len(Filtro_Material) - 3) & ")"

                    st_Status.Text = "Aguarde... Calculando Estoque."
                    Application.DoEvents()


                    ' Copies each matching material row into TMP_INVENTARIO under Codigo_Usuario,
                    ' together with its current available stock. The position balance and average
                    ' cost come from the kardex entry with the highest positive CD_CONTADOR dated
                    ' on or before the final date. If no such entry exists, ISNULL gives 0.
                    CnBanco.Execute("INSERT INTO DBO.TMP_INVENTARIO (CD_USUARIO,         CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, CD_IDENTIFICACAO, NR_INDICE, NR_ESTOQUE_ATUAL,       VL_CUSTO_MEDIO, NR_ESTOQUE_POSICAO, VL_CUSTO_MEDIO_POSICAO)" & _
                                    "SELECT                      " & Codigo_Usuario & ", CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, CD_IDENTIFICACAO, NR_INDICE, NR_ESTOQUE_DISPONIVEL,  VL_CUSTO_MEDIO" & _
                                    ", ISNULL((SELECT TOP 1 NR_SALDO              FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE   WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0), " & _
                                    "ISNULL((SELECT TOP 1 VL_CUSTO_MEDIO        FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO     WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0)" & _
                                    "FROM DBO.SEL_MATERIAIS_ESTOQUE WHERE (" & Filtro_Material & ")")

                    st_Status.Text = "Aguarde... Gerando Arquivo Estoque."
                    Application.DoEvents()

                    With RC_Recordset
                        If .State = 1 Then .Close()

                        ' The stock views are filtered by both the operation filter and CD_USER =
                        ' Codigo_Usuario, so only the rows inserted just above, for this user, are
                        ' exported.
                        SQL = "SELECT CD_MATERIAL, CD_CODBARRA, NR_CPFCNPJ_FILIAL, NR_ESTOQUE_ATUAL" & _
                              " FROM DBO.SEL_EXPORTAR_GENEXIS_VENDAS_ESTOQUE         WHERE (" & Filtro_Operacao_Estadual & ") AND (CD_USUARIO = " & Codigo_Usuario & ")" & _
                              " UNION SELECT CD_MATERIAL, CD_CODBARRA, NR_CPFCNPJ_FILIAL, NR_ESTOQUE_ATUAL" & _
                              " FROM DBO.SEL_EXPORTAR_GENEXIS_NOTAS_EMITIDAS_ESTOQUE WHERE (" & Filtro_Operacao_Estadual & ") AND (CD_USUARIO = " & Codigo_Usuario & ")" & _
                              " GROUP BY CD_MATERIAL, CD_CODBARRA, NR_CPFCNPJ_FILIAL, NR_ESTOQUE_ATUAL "

                        .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        SQL = String.Empty
                    End With

                    With RC_Recordset
                        If .RecordCount > 0 Then
                            ' Progress Value is not reset here. It is still 0 from the header
                            ' step, because the material loop does not advance it.
                            ProgressBar.Maximum = .RecordCount
                            Do While .EOF = False

                                st_Status.Text = "Aguarde... Gerando Movimento Estoque."
                                Application.DoEvents()
                                Nr_Cnpj_Filial = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                                Nr_Cnpj_Filial = Replace(Nr_Cnpj_Filial, "/", "")
                                Nr_Cnpj_Filial = Replace(Nr_Cnpj_Filial, "-", "")

                                ' Stock line: "E", branch CNPJ (14), barcode (14, or 14 zeros when
                                ' NULL) and stock quantity (8), for 37 characters.
                                Sw.Write("E")
                                Sw.Write(Format(Nr_Cnpj_Filial, "00000000000000"))

                                If IsDBNull(.Fields("CD_CODBARRA").Value) = False Then
                                    Sw.Write(String.Format("{0,-14}", Mid(.Fields("CD_CODBARRA").Value, 1, 14)))
                                Else
                                    Sw.Write("00000000000000")
                                End If

                                ' The stock value is rounded by CInt, with halves going to even,
                                ' then zero-padded to 8 digits. For example, 12.6 becomes
                                ' "00000013".
                                Sw.Write(Format(CInt(.Fields("NR_ESTOQUE_ATUAL").Value), "00000000"))
                                Sw.WriteLine()
                                ProgressBar.Value = ProgressBar.Value + 1
                                .MoveNext()
                            Loop
                        End If
                    End With
                End If
            End With

            Sw.Close()

            HR_Final = Now
            Diferenca_Hora = HR_Final.Subtract(Dt_Inicial)

            TreeView.Nodes.Add("Informações Arquivo Estoque.")
            TreeView.Nodes.Add("Arquivo Gerado: " + txt_Caminho_Arquivo.Text + "\" + Arquivo_Texto_Arquivo + ".txt")
            TreeView.Nodes.Add("Tempo decorrido: " + Diferenca_Hora.TotalMinutes.ToString("0.000000") + " minutos e " + Diferenca_Hora.TotalSeconds.ToString("0.000000") + " segundos")
            ' This count comes from the stock-reading query, or from the sales query when the
            ' nested section did not run.
            TreeView.Nodes.Add("Número de Produtos Gerados: " & RC_Recordset.RecordCount)
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            st_Status.Text = "Aguarde... Pesquisando Clientes."
            Application.DoEvents()

            HR_Inicio_Medio = Format(Now, "dd/MM/yyyy HH:mm:ss.fff")
            HR_Inicio = Replace(Busca_DataHora_Servidor(4), "/", "")
            HR_Inicio = Replace(HR_Inicio, "-", "")
            HR_Inicio = Replace(HR_Inicio, ":", "")
            HR_Inicio = Replace(HR_Inicio, ".", "")
            HR_Inicio = Replace(HR_Inicio, " ", "")

            Arquivo_Texto_Arquivo = "CLIENTESGNX" & HR_Inicio & Strings.Right(HR_Inicio_Medio, 3)
            Arquivo_Texto_Arquivo = Trim(Arquivo_Texto_Arquivo)

            Arquivo_Texto = txt_Caminho_Arquivo.Text & "\" & Arquivo_Texto_Arquivo & ".txt"

            ' Third file, clients. It is written the same way as the others and reuses the same
            ' operation filter.
            Sw = New StreamWriter(Arquivo_Texto, False, System.Text.Encoding.ASCII)

            With RC_Recordset
                If .State = 1 Then .Close()

                ' Selecting only client-related columns and combining both views with UNION gives
                ' one line per distinct combination of client, supplier and branch values.
                SQL = "SELECT NR_CPFCNPJ_CLIENTE, NR_CPFCNPJ_FORNECEDOR, NR_CPFCNPJ_FILIAL, DS_CLIENTE, DS_ENDERECO_CLIENTE, DS_BAIRRO_CLIENTE, NR_CEP_CLIENTE, DS_CIDADE_CLIENTE, DS_UF_CLIENTE FROM DBO.SEL_EXPORTAR_GENEXIS_VENDAS         WHERE (" & Filtro_Operacao_Estadual & ")" & _
                      " UNION SELECT NR_CPFCNPJ_CLIENTE, NR_CPFCNPJ_FORNECEDOR, NR_CPFCNPJ_FILIAL, DS_CLIENTE, DS_ENDERECO_CLIENTE, DS_BAIRRO_CLIENTE, NR_CEP_CLIENTE, DS_CIDADE_CLIENTE, DS_UF_CLIENTE FROM DBO.SEL_EXPORTAR_GENEXIS_NOTAS_EMITIDAS WHERE (" & Filtro_Operacao_Estadual & ")" & _
                      " GROUP BY NR_CPFCNPJ_CLIENTE, NR_CPFCNPJ_FORNECEDOR, NR_CPFCNPJ_FILIAL, DS_CLIENTE, DS_ENDERECO_CLIENTE, DS_BAIRRO_CLIENTE, NR_CEP_CLIENTE, DS_CIDADE_CLIENTE, DS_UF_CLIENTE"

                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty
            End With

            With RC_Recordset
                If .RecordCount > 0 Then
                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount

                    Nr_Cnpj_Forçeadaor = Replace(.Fields("NR_CPFCNPJ_FORNECEDOR").Value, ".", "")
                    Nr_Cnpj_Forçeadaor = Replace(Nr_Cnpj_Forçeadaor, "/", "")
                    Nr_Cnpj_Forçeadaor = Replace(Nr_Cnpj_Forçeadaor, "-", "")

                    st_Status.Text = "Aguarde... Gerando Cabeçalho Clientes."
                    Application.DoEvents()
                    ' The "PDV10" type is padded to 7 characters, so the header reads "H",
                    ' "PDV10", two spaces and the 14-digit supplier CNPJ.
                    Sw.Write("H")
                    Sw.Write(String.Format("{0,-7}", "PDV10"))
                    Sw.Write(Format(Nr_Cnpj_Forçeadaor, "00000000000000"))
                    Sw.WriteLine()

                    Do While .EOF = False

                        st_Status.Text = "Aguarde... Gerando Detalhes Clientes."
                        Application.DoEvents()

                        Nr_Cnpj_Filial = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                        Nr_Cnpj_Filial = Replace(Nr_Cnpj_Filial, "/", "")
                        Nr_Cnpj_Filial = Replace(Nr_Cnpj_Filial, "-", "")

                        Nr_Cnpj_Cliente = Replace(.Fields("NR_CPFCNPJ_CLIENTE").Value, ".", "")
                        Nr_Cnpj_Cliente = Replace(Nr_Cnpj_Cliente, "/", "")
                        Nr_Cnpj_Cliente = Replace(Nr_Cnpj_Cliente, "-", "")

                        ' Client detail: branch CNPJ, document (18), name (40), address (40),
                        ' district, CEP, city, state, 60 blanks, the document again (18), a
                        ' 10-zero field, 10 blanks and a fixed literal tail.
                        Sw.Write("D")
                        Sw.Write(Format(Nr_Cnpj_Filial, "00000000000000"))
                        Sw.Write(String.Format("{0,-18}", Nr_Cnpj_Cliente))
                        ' Name and address are cut at 40 characters and then padded to 40, so
                        ' those two fields are always exactly 40 wide.
                        Sw.Write(String.Format("{0,-40}", Mid(.Fields("DS_CLIENTE").Value, 1, 40)))
                        Sw.Write(String.Format("{0,-40}", Mid(.Fields("DS_ENDERECO_CLIENTE").Value, 1, 40)))
                        Sw.Write(String.Format("{0,-30}", Mid(.Fields("DS_BAIRRO_CLIENTE").Value, 1, 40)))
                        Sw.Write(Mid(.Fields("NR_CEP_CLIENTE").Value, 1, 5) + "-" + Strings.Right(.Fields("NR_CEP_CLIENTE").Value, 3))
                        Sw.Write(String.Format("{0,-30}", Mid(.Fields("DS_CIDADE_CLIENTE").Value, 1, 40)))
                        Sw.Write(String.Format("{0,-30}", .Fields("DS_UF_CLIENTE").Value))
                        Sw.Write(Space(20))
                        Sw.Write(Space(40))
                        Sw.Write(String.Format("{0,-18}", Nr_Cnpj_Cliente))
                        Sw.Write(String.Format("{0,-10}", "0000000000"))
                        Sw.Write(Space(10))
                        Sw.Write("   4637199")
                        Sw.WriteLine()
                        ProgressBar.Value = ProgressBar.Value + 1
                        .MoveNext()
                    Loop
                End If
            End With

            Sw.Close()

            HR_Final = Now
            Diferenca_Hora = HR_Final.Subtract(Dt_Inicial)

            TreeView.Nodes.Add("Informações Arquivo Clientes.")
            TreeView.Nodes.Add("Arquivo Gerado: " + txt_Caminho_Arquivo.Text + "\" + Arquivo_Texto_Arquivo + ".txt")
            TreeView.Nodes.Add("Tempo decorrido: " + Diferenca_Hora.TotalMinutes.ToString("0.000000") + " minutos e " + Diferenca_Hora.TotalSeconds.ToString("0.000000") + " segundos")
            TreeView.Nodes.Add("Número de Produtos Gerados: " & RC_Recordset.RecordCount)
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            st_Status.Text = "Aguarde... Pesquisando Produtos."
            Application.DoEvents()

            HR_Inicio_Medio = Format(Now, "dd/MM/yyyy HH:mm:ss.fff")
            HR_Inicio = Replace(Busca_DataHora_Servidor(4), "/", "")
            HR_Inicio = Replace(HR_Inicio, "-", "")
            HR_Inicio = Replace(HR_Inicio, ":", "")
            HR_Inicio = Replace(HR_Inicio, ".", "")
            HR_Inicio = Replace(HR_Inicio, " ", "")

            ' Fourth file, sales force. It is written the same way as the others.
            Arquivo_Texto_Arquivo = "FORCAVENDASGNX" & HR_Inicio & Strings.Right(HR_Inicio_Medio, 3)
            Arquivo_Texto_Arquivo = Trim(Arquivo_Texto_Arquivo)

            Arquivo_Texto = txt_Caminho_Arquivo.Text & "\" & Arquivo_Texto_Arquivo & ".txt"

            Sw = New StreamWriter(Arquivo_Texto, False, System.Text.Encoding.ASCII)

            With RC_Recordset
                If .State = 1 Then .Close()

                ' Supervisor and seller pairs per client and branch are collected from both
                ' sales-force views, with UNION removing duplicate rows.
                SQL = "SELECT CD_SUPERVISOR, NR_CPFCNPJ_FORNECEDOR, DS_SUPERVISOR, CD_VENDEDOR, DS_VENDEDOR, NR_CPFCNPJ_CLIENTE, NR_CPFCNPJ_FILIAL FROM DBO.SEL_EXPORTAR_GENEXIS_FORCA_VENDAS         WHERE (" & Filtro_Operacao_Estadual & ")" & _
                      " UNION SELECT CD_SUPERVISOR, NR_CPFCNPJ_FORNECEDOR, DS_SUPERVISOR, CD_VENDEDOR, DS_VENDEDOR, NR_CPFCNPJ_CLIENTE, NR_CPFCNPJ_FILIAL FROM DBO.SEL_EXPORTAR_GENEXIS_FORCA_NOTAS_EMITIDAS WHERE (" & Filtro_Operacao_Estadual & ")" & _
                      " GROUP BY CD_SUPERVISOR, NR_CPFCNPJ_FORNECEDOR, DS_SUPERVISOR, CD_VENDEDOR, DS_VENDEDOR, NR_CPFCNPJ_CLIENTE, NR_CPFCNPJ_FILIAL"

                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty
            End With

            With RC_Recordset
                If .RecordCount > 0 Then
                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount

                    Nr_Cnpj_Forçeadaor = Replace(.Fields("NR_CPFCNPJ_FORNECEDOR").Value, ".", "")
                    Nr_Cnpj_Forçeadaor = Replace(Nr_Cnpj_Forçeadaor, "/", "")
                    Nr_Cnpj_Forçeadaor = Replace(Nr_Cnpj_Forçeadaor, "-", "")

                    st_Status.Text = "Aguarde... Gerando Cabeçalho Força Vendas."
                    Application.DoEvents()
                    Sw.Write("H")
                    ' "FV10" is padded to the same 7-character type field used by the other
                    ' headers.
                    Sw.Write(String.Format("{0,-7}", "FV10"))
                    Sw.Write(Format(Nr_Cnpj_Forçeadaor, "00000000000000"))
                    Sw.WriteLine()

                    Do While .EOF = False

                        st_Status.Text = "Aguarde... Gerando Detalhes Força Vendas."
                        Application.DoEvents()

                        Nr_Cnpj_Filial = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                        Nr_Cnpj_Filial = Replace(Nr_Cnpj_Filial, "/", "")
                        Nr_Cnpj_Filial = Replace(Nr_Cnpj_Filial, "-", "")

                        Nr_Cnpj_Cliente = Replace(.Fields("NR_CPFCNPJ_CLIENTE").Value, ".", "")
                        Nr_Cnpj_Cliente = Replace(Nr_Cnpj_Cliente, "/", "")
                        Nr_Cnpj_Cliente = Replace(Nr_Cnpj_Cliente, "-", "")

                        ' Sales-force line: "D", branch CNPJ (14) and client document (18), then
                        ' the supervisor code (13 digits) and name (50) twice, then the seller
                        ' code (20 digits) and name (50).
                        Sw.Write("D")
                        Sw.Write(Format(Nr_Cnpj_Filial, "00000000000000"))
                        Sw.Write(String.Format("{0,-18}", Nr_Cnpj_Cliente))
                        ' CDbl throws on a NULL or non-numeric code, which stops the run in the
                        ' Catch with the remaining files unwritten.
                        Sw.Write(Format(CDbl(.Fields("CD_SUPERVISOR").Value), "0000000000000"))
                        Sw.Write(String.Format("{0,-50}", Mid(.Fields("DS_SUPERVISOR").Value, 1, 50)))
                        Sw.Write(Format(CDbl(.Fields("CD_SUPERVISOR").Value), "0000000000000"))
                        Sw.Write(String.Format("{0,-50}", Mid(.Fields("DS_SUPERVISOR").Value, 1, 50)))
                        Sw.Write(Format(CDbl(.Fields("CD_VENDEDOR").Value), "00000000000000000000"))
                        Sw.Write(String.Format("{0,-50}", Mid(.Fields("DS_VENDEDOR").Value, 1, 50)))
                        Sw.WriteLine()
                        ProgressBar.Value = ProgressBar.Value + 1
                        .MoveNext()
                    Loop
                Else
                    ' Without rows, the file still exists with no header. It is closed below and
                    ' logged as concluded, with this warning shown first.
                    MsgBox("ARQUIVO DE FORÇA DE VENDAS NÃO GERADO!" & vbCrLf & _
                           "VERIFIQUE SE O RESPONSÁVEL TÉCNICO DA FILIAL ESTA CONFIGURADO." _
                           , MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                End If
            End With

            Sw.Close()

            HR_Final = Now
            Diferenca_Hora = HR_Final.Subtract(Dt_Inicial)

            TreeView.Nodes.Add("Informações Arquivo Força Vendas.")
            TreeView.Nodes.Add("Arquivo Gerado: " + txt_Caminho_Arquivo.Text + "\" + Arquivo_Texto_Arquivo + ".txt")
            TreeView.Nodes.Add("Tempo decorrido: " + Diferenca_Hora.TotalMinutes.ToString("0.000000") + " minutos e " + Diferenca_Hora.TotalSeconds.ToString("0.000000") + " segundos")
            TreeView.Nodes.Add("Número de Produtos Gerados: " & RC_Recordset.RecordCount)
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            st_Status.Text = "Aguarde... Pesquisando Produtos."
            Application.DoEvents()

            HR_Inicio_Medio = Format(Now, "dd/MM/yyyy HH:mm:ss.fff")
            HR_Inicio = Replace(Busca_DataHora_Servidor(4), "/", "")
            HR_Inicio = Replace(HR_Inicio, "-", "")
            HR_Inicio = Replace(HR_Inicio, ":", "")
            HR_Inicio = Replace(HR_Inicio, ".", "")
            HR_Inicio = Replace(HR_Inicio, " ", "")

            ' Fifth file, products. It is written the same way as the others.
            Arquivo_Texto_Arquivo = "PRODUTOSGNX" & HR_Inicio & Strings.Right(HR_Inicio_Medio, 3)
            Arquivo_Texto_Arquivo = Trim(Arquivo_Texto_Arquivo)

            Arquivo_Texto = txt_Caminho_Arquivo.Text & "\" & Arquivo_Texto_Arquivo & ".txt"

            Sw = New StreamWriter(Arquivo_Texto, False, System.Text.Encoding.ASCII)

            With RC_Recordset
                If .State = 1 Then .Close()

                SQL = "SELECT NR_CPFCNPJ_FORNECEDOR, NR_CPFCNPJ_FILIAL, DS_FORNECEDOR, CD_MATERIAL, DS_MATERIAL, CD_CODBARRA, X_ATIVO FROM DBO.SEL_EXPORTAR_GENEXIS_VENDAS_PRODUTOS         WHERE (" & Filtro_Operacao_Estadual & ")" & _
                      " UNION SELECT NR_CPFCNPJ_FORNECEDOR, NR_CPFCNPJ_FILIAL, DS_FORNECEDOR, CD_MATERIAL, DS_MATERIAL, CD_CODBARRA, X_ATIVO FROM DBO.SEL_EXPORTAR_GENEXIS_NOTAS_EMITIDAS_PRODUTOS WHERE (" & Filtro_Operacao_Estadual & ")" & _
                      " GROUP BY NR_CPFCNPJ_FORNECEDOR, NR_CPFCNPJ_FILIAL, DS_FORNECEDOR, CD_MATERIAL, DS_MATERIAL, CD_CODBARRA, X_ATIVO"

                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty
            End With


            With RC_Recordset
                If .RecordCount > 0 Then
                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount

                    ' The branch CNPJ for the single "I" line is taken from the first row. The
                    ' loop recomputes it per row, but it is not written in the "V" lines.
                    Nr_Cnpj_Filial = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                    Nr_Cnpj_Filial = Replace(Nr_Cnpj_Filial, "/", "")
                    Nr_Cnpj_Filial = Replace(Nr_Cnpj_Filial, "-", "")

                    Nr_Cnpj_Forçeadaor = Replace(.Fields("NR_CPFCNPJ_FORNECEDOR").Value, ".", "")
                    Nr_Cnpj_Forçeadaor = Replace(Nr_Cnpj_Forçeadaor, "/", "")
                    Nr_Cnpj_Forçeadaor = Replace(Nr_Cnpj_Forçeadaor, "-", "")

                    st_Status.Text = "Aguarde... Gerando Cabeçalho Produtos."
                    Application.DoEvents()
                    Sw.Write("H")
                    ' The product header carries no CNPJ: "H", "CADPROD" padded to 10 characters,
                    ' and the final date as yyyyMMdd.
                    Sw.Write(String.Format("{0,-10}", "CADPROD"))
                    Sw.Write(Format(CDate(txt_DtFinal.Text), "yyyyMMdd"))
                    Sw.WriteLine()

                    st_Status.Text = "Aguarde... Gerando Identificador Produtos."
                    Application.DoEvents()
                    ' The identifier line follows the header: "I" plus the 14-digit branch CNPJ.
                    Sw.Write("I")
                    Sw.Write(Format(Nr_Cnpj_Filial, "00000000000000"))
                    Sw.WriteLine()

                    Do While .EOF = False

                        st_Status.Text = "Aguarde... Gerando Detalhes dos Produtos."
                        Application.DoEvents()

                        Nr_Cnpj_Filial = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                        Nr_Cnpj_Filial = Replace(Nr_Cnpj_Filial, "/", "")
                        Nr_Cnpj_Filial = Replace(Nr_Cnpj_Filial, "-", "")

                        Nr_Cnpj_Forçeadaor = Replace(.Fields("NR_CPFCNPJ_FORNECEDOR").Value, ".", "")
                        Nr_Cnpj_Forçeadaor = Replace(Nr_Cnpj_Forçeadaor, "/", "")
                        Nr_Cnpj_Forçeadaor = Replace(Nr_Cnpj_Forçeadaor, "-", "")

                        ' Product line: "V", supplier document (18), supplier name padded to 30,
                        ' barcode (14), a one-digit decimal-quantity flag, a second barcode field
                        ' (14) with its type digit, description (100), supplier name cut to 40, 30
                        ' blanks, status letter and 27 blanks.
                        Sw.Write("V")
                        Sw.Write(String.Format("{0,-18}", Nr_Cnpj_Forçeadaor))
                        Sw.Write(String.Format("{0,-30}", .Fields("DS_FORNECEDOR").Value))

                        If IsDBNull(.Fields("CD_CODBARRA").Value) = False Then
                            Sw.Write(String.Format("{0,-14}", Mid(.Fields("CD_CODBARRA").Value, 1, 14)))
                        Else
                            Sw.Write("00000000000000")
                        End If

                        Sw.Write("0")   ' PERMITE DECIMAL QUANTIDADE, PADRÃO NESTA OPCAO É ZERO.

                        ' The second barcode field is padded to 14 but not cut. A 13-character
                        ' code gets type "1"; any other length, or NULL, gets "2". For example, an
                        ' 8-digit code is written with 6 trailing spaces and "2".
                        If IsDBNull(.Fields("CD_CODBARRA").Value) = False Then
                            Sw.Write(String.Format("{0,-14}", .Fields("CD_CODBARRA").Value))

                            If Len(.Fields("CD_CODBARRA").Value) = 13 Then
                                Sw.Write("1")
                            Else
                                Sw.Write("2")
                            End If
                        Else
                            Sw.Write(Space(14))
                            Sw.Write("2")
                        End If

                        ' The description is cut at 100 characters and padded to 100, so this
                        ' field has a fixed width.
                        Sw.Write(String.Format("{0,-100}", Mid(.Fields("DS_MATERIAL").Value, 1, 100)))
                        Sw.Write(String.Format("{0,-40}", Mid(.Fields("DS_FORNECEDOR").Value, 1, 40)))
                        Sw.Write(Space(30))
                        ' An X_ATIVO value of True writes "A". Anything else, including False,
                        ' writes "I".
                        If .Fields("X_ATIVO").Value = True Then
                            Sw.Write("A")
                        Else
                            Sw.Write("I")
                        End If
                        Sw.Write(Space(27))
                        Sw.WriteLine()
                        ProgressBar.Value = ProgressBar.Value + 1
                        .MoveNext()
                    Loop
                Else
                    MsgBox("ARQUIVO DE PRODUTOS NÃO GERADO!" & vbCrLf & _
                           "NENHUM FORNECEDOR CONFIGURADO PARA OS PRODUTOS." _
                           , MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                End If
            End With

            Sw.Close()

            HR_Final = Now
            Diferenca_Hora = HR_Final.Subtract(Dt_Inicial)

            TreeView.Nodes.Add("Informações Arquivo Produtos.")
            TreeView.Nodes.Add("Arquivo Gerado: " + txt_Caminho_Arquivo.Text + "\" + Arquivo_Texto_Arquivo + ".txt")
            TreeView.Nodes.Add("Tempo decorrido: " + Diferenca_Hora.TotalMinutes.ToString("0.000000") + " minutos e " + Diferenca_Hora.TotalSeconds.ToString("0.000000") + " segundos")
            TreeView.Nodes.Add("Número de Produtos Gerados: " & RC_Recordset.RecordCount)
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            ' Local cleanup only. The product file was already closed above, so closing it again
            ' has no further effect.
            Dt_Inicial = Nothing
            Diferenca_Hora = Nothing
            Arquivo_Texto_Arquivo = String.Empty
            Arquivo_Texto = String.Empty
            Sw.Close()

            ' This closes whatever query is still open, so the connection is not left holding a
            ' cursor.
            With RC_Recordset
                If .State = 1 Then .Close()
            End With
            RC_Recordset = Nothing
            ProgressBar.Visible = False
            ' Reached only when all five files have been written. The validation exit and the
            ' Catch branch do not call Loading_Fim.
            Call Loading_Fim()

        Catch ex As Exception
            ' Any exception, from file creation, SQL or a field conversion, ends the run here.
            ' Files completed before the failure stay on disk, and Trata_Erros receives the
            ' message together with this method's name.
            Sw = Nothing : Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#End Region

End Class

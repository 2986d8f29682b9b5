' Builds a fixed-width ASCII text file of one period's controlled-product movement for a single
' company and branch, then reports the file path and elapsed time in the form's TreeView. The run
' first checks the form fields and writes one EM record for the branch and one ME record for the
' month. It then rebuilds two staging tables, TMP_INVENTARIO and TMP_MAPAS_PF_PRODUTOS, with
' INSERT...SELECT statements on the shared CnBanco connection, keyed by Codigo_Usuario so
' different users do not overwrite each other's rows. Those tables are read back to write one PR
' line per material, each followed by its PF lines, and finally one MV line per movement document.
' st_CNPJ, st_MesArquivo and st_ComplementoSQL are set early and reused by every later step, so
' the order of the steps matters.
Imports ADODB
Imports System.IO
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Entities

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the UI thread from start to finish. It keeps the window responsive by calling
    ''' Application.DoEvents after each status change, and it drives the shared ProgressBar, status
    ''' label and loading indicator. Each record is assembled field by field with Write calls, and
    ''' WriteLine ends the record. Because of this, the width and order of the Write calls define
    ''' the file layout, and reordering them changes the format.
    ''' </summary>
    Private Sub Gerar_Arquivo_Mapas_PF()

        ' The status text is set before the server round trip, and DoEvents lets the label repaint
        ' before the call blocks the thread.
        Variaveis.st_Status.Text = "Aguarde... Buscando Data/Hora Servidor."
        Application.DoEvents()

        Dim st_DataHoraServidor As String = Busca_DataHora_Servidor(1)

        ' All four checks run before any decision is made, so every invalid field is flagged with
        ' the ErrorProvider at once rather than one at a time.
        If Not IsDate(txt_DtInicial.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If

        If Not IsDate(txt_DtFinal.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        End If

        If Not IsNumeric(txt_Empresa.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        If Not IsNumeric(txt_Filial.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        ' Verifica_ErrorProvider decides whether any control still carries an error. If so, the
        ' method stops here, before a folder is created, the file is opened or any staging table
        ' is touched.
        If Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
            Exit Sub
        End If

        ' The month is not zero-padded. A final date in month 3 gives MapasPF_Movimento3_ followed
        ' by the four-digit year, and a second run for the same month and year targets the same
        ' name.
        Dim st_NomeArquivo As String = "MapasPF_Movimento" & Month(txt_DtFinal.Text) & "_" & Year(txt_DtFinal.Text)

        ' The folder text is used exactly as typed, and one backslash is added before the name and
        ' the .txt extension.
        Dim st_CaminhoArquivo As String = txt_Caminho_Arquivo.Text & "\" & st_NomeArquivo & ".txt"

        ' Declared outside the Try so that the Catch block can close the file if any later step
        ' throws.
        Dim wArquivoTexto As StreamWriter = Nothing

        ' The five recordsets are created before the Try for the same reason: the Catch block
        ' closes any of them that is still open.
        Dim sql_Empresa As New Recordset
        Dim sql_Material As New Recordset

        Dim sql_TMP_Produtos As New Recordset
        Dim sql_MovimentacaoProduto As New Recordset
        Dim sql_Filtro_Estoque As New Recordset

        Try

            ' Creates the target folder when it is missing, so the StreamWriter below does not
            ' fail with a missing-directory error.
            If Not System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) Then
                System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            End If

            ' The False argument overwrites any existing file of the same name instead of
            ' appending to it. With ASCII encoding, characters outside ASCII, such as accented
            ' letters in names or descriptions, are written as question marks.
            wArquivoTexto = New StreamWriter(st_CaminhoArquivo, False, System.Text.Encoding.ASCII)

            Dim st_ComplementoSQL As String
            Dim st_SQL As String

            Dim st_CNPJ As String
            Dim st_Responsavel_CPF As String
            Dim st_Responsavel_RG As String
            Dim st_DscrOrigem As String

            Dim st_NCM As String
            Dim st_Descricao As String

            Dim st_Estoque_Posicao As String

            ' Start time for the elapsed-time line reported in the TreeView at the end.
            Dim dm_HoraInicial As Date = Now
            Static dm_HoraFinal As Date
            Dim dm_TempoExecucao As TimeSpan

            Dim st_Estoque_Inicial As String
            Dim st_Compras As String
            Dim st_Quantidade_Producao As String
            Dim st_Quantidade_Transformacao As String
            Dim st_Quantidade_Outras_Entradas_Tot As String
            Dim st_Quantidade_Outras_Saidas_Tot As String
            Dim st_Quantidade_Vendas_Tot As String

            Dim st_Estoque_Inicial_Total As String
            Dim st_Quantidade_Entrada_Produto_Saida As String
            Dim st_CNPJ_Transportador As String
            Dim st_NCM_Formatado As String


            ' Client-side cursors make ADO fetch the full result and give an accurate RecordCount.
            ' The record-count checks and progress-bar maximums below depend on that, and so does
            ' the Filter used on the stock recordset.
            sql_Empresa.ActiveConnection = CnBanco
            sql_Empresa.CursorLocation = CursorLocationEnum.adUseClient

            sql_Material.ActiveConnection = CnBanco
            sql_Material.CursorLocation = CursorLocationEnum.adUseClient

            sql_TMP_Produtos.ActiveConnection = CnBanco
            sql_TMP_Produtos.CursorLocation = CursorLocationEnum.adUseClient

            sql_MovimentacaoProduto.ActiveConnection = CnBanco
            sql_MovimentacaoProduto.CursorLocation = CursorLocationEnum.adUseClient

            sql_Filtro_Estoque.ActiveConnection = CnBanco
            sql_Filtro_Estoque.CursorLocation = CursorLocationEnum.adUseClient

            st_ComplementoSQL = ""
            ' Shared WHERE fragment for branch and company. Both values come straight from the
            ' text boxes, which the checks above have confirmed are numeric. It is reused by most
            ' queries below and is later extended with the date range for the movement query.
            st_ComplementoSQL = "(CD_FILIAL = " & txt_Filial.Text & ") AND (CD_EMPRESA = " & txt_Empresa.Text & ")"

            With sql_Empresa

                ' Reads the branch's registration data. Only the first row returned is used to
                ' build the single EM header record.
                st_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_EMPRESA WHERE (" & st_ComplementoSQL & ")"

                .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                st_SQL = String.Empty

                ' With no branch row the method stops before Loading_Inicia, so no Loading_Fim
                ' call is needed here. The writer is already open, so the file is left on disk
                ' with no content.
                If .RecordCount = 0 Then
                    MsgBox("Atenção! Nenhum Registro Encontrado.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    wArquivoTexto.Close()
                    Exit Sub
                End If

                ' Shows the loading indicator. From here on, every exit path calls Loading_Fim:
                ' the missing-responsible branch, the normal end and the Catch block.
                Call Loading_Inicia()

                ' Always true at this point because the empty case has already returned. The
                ' cursor is moved to the first row, and only that row is read.
                If .RecordCount > 0 Then

                    .MoveFirst()

                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ' The progress bar is sized to the branch rows, but it is advanced only once,
                    ' after the single EM line.
                    ProgressBar.Maximum = .RecordCount

                    Variaveis.st_Status.Text = "Aguarde... Gerando Tabela - Empresa."
                    Application.DoEvents()

                    ' A branch without a configured responsible person aborts the export. The
                    ' recordset and writer are closed and the loading indicator is ended, leaving
                    ' a file that holds no record.
                    If IsDBNull(.Fields("CD_RESPONSAVEL_MAPAS_PF").Value) Then
                        MsgBox("Responsável Técnico não Configurado! " & vbCrLf &
                               "Verifique as Configurações." & vbCrLf &
                               "[Menu / Gerenciador Empresa / Cadastro de Filiais (Detalhamentos / Dados Adicionais) ]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        .Close()
                        sql_Empresa = Nothing

                        wArquivoTexto.Close()

                        Call Loading_Fim()

                        Exit Sub
                    End If

                    ' Strips CNPJ punctuation, so 11.222.333/0001-44 becomes 11222333000144. The
                    ' result is written without padding in every record type, so its length comes
                    ' directly from the stored value.
                    st_CNPJ = Replace(.Fields("NR_CPFCNPJ").Value, ".", "")
                    st_CNPJ = Replace(st_CNPJ, "/", "")
                    st_CNPJ = Replace(st_CNPJ, "-", "")

                    ' The responsible person's CPF and RG are cleaned only when present. Otherwise
                    ' the variables stay Nothing, and the padded formats below write them as
                    ' blanks.
                    If Not IsDBNull(.Fields("NR_CPFCNPJ_RESPONSAVEL").Value) Then
                        st_Responsavel_CPF = Replace(.Fields("NR_CPFCNPJ_RESPONSAVEL").Value, ".", "")
                        st_Responsavel_CPF = Replace(st_Responsavel_CPF, "/", "")
                        st_Responsavel_CPF = Replace(st_Responsavel_CPF, "-", "")
                    End If

                    If Not IsDBNull(.Fields("NR_RG_RESPONSAVEL").Value) Then
                        st_Responsavel_RG = Replace(.Fields("NR_RG_RESPONSAVEL").Value, ".", "")
                        st_Responsavel_RG = Replace(st_Responsavel_RG, "/", "")
                        st_Responsavel_RG = Replace(st_Responsavel_RG, "-", "")
                    End If

                    ' EM record layout, in order: the tag, the CNPJ, the branch name (70), the
                    ' licence (10), the formatted CNAE (10), nine one-character group flags, the
                    ' group IX description (50), 200 blanks, the principal group (10), the
                    ' responsible person's name (40), CPF (11), RG (11), issuing body (35), UF
                    ' (2), DDD (3), phone, fax and e-mail (50).
                    wArquivoTexto.Write("EM")
                    wArquivoTexto.Write(st_CNPJ)
                    ' Mid cuts the text to 70 characters and the {0,-70} format pads it on the
                    ' right, so the field is always exactly 70 wide.
                    wArquivoTexto.Write(String.Format("{0,-70}", Mid(.Fields("DS_FILIAL").Value, 1, 70)))

                    If Not IsDBNull(.Fields("NR_LICENCA_MAPAS_PF").Value) Then
                        ' Slashes and hyphens are removed from the licence number before it is cut
                        ' and padded to 10. A null licence becomes 10 blanks so the following
                        ' fields keep their positions.
                        wArquivoTexto.Write(String.Format("{0,-10}", Mid(Replace(Replace(.Fields("NR_LICENCA_MAPAS_PF").Value, "/", ""), "-", ""), 1, 10)))
                    Else
                        wArquivoTexto.Write(Space(10))
                    End If

                    If Not IsDBNull(.Fields("NR_CNAE").Value) Then

                        ' Rebuilds the stored CNAE digits into a punctuated form, so 1234567
                        ' becomes 1234-5/67. That is 9 characters, padded to 10.
                        st_NCM_Formatado = Mid(.Fields("NR_CNAE").Value, 1, 4) & "-" & Mid(.Fields("NR_CNAE").Value, 5, 1) & "/" & Mid(.Fields("NR_CNAE").Value, 6, 2)
                        wArquivoTexto.Write(String.Format("{0,-10}", st_NCM_Formatado))
                    Else
                        wArquivoTexto.Write(Space(10))
                    End If

                    If .Fields("X_GRUPO_I_MAPAS_PF").Value = True Then
                        wArquivoTexto.Write("1")
                    Else
                        wArquivoTexto.Write("0")
                    End If

                    If .Fields("X_GRUPO_II_MAPAS_PF").Value = True Then
                        wArquivoTexto.Write("1")
                    Else
                        wArquivoTexto.Write("0")
                    End If

                    If .Fields("X_GRUPO_III_MAPAS_PF").Value = True Then
                        wArquivoTexto.Write("1")
                    Else
                        wArquivoTexto.Write("0")
                    End If

                    If .Fields("X_GRUPO_IV_MAPAS_PF").Value = True Then
                        wArquivoTexto.Write("1")
                    Else
                        wArquivoTexto.Write("0")
                    End If

                    If .Fields("X_GRUPO_V_MAPAS_PF").Value = True Then
                        wArquivoTexto.Write("1")
                    Else
                        wArquivoTexto.Write("0")
                    End If


                    If .Fields("X_GRUPO_VI_MAPAS_PF").Value = True Then
                        wArquivoTexto.Write("1")
                    Else
                        wArquivoTexto.Write("0")
                    End If

                    If .Fields("X_GRUPO_VII_MAPAS_PF").Value = True Then
                        wArquivoTexto.Write("1")
                    Else
                        wArquivoTexto.Write("0")
                    End If

                    If .Fields("X_GRUPO_VIII_MAPAS_PF").Value = True Then
                        wArquivoTexto.Write("1")
                    Else
                        wArquivoTexto.Write("0")
                    End If

                    If .Fields("X_GRUPO_IX_MAPAS_PF").Value = True Then
                        wArquivoTexto.Write("1")
                    Else
                        wArquivoTexto.Write("0")
                    End If

                    If Not IsDBNull(.Fields("DS_GRUPO_IX_MAPAS_PF").Value) Then
                        ' The free-text description for group IX is cut and padded to 50
                        ' characters, or written as 50 blanks when null.
                        wArquivoTexto.Write(String.Format("{0,-50}", Mid(.Fields("DS_GRUPO_IX_MAPAS_PF").Value, 1, 50)))
                    Else
                        wArquivoTexto.Write(Space(50))
                    End If

                    ' Fixed filler of 200 blanks between the group IX description and the
                    ' principal group.
                    wArquivoTexto.Write(Space(200))

                    If Not IsDBNull(.Fields("DS_GRUPO_PRINCIPAL_MAPAS_PF").Value) Then
                        wArquivoTexto.Write(String.Format("{0,-10}", Mid(.Fields("DS_GRUPO_PRINCIPAL_MAPAS_PF").Value, 1, 10)))
                    Else
                        wArquivoTexto.Write(Space(10))
                    End If

                    If Not IsDBNull(.Fields("DS_RESPONSAVEL").Value) Then
                        ' The responsible person's name is held to exactly 40 characters, and a
                        ' null name gives 40 blanks.
                        wArquivoTexto.Write(String.Format("{0,-40}", Mid(.Fields("DS_RESPONSAVEL").Value, 1, 40)))
                    Else
                        wArquivoTexto.Write(Space(40))
                    End If

                    ' Formatting Nothing yields an empty string, so a missing CPF still occupies
                    ' 11 blanks.
                    wArquivoTexto.Write(String.Format("{0,-11}", st_Responsavel_CPF))
                    wArquivoTexto.Write(String.Format("{0,-11}", Mid(st_Responsavel_RG, 1, 11)))

                    If Not IsDBNull(.Fields("DS_ORGAO_EXPEDIDOR_RG_RESPONSAVEL").Value) Then
                        wArquivoTexto.Write(String.Format("{0,-35}", Mid(.Fields("DS_ORGAO_EXPEDIDOR_RG_RESPONSAVEL").Value, 1, 35)))
                    Else
                        wArquivoTexto.Write(Space(35))
                    End If

                    If Not IsDBNull(.Fields("DS_UF_RG_RESPONSAVEL").Value) Then
                        ' The UF value is written as stored, without Mid or padding. Only the null
                        ' case is forced to two blanks.
                        wArquivoTexto.Write(.Fields("DS_UF_RG_RESPONSAVEL").Value)
                    Else
                        wArquivoTexto.Write(Space(2))
                    End If

                    If Not IsDBNull(.Fields("NR_DDD_RESPONSAVEL").Value) Then

                        ' A numeric DDD is zero-padded to three digits, so 11 becomes 011. Text
                        ' that is not numeric, or a null value, becomes three blanks.
                        If IsNumeric(.Fields("NR_DDD_RESPONSAVEL").Value) Then
                            wArquivoTexto.Write(Format(CDbl(.Fields("NR_DDD_RESPONSAVEL").Value), "000"))
                        Else
                            wArquivoTexto.Write(Space(3))
                        End If
                    Else
                        wArquivoTexto.Write(Space(3))
                    End If

                    If Not IsDBNull(.Fields("NR_TELEFONE_RESPONSAVEL").Value) Then
                        ' Hyphens are removed from the phone and fax numbers, which are then
                        ' written without padding. Only the null case is forced to 8 blanks, so
                        ' the width of these fields follows the stored value.
                        wArquivoTexto.Write(Replace(.Fields("NR_TELEFONE_RESPONSAVEL").Value, "-", ""))
                    Else
                        wArquivoTexto.Write(Space(8))
                    End If

                    If Not IsDBNull(.Fields("NR_FAX_RESPONSAVEL").Value) Then
                        wArquivoTexto.Write(Replace(.Fields("NR_FAX_RESPONSAVEL").Value, "-", ""))
                    Else
                        wArquivoTexto.Write(Space(8))
                    End If

                    If Not IsDBNull(.Fields("DS_EMAIL_RESPONSAVEL").Value) Then
                        ' The e-mail is the last EM field, cut and padded to 50 characters.
                        wArquivoTexto.Write(String.Format("{0,-50}", Mid(.Fields("DS_EMAIL_RESPONSAVEL").Value, 1, 50)))
                    Else
                        wArquivoTexto.Write(Space(50))
                    End If

                    ' Ends the EM record with the writer's line terminator.
                    wArquivoTexto.WriteLine()

                    ProgressBar.Value = ProgressBar.Value + 1

                End If

            End With

            Dim st_MesArquivo As String = ""

            ' Two-digit month of the final date, for example 03. It selects the three-letter
            ' Portuguese abbreviation used in the ME, PR, PF and MV records.
            Dim st_MES_FIM As String = Format(Month(CDate(txt_DtFinal.Text)), "00")

            Select Case st_MES_FIM

                Case "01"
                    st_MesArquivo = "JAN"
                Case "02"
                    st_MesArquivo = "FEV"
                Case "03"
                    st_MesArquivo = "MAR"
                Case "04"
                    st_MesArquivo = "ABR"
                Case "05"
                    st_MesArquivo = "MAI"
                Case "06"
                    st_MesArquivo = "JUN"
                Case "07"
                    st_MesArquivo = "JUL"
                Case "08"
                    st_MesArquivo = "AGO"
                Case "09"
                    st_MesArquivo = "SET"
                Case "10"
                    st_MesArquivo = "OUT"
                Case "11"
                    st_MesArquivo = "NOV"
                Case "12"
                    st_MesArquivo = "DEZ"

            End Select

            Variaveis.st_Status.Text = "Aguarde... Gerando Tabela - Mês."
            Application.DoEvents()

            ' ME record: the tag, the CNPJ, the four-digit year and the month abbreviation of the
            ' final date, for example MAR for month 03.
            wArquivoTexto.Write("ME")
            wArquivoTexto.Write(st_CNPJ)
            wArquivoTexto.Write(Format(Year(CDate(txt_DtFinal.Text)), "0000"))
            wArquivoTexto.Write(st_MesArquivo)
            wArquivoTexto.WriteLine()

            st_Estoque_Posicao = ""

            Variaveis.st_Status.Text = "Aguarde... Limpando Inventário Estoque Inicial."
            Application.DoEvents()

            ' Removes only this user's earlier inventory rows so the insert below does not add to
            ' a previous run's data.
            CnBanco.Execute("DELETE FROM DBO.TMP_INVENTARIO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Inventário - Estoque Anterior."
            Application.DoEvents()

            ' Copies every material of the branch with CD_MATERIAL above 0 into TMP_INVENTARIO.
            ' For each one, the latest kardex stock balance and average cost up to the day before
            ' the start date are attached, taking the row with the highest CD_CONTADOR above 0, or
            ' 0 when none exists. When the start is the first day of a month, the cutoff is the
            ' last day of the previous month.
            CnBanco.Execute("INSERT INTO DBO.TMP_INVENTARIO " & _
                            "(CD_USUARIO,         CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, NR_ESTOQUE_ATUAL,       VL_CUSTO_MEDIO, NR_ESTOQUE_POSICAO, VL_CUSTO_MEDIO_POSICAO)" & _
                            "SELECT                      " & Codigo_Usuario & ", CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, NR_ESTOQUE_DISPONIVEL,  VL_CUSTO_MEDIO, ISNULL(" & _
                        "(SELECT TOP 1 NR_SALDO       FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE   WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text).AddDays(-1), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0), ISNULL(" & _
                        "(SELECT TOP 1 VL_CUSTO_MEDIO FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO     WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text).AddDays(-1), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0)" & _
                        "FROM DBO.SEL_MATERIAIS_ESTOQUE " & _
                        "WHERE (CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text & " AND CD_MATERIAL > 0)")

            Variaveis.st_Status.Text = "Aguarde... Calculando Inventário - Estoque Anterior."
            Application.DoEvents()

            ' This recordset stays open for the whole PR loop and is narrowed per material with
            ' Filter, which avoids a query per material.
            With sql_Filtro_Estoque

                st_SQL = "SELECT * FROM DBO.TMP_INVENTARIO WHERE (CD_FILIAL = " & txt_Filial.Text & ") AND (CD_EMPRESA = " & txt_Empresa.Text & ") AND (CD_USUARIO = " & Codigo_Usuario & ")"
                .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                st_SQL = String.Empty

            End With

            Variaveis.st_Status.Text = "Aguarde... Limpando TABELAS DO DEMONSTRATIVO GERAL."
            Application.DoEvents()

            ' Clears this user's staging rows for the branch. Every insert below appends, so
            ' without this step the quantities from a previous run would be summed again.
            CnBanco.Execute("DELETE FROM DBO.TMP_MAPAS_PF_PRODUTOS WHERE (CD_USUARIO = " & Codigo_Usuario & ") AND (CD_FILIAL = " & txt_Filial.Text & ") AND (CD_EMPRESA = " & txt_Empresa.Text & ")")

            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Notas Compras."
            Application.DoEvents()

            ' Each of the following inserts adds one row per grouped material to
            ' TMP_MAPAS_PF_PRODUTOS and fills one quantity column. The PR query later sums the
            ' columns per material. Here, entry-note lines whose DS_CFOP is outside the listed
            ' codes count as purchases. The date filter is inclusive at both ends, and the
            ' yyyy-MM-dd strings are converted with style 102.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " & _
                            "(CD_MATERIAL, DS_MATERIAL,    NR_CONCENTRACAO, NR_DENSIDADE,                       NR_QUANTIDADE_COMPRAS, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM, NR_QUANTIDADE_VENDAS,  CD_USUARIO           , CD_EMPRESA                  ,   CD_FILIAL ) " & _
                            "SELECT                                 CD_MATERIAL, DS_MATERIAL_NF, NR_CONCENTRACAO, NR_DENSIDADE, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE_COMPRAS, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM,                    0, " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " & _
                            "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_MOVIMENTACAO_NOTAFISCAL_ENTRADA " & _
                            "WHERE (" & st_ComplementoSQL & " AND DS_CFOP NOT IN  ('1.201','1.202','1.203','2.201','2.202','2.203') AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)))" & _
                            "                       GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL ")


            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Notas Compras - Devoluções"
            Application.DoEvents()

            ' The same entry-note source with exactly the complementary DS_CFOP condition, so each
            ' entry line lands in one column only. These go to other entries instead of purchases.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " & _
                            "(CD_MATERIAL, DS_MATERIAL,    NR_CONCENTRACAO, NR_DENSIDADE,                       NR_QUANTIDADE_OUTRAS_ENTRADAS, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM, NR_QUANTIDADE_VENDAS,  CD_USUARIO           , CD_EMPRESA                  ,   CD_FILIAL ) " & _
                            "SELECT                                 CD_MATERIAL, DS_MATERIAL_NF, NR_CONCENTRACAO, NR_DENSIDADE, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE_OUTRAS_ENTRADAS, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM,                    0, " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " & _
                            "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_MOVIMENTACAO_NOTAFISCAL_ENTRADA " & _
                            "WHERE (" & st_ComplementoSQL & " AND DS_CFOP IN  ('1.201','1.202','1.203','2.201','2.202','2.203') AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)))" & _
                            "                       GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL ")


            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Outras Notas."
            Application.DoEvents()

            ' Issued notes with CD_OPERACAO 1 and CD_TIPO_DEVOLUCAO 0 count as purchases, except
            ' those with the two listed DS_CFOP codes.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " & _
                            "(CD_MATERIAL, DS_MATERIAL,    NR_CONCENTRACAO, NR_DENSIDADE,                       NR_QUANTIDADE_COMPRAS, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM, NR_QUANTIDADE_VENDAS,             CD_USUARIO,                   CD_EMPRESA, CD_FILIAL ) " & _
                            "SELECT                                 CD_MATERIAL, DS_MATERIAL_NF, NR_CONCENTRACAO, NR_DENSIDADE, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE_COMPRAS, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM, 0                   , " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " & _
                            "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_MOVIMENTACAO_NOTAS_EMITIDAS     WHERE (" & st_ComplementoSQL & " AND (CD_OPERACAO = 1) AND (CD_TIPO_DEVOLUCAO = 0) AND DS_CFOP NOT IN  ('1.949','3.949') AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) " & _
                            "GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL " & _
                            "" & _
                            "")

            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Outras Notas -  Diversas."
            Application.DoEvents()

            ' The complement of the previous insert: the same issued-note rows with the two listed
            ' DS_CFOP codes go to other entries.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " & _
                            "(CD_MATERIAL, DS_MATERIAL,    NR_CONCENTRACAO, NR_DENSIDADE,                       NR_QUANTIDADE_OUTRAS_ENTRADAS, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM, NR_QUANTIDADE_VENDAS,             CD_USUARIO,                   CD_EMPRESA, CD_FILIAL ) " & _
                            "SELECT                                 CD_MATERIAL, DS_MATERIAL_NF, NR_CONCENTRACAO, NR_DENSIDADE, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE_OUTRAS_ENTRADAS, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM, 0                   , " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " & _
                            "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_MOVIMENTACAO_NOTAS_EMITIDAS     WHERE (" & st_ComplementoSQL & " AND (CD_OPERACAO = 1) AND (CD_TIPO_DEVOLUCAO = 0)  AND DS_CFOP IN  ('1.949','3.949') AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) " & _
                            "GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL " & _
                            "" & _
                            "")

            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Outras Notas -  Devoluções."
            Application.DoEvents()

            ' Issued notes with CD_OPERACAO 1 and any non-zero CD_TIPO_DEVOLUCAO go to other
            ' entries whatever their DS_CFOP.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " & _
                            "(CD_MATERIAL, DS_MATERIAL,    NR_CONCENTRACAO, NR_DENSIDADE,                       NR_QUANTIDADE_OUTRAS_ENTRADAS, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM, NR_QUANTIDADE_VENDAS,             CD_USUARIO,                   CD_EMPRESA, CD_FILIAL ) " & _
                            "SELECT                                 CD_MATERIAL, DS_MATERIAL_NF, NR_CONCENTRACAO, NR_DENSIDADE, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE_OUTRAS_ENTRADAS, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM, 0                   , " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " & _
                            "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_MOVIMENTACAO_NOTAS_EMITIDAS     WHERE (" & st_ComplementoSQL & " AND (CD_OPERACAO = 1) AND (CD_TIPO_DEVOLUCAO <> 0) AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) " & _
                            "GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL " & _
                            "" & _
                            "")

            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Notas Venda."
            Application.DoEvents()

            ' Sales-view lines count as sales unless their DS_CFOP starts with 5.9 or 6.9. The
            ' quantity summed here is NR_QUANTIDADE_FATURAMENTO, not NR_QUANTIDADE.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " & _
                            "(CD_MATERIAL, DS_MATERIAL,    NR_CONCENTRACAO, NR_DENSIDADE, NR_QUANTIDADE_COMPRAS, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM,                                   NR_QUANTIDADE_VENDAS,  CD_USUARIO           , CD_EMPRESA                  ,   CD_FILIAL ) " & _
                            "SELECT                                 CD_MATERIAL, DS_MATERIAL_NF, NR_CONCENTRACAO, NR_DENSIDADE,                     0, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM, SUM(NR_QUANTIDADE_FATURAMENTO) AS NR_QUANTIDADE_VENDAS, " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " & _
                            "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_PRODUTOS_VENDAS " & _
                            "WHERE (" & st_ComplementoSQL & " AND (NOT (DS_CFOP LIKE '5.9%' OR DS_CFOP LIKE '6.9%')) AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)))" & _
                            "                       GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL ")

            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Notas Venda. - Diversas"
            Application.DoEvents()

            ' The complement of the previous insert: sales lines whose DS_CFOP starts with 5.9 or
            ' 6.9 go to other exits.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " & _
                            "(CD_MATERIAL, DS_MATERIAL,    NR_CONCENTRACAO, NR_DENSIDADE, NR_QUANTIDADE_COMPRAS, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM,                                   NR_QUANTIDADE_OUTRAS_SAIDAS,  CD_USUARIO           , CD_EMPRESA                  ,   CD_FILIAL ) " & _
                            "SELECT                                 CD_MATERIAL, DS_MATERIAL_NF, NR_CONCENTRACAO, NR_DENSIDADE,                     0, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM, SUM(NR_QUANTIDADE_FATURAMENTO) AS NR_QUANTIDADE_OUTRAS_SAIDAS, " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " & _
                            "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_PRODUTOS_VENDAS " & _
                            "WHERE (" & st_ComplementoSQL & " AND (DS_CFOP LIKE '5.9%' OR DS_CFOP LIKE '6.9%') AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)))" & _
                            "                       GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL ")


            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Outras Venda."
            Application.DoEvents()

            ' Issued notes with CD_OPERACAO 2 and one of the four listed DS_CFOP codes count as
            ' sales.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " &
                            "(CD_MATERIAL, DS_MATERIAL,    NR_CONCENTRACAO, NR_DENSIDADE, NR_QUANTIDADE_COMPRAS, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM,                       NR_QUANTIDADE_VENDAS,  CD_USUARIO           , CD_EMPRESA                  ,   CD_FILIAL ) " &
                            "SELECT                                 CD_MATERIAL, DS_MATERIAL_NF, NR_CONCENTRACAO, NR_DENSIDADE,                     0, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE_VENDAS, " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " &
                            "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_MOVIMENTACAO_NOTAS_EMITIDAS WHERE (" & st_ComplementoSQL & " AND (CD_OPERACAO = 2) AND DS_CFOP IN  ('5.101','5.102','6.101','6.102') AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) " &
                            "GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL " &
                            "")

            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Outras Venda - Diversas."
            Application.DoEvents()

            ' Issued notes with CD_OPERACAO 2 and any other DS_CFOP go to other exits, so every
            ' operation-2 line is counted once.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " & _
                            "(CD_MATERIAL, DS_MATERIAL,    NR_CONCENTRACAO, NR_DENSIDADE, NR_QUANTIDADE_COMPRAS, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM,                       NR_QUANTIDADE_OUTRAS_SAIDAS,  CD_USUARIO           , CD_EMPRESA                  ,   CD_FILIAL ) " & _
                            "SELECT                                 CD_MATERIAL, DS_MATERIAL_NF, NR_CONCENTRACAO, NR_DENSIDADE,                     0, NR_ESTOQUE_DISPONIVEL, DS_UNIDADE, CD_NCM, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE_OUTRAS_SAIDAS, " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " & _
                            "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_MOVIMENTACAO_NOTAS_EMITIDAS WHERE (" & st_ComplementoSQL & " AND (CD_OPERACAO = 2) AND DS_CFOP NOT IN ('5.101','5.102','6.101','6.102') AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) " & _
                            "GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL " & _
                            "")


            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Ordem de Produção - Produto Produzido."
            Application.DoEvents()

            ' Production quantities go to the production column. The fractioning-entry insert
            ' below adds to the same column, so the PR production value combines both sources.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " & _
                            "(CD_MATERIAL, DS_MATERIAL,    NR_CONCENTRACAO, NR_DENSIDADE, DS_UNIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL, NR_QUANTIDADE_PRODUCAO,                                  CD_USUARIO          ,   CD_EMPRESA               ,   CD_FILIAL ) " & _
                            "SELECT                                 CD_MATERIAL, DS_MATERIAL_NF, NR_CONCENTRACAO, NR_DENSIDADE, DS_UNIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL, SUM(NR_QUANTIDADE_PRODUCAO) AS NR_QUANTIDADE_PRODUCAO, " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " & _
                            "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_PRODUTOS_PRODUCAO " & _
                            "WHERE (" & st_ComplementoSQL & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) " & _
                            "GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL ")


            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Ordem de Produção - Consumo."
            Application.DoEvents()

            ' Consumption by production orders goes to the transformation column, which also
            ' receives fractioning exits below.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " & _
                            "(CD_MATERIAL, DS_MATERIAL,    NR_CONCENTRACAO, NR_DENSIDADE, DS_UNIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL, NR_QUANTIDADE_TRANSFORMACAO,                                  CD_USUARIO         ,   CD_EMPRESA               ,   CD_FILIAL ) " & _
                            "SELECT                                 CD_MATERIAL, DS_MATERIAL_NF, NR_CONCENTRACAO, NR_DENSIDADE, DS_UNIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL, SUM(NR_QUANTIDADE_CONSUMO) AS NR_QUANTIDADE_TRANSFORMACAO, " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " & _
                            "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_PRODUTOS_PRODUCAO_SAIDA " & _
                            "WHERE (" & st_ComplementoSQL & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) " & _
                            "GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL ")


            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Fracionamento Entrada."
            Application.DoEvents()

            ' Fractioning entries are summed into NR_QUANTIDADE_PRODUCAO alongside production.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " & _
                            "(CD_MATERIAL, DS_MATERIAL,    NR_CONCENTRACAO, NR_DENSIDADE, DS_UNIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL, NR_QUANTIDADE_PRODUCAO,                                               CD_USUARIO          ,   CD_EMPRESA               ,   CD_FILIAL ) " & _
                            "SELECT                                 CD_MATERIAL, DS_MATERIAL_NF, NR_CONCENTRACAO, NR_DENSIDADE, DS_UNIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL, SUM(NR_QUANTIDADE_ENTRADA_FRACIONAMENTO) AS NR_QUANTIDADE_PRODUCAO, " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " & _
                            "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_PRODUTOS_FRACIONAMENTO " & _
                            "WHERE (" & st_ComplementoSQL & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) " & _
                            "GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL ")


            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Fracionamento Saída."
            Application.DoEvents()

            ' Fractioning exits are summed into NR_QUANTIDADE_TRANSFORMACAO alongside consumption.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " & _
                            "(CD_MATERIAL, DS_MATERIAL,    NR_CONCENTRACAO, NR_DENSIDADE, DS_UNIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL, NR_QUANTIDADE_TRANSFORMACAO,                                              CD_USUARIO         ,   CD_EMPRESA               ,   CD_FILIAL ) " & _
                            "SELECT                                 CD_MATERIAL, DS_MATERIAL_NF, NR_CONCENTRACAO, NR_DENSIDADE, DS_UNIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL, SUM(NR_QUANTIDADE_SAIDA_FRACIONAMENTO) AS NR_QUANTIDADE_TRANSFORMACAO, " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " & _
                            "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_PRODUTOS_FRACIONAMENTO_SAIDA " & _
                            "WHERE (" & st_ComplementoSQL & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) " & _
                            "GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL ")

            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Contagem Entrada."
            Application.DoEvents()

            ' Positive stock-count adjustments become other entries. This source filters on
            ' DT_LANCAMENTO and takes DS_MATERIAL, not DS_MATERIAL_NF.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " & _
                            "(CD_MATERIAL, DS_MATERIAL, NR_CONCENTRACAO, NR_DENSIDADE, DS_UNIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL, NR_QUANTIDADE_OUTRAS_ENTRADAS,                            CD_USUARIO          ,   CD_EMPRESA               ,   CD_FILIAL ) " & _
                            "SELECT CD_MATERIAL, DS_MATERIAL, NR_CONCENTRACAO, NR_DENSIDADE, DS_UNIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE_OUTRAS_ENTRADAS , " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " & _
                            " FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_PRODUTOS_CONTAGEM_ESTOQUE WHERE  (NR_QUANTIDADE > 0 AND " & st_ComplementoSQL & " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) GROUP BY CD_MATERIAL, DS_MATERIAL, NR_CONCENTRACAO, NR_DENSIDADE, DS_UNIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL")

            Variaveis.st_Status.Text = "Aguarde... Gerando Dados Do Demonstrativo Geral - Contagem Saída."
            Application.DoEvents()

            ' Negative count adjustments are summed and negated, so counts of -3 and -2 give 5 in
            ' other exits.
            CnBanco.Execute("INSERT INTO dbo.TMP_MAPAS_PF_PRODUTOS " & _
                            "(CD_MATERIAL, DS_MATERIAL, NR_CONCENTRACAO, NR_DENSIDADE, DS_UNIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL, NR_QUANTIDADE_OUTRAS_SAIDAS,                                  CD_USUARIO          ,   CD_EMPRESA               ,   CD_FILIAL ) " & _
                            "SELECT CD_MATERIAL, DS_MATERIAL, NR_CONCENTRACAO, NR_DENSIDADE, DS_UNIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL, SUM(NR_QUANTIDADE) *(-1)  AS NR_QUANTIDADE_OUTRAS_SAIDAS , " & Codigo_Usuario & ", " & txt_Empresa.Text & ", " & txt_Filial.Text & " " & _
                            " FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_PRODUTOS_CONTAGEM_ESTOQUE WHERE  (NR_QUANTIDADE < 0 AND " & st_ComplementoSQL & " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))) GROUP BY CD_MATERIAL, DS_MATERIAL, NR_CONCENTRACAO, NR_DENSIDADE, DS_UNIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL")

            Variaveis.st_Status.Text = "Aguarde... Gerando Tabela - Produtos."
            Application.DoEvents()

            'Tabela - PRODUTO - (Tipo Registro - PR)

            st_NCM = ""

            Dim st_Quantidade_Linhas As Long = 0

            ' PR records are written one per row of the grouped staging view, and after each PR
            ' line the PF lines for that material are written.
            With sql_Material

                If .State = 1 Then
                    .Close()
                End If

                ' Sums each quantity column across all staging rows of the user and branch. The
                ' grouping key includes the description, unit, concentration, density, NCM and
                ' available stock, so staging rows merge into one PR line only when all of these
                ' match.
                st_SQL = "SELECT CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, " & _
                         "SUM(NR_QUANTIDADE_COMPRAS) AS NR_QUANTIDADE_COMPRAS, " & _
                         "SUM(NR_QUANTIDADE_OUTRAS_ENTRADAS) AS NR_QUANTIDADE_OUTRAS_ENTRADAS, " & _
                         "SUM(NR_QUANTIDADE_OUTRAS_SAIDAS) AS NR_QUANTIDADE_OUTRAS_SAIDAS, " & _
                         "SUM(NR_QUANTIDADE_VENDAS) AS NR_QUANTIDADE_VENDAS, " & _
                         "NR_ESTOQUE_DISPONIVEL, " & _
                         "SUM(NR_QUANTIDADE_PRODUCAO) AS NR_QUANTIDADE_PRODUCAO, " & _
                         "SUM(NR_QUANTIDADE_TRANSFORMACAO) AS NR_QUANTIDADE_TRANSFORMACAO " & _
                         "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_DEMONSTRATIVO_GERAL " & _
                         "           WHERE " & st_ComplementoSQL & " AND (CD_USUARIO = " & Codigo_Usuario & ") " & _
                         "GROUP BY CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM, NR_ESTOQUE_DISPONIVEL"

                .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                st_SQL = String.Empty

                ' The row count sizes the progress bar, which advances once per material.
                st_Quantidade_Linhas = .RecordCount

                ProgressBar.Value = 0
                ProgressBar.Visible = True
                ProgressBar.Maximum = st_Quantidade_Linhas

                If st_Quantidade_Linhas > 0 Then

                    Do Until .EOF

                        Variaveis.st_Status.Text = "Aguarde... Gerando Tabela PR: Produto do Material - " & .Fields("DS_MATERIAL").Value
                        Application.DoEvents()

                        wArquivoTexto.Write("PR")
                        wArquivoTexto.Write(st_CNPJ)
                        wArquivoTexto.Write(Format(Year(CDate(txt_DtFinal.Text)), "0000"))
                        wArquivoTexto.Write(st_MesArquivo)

                        ' Concentration and density use a mask with at least two integer digits
                        ' and exactly three decimals. The current culture's separators apply, and
                        ' a group separator appears for values of a thousand or more, so this
                        ' field has no fixed width.
                        wArquivoTexto.Write(Format(CDbl(.Fields("NR_CONCENTRACAO").Value), "##,###00.000"))
                        wArquivoTexto.Write(Format(CDbl(.Fields("NR_DENSIDADE").Value), "##,###00.000"))

                        ' The filter is cleared first so RecordCount reflects the whole inventory
                        ' set. The material filter then leaves the cursor on the first matching
                        ' row, and that row's opening position is used. A missing match, or an
                        ' empty set, gives 0.
                        sql_Filtro_Estoque.Filter = String.Empty

                        If sql_Filtro_Estoque.RecordCount > 0 Then
                            sql_Filtro_Estoque.Filter = "CD_MATERIAL = " & .Fields("CD_MATERIAL").Value & " AND CD_USUARIO = " & Codigo_Usuario

                            If sql_Filtro_Estoque.RecordCount > 0 Then
                                st_Estoque_Posicao = sql_Filtro_Estoque.Fields("NR_ESTOQUE_POSICAO").Value
                            Else
                                st_Estoque_Posicao = "0"
                            End If

                        Else
                            st_Estoque_Posicao = "0"
                        End If

                        ' Unit handling: KG is kept, TON and TN are multiplied by 1000 and
                        ' reported as KG, and any other unit is kept and upper-cased. For example,
                        ' 2.5 TON becomes 2500 KG. Each quantity is turned into text with dots
                        ' replaced by commas and read back with CDbl under the current culture.
                        st_DscrOrigem = Trim(.Fields("DS_UNIDADE").Value)

                        Select Case st_DscrOrigem.ToUpper()

                            Case "KG"

                                st_Estoque_Inicial = st_Estoque_Posicao
                                st_Compras = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_COMPRAS").Value, ".", ",")))
                                st_Quantidade_Vendas_Tot = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_VENDAS").Value, ".", ",")))
                                ' The total comes from Busca_Estoque_Posicao for the material,
                                ' while the opening stock above comes from the TMP_INVENTARIO
                                ' position.
                                st_Estoque_Inicial_Total = CStr(CDbl(Replace(Busca_Estoque_Posicao(.Fields("CD_MATERIAL").Value), ".", ",")))

                                st_Quantidade_Outras_Entradas_Tot = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_OUTRAS_ENTRADAS").Value, ".", ",")))
                                st_Quantidade_Outras_Saidas_Tot = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_OUTRAS_SAIDAS").Value, ".", ",")))
                                st_Quantidade_Producao = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_PRODUCAO").Value, ".", ",")))

                                st_Quantidade_Transformacao = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_TRANSFORMACAO").Value, ".", ",")))


                                st_DscrOrigem = st_DscrOrigem.ToUpper

                            Case "TON"

                                ' The opening position from TMP_INVENTARIO is scaled by 1000 too,
                                ' so all fields of a tonne-based material are in kilograms.
                                st_Estoque_Inicial = CStr(CDbl(st_Estoque_Posicao) * 1000)
                                st_Compras = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_COMPRAS").Value, ".", ",")) * 1000)
                                st_Quantidade_Vendas_Tot = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_VENDAS").Value, ".", ",")) * 1000)
                                st_Estoque_Inicial_Total = CStr(CDbl(Replace(Busca_Estoque_Posicao(.Fields("CD_MATERIAL").Value), ".", ",")) * 1000)

                                st_Quantidade_Outras_Entradas_Tot = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_OUTRAS_ENTRADAS").Value, ".", ",")) * 1000)
                                st_Quantidade_Outras_Saidas_Tot = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_OUTRAS_SAIDAS").Value, ".", ",")) * 1000)
                                st_Quantidade_Producao = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_PRODUCAO").Value, ".", ",")) * 1000)

                                st_Quantidade_Transformacao = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_TRANSFORMACAO").Value, ".", ",")) * 1000)


                                st_DscrOrigem = "KG"

                            ' TN follows the same conversion as TON.
                            Case "TN"

                                st_Estoque_Inicial = CStr(CDbl(st_Estoque_Posicao) * 1000)
                                st_Compras = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_COMPRAS").Value, ".", ",")) * 1000)
                                st_Quantidade_Vendas_Tot = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_VENDAS").Value, ".", ",")) * 1000)
                                st_Estoque_Inicial_Total = CStr(CDbl(Replace(Busca_Estoque_Posicao(.Fields("CD_MATERIAL").Value), ".", ",")) * 1000)

                                st_Quantidade_Outras_Entradas_Tot = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_OUTRAS_ENTRADAS").Value, ".", ",")) * 1000)
                                st_Quantidade_Outras_Saidas_Tot = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_OUTRAS_SAIDAS").Value, ".", ",")) * 1000)
                                st_Quantidade_Producao = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_PRODUCAO").Value, ".", ",")) * 1000)

                                st_Quantidade_Transformacao = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_TRANSFORMACAO").Value, ".", ",")) * 1000)

                                st_DscrOrigem = "KG"

                            ' Any unit other than KG, TON or TN passes through unchanged, with
                            ' only its label upper-cased.
                            Case Else

                                st_Estoque_Inicial = st_Estoque_Posicao
                                st_Compras = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_COMPRAS").Value, ".", ",")))
                                st_Quantidade_Vendas_Tot = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_VENDAS").Value, ".", ",")))
                                st_Estoque_Inicial_Total = CStr(CDbl(Replace(Busca_Estoque_Posicao(.Fields("CD_MATERIAL").Value), ".", ",")))

                                st_Quantidade_Outras_Entradas_Tot = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_OUTRAS_ENTRADAS").Value, ".", ",")))
                                st_Quantidade_Outras_Saidas_Tot = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_OUTRAS_SAIDAS").Value, ".", ",")))
                                st_Quantidade_Producao = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_PRODUCAO").Value, ".", ",")))

                                st_Quantidade_Transformacao = CStr(CDbl(Replace(.Fields("NR_QUANTIDADE_TRANSFORMACAO").Value, ".", ",")))


                                st_DscrOrigem = st_DscrOrigem.ToUpper

                        End Select

                        ' Only the total is clamped to zero. The other quantities are written with
                        ' whatever sign they have.
                        If CDbl(st_Estoque_Inicial_Total) < 0 Then
                            st_Estoque_Inicial_Total = CStr(0)
                        End If

                        ' Fifteen 20-digit fields follow: opening stock, production,
                        ' transformation, a zero, purchases, sales, six zeros, other entries,
                        ' other exits and the total. The digit-only mask rounds away decimals, so
                        ' 2500.6 becomes 00000000000000002501. A negative value gets a leading
                        ' minus, which adds one character to the line.
                        wArquivoTexto.Write(Format(CDbl(st_Estoque_Inicial), "00000000000000000000"))
                        wArquivoTexto.Write(Format(CDbl(st_Quantidade_Producao), "00000000000000000000"))
                        wArquivoTexto.Write(Format(CDbl(st_Quantidade_Transformacao), "00000000000000000000"))
                        wArquivoTexto.Write(Format(CDbl("0"), "00000000000000000000"))
                        wArquivoTexto.Write(Format(CDbl(st_Compras), "00000000000000000000"))
                        wArquivoTexto.Write(Format(CDbl(st_Quantidade_Vendas_Tot), "00000000000000000000"))
                        wArquivoTexto.Write(Format(CDbl("0"), "00000000000000000000"))
                        wArquivoTexto.Write(Format(CDbl("0"), "00000000000000000000"))
                        wArquivoTexto.Write(Format(CDbl("0"), "00000000000000000000"))
                        wArquivoTexto.Write(Format(CDbl("0"), "00000000000000000000"))
                        wArquivoTexto.Write(Format(CDbl("0"), "00000000000000000000"))
                        wArquivoTexto.Write(Format(CDbl("0"), "00000000000000000000"))
                        wArquivoTexto.Write(Format(CDbl(st_Quantidade_Outras_Entradas_Tot), "00000000000000000000"))
                        wArquivoTexto.Write(Format(CDbl(st_Quantidade_Outras_Saidas_Tot), "00000000000000000000"))
                        wArquivoTexto.Write(Format(CDbl(st_Estoque_Inicial_Total), "00000000000000000000"))
                        ' The unit label is cut and padded to 6 characters.
                        wArquivoTexto.Write(String.Format("{0,-6}", Mid(st_DscrOrigem, 1, 6)))

                        ' The stored NCM digits are split 4-2-2 with dots, so 12345678 becomes
                        ' 1234.56.78, padded to 10.
                        st_NCM = Mid(.Fields("CD_NCM").Value, 1, 4) & "." & Mid(.Fields("CD_NCM").Value, 5, 2) & "." & Mid(.Fields("CD_NCM").Value, 7, 2)
                        wArquivoTexto.Write(String.Format("{0,-10}", st_NCM))

                        ' The PR description is the material code, a space and the name, cut and
                        ' padded to 70. For example, code 15 with name ACIDO gives "15 ACIDO"
                        ' followed by blanks.
                        st_Descricao = .Fields("CD_MATERIAL").Value & " " & .Fields("DS_MATERIAL").Value
                        wArquivoTexto.Write(String.Format("{0,-70}", Mid(st_Descricao, 1, 70)))

                        wArquivoTexto.WriteLine()

                        ' For the current material, looks up its own production rows with a
                        ' positive quantity in this company and branch. The query has no date
                        ' condition, so the sum covers every date in the production view, and one
                        ' PF line is written per grouped row.
                        With sql_TMP_Produtos

                            If .State = 1 Then
                                .Close()
                            End If

                            ' The literal zero columns only fill the select list. The PF record
                            ' reads only the description, unit, density, NCM and summed
                            ' production.
                            st_SQL = "SELECT CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM,0" & _
                                     "							   AS NR_QUANTIDADE_FATURAMENTO, SUM(NR_QUANTIDADE_PRODUCAO)	AS NR_QUANTIDADE_PRODUCAO, 0" & _
                                     "										   AS NR_QUANTIDADE_ENTRADA_FRACIONAMENTO, 0" & _
                                     "						  AS NR_QUANTIDADE_COMPRAS, SUM(NR_ESTOQUE_DISPONIVEL) AS NR_ESTOQUE_DISPONIVEL " & _
                                     "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_PRODUTOS_PRODUCAO " & _
                                     "   WHERE CD_MATERIAL = " & sql_Material.Fields("CD_MATERIAL").Value & " AND NR_QUANTIDADE_PRODUCAO > 0 " & _
                                     " AND CD_EMPRESA = " & txt_Empresa.Text & " AND CD_FILIAL = " & txt_Filial.Text & " " & _
                                     " GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, NR_CONCENTRACAO, NR_DENSIDADE, CD_NCM"

                            .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                            st_SQL = String.Empty

                            If .RecordCount > 0 Then

                                Do Until .EOF

                                    Variaveis.st_Status.Text = "Aguarde... Gerando Tabela PF: Produto Final do Material - " & .Fields("DS_MATERIAL_NF").Value
                                    Application.DoEvents()

                                    ' The same unit rule as the PR line: TON and TN are multiplied
                                    ' by 1000 and labelled KG.
                                    st_DscrOrigem = Trim(.Fields("DS_UNIDADE").Value)

                                    Select Case st_DscrOrigem.ToUpper

                                        Case "KG"

                                            st_Quantidade_Entrada_Produto_Saida = CStr(CDbl(.Fields("NR_QUANTIDADE_PRODUCAO").Value))

                                            st_DscrOrigem = st_DscrOrigem.ToUpper

                                        Case "TON"

                                            st_Quantidade_Entrada_Produto_Saida = CStr(CDbl(.Fields("NR_QUANTIDADE_PRODUCAO").Value) * 1000)

                                            st_DscrOrigem = "KG"

                                        Case "TN"

                                            st_Quantidade_Entrada_Produto_Saida = CStr(CDbl(.Fields("NR_QUANTIDADE_PRODUCAO").Value) * 1000)
                                            st_DscrOrigem = "KG"

                                        Case Else

                                            st_Quantidade_Entrada_Produto_Saida = CStr(CDbl(.Fields("NR_QUANTIDADE_PRODUCAO").Value))

                                            st_DscrOrigem = st_DscrOrigem.ToUpper

                                    End Select

                                    ' PF record layout: the tag, the CNPJ, the year, the month,
                                    ' the density mask, a 20-digit quantity, a 6-character unit, a
                                    ' 10-character NCM and the 70-character description. Unlike PR
                                    ' and MV, there is no material-code prefix and no
                                    ' concentration.
                                    wArquivoTexto.Write("PF")
                                    wArquivoTexto.Write(st_CNPJ)
                                    wArquivoTexto.Write(Format(Year(CDate(txt_DtFinal.Text)), "0000"))
                                    wArquivoTexto.Write(st_MesArquivo)

                                    wArquivoTexto.Write(Format(CDbl(.Fields("NR_DENSIDADE").Value), "##,###00.000"))

                                    wArquivoTexto.Write(Format(CDbl(st_Quantidade_Entrada_Produto_Saida), "00000000000000000000"))
                                    wArquivoTexto.Write(String.Format("{0,-6}", Mid(st_DscrOrigem, 1, 6)))

                                    st_NCM = Mid(.Fields("CD_NCM").Value, 1, 4) & "." & Mid(.Fields("CD_NCM").Value, 5, 2) & "." & Mid(.Fields("CD_NCM").Value, 7, 2)
                                    wArquivoTexto.Write(String.Format("{0,-10}", st_NCM))

                                    wArquivoTexto.Write(String.Format("{0,-70}", Mid(.Fields("DS_MATERIAL_NF").Value, 1, 70)))

                                    wArquivoTexto.WriteLine()

                                    ' Advances the inner production cursor. The outer material
                                    ' cursor is advanced separately after the progress update.
                                    .MoveNext()

                                Loop

                            End If

                        End With

                        ProgressBar.Value = ProgressBar.Value + 1

                        .MoveNext()

                    Loop

                End If

            End With

            ' Although named for the carrier, this variable also holds the cleaned supplier or
            ' client document below.
            st_CNPJ_Transportador = ""

            With sql_MovimentacaoProduto

                ' Appends the inclusive date range to the shared fragment. This changes
                ' st_ComplementoSQL for the rest of the method, so any query added after this
                ' point inherits the date filter.
                st_ComplementoSQL = st_ComplementoSQL & " AND ((DT_EMISSAO >= CONVERT(DATETIME ,'" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) AND (DT_EMISSAO <= CONVERT(DATETIME ,'" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)))"

                If .State = 1 Then
                    .Close()
                End If

                ' UNION of three sources: sales lines (client document, supplier fixed at fourteen
                ' zeros), entry-note lines (supplier document, client fixed at zeros) and
                ' issued-note lines (same shape as entry notes). UNION drops rows that are
                ' identical in every column. Without ORDER BY, MV lines appear in whatever order
                ' the server returns.
                st_SQL = "SELECT CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, CD_NCM, " & _
                         "SUM(NR_QUANTIDADE_FATURAMENTO) AS NR_QUANTIDADE_FATURAMENTO, DS_CFOP, NR_DOCUMENTO, " & _
                         "NR_CPFCNPJ_TRANSPORTADOR, NR_CPFCNPJ_CLIENTE, '00000000000000' AS NR_CPFCNPJ_FORNECEDOR, " & _
                         "DT_EMISSAO, NR_DENSIDADE, NR_CONCENTRACAO " & _
                         "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_PRODUTOS_VENDAS " & _
                         " WHERE (" & st_ComplementoSQL & ") " & _
                         "     GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, CD_NCM, DS_CFOP, NR_DOCUMENTO, NR_CPFCNPJ_TRANSPORTADOR, NR_CPFCNPJ_CLIENTE, " & _
                         "   DT_EMISSAO, NR_DENSIDADE, NR_CONCENTRACAO " & _
                         "UNION " & _
                         "SELECT CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, CD_NCM, " & _
                         "SUM(NR_QUANTIDADE) AS NR_QUANTIDADE_FATURAMENTO, DS_CFOP, NR_DOCUMENTO, NR_CPFCNPJ_TRANSPORTADOR, '00000000000000' " & _
                         "AS NR_CPFCNPJ_CLIENTE, NR_CPFCNPJ_FORNECEDOR, " & _
                         "DT_EMISSAO, NR_DENSIDADE, NR_CONCENTRACAO " & _
                         "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_MOVIMENTACAO_NOTAFISCAL_ENTRADA " & _
                         " WHERE (" & st_ComplementoSQL & ") " & _
                         " GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, CD_NCM, DS_CFOP, NR_DOCUMENTO, NR_CPFCNPJ_TRANSPORTADOR, NR_CPFCNPJ_FORNECEDOR, " & _
                         "DT_EMISSAO, NR_DENSIDADE, NR_CONCENTRACAO " & _
                         "UNION " & _
                         "SELECT CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, CD_NCM, " & _
                         "SUM(NR_QUANTIDADE) AS NR_QUANTIDADE_FATURAMENTO, DS_CFOP, NR_DOCUMENTO, NR_CPFCNPJ_TRANSPORTADOR, '00000000000000' " & _
                         "AS NR_CPFCNPJ_CLIENTE, NR_CPFCNPJ_FORNECEDOR, " & _
                         "DT_EMISSAO, NR_DENSIDADE, NR_CONCENTRACAO " & _
                         "FROM DBO.SEL_EXPORTAR_MIVORIO_MAPAS_PF_MOVIMENTACAO_NOTAS_EMITIDAS WHERE (" & st_ComplementoSQL & ") " & _
                         "      GROUP BY CD_MATERIAL, DS_MATERIAL_NF, DS_UNIDADE, CD_NCM, DS_CFOP, NR_DOCUMENTO, NR_CPFCNPJ_TRANSPORTADOR, NR_CPFCNPJ_FORNECEDOR, " & _
                         "DT_EMISSAO, NR_DENSIDADE, NR_CONCENTRACAO"

                .Open(st_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                st_SQL = String.Empty

                If .RecordCount > 0 Then

                    Do Until .EOF


                        Variaveis.st_Status.Text = "AGUARDE... GERANDO TABELA - MOVIMENTAÇÃO."
                        Application.DoEvents()

                        ' MV record layout: the tag, the CNPJ, the year, the month, the two-digit
                        ' emission day, DS_CFOP as stored, the concentration mask, a 20-digit
                        ' quantity, a 6-character unit, a 10-character document number, a
                        ' 14-character counterpart document, a 14-character carrier document, a
                        ' 10-character NCM and the 70-character description.
                        wArquivoTexto.Write("MV")
                        wArquivoTexto.Write(st_CNPJ)
                        wArquivoTexto.Write(Format(Year(CDate(txt_DtFinal.Text)), "0000"))
                        wArquivoTexto.Write(st_MesArquivo)

                        ' Only the day of the emission date is written; the year and month come
                        ' from the final date.
                        wArquivoTexto.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "dd"))

                        wArquivoTexto.Write(.Fields("DS_CFOP").Value)

                        wArquivoTexto.Write(Format(CDbl(.Fields("NR_CONCENTRACAO").Value), "##,###00.000"))

                        st_DscrOrigem = Trim(.Fields("DS_UNIDADE").Value)

                        ' The same unit rule as PR and PF, applied to the summed quantity of each
                        ' movement row.
                        Select Case st_DscrOrigem.ToUpper

                            Case "KG"

                                st_Quantidade_Entrada_Produto_Saida = CStr(CDbl(.Fields("NR_QUANTIDADE_FATURAMENTO").Value))

                                st_DscrOrigem = st_DscrOrigem.ToUpper

                            Case "TON"

                                st_Quantidade_Entrada_Produto_Saida = CStr(CDbl(.Fields("NR_QUANTIDADE_FATURAMENTO").Value) * 1000)
                                st_DscrOrigem = "KG"

                            Case "TN"

                                st_Quantidade_Entrada_Produto_Saida = CStr(CDbl(.Fields("NR_QUANTIDADE_FATURAMENTO").Value) * 1000)
                                st_DscrOrigem = "KG"

                            Case Else

                                st_Quantidade_Entrada_Produto_Saida = CStr(CDbl(.Fields("NR_QUANTIDADE_FATURAMENTO").Value))

                                st_DscrOrigem = st_DscrOrigem.ToUpper

                        End Select

                        wArquivoTexto.Write(Format(CDbl(st_Quantidade_Entrada_Produto_Saida), "00000000000000000000"))
                        wArquivoTexto.Write(String.Format("{0,-6}", Mid(st_DscrOrigem, 1, 6)))

                        ' The document number is cut and padded to 10 characters.
                        wArquivoTexto.Write(String.Format("{0,-10}", Mid(.Fields("NR_DOCUMENTO").Value, 1, 10)))

                        st_CNPJ_Transportador = String.Empty

                        ' The counterpart is the supplier when its value is not the fourteen-zero
                        ' placeholder, otherwise the client. When both are placeholders, the zeros
                        ' themselves are written. Slashes, hyphens and dots are removed before the
                        ' value is cut and padded to 14.
                        If Not .Fields("NR_CPFCNPJ_FORNECEDOR").Value = "00000000000000" Then

                            st_CNPJ_Transportador = Replace(.Fields("NR_CPFCNPJ_FORNECEDOR").Value, "/", "")
                            st_CNPJ_Transportador = Replace(st_CNPJ_Transportador, "-", "")
                            st_CNPJ_Transportador = Replace(st_CNPJ_Transportador, ".", "")

                            wArquivoTexto.Write(String.Format("{0,-14}", Mid(st_CNPJ_Transportador, 1, 14)))

                        ElseIf Not .Fields("NR_CPFCNPJ_CLIENTE").Value = "00000000000000" Then

                            st_CNPJ_Transportador = Replace(.Fields("NR_CPFCNPJ_CLIENTE").Value, "/", "")
                            st_CNPJ_Transportador = Replace(st_CNPJ_Transportador, "-", "")
                            st_CNPJ_Transportador = Replace(st_CNPJ_Transportador, ".", "")

                            wArquivoTexto.Write(String.Format("{0,-14}", Mid(st_CNPJ_Transportador, 1, 14)))

                        Else

                            wArquivoTexto.Write(String.Format("{0,-14}", Mid(.Fields("NR_CPFCNPJ_FORNECEDOR").Value, 1, 14)))

                        End If

                        ' The carrier document is cleaned the same way unless it equals the
                        ' fourteen-zero value, in which case it is written as stored.
                        If Not .Fields("NR_CPFCNPJ_TRANSPORTADOR").Value = "00000000000000" Then

                            st_CNPJ_Transportador = Replace(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value, "/", "")
                            st_CNPJ_Transportador = Replace(st_CNPJ_Transportador, "-", "")
                            st_CNPJ_Transportador = Replace(st_CNPJ_Transportador, ".", "")

                            wArquivoTexto.Write(String.Format("{0,-14}", Mid(st_CNPJ_Transportador, 1, 14)))

                        Else
                            wArquivoTexto.Write(String.Format("{0,-14}", Mid(.Fields("NR_CPFCNPJ_TRANSPORTADOR").Value, 1, 14)))
                        End If

                        st_NCM = Mid(.Fields("CD_NCM").Value, 1, 4) & "." & Mid(.Fields("CD_NCM").Value, 5, 2) & "." & Mid(.Fields("CD_NCM").Value, 7, 2)
                        wArquivoTexto.Write(String.Format("{0,-10}", st_NCM))

                        ' Same code-space-name description as the PR line, but built from
                        ' DS_MATERIAL_NF.
                        st_Descricao = .Fields("CD_MATERIAL").Value & " " & .Fields("DS_MATERIAL_NF").Value
                        wArquivoTexto.Write(String.Format("{0,-70}", Mid(st_Descricao, 1, 70)))

                        wArquivoTexto.WriteLine()

                        .MoveNext()

                    Loop

                End If

            End With

            ' Total elapsed time of the run. Static keeps dm_HoraFinal between calls, but it is
            ' reassigned here before use.
            dm_HoraFinal = Now
            dm_TempoExecucao = dm_HoraFinal.Subtract(dm_HoraInicial)

            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & st_NomeArquivo & ".txt")
            ' TotalMinutes and TotalSeconds both express the whole duration in different units.
            ' For example, 90 seconds shows as 1.5 minutes and 90 seconds, each with six decimals.
            TreeView.Nodes.Add("Tempo decorrido: " & dm_TempoExecucao.TotalMinutes.ToString("0.000000") & " minutos e " & dm_TempoExecucao.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            dm_HoraInicial = Now
            dm_TempoExecucao = dm_HoraInicial.Subtract(dm_HoraInicial)
            dm_TempoExecucao = Nothing

            st_NomeArquivo = String.Empty
            st_CaminhoArquivo = String.Empty

            ' Closing the writer flushes its buffered text. Until this point, part of the file may
            ' exist only in memory.
            wArquivoTexto.Close()

            ' State 1 means the recordset is open. Each one is closed only in that state because
            ' Close on a closed recordset raises an error.
            If sql_Empresa.State = 1 Then
                sql_Empresa.Close()
            End If

            sql_Empresa = Nothing

            If sql_Material.State = 1 Then
                sql_Material.Close()
            End If
            sql_Material = Nothing

            If sql_Filtro_Estoque.State = 1 Then
                sql_Filtro_Estoque.Close()
            End If

            sql_Filtro_Estoque = Nothing

            If sql_TMP_Produtos.State = 1 Then
                sql_TMP_Produtos.Close()
            End If

            If sql_MovimentacaoProduto.State = 1 Then
                sql_MovimentacaoProduto.Close()
            End If

            st_SQL = String.Empty
            st_ComplementoSQL = String.Empty
            st_CNPJ = String.Empty

            ' Hides the progress bar and ends the loading indicator started after the branch
            ' query.
            ProgressBar.Visible = False

            Call Loading_Fim()

            Variaveis.st_Status.Text = "Pronto."

        Catch ex As Exception

            ' On any failure, the file is closed so its handle is released, and whatever was
            ' written so far stays on disk. The staging tables keep the rows inserted before the
            ' failure until the next run deletes them.
            If wArquivoTexto IsNot Nothing Then wArquivoTexto.Close()

            ' The Nothing checks cover recordsets that the normal cleanup already released before
            ' an exception was raised.
            If sql_Empresa IsNot Nothing AndAlso sql_Empresa.State = 1 Then sql_Empresa.Close()
            If sql_Material IsNot Nothing AndAlso sql_Material.State = 1 Then sql_Material.Close()
            If sql_TMP_Produtos IsNot Nothing AndAlso sql_TMP_Produtos.State = 1 Then sql_TMP_Produtos.Close()
            If sql_MovimentacaoProduto IsNot Nothing AndAlso sql_MovimentacaoProduto.State = 1 Then sql_MovimentacaoProduto.Close()
            If sql_Filtro_Estoque IsNot Nothing AndAlso sql_Filtro_Estoque.State = 1 Then sql_Filtro_Estoque.Close()

            Call Loading_Fim()

            ' Passes the error message, the method name found through reflection and the form name
            ' to Trata_Erros.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

End Class

' Exports stock data from the database to files for two external layouts, and reports each run in
' the TreeView and status label. The Pegasus routine validates the filter fields and builds one
' SQL WHERE string. It uses that string to copy rows from five kardex sources into a temporary
' table keyed by the current user, then reads the table back sorted and writes one
' semicolon-delimited ASCII line per row. The Dow routine validates its own fields and builds a
' filial/empresa filter. Depending on its flag, it writes an XML stock snapshot or adds date and
' active-material conditions and hands the filter to gerarMovimentacaoDow.
Imports ADODB
Imports jalneMex.Variaveis
Imports jalneMex.Funcoes
Imports jalneMex.Procedures
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.Serialization

Imports Mivorio.Empresarial.Dominio.ObjetosDeValor.ExportacaoDados
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

#Region "Pegasus"

    ''' <summary>
    ''' Builds Estoque_MV.txt in the folder typed in txt_Caminho_Arquivo. The writer is opened
    ''' before validation, so the file is created or emptied even when the form turns out to be
    ''' invalid. Every early exit closes it first.
    ''' </summary>
    Private Sub Gerar_Arquivo_Estoque_Movimentacao_Pegasus()
        Dim st_Nome_Arquivo As String = "Estoque_MV.txt"
        Dim st_Caminho_Arquivo As String = txt_Caminho_Arquivo.Text
        Const st_Delimitador As String = ";"

        Dim arquivo As StreamWriter

        Try

            ' Append is False, so an earlier file with the same name is overwritten. ASCII
            ' encoding turns any non-ASCII character, such as an accented letter in a city or
            ' entity name, into '?'.
            arquivo = New StreamWriter(System.IO.Path.Combine(st_Caminho_Arquivo, st_Nome_Arquivo), False, System.Text.Encoding.ASCII)

            If Not IsDate(txt_DtFinal.Text) Then
                Procedures.Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            End If

            If Not IsNumeric(txt_Empresa.Text) Then
                Procedures.Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            End If

            ' Blank fields are skipped. A filled field may hold only digits, semicolons and
            ' whitespace, so "12; 34" passes and "12,34" is flagged. Later steps turn the
            ' semicolons into OR chains.
            If Trim(txt_Produto.Text) <> "" AndAlso Not Regex.IsMatch(txt_Produto.Text, "^[0-9;\s]+$") Then
                Procedures.Provider_Erro(ErrorProvider, txt_Produto, "Informe apenas códigos numéricos separados por ponto e vírgula.")
            End If

            If Trim(txt_SubGrupo.Text) <> "" AndAlso Not Regex.IsMatch(txt_SubGrupo.Text, "^[0-9;\s]+$") Then
                Procedures.Provider_Erro(ErrorProvider, txt_SubGrupo, "Informe apenas códigos numéricos separados por ponto e vírgula.")
            End If

            If Trim(txt_Marca.Text) <> "" AndAlso Not Regex.IsMatch(txt_Marca.Text, "^[0-9;\s]+$") Then
                Procedures.Provider_Erro(ErrorProvider, txt_Marca, "Informe apenas códigos numéricos separados por ponto e vírgula.")
            End If

            If Trim(txt_Grupo.Text) <> "" AndAlso Not Regex.IsMatch(txt_Grupo.Text, "^[0-9;\s]+$") Then
                Procedures.Provider_Erro(ErrorProvider, txt_Grupo, "Informe apenas códigos numéricos separados por ponto e vírgula.")
            End If

            ' Any error set above stops the run here. The focus moves to a flagged control, and
            ' the writer opened earlier is closed before leaving.
            If Funcoes.Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Procedures.Seta_Foco_Erro(ErrorProvider, Me)
                arquivo.Close()
                Exit Sub
            End If

            ' The base condition drops material code 0 or less. The date range is inclusive at
            ' both ends and is formatted as yyyy-MM-dd for CONVERT style 102. txt_DtInicial is not
            ' validated above, so a non-date there makes CType throw and lands in the Catch.
            Dim str_Filtro_Mapeamento As String = "(CD_MATERIAL > 0)"
            str_Filtro_Mapeamento &= " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CType(txt_DtInicial.Text, Date), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CType(txt_DtFinal.Text, Date), "yyyy-MM-dd") & "', 102))"

            If IsNumeric(txt_Filial.Text) Then
                str_Filtro_Mapeamento &= " AND (CD_FILIAL = " & txt_Filial.Text & ")"
            End If

            If IsNumeric(txt_Empresa.Text) Then
                str_Filtro_Mapeamento &= " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
            End If

            If Trim(txt_Produto.Text) <> "" Then
                ' Each semicolon becomes an OR term, and the outer parentheses keep the ORs inside
                ' the AND chain. For example, "10;20" adds " AND (CD_MATERIAL = 10 OR CD_MATERIAL
                ' = 20)".
                str_Filtro_Mapeamento &= " AND (CD_MATERIAL = " & Replace(txt_Produto.Text, ";", " OR CD_MATERIAL = ") & ")"
            End If

            If Trim(txt_SubGrupo.Text) <> "" Then
                str_Filtro_Mapeamento &= " AND (CD_SUBGRUPO = " & Replace(txt_SubGrupo.Text, ";", " OR CD_SUBGRUPO = ") & ")"
            End If

            If Trim(txt_Marca.Text) <> "" Then
                str_Filtro_Mapeamento &= " AND (CD_MARCA = " & Replace(txt_Marca.Text, ";", " OR CD_MARCA = ") & ")"
            End If

            If Trim(txt_Grupo.Text) <> "" Then
                ' Same expansion as the other code lists, written with String.Format.
                str_Filtro_Mapeamento &= String.Format(" AND (CD_GRUPO = {0})", txt_Grupo.Text.Replace(";", " OR CD_GRUPO = "))
            End If

            If IsNumeric(txt_Entidade.Text) Then
                str_Filtro_Mapeamento &= " AND (CD_ENTIDADE = " & txt_Entidade.Text & ")"
            End If

            st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            ' DoEvents lets the form repaint so the status text shows before the blocking Execute
            ' call.
            System.Windows.Forms.Application.DoEvents()
            ' Only the current user's rows are removed, so other users' exports in the shared
            ' table are untouched. This must run before the inserts, or rows from a previous run
            ' would be exported again.
            CnBanco.Execute("DELETE FROM DBO.TMP_PEGASUS_ESTOQUE_MOVIMENTACAO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            st_Status.Text = "Aguarde... Calculando Estoque - Notas de Compra"
            System.Windows.Forms.Application.DoEvents()
            ' Purchase notes are loaded as entries ('E'), with NR_ENTRADA stored as the quantity
            ' and DT_LANCAMENTO as DT_KARDEX. All five sources receive the same filter string, so
            ' each must expose every column that string can reference.
            CnBanco.Execute("INSERT INTO dbo.TMP_PEGASUS_ESTOQUE_MOVIMENTACAO(CD_USUARIO,          CD_FILIAL, CD_MATERIAL, DS_OPERACAO, DS_FILIAL,                        DS_CFOP, DS_ENTIDADE, DS_CIDADE_ENTIDADE, DS_UF_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_MATERIAL, DT_KARDEX,     NR_DOCUMENTO, NR_QUANTIDADE, VL_UNITARIO) SELECT " & vbTab & vbTab & vbTab & "                          " & Codigo_Usuario & " , CD_FILIAL, CD_MATERIAL, 'E',         DS_FILIAL, ISNULL(DS_CFOP, '') AS DS_CFOP, DS_ENTIDADE, DS_CIDADE_ENTIDADE, DS_UF_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_MATERIAL, DT_LANCAMENTO, NR_DOCUMENTO, NR_ENTRADA,    VL_UNITARIO  FROM DBO.SRE_KARDEX_COMPRAS_NOTAFISCAL_ENTRADA WHERE (" & str_Filtro_Mapeamento & ")")

            st_Status.Text = "Aguarde... Calculando Estoque - Notas Emitidas - Entradas"
            System.Windows.Forms.Application.DoEvents()
            ' Emitted-note entries are also tagged 'E'. Unlike the other sources, a null
            ' NR_DOCUMENTO becomes an empty string here.
            CnBanco.Execute(String.Format("INSERT INTO dbo.TMP_PEGASUS_ESTOQUE_MOVIMENTACAO(CD_USUARIO, CD_FILIAL, CD_MATERIAL,  DS_OPERACAO, DS_FILIAL,                        DS_CFOP, DS_ENTIDADE, DS_CIDADE_ENTIDADE, DS_UF_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_MATERIAL,     DT_KARDEX,             NR_DOCUMENTO, NR_QUANTIDADE, VL_UNITARIO) SELECT                                     {0}, CD_FILIAL, CD_MATERIAL,          'E', DS_FILIAL, ISNULL(DS_CFOP, '') AS DS_CFOP, DS_ENTIDADE, DS_CIDADE_ENTIDADE, DS_UF_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_MATERIAL, DT_LANCAMENTO, IsNull(NR_DOCUMENTO, ''),    NR_ENTRADA, VL_UNITARIO FROM SRE_KARDEX_NOTAS_EMITIDAS_ENTRADAS WHERE ({1})", Variaveis.Codigo_Usuario, str_Filtro_Mapeamento))

            st_Status.Text = "Aguarde... Calculando Estoque - Notas de Faturamento"
            System.Windows.Forms.Application.DoEvents()
            ' Billing notes are loaded as exits ('S'), with NR_SAIDA stored as the quantity.
            CnBanco.Execute("INSERT INTO dbo.TMP_PEGASUS_ESTOQUE_MOVIMENTACAO(CD_USUARIO,          CD_FILIAL, CD_MATERIAL,  DS_OPERACAO, DS_FILIAL,                        DS_CFOP, DS_ENTIDADE, DS_CIDADE_ENTIDADE, DS_UF_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_MATERIAL, DT_KARDEX,     NR_DOCUMENTO, NR_QUANTIDADE, VL_UNITARIO) SELECT " & vbTab & vbTab & vbTab & "                          " & Codigo_Usuario & " , CD_FILIAL, CD_MATERIAL, 'S',          DS_FILIAL, ISNULL(DS_CFOP, '') AS DS_CFOP, DS_ENTIDADE, DS_CIDADE_ENTIDADE, DS_UF_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_MATERIAL, DT_LANCAMENTO, NR_DOCUMENTO, NR_SAIDA,      VL_UNITARIO FROM DBO.SRE_KARDEX_NOTAS_FATURAMENTO WHERE (" & str_Filtro_Mapeamento & ")")

            st_Status.Text = "Aguarde... Calculando Estoque - Notas Emitidas - Saidas"
            System.Windows.Forms.Application.DoEvents()
            ' Emitted-note exits are tagged 'S' with NR_SAIDA as the quantity, the same as billing
            ' notes.
            CnBanco.Execute("INSERT INTO dbo.TMP_PEGASUS_ESTOQUE_MOVIMENTACAO(CD_USUARIO,          CD_FILIAL, CD_MATERIAL,  DS_OPERACAO, DS_FILIAL,                        DS_CFOP, DS_ENTIDADE, DS_CIDADE_ENTIDADE, DS_UF_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_MATERIAL, DT_KARDEX,     NR_DOCUMENTO, NR_QUANTIDADE, VL_UNITARIO) SELECT " & vbTab & vbTab & "                              " & Codigo_Usuario & " , CD_FILIAL, CD_MATERIAL, 'S',          DS_FILIAL, ISNULL(DS_CFOP, '') AS DS_CFOP, DS_ENTIDADE, DS_CIDADE_ENTIDADE, DS_UF_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_MATERIAL, DT_LANCAMENTO, NR_DOCUMENTO, NR_SAIDA,      VL_UNITARIO FROM DBO.SRE_KARDEX_NOTAS_EMITIDAS_SAIDAS WHERE (" & str_Filtro_Mapeamento & ")")

            st_Status.Text = "Aguarde... Calculando Estoque - Vendas PDV."
            System.Windows.Forms.Application.DoEvents()
            ' POS sales are loaded as exits ('S'). After this, the filter string is no longer
            ' needed and is cleared.
            CnBanco.Execute("INSERT INTO dbo.TMP_PEGASUS_ESTOQUE_MOVIMENTACAO(CD_USUARIO,           CD_FILIAL, CD_MATERIAL,  DS_OPERACAO, DS_FILIAL,                        DS_CFOP, DS_ENTIDADE, DS_CIDADE_ENTIDADE, DS_UF_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_MATERIAL, DT_KARDEX,     NR_DOCUMENTO, NR_QUANTIDADE, VL_UNITARIO) SELECT " & vbTab & vbTab & "                              " & Codigo_Usuario & " ,  CD_FILIAL, CD_MATERIAL, 'S',          DS_FILIAL, ISNULL(DS_CFOP, '') AS DS_CFOP, DS_ENTIDADE, DS_CIDADE_ENTIDADE, DS_UF_ENTIDADE, NR_CPFCNPJ_ENTIDADE, DS_MATERIAL, DT_LANCAMENTO, NR_DOCUMENTO, NR_SAIDA,      VL_UNITARIO FROM DBO.SRE_KARDEX_PDV WHERE (" & str_Filtro_Mapeamento & ")")
            str_Filtro_Mapeamento = String.Empty

            'Caso não haja dados, sair da rotina de geração
            If Not Busca_RecordCount("TMP_PEGASUS_ESTOQUE_MOVIMENTACAO", "CD_USUARIO = " & Codigo_Usuario) Then
                ' When no rows exist for this user, the empty file is closed and the routine ends
                ' without adding anything to the TreeView.
                arquivo.Close()
                Exit Sub
            End If

            Dim rsExportacao As New Recordset
            Dim strSql As String = ""

            Dim data_inicial_layout As Date = Now

            rsExportacao.ActiveConnection = CnBanco
            ' A client-side cursor makes ADO load the rows locally, so RecordCount gives the real
            ' row count used for the progress bar and the summary.
            rsExportacao.CursorLocation = CursorLocationEnum.adUseClient

            ' Sorting by DS_OPERACAO puts all 'E' lines before 'S' lines, then orders by material
            ' and filial within each group.
            strSql = "SELECT * FROM DBO.TMP_PEGASUS_ESTOQUE_MOVIMENTACAO WHERE (CD_USUARIO = " & Codigo_Usuario & ") ORDER BY DS_OPERACAO, CD_MATERIAL, CD_FILIAL"
            rsExportacao.Open(strSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

            strSql = String.Empty

            If rsExportacao.RecordCount > 0 Then

                rsExportacao.MoveFirst()
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ' The bar's maximum equals the row count, and it advances once per written line.
                ProgressBar.Maximum = rsExportacao.RecordCount
                Do While Not rsExportacao.EOF

                    ' Each line carries 14 fields, every one followed by ';', so each line also
                    ' ends with a delimiter before the line break. The first field is the
                    ' operation letter E or S.
                    arquivo.Write(rsExportacao.Fields("DS_OPERACAO").Value)
                    arquivo.Write(st_Delimitador)
                    ' The filial is zero-padded to three digits, so filial 3 becomes "003".
                    arquivo.Write(Format(CDbl(rsExportacao.Fields("CD_FILIAL").Value), "000"))
                    arquivo.Write(st_Delimitador)
                    ' Dots are stripped from the CFOP, so "5.102" becomes "5102".
                    arquivo.Write(Replace(rsExportacao.Fields("DS_CFOP").Value, ".", ""))
                    arquivo.Write(st_Delimitador)
                    ' The quantity is padded to five digits with no decimals, so 12 becomes
                    ' "00012" and fractions are rounded away.
                    arquivo.Write(Format(CDbl(rsExportacao.Fields("NR_QUANTIDADE").Value), "00000"))
                    arquivo.Write(st_Delimitador)
                    arquivo.Write(Format(CDbl(rsExportacao.Fields("CD_MATERIAL").Value), "00000000"))
                    arquivo.Write(st_Delimitador)
                    ' The movement date is written as yyyyMMdd enclosed in double quotes.
                    arquivo.Write(Chr(34) & Format(CDate(rsExportacao.Fields("DT_KARDEX").Value), "yyyyMMdd") & Chr(34))
                    arquivo.Write(st_Delimitador)
                    ' A fixed field containing a hyphen wrapped in single quotes.
                    arquivo.Write(Chr(39) & "-" & Chr(39))
                    arquivo.Write(st_Delimitador)
                    ' The document number is zero-padded to eight digits, so 1234 becomes
                    ' "00001234".
                    arquivo.Write(Format(CDbl(rsExportacao.Fields("NR_DOCUMENTO").Value), "00000000"))
                    arquivo.Write(st_Delimitador)
                    arquivo.Write(rsExportacao.Fields("DS_CIDADE_ENTIDADE").Value)
                    arquivo.Write(st_Delimitador)
                    arquivo.Write(rsExportacao.Fields("DS_UF_ENTIDADE").Value)
                    arquivo.Write(st_Delimitador)
                    arquivo.Write(rsExportacao.Fields("DS_ENTIDADE").Value)
                    arquivo.Write(st_Delimitador)
                    ' The unit value gets two decimals and no thousands separator. A comma decimal
                    ' separator from the current culture is swapped for a dot, so 1234.5 becomes
                    ' "1234.50".
                    arquivo.Write(Replace(Format(CDbl(rsExportacao.Fields("VL_UNITARIO").Value), "###0.00"), ",", "."))
                    arquivo.Write(st_Delimitador)
                    arquivo.Write(rsExportacao.Fields("NR_CPFCNPJ_ENTIDADE").Value)
                    arquivo.Write(st_Delimitador)
                    ' A constant "N" closes the record.
                    arquivo.Write("N")
                    arquivo.Write(st_Delimitador)
                    arquivo.WriteLine("")

                    ProgressBar.Value = ProgressBar.Value + 1
                    rsExportacao.MoveNext()

                Loop

            End If

            ' The Static variable keeps its value between calls, but it is reassigned before use,
            ' so the earlier value never matters.
            Static data_final_layout As Date
            data_final_layout = Now
            Dim diferenca_layout As TimeSpan = data_final_layout.Subtract(data_inicial_layout)

            TreeView.Nodes.Add("Informações Arquivo Estoque Movimentação.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & st_Nome_Arquivo)
            ' Both figures are totals of the same span, not minutes plus leftover seconds. A
            ' 90-second run shows 1.500000 minutes and 90.000000 seconds.
            TreeView.Nodes.Add("Tempo decorrido: " & diferenca_layout.TotalMinutes.ToString("0.000000") & " minutos e " & diferenca_layout.TotalSeconds.ToString("0.000000") & " segundos")
            ' RecordCount counts temporary-table rows, which means movement lines rather than
            ' distinct products.
            TreeView.Nodes.Add("Número de Produtos Gerados: " & rsExportacao.RecordCount)
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            ' Resets the start time.
            data_inicial_layout = Now
            diferenca_layout = data_inicial_layout.Subtract(data_inicial_layout)
            diferenca_layout = Nothing

            st_Nome_Arquivo = String.Empty
            st_Caminho_Arquivo = String.Empty
            arquivo.Close()

            ' State 1 is adStateOpen, so only an open recordset is closed.
            If rsExportacao.State = 1 Then rsExportacao.Close()
            rsExportacao = Nothing

            ProgressBar.Visible = False

        Catch ex As System.Exception
            ' Any failure from validation, SQL or formatting ends here. Trata_Erros receives the
            ' message with the current method's name appended.
            arquivo = Nothing
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

#End Region

#Region "Dow"

    ''' <summary>
    ''' Checks both dates, filial and empresa, all of which are required here, then builds a filter
    ''' that starts with a space. For example, filial 1 and empresa 2 give " CD_FILIAL = 1 AND
    ''' CD_EMPRESA = 2". When tipo is True it writes the stock snapshot; otherwise it adds date and
    ''' active-material conditions and hands the filter to gerarMovimentacaoDow.
    ''' </summary>
    Private Sub gerarDadosDow(ByVal tipo As Boolean)
        Dim filtro As New StringBuilder

        If Not IsDate(txt_DtFinal.Text) Then
            Procedures.Provider_Erro(ErrorProvider, txt_DtFinal, "Data Final é Obrigatória.")
        End If

        If Not IsDate(txt_DtInicial.Text) Then
            Procedures.Provider_Erro(ErrorProvider, txt_DtInicial, "Data Inicial é Obrigatória.")
        End If

        If Not IsNumeric(txt_Filial.Text) Then
            Procedures.Provider_Erro(ErrorProvider, txt_Filial, "Filial é Obrigatória.")
        End If

        If Not IsNumeric(txt_Empresa.Text) Then
            Procedures.Provider_Erro(ErrorProvider, txt_Empresa, "Empresa é Obrigatória.")
        End If

        If Funcoes.Verifica_ErrorProvider(Me, ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Informados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Procedures.Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        filtro.Append(String.Format(" CD_FILIAL = {0}", txt_Filial.Text))
        filtro.Append(String.Format(" AND CD_EMPRESA = {0}", txt_Empresa.Text))

        If tipo = True Then
            gerarArquivoEstoqueDow(filtro)
        Else
            ' The movement filter adds the launch-date range, with both ends inclusive and the
            ' dates passed through FormatStandardDateTime. It also keeps only materials whose
            ' TBL_MATERIAIS.X_ATIVO equals 1.
            filtro.Append(String.Format(" AND DT_LANCAMENTO >= {0} AND DT_LANCAMENTO <= {1} AND TBL_MATERIAIS.X_ATIVO = {2}", FormatStandardDateTime(txt_DtInicial.Text), FormatStandardDateTime(txt_DtFinal.Text), 1))
            gerarMovimentacaoDow(filtro)
        End If
    End Sub

    ''' <summary>
    ''' Writes EstoqueDow.xml, with one Produto element per row returned, giving the stock as of the
    ''' final date.
    ''' </summary>
    Private Sub gerarArquivoEstoqueDow(filtro As StringBuilder)
        Dim sql As New StringBuilder

        Dim caminhoArquivo As String = txt_Caminho_Arquivo.Text & "\EstoqueDow.xml"

        Dim arquivo As New XmlTextWriter(caminhoArquivo, System.Text.Encoding.UTF8)

        Dim listaDow As List(Of EstoqueDow) = New List(Of EstoqueDow)

        Dim repositorio As New RepositorioBase

        Dim DataInicio As Date = Now

        Try

            ' The caller's filter columns are prefixed with SEL_MATERIAIS_ESTOQUE. The text from
            ' montarSqlEstoqueDow is followed directly by these conditions, with no WHERE or AND
            ' added here, so that text must accept a bare condition right after it.
            sql.Append(String.Format("{0} {1} ", montarSqlEstoqueDow(txt_DtFinal.Text), filtro.ToString.Replace("CD_FILIAL =", "SEL_MATERIAIS_ESTOQUE.CD_FILIAL =").Replace("CD_EMPRESA =", "SEL_MATERIAIS_ESTOQUE.CD_EMPRESA =")))
            ' All rows are loaded into the list before any XML is written, so a query failure
            ' leaves the file created but without content.
            listaDow = repositorio.BuscarTodosPorQuery(Of EstoqueDow)(sql.ToString).ToList

            ' The document is an EDI root with XML Schema namespace attributes and a default
            ' namespace. It holds a Cabecalho with Versao and Tipo both "01", then Informacao
            ' containing ProdutosEstoque.
            arquivo.WriteStartDocument()
            arquivo.WriteStartElement("EDI")
            arquivo.WriteAttributeString("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance")
            arquivo.WriteAttributeString("xmlns:xsd", "http://www.w3.org/2001/XMLSchema")
            arquivo.WriteAttributeString("xmlns", "urn:das-edi-schema")

            arquivo.WriteStartElement("Cabecalho")
            arquivo.WriteElementString("Versao", "01")
            arquivo.WriteElementString("Tipo", "01")
            arquivo.WriteEndElement()

            arquivo.WriteStartElement("Informacao")
            arquivo.WriteStartElement("ProdutosEstoque")

            For Each Dow As EstoqueDow In listaDow
                arquivo.WriteStartElement("Produto")
                arquivo.WriteStartElement("Emissor")
                ' Formatting characters are removed from the CNPJ before it is written.
                arquivo.WriteElementString("CNPJ_Emissor", UtilitarioTexto.RemoverFormatacaoCnpjCpf(Dow.cnpj))
                arquivo.WriteElementString("Razao_Social", Dow.razaoSocial)
                arquivo.WriteEndElement()

                arquivo.WriteStartElement("Produto_Estoque")
                arquivo.WriteElementString("Codigo_Produto_Estoque", Dow.codigoProduto)
                arquivo.WriteElementString("Descricao_Produto_Estoque", Dow.descricaoProduto)
                arquivo.WriteElementString("Unidade_Medida_Estoque", Dow.descricaoUnidadeMedida)
                ' The quantity has three decimals with a dot, so 2.5 becomes "2.500".
                ' Volume_Comercial_Estoque repeats the same stock quantity.
                arquivo.WriteElementString("Quantidade_Comercial_Estoque", Format(Dow.quantidadeEstoque, "#0.000").Replace(",", "."))
                arquivo.WriteElementString("Volume_Comercial_Estoque", Format(Dow.quantidadeEstoque, "#0.000").Replace(",", "."))
                arquivo.WriteEndElement()

                arquivo.WriteStartElement("Periodo_Estoque")
                ' Every product carries the same period, the final date from the form in
                ' yyyy-MM-dd form.
                arquivo.WriteElementString("Periodo_Estoque", String.Format("{0}", Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd")))
                arquivo.WriteEndElement()
                ' Closes the Produto element opened at the top of the loop.
                arquivo.WriteEndElement()
            Next

            ' These three calls close ProdutosEstoque, Informacao and EDI in that order. Close
            ' then flushes the file.
            arquivo.WriteEndElement()
            arquivo.WriteEndElement()
            arquivo.WriteEndElement()
            arquivo.Close()

            Static DataFim As Date
            DataFim = Now
            Dim diferenca As TimeSpan = DataFim.Subtract(DataInicio)

            TreeView.Nodes.Add("Informações Arquivo Estoque.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\EstoqueDow.xml")
            TreeView.Nodes.Add("Tempo decorrido: " & diferenca.TotalMinutes.ToString("0.000000") & " minutos e " & diferenca.TotalSeconds.ToString("0.000000") & " segundos")
            ' The count is the number of list items, which equals the number of Produto elements
            ' written.
            TreeView.Nodes.Add("Número de Produtos Gerados: " & listaDow.Count)
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            ' Only this routine sets the status label to "Pronto." when it finishes.
            st_Status.Text = "Pronto."

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

#End Region

End Class

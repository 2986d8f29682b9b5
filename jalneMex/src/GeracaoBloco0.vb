' Assembles block 0 of the fiscal file as pipe-delimited text in one shared StringBuilder,
' TextSped, and returns it. The constructor stores the search parameters and the branch's settings
' row and derives the WHERE filters that later queries reuse. GerarBloco0 then calls the record
' writers in file order: 0000, 0001, 0005, 0100, then 0150, 0190 and the 0200 family, and finally
' 0990. Each writer appends to TextSped and raises its own line counter. The 0990 count is taken
' from the buffer itself, so every line appended before it is counted. Several helpers only supply
' SQL or lists, or pass them with a counter to shared functions of frm_Exportar_SPED_Fiscal.
Imports System.Text
Imports Ninject
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.BD.Tabelas
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Utilitarios.Enums.Faturamento
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Faturamentos
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Cadastros

Partial Public Class GeracaoBloco0

    ''' <summary>
    ''' The one buffer every writer of this class appends to. GerarBloco0 returns its contents, and
    ''' 0990 counts its lines.
    ''' </summary>
    Private TextSped As StringBuilder
    ''' <summary>
    ''' Company, branch, period and purpose of the export. It is read by 0000, by the period queries
    ''' and by the in-memory filter of 0150.
    ''' </summary>
    Private ParametroPesquisa As ParametroPesquisa

    ''' <summary>
    ''' Line counters for each record type, raised by the writer of that record once per line it
    ''' appends.
    ''' </summary>
    Private _TotalLinhasRegistro0150 As Integer
    Private _TotalLinhasRegistro0175 As Integer
    Public Property TotalLinhasRegistro0190 As Integer

    ''' <summary>
    ''' Writes 0150 lines from the period's settled invoices. Each distinct participant gets one
    ''' line, and that line takes its entity, country and city data from the first invoice of the
    ''' participant's group.
    ''' </summary>
    Private Sub GerarBloco16010150()
        Dim Config As ConfiguracaoEmpresaSped = New BuscaFilialServico(IoC.Kernel.Get(Of BancoContexto)()).BuscarConfiguracaoEmpresaSped(Codigo_Filial, Codigo_Empresa)
        ' With Gerar1601 off, no 0150 line is written and _TotalLinhasRegistro0150 stays at zero.
        If Config.Gerar1601 = False Then Exit Sub

        Try
            ' The period query's results are narrowed again in memory to the search's company, its
            ' branch and the Baixado status before grouping.
            Dim Lista As List(Of Mivorio.Empresarial.Entities.Faturamento.NotaFiscal.NotaFiscal) = New FaturamentoServicoBusca(IoC.Kernel.Get(Of BancoContexto)()).ObterNotaFiscalPeriodoBaixadas(ParametroPesquisa.DataInicio, ParametroPesquisa.DataFinal).Where(Function(x) x.CodigoEmpresa = ParametroPesquisa.CodigoEmpresa AndAlso x.CodigoFilial = ParametroPesquisa.CodigoFilial AndAlso x.Status = EStatusLancamento.Baixado).ToList()
            ' Grouping by entity code gives one line per participant. For example, three invoices
            ' for entity 10 and one for entity 12 produce two lines, and the first invoice of each
            ' group supplies that line's data.
            Dim ListaPorParticipante = Lista.GroupBy(Function(x) x.Entidade.Codigo)

            For Each NotaFiscal In ListaPorParticipante
                TextSped.Append("|")
                TextSped.Append("0150")
                TextSped.Append("|")
                ' Only dots, slashes and hyphens are removed, so "12.345.678/0001-90" becomes
                ' "12345678000190". Spaces or other characters would stay in the field.
                TextSped.Append(NotaFiscal(0).Entidade.NumeroCPFCNPJ.Replace(".", "").Replace("/", "").Replace("-", ""))
                TextSped.Append("|")
                ' Accents and special characters are stripped, then any pipe left in the name is
                ' removed so it cannot split the record into extra fields.
                TextSped.Append(Funcoes.RemoveAcentosECaracteresEspeciais(NotaFiscal(0).Entidade.Nome).Replace("|", ""))
                TextSped.Append("|")
                ' A country code of zero or less leaves the field empty instead of writing 0.
                If NotaFiscal(0).Pais.CodigoBacen > 0 Then
                    TextSped.Append(NotaFiscal(0).Pais.CodigoBacen)
                End If
                TextSped.Append("|")
                TextSped.Append(NotaFiscal(0).Entidade.NumeroCPFCNPJ.Replace(".", "").Replace("/", "").Replace("-", ""))
                TextSped.Append("|")
                ' This second pipe closes an empty field between the document and the state
                ' registration.
                TextSped.Append("|")
                ' The check is made after trimming and is case-sensitive: only "ISENTO" in upper
                ' case leaves the field empty. Any other value is written with its hyphens removed
                ' and its dots kept.
                If NotaFiscal(0).Entidade.InscricaoEstadual.Trim <> "ISENTO" Then
                    TextSped.Append(NotaFiscal(0).Entidade.InscricaoEstadual.Replace("-", ""))
                End If
                TextSped.Append("|")
                TextSped.Append(NotaFiscal(0).Cidade.CodigoRais)
                TextSped.Append("|")
                ' This second pipe leaves an empty field between the city code and the address.
                TextSped.Append("|")
                ' Pipes are removed before accents are stripped, and Left cuts the result to 60
                ' characters. Shorter addresses are written whole.
                TextSped.Append(Left(Funcoes.RemoveAcentosECaracteresEspeciais(NotaFiscal(0).Entidade.Endereco.Replace("|", "")), 60))
                TextSped.Append("|")
                TextSped.Append(NotaFiscal(0).Entidade.NumeroEndereco)
                TextSped.Append("|")
                ' A complement that is null, empty or only whitespace leaves the field empty.
                If Not String.IsNullOrEmpty(NotaFiscal(0).Entidade.DescricaoComplemento) AndAlso Not String.IsNullOrEmpty(NotaFiscal(0).Entidade.DescricaoComplemento.Trim) Then
                    TextSped.Append(Left(Funcoes.RemoveAcentosECaracteresEspeciais(NotaFiscal(0).Entidade.DescricaoComplemento.Replace("|", "")), 60))
                End If
                TextSped.Append("|")
                TextSped.Append(Left(Funcoes.RemoveAcentosECaracteresEspeciais(NotaFiscal(0).Entidade.Bairro.Replace("|", "")), 60))
                TextSped.Append("|")
                ' AppendLine ends the record with the platform's line break. GerarBloco0 splits on
                ' vbCrLf and vbLf when it counts lines for 0990.
                TextSped.AppendLine()

                _TotalLinhasRegistro0150 += 1
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds, as text, a query for the destination entities of the rows in
    ''' TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS that match filtro. It returns the same participant
    ''' columns 0150 writes.
    ''' </summary>
    Private Function GerarConsultaCteOs150(ByVal filtro As String) As String
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT TBL_ENTIDADES.CD_ENTIDADE, TBL_ENTIDADES.DS_ENTIDADE, TBL_ENDERECO_PAIS.CD_PAIS_BACEN, TBL_ENTIDADES.NR_CPFCNPJ, TBL_ENTIDADES.NR_IE, ")
        sql.AppendLine("TBL_ENTIDADES.NR_CPFCNPJ, TBL_ENDERECO_CIDADES.CD_RAIS, TBL_ENTIDADES.NR_IE_SUFRAMA, TBL_ENTIDADES.DS_ENDERECO, TBL_ENTIDADES.NR_NUMERO,")
        sql.AppendLine("TBL_ENTIDADES.DS_COMPLEMENTO, TBL_ENTIDADES.DS_BAIRRO")
        sql.AppendLine("FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WITH (NOLOCK) INNER JOIN ")
        sql.AppendLine("TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS WITH (NOLOCK) ON")
        sql.AppendLine("TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.CD_SERIE = TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_SERIE_NF LEFT OUTER JOIN")
        sql.AppendLine("TBL_ENTIDADES WITH (NOLOCK) INNER JOIN")
        sql.AppendLine("TBL_ENDERECO_CIDADES WITH (NOLOCK) ON TBL_ENTIDADES.CD_CIDADE = TBL_ENDERECO_CIDADES.CD_CIDADE INNER JOIN")
        sql.AppendLine("TBL_ENDERECO_ESTADOS WITH (NOLOCK) ON TBL_ENDERECO_CIDADES.CD_ESTADO = TBL_ENDERECO_ESTADOS.CD_ESTADO INNER JOIN")
        sql.AppendLine("TBL_ENDERECO_PAIS WITH (NOLOCK) ON TBL_ENDERECO_ESTADOS.CD_PAIS = TBL_ENDERECO_PAIS.CD_PAIS ON")
        sql.AppendLine("TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_DESTINATARIO = TBL_ENTIDADES.CD_ENTIDADE")
        ' The unqualified CD_FILIAL and CD_EMPRESA in filtro are rewritten to the transport
        ' table's columns. Every occurrence is replaced, while DT_EMISSAO is left as written.
        sql.AppendLine(String.Format("WHERE {0}", filtro.Replace("CD_FILIAL", "TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_FILIAL").Replace("CD_EMPRESA", "TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_EMPRESA")))
        ' The grouping also includes status, issue date, company, branch and series fields, so one
        ' entity can come back once per distinct combination. HAVING then keeps only the groups
        ' with CD_STATUS 2.
        sql.AppendLine("GROUP BY TBL_ENTIDADES.CD_ENTIDADE, TBL_ENTIDADES.DS_ENTIDADE, TBL_ENDERECO_PAIS.CD_PAIS_BACEN, TBL_ENTIDADES.NR_CPFCNPJ,")
        sql.AppendLine("TBL_ENTIDADES.NR_IE, TBL_ENDERECO_CIDADES.CD_RAIS, TBL_ENTIDADES.NR_IE_SUFRAMA, TBL_ENTIDADES.DS_ENDERECO,")
        sql.AppendLine("TBL_ENTIDADES.NR_NUMERO, TBL_ENTIDADES.DS_COMPLEMENTO, TBL_ENTIDADES.DS_BAIRRO,")
        sql.AppendLine("TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.CD_SINTEGRA, TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_STATUS,")
        sql.AppendLine("TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.DT_EMISSAO, TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_EMPRESA,")
        sql.AppendLine("TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_FILIAL, TBL_ENTIDADES.NR_IE_PRODUTOR_RURAL")
        sql.AppendLine("HAVING (TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_STATUS = 2)")

        Return sql.ToString
    End Function

    ''' <summary>
    ''' Writes one 0175 line per logged participant change: the change date, a code picked from the
    ''' changed field's name, and the previous value. The lines are gathered locally and appended to
    ''' TextSped in one step at the end.
    ''' </summary>
    Private Sub GerarRegistros0175(ByVal logs As List(Of ParticipanteBloco175Log))
        Dim text = New StringBuilder()
        For Each l In logs
            ' A state-registration change whose previous value was "ISENTO" produces no line and
            ' is not counted.
            If l.NomeCampo = "txt_IE" AndAlso l.ValorAnterior = "ISENTO" Then Continue For
            text.Append("|")
            text.Append("0175")
            text.Append("|")
            ' The date is written as day, month and four-digit year with no separators.
            text.Append(Format(l.DataLog, "ddMMyyyy"))
            text.Append("|")
            ' A field name not listed below adds no code. The line is still written with that
            ' field empty and is still counted.
            Select Case l.NomeCampo
                Case "txt_Entidade"
                    text.Append("03")
                ' COD_PAIS appends code 04 and COD_MUN appends code 08.
                Case "COD_PAIS"
                    text.Append("04")
                Case "txt_NrCNPJ"
                    ' The previous CNPJ/CPF is stripped of dots, hyphens and slashes, but the code
                    ' is chosen from the current value. A current "123.456.789-01" strips to 11
                    ' characters and gets 06, while "12.345.678/0001-90" strips to 14 and gets 05.
                    l.ValorAnterior = l.ValorAnterior.Replace(".", "").Replace("-", "").Replace("/", "")
                    ' A current value longer than 11 characters once dots, hyphens and slashes are
                    ' removed gets code 05, and anything else gets 06.
                    text.Append(If(Len(Replace(Replace(Replace(l.ValorAtual, ".", ""), "-", ""), "/", "")) > 11, "05", "06"))
                Case "txt_IE"
                    l.ValorAnterior = l.ValorAnterior.Replace(".", "").Replace("-", "").Replace("/", "")
                    text.Append("07")
                Case "COD_MUN"
                    text.Append("08")
                Case "txt_Suframa"
                    text.Append("09")
                Case "txt_Endereco"
                    text.Append("10")
                Case "txt_Numero"
                    text.Append("11")
                Case "txt_Complemento"
                    text.Append("12")
                Case "txt_Bairro"
                    text.Append("13")
            End Select
            text.Append("|")
            ' Mid cuts the value to its first 100 characters before Trim, so leading spaces count
            ' toward the 100. A blank or whitespace-only previous value writes the fixed text
            ' instead.
            text.Append(If(Trim(l.ValorAnterior) <> "", Trim(Mid(l.ValorAnterior, 1, 100)), "SEM INFORMACAO ANTERIOR"))
            text.Append("|")
            text.AppendLine()
            _TotalLinhasRegistro0175 += 1
        Next
        TextSped.Append(text.ToString())
    End Sub

    ''' <summary>
    ''' Created empty in the constructor and closed in GerarBloco0's Finally when it is open.
    ''' </summary>
    Private TbExportarProdutos As ADODB.Recordset
    ''' <summary>
    ''' The company's NR_CODIGO_PRODUTO_NFE: 1 names each item by CD_IDENTIFICACAO instead of
    ''' CD_MATERIAL, in 0200 and in the lines below it.
    ''' </summary>
    Private CodigoProdutoNFe As Integer = 0
    ''' <summary>
    ''' Line counters for the product records 0200, 0205, 0210 and 0220.
    ''' </summary>
    Public Property TotalLinhasRegistro0200 As Integer
    Private _TotalLinhasRegistro0205 As Integer
    Private _TotalLinhasRegistro0210 As Integer
    Private _TotalLinhasRegistro0220 As Integer

    ''' <summary>
    ''' tbConfiguracoes is the branch's row of SEL_EXPORTA_SPED_FISCAL_ABERTURA_ARQUIVO_DIGITAL:
    ''' the data of records 0000, 0005 and 0100 and the branch's SPED settings.
    ''' </summary>
    Public Sub New(ByVal parametros As ParametroPesquisa, ByVal progressBar As ToolStripProgressBar, ByVal statusBar As ToolStripStatusLabel, ByVal tbConfiguracoes As ADODB.Recordset)
        Me.ParametroPesquisa = parametros
        Me.ProgressBar = progressBar
        Me.StatusBar = statusBar
        Me.TbConfiguracoes = tbConfiguracoes
        ' Each instance starts with an empty buffer, so it accumulates a single block 0.
        Me.TextSped = New StringBuilder
        Me.TbExportarUnidades = New ADODB.Recordset
        Me.TbExportarProdutos = New ADODB.Recordset
        ' A parameterised query (the ? takes the company code) reads the company's product-code
        ' setting. GerarBloco0 later compares it with 1.
        Me.CodigoProdutoNFe = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)("SELECT NR_CODIGO_PRODUTO_NFE FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = ?", parametros.CodigoEmpresa)

        ' The same WHERE clause as GeracaoBloco1's: every movement view exposes CD_FILIAL,
        ' CD_EMPRESA and DT_EMISSAO, the PDV and block K ones as well.
        Me.Filtro = String.Format("(CD_FILIAL = {0} And CD_EMPRESA = {1}) AND (CONVERT(DATE, DT_EMISSAO, 102) BETWEEN CONVERT(DATETIME, '{2}', 102) AND CONVERT(DATETIME, '{3}', 102))",
                                  parametros.CodigoFilial, parametros.CodigoEmpresa, Format(parametros.DataInicio, "yyyy-MM-dd"), Format(parametros.DataFinal, "yyyy-MM-dd"))
        ' The PDV filter is the same text as Filtro: company, branch and the inclusive issue-date
        ' range.
        Me.FiltroPDV = Me.Filtro
        ' The stock staged for block K's K200 (K_REG0200, read with the user's code) has no date.
        Me.FiltroK = String.Format("(CD_FILIAL = {0} And CD_EMPRESA = {1})", parametros.CodigoFilial, parametros.CodigoEmpresa)
    End Sub

    ''' <summary>
    ''' Builds block 0, from 0000 to 0990, and returns it. versaoLayout is the three-digit layout
    ''' code (frm_Exportar_SPED_Fiscal.ObterVersaoLayout).
    ''' </summary>
    Public Function GerarBloco0(ByVal versaoLayout As String) As String
        ' The calls below run in file order, because each record lands in TextSped where it is
        ' appended. Reordering them reorders the file.
        Try
            GerarRegistros0000(versaoLayout)
            AdicionarRegistro("0001", "0")
            ' Every value comes from the branch's settings row through Campo. The literal ""
            ' writes an empty field between the phone and the e-mail.
            AdicionarRegistro("0005", Campo("DS_FANTASIA"), SoNumeros(Campo("NR_CEP")), Campo("DS_ENDERECO"), Campo("NR_NUMERO"), Campo("DS_COMPLEMENTO"),
                              Campo("DS_BAIRRO"), SoNumeros(Campo("NR_TELEFONE")), "", Campo("DS_EMAIL"))
            ' The accountant is the branch's accounting office (an entity): CPF or CNPJ by the
            ' document's length; no CRC is held for it.
            Dim documentoContador = SoNumeros(Campo("NR_CPFCNPJ_CONTADOR"))
            ' The document goes to the CPF field when it has 11 digits and to the CNPJ field when
            ' it has 14. Any other length leaves both fields empty.
            AdicionarRegistro("0100", Campo("DS_CONTADOR"), If(documentoContador.Length = 11, documentoContador, ""), "", If(documentoContador.Length = 14, documentoContador, ""),
                              SoNumeros(Campo("NR_CEP_CONTADOR")), Campo("DS_ENDERECO_CONTADOR"), Campo("NR_NUMERO_CONTADOR"), Campo("DS_COMPLEMENTO_CONTADOR"),
                              Campo("DS_BAIRRO_CONTADOR"), SoNumeros(Campo("NR_TELEFONE_CONTADOR")), "", Campo("DS_EMAIL_CONTADOR"), Campo("CD_RAIS_CONTADOR"))
            GerarBloco16010150()
            GerarRegistros0190()
            ' The company setting becomes a Boolean here: true only when NR_CODIGO_PRODUTO_NFE is
            ' exactly 1.
            GerarRegistros0200(versaoLayout, CodigoProdutoNFe = 1)
            ' 0990 counts every line of the block, itself included.
            AdicionarRegistro("0990", TextSped.ToString().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Length + 1)
            ' At this point 0990 is the buffer's last line. For example, 40 non-empty lines before
            ' it give 0990 the value 41, and empty entries are dropped from the count by
            ' RemoveEmptyEntries.
            Return TextSped.ToString()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            ' ADO's state 1 means open. The recordsets are closed only if open, whether the block
            ' finished or threw.
            If TbExportarUnidades.State = 1 Then TbExportarUnidades.Close()
            If TbExportarProdutos.State = 1 Then TbExportarProdutos.Close()
        End Try
    End Function

    ''' <summary>
    ''' Record 0000, the opening of the file: layout, purpose, period and the branch's identity.
    ''' </summary>
    Private Sub GerarRegistros0000(ByVal versaoLayout As String)
        ' Only digits are kept. A 14-digit document fills the CNPJ field and an 11-digit one fills
        ' the CPF field, and the other field stays empty.
        Dim documento = SoNumeros(Campo("NR_CPFCNPJ"))
        Dim inscricao = Campo("NR_IE")
        ' The purpose enum is written as its integer value, and both period dates are formatted as
        ' ddMMyyyy.
        AdicionarRegistro("0000", versaoLayout, CInt(ParametroPesquisa.Finalidade),
                          Format(ParametroPesquisa.DataInicio, "ddMMyyyy"), Format(ParametroPesquisa.DataFinal, "ddMMyyyy"),
                          Funcoes.RemoveAcentosECaracteresEspeciais(Campo("DS_ENTIDADE")),
                          If(documento.Length = 14, documento, ""), If(documento.Length = 11, documento, ""),
                          Campo("DS_UF"), If(inscricao.ToUpper = "ISENTO", "", SoNumeros(inscricao)), Campo("CD_RAIS"),
                          SoNumeros(Campo("NR_INSCMUNICIPAL")), SoNumeros(Campo("NR_IE_SUFRAMA")), Campo("DS_PERFIL"), Campo("NR_INDICADOR_ATIVIDADE"))
    End Sub

    ''' <summary>Writes one record: the fields between pipes, then the line break.</summary>
    Private Sub AdicionarRegistro(ByVal registro As String, ParamArray campos() As Object)
        ' The record code is written as given, and each field has its pipes removed and is closed
        ' by a pipe. For example, AdicionarRegistro("0001", "0") writes "|0001|0|" and a line
        ' break.
        TextSped.Append("|").Append(registro).Append("|")
        For Each valor In campos
            TextSped.Append(CStr(valor).Replace("|", "")).Append("|")
        Next
        TextSped.AppendLine()
    End Sub

    ''' <summary>A column of the branch's row, as trimmed text; NULL gives "".</summary>
    Private Function Campo(ByVal nome As String) As String
        ' Reads the named column of the settings row's current record. DBNull and Nothing both
        ' become "", and any other value is converted to text and trimmed.
        Dim valor = TbConfiguracoes.Fields(nome).Value
        Return If(IsDBNull(valor) OrElse valor Is Nothing, "", Trim(CStr(valor)))
    End Function

    Private Shared Function SoNumeros(ByVal texto As String) As String
        ' Keeps only the characters Char.IsDigit accepts, in their order. For example,
        ' "01.234-567" gives "01234567" and "-" gives "".
        Return New String(texto.Where(Function(c) Char.IsDigit(c)).ToArray())
    End Function

    ''' <summary>The 0205 lines of one product's logged changes (frm_Exportar_SPED_Fiscal's layout).</summary>
    Private Function GerarLinhasBloco205(ByVal logs As List(Of ProdutoLog), ByVal gerarBlocoAuxiliar As Boolean) As String
        ' Concatenates the 0205 text the shared form function returns for each log, passing the
        ' 0205 counter along with every call.
        Dim linhas As New StringBuilder
        For Each log In logs
            linhas.Append(frm_Exportar_SPED_Fiscal.GerarLinhasBloco205(log, gerarBlocoAuxiliar, _TotalLinhasRegistro0205))
        Next
        Return linhas.ToString()
    End Function

    Private Function GerarLinhasBloco210(ByVal produtos As List(Of ProdutoBloco210), ByVal utilizarCodigoIdentificacao As Boolean) As String
        Return frm_Exportar_SPED_Fiscal.GerarLinhasBloco210(produtos, _TotalLinhasRegistro0210, utilizarCodigoIdentificacao)
    End Function

    Private Function GerarLinhasBloco220(ByVal produtos As List(Of ProdutoBloco220), ByVal versaoLayout As String) As String
        Return frm_Exportar_SPED_Fiscal.GerarLinhasBloco220(produtos, _TotalLinhasRegistro0220, versaoLayout)
    End Function

    Private Function ObterSQLRegistros0200OrdemProducao() As String
        ' Delegates to the form's shared builder, giving it this instance's Filtro as text.
        Return frm_Exportar_SPED_Fiscal.ObterSQLRegistros0200OrdemProducao(CStr(Filtro))
    End Function

    ''' <summary>
    ''' The description changes of materials (0205) logged in TBL_LOG within the period, each with
    ''' the date its previous description began: the change before it, or the material's
    ''' registration.
    ''' </summary>
    Private Function RetornarListaLog() As List(Of ProdutoLog)
        ' DataLogAnterior is the latest earlier log of the same table, field and key, or the
        ' material's registration date when none exists. With changes logged on day 3 and day 10,
        ' the day-10 row gets day 3, and the day-3 row gets the registration date.
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT CAST(L.CD_CHAVE_TABELA AS INTEGER) AS CodigoProduto, L.DS_TABELA AS NomeTabela, L.DS_CAMPO AS NomeCampoAlterado,")
        sql.AppendLine("L.DS_DADOS_ANTERIORES AS ValorAnterior, L.DS_DADOS_ATUAIS AS ValorAtual, L.DT_LOG AS DataLog,")
        sql.AppendLine("ISNULL((SELECT MAX(A.DT_LOG) FROM DBO.TBL_LOG A WHERE A.DS_TABELA = L.DS_TABELA AND A.DS_CAMPO = L.DS_CAMPO")
        sql.AppendLine("        AND A.CD_CHAVE_TABELA = L.CD_CHAVE_TABELA AND A.DT_LOG < L.DT_LOG), M.DT_CADASTRO) AS DataLogAnterior")
        ' The log keeps its key as text, so the material code is cast to VARCHAR(20) for the join,
        ' and the key is cast back to INTEGER for CodigoProduto.
        sql.AppendLine("FROM DBO.TBL_LOG L INNER JOIN DBO.TBL_MATERIAIS M ON CAST(M.CD_MATERIAL AS VARCHAR(20)) = L.CD_CHAVE_TABELA")
        sql.AppendLine("WHERE L.DS_TABELA = 'TBL_MATERIAIS' AND L.DS_CAMPO = 'DS_MATERIAL' AND L.DT_LOG >= ? AND L.DT_LOG < ?")
        sql.AppendLine("ORDER BY L.DT_LOG")
        ' The range runs from the start date inclusive to the day after the end date exclusive, so
        ' logs at any time of the last day are included.
        Return Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of ProdutoLog)(sql.ToString(), ParametroPesquisa.DataInicio.Date, ParametroPesquisa.DataFinal.Date.AddDays(1))
    End Function

    ''' <summary>
    ''' The components (0210) each product made in the period's production orders consumed, per
    ''' unit produced.
    ''' </summary>
    Private Function RetornarListaProdutosBloco210() As List(Of ProdutoBloco210)
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT P.CD_MATERIAL, C.CD_MATERIAL AS CodigoProduto, M.CD_IDENTIFICACAO AS CodigoIdentificacao,")
        ' Gives the consumption per unit produced, summed over the period's orders. For example,
        ' 25 units of a component consumed for 10 units produced give 2.5. The loss percentage is
        ' always 0.
        sql.AppendLine("SUM(C.NR_QUANTIDADE_APONTADA) / SUM(P.NR_QUANTIDADE_PRODUZIDA) AS Quantidade, 0 AS PorcentagemPerda")
        sql.AppendLine("FROM DBO.TBL_ORDEM_PRODUCAO O")
        sql.AppendLine("INNER JOIN DBO.TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO P ON P.CD_ENTRADA = O.CD_ENTRADA")
        ' Consumption is matched to the produced item through CD_ITEM_PRODUZIDO, so each component
        ' counts only toward the product it was recorded for.
        sql.AppendLine("INNER JOIN DBO.TBL_ORDEM_PRODUCAO_CONSUMO C ON C.CD_ENTRADA = P.CD_ENTRADA AND C.CD_ITEM_PRODUZIDO = P.CD_ITEM")
        sql.AppendLine("INNER JOIN DBO.TBL_MATERIAIS M ON M.CD_MATERIAL = C.CD_MATERIAL")
        sql.AppendLine("WHERE O.CD_EMPRESA = ? AND O.CD_FILIAL = ? AND O.DT_ENTRADA >= ? AND O.DT_ENTRADA < ?")
        sql.AppendLine("GROUP BY P.CD_MATERIAL, C.CD_MATERIAL, M.CD_IDENTIFICACAO")
        ' Groups whose produced quantity totals zero or less are dropped, so the division above
        ' never divides by zero.
        sql.AppendLine("HAVING SUM(P.NR_QUANTIDADE_PRODUZIDA) > 0")
        Return Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of ProdutoBloco210)(sql.ToString(), ParametroPesquisa.CodigoEmpresa, ParametroPesquisa.CodigoFilial,
                                                                                                                        ParametroPesquisa.DataInicio.Date, ParametroPesquisa.DataFinal.Date.AddDays(1))
    End Function

    ''' <summary>
    ''' The unit conversions (0220) of the items moved in the period, from the sources that give
    ''' 0190 its conversion units (block K's sources hold none, whatever blocoK says). The views
    ''' hold no barcode of a converted unit, so CodigoBarra stays empty.
    ''' </summary>
    Private Function RetornarListaProdutosBloco220(ByVal filtro As String, ByVal blocoK As Boolean, ByVal pdv As Boolean) As List(Of ProdutoBloco220)
        ' Only rows with a positive conversion factor and a non-empty conversion unit are read,
        ' from the same filter in every view.
        Dim colunas = "SELECT CD_MATERIAL, DS_UNIDADE_CONVERSAO_ABREVIATURA AS UnidadeConversao, NR_FATOR_CONVERSAO AS FatorConversao FROM DBO."
        Dim condicao = $" WHERE ({filtro}) AND (NR_FATOR_CONVERSAO > 0) AND (DS_UNIDADE_CONVERSAO_ABREVIATURA IS NOT NULL) AND (DS_UNIDADE_CONVERSAO_ABREVIATURA <> '')"
        Dim sql As New StringBuilder
        ' With pdv set, only the invoicing view is queried. UNION removes rows repeated across
        ' views with the same material, unit and factor.
        If Not pdv Then
            sql.AppendLine(colunas & "SEL_EXPORTA_SPED_FISCAL_NOTAS_COMPRAS_ENTRADAS_ITENS" & condicao & " UNION")
            sql.AppendLine(colunas & "SEL_EXPORTA_SPED_FISCAL_NOTAS_EMITIDAS_ITENS" & condicao & " AND (CD_SINTEGRA <> 55) UNION")
        End If
        sql.AppendLine(colunas & "SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_ITENS" & condicao & " AND (CD_SINTEGRA <> 55)")
        Return Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of ProdutoBloco220)(sql.ToString())
    End Function

    ''' <summary>
    ''' The inventory's items (SEL_EXPORTA_SPED_FISCAL_H010 with a positive position) that the
    ''' movement query sqlServicos did not already give a 0200 line.
    ''' </summary>
    Private Function RetornarSqlPesquisaInventarioSemBlocoK(ByVal filtroInventario As String, ByVal sqlServicos As String) As String
        ' sqlServicos is embedded as a derived table and must return a CD_MATERIAL column. Missing
        ' text columns come back as "" through ISNULL, while AL_ICMS_DENTRO_UF is returned as
        ' stored.
        Return "SELECT CD_MATERIAL, DS_MATERIAL, CD_IDENTIFICACAO, ISNULL(CD_CODBARRA,'') AS CD_CODBARRA, ISNULL(CD_IMPORTACAO,'') AS CD_IMPORTACAO, ISNULL(DS_UNIDADE_ABREVIATURA, '') AS DS_UNIDADE_ABREVIATURA, ISNULL(CD_TIPO_ITEM,'') AS CD_TIPO_ITEM, " &
               "ISNULL(CD_NCM,'') AS CD_NCM, ISNULL(CD_EX,'') AS CD_EX, ISNULL(CD_GENERO,'') AS CD_GENERO, AL_ICMS_DENTRO_UF, ISNULL(CD_CEST,'') AS CD_CEST FROM DBO.SEL_EXPORTA_SPED_FISCAL_H010 " &
               $"WHERE {filtroInventario} AND (NR_ESTOQUE_POSICAO > 0) AND CD_MATERIAL NOT IN (SELECT CD_MATERIAL FROM ({sqlServicos}) AS MOVIMENTADOS)"
    End Function

End Class

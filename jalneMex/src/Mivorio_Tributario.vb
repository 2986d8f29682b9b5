' Copies product and unit-of-measure data from the business database into a Firebird tax database,
' as part of a form class that reports progress in a status control. The constructor prepares a
' log folder, reads the company type and builds the services from the IoC kernel, all sharing one
' database context. The formatting helpers turn dates, numbers and text into SQL literals for
' Firebird statements. CadastrarAtualizarProdutos reads products with a query such as the one
' RetornarPesquisaVenda builds, finds which already exist in Firebird, and for each one makes sure
' its unit exists before running the product statement.
Imports System.Text
Imports Ninject
Imports TalneTix.Negocios
Imports TalneTix.BD
Imports TalneTix.DBO
Imports TalneTix.Negocios.Extensoes
Imports TalneTix.Negocios.Fcp
Imports TalneTix.Negocios.TratamentoErros
Imports TalneTix.Negocios.Servicos
Partial Public Class Mivorio_Tributario

#Region "Campos Privados"

    Private t_inicioArquivo As Date, t_fimArquivo As Date, t_diferencaArquivo As TimeSpan
    Private Codigo_Reducao As String = ""
    ''' <summary>
    ''' Defaults to 1 and is replaced in the constructor only when the company row has a non-empty
    ''' NR_TIPO_EMPRESA.
    ''' </summary>
    Private Nr_Tipo_Empresa As Long = 1
    Private GrupoPessoaPadraoCodigo As String = String.Empty

    Private ReadOnly _contexto As BancoContexto
    Private ReadOnly _integracaoContabilBancoDadosServico As TalneTix.Negocios.Arquivos.IntegracaoContabilBancoDadosServico
    Private ReadOnly _fcpServico As FcpServico
    Private ReadOnly _tratamentoMensagensServico As TrataMensagensErroServico
    Private ReadOnly _tratadorErroTributarioServico As Servicos.Interfaces.ITratadorErroTributarioServico
    Private IntegrarProdutoReferencia As Boolean = False
    Private AtualizarProdutoSaida As Boolean = False
    Private nrRetorno As Integer() = {301, 302}
    Private cdStatusNFeRetorno As Integer

#End Region
#Region "Construtores"
    ''' <summary>
    ''' Every step runs inside one Try, so an exception ends the constructor there and the read-only
    ''' services after that step stay Nothing; the error goes to Trata_Erros instead of the caller.
    ''' </summary>
    Public Sub New()
        Try
            '--------------------------------------------------------------------
            ' Cria Pasta para gerar log do Webservice de integração com Tributário
            '--------------------------------------------------------------------
            If System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\WsMivorio") = False Then _
                System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\WsMivorio")
            Windows.Forms.Application.DoEvents()

            ' A non-numeric value makes Long.Parse throw, which sends control to the Catch before
            ' any service is created.
            Dim NR_TIPO_EMPRESA As String = Busca_Campo_Tabela("Integração", "NR_TIPO_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & Codigo_Empresa, "")
            If String.IsNullOrEmpty(NR_TIPO_EMPRESA) = False Then
                Nr_Tipo_Empresa = Long.Parse(NR_TIPO_EMPRESA)
            End If

            ' The context obtained here is passed to the accounting integration and FCP services,
            ' so they work on the same context instance.
            _contexto = IoC.Kernel.Get(Of BancoContexto)()
            _integracaoContabilBancoDadosServico = New TalneTix.Negocios.Arquivos.IntegracaoContabilBancoDadosServico(_contexto)
            _tratadorErroTributarioServico = IoC.Kernel.Get(Of Servicos.Interfaces.ITratadorErroTributarioServico)()
            _tratamentoMensagensServico = New TrataMensagensErroServico(_tratadorErroTributarioServico)
            _fcpServico = New FcpServico(_contexto, Codigo_Filial, Codigo_Empresa)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "frm_Integracao_WS_Mivorio_Tributario")
        End Try
    End Sub
#End Region

#Region "Métodos Privados"

    ''' <summary>
    ''' FillSchema runs before Fill so the returned table carries the source column and key schema,
    ''' not only the rows.
    ''' </summary>
    Private Function ConsultarDadosFirebird(tabelaConsulta As String, sqlPesquisar As String) As DataTable
        Dim ds As New DataSet
        Dim adaptador = ConexaoBancoDadosFireBird.ObterAdapter(sqlPesquisar)
        adaptador.FillSchema(ds, SchemaType.Source, tabelaConsulta)
        adaptador.Fill(ds, tabelaConsulta)
        Return ds.Tables(tabelaConsulta)
    End Function

    ''' <summary>
    ''' DoEvents lets the label repaint and the form respond while a long integration loop runs on
    ''' the UI thread.
    ''' </summary>
    Private Sub AtualizarStatusProcessamento(mensagem As String)
        st_Status.Text = mensagem
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' CDate throws on input it cannot convert; a valid value comes back as a quoted 'yyyy-MM-dd'
    ''' literal through FormatarTexto.
    ''' </summary>
    Private Function FormatarData(valorEntrada As Object) As String
        Return FormatarTexto(Format(CDate(valorEntrada), "yyyy-MM-dd"))
    End Function

    ''' <summary>
    ''' The "0.0000" format gives four decimals with no group separators, and the comma swap makes
    ''' the result culture-independent: 12.5 under a comma-decimal culture formats as "12,5000" and
    ''' is returned as "12.5000".
    ''' </summary>
    Private Function FormatarValorIntegracao(valor As Decimal) As String
        Return Replace(Format(valor, "0.0000"), ",", ".")
    End Function

    ''' <summary>
    ''' CDbl parses the string with the current culture before the same four-decimal formatting as
    ''' FormatarValorIntegracao.
    ''' </summary>
    Private Function FormatarValorNumerico(valor As String) As String
        Return Replace(Format(CDbl(valor), "0.0000"), ",", ".")
    End Function

    ''' <summary>
    ''' Non-blank input is quoted with apostrophes doubled, so O'Brien becomes 'O''Brien'; blank
    ''' input falls back to the quoted default, or to the unquoted literal NULL when the default is
    ''' Nothing or empty, since VB treats an empty string as equal to Nothing.
    ''' </summary>
    Private Function FormatarTexto(valorEntrada As String, Optional valorPadrao As String = Nothing) As String
        Return IIf(Not String.IsNullOrWhiteSpace(valorEntrada), String.Format("'{0}'", Replace(valorEntrada, "'", "''")), IIf(valorPadrao = Nothing, "NULL", String.Format("'{0}'", Replace(valorPadrao, "'", "''"))))
    End Function

    ''' <summary>
    ''' Inserts a unit into the Firebird UNIDADEMEDIDA table only when no row has the same
    ''' abbreviation; errors are reported through Trata_Erros and not rethrown, so the caller
    ''' carries on.
    ''' </summary>
    Public Sub InserirUMTributário(abreviatura As String, unidade As String)
        Try
            Dim _sqlPesquisa = String.Format("SELECT * FROM UNIDADEMEDIDA WHERE SIGLAUNIDMED = '{0}'", Replace(abreviatura, "'", "''"))
            Using adaptador = ConexaoBancoDadosFireBird.ObterAdapter(_sqlPesquisa)
                Dim ds As New DataSet
                adaptador.FillSchema(ds, SchemaType.Source, "UNIDADEMEDIDA")
                adaptador.Fill(ds, "UNIDADEMEDIDA")
                Dim dt As DataTable = ds.Tables("UNIDADEMEDIDA")
                If dt.Rows.Count = 0 Then
                    Dim sqlinserir = "INSERT INTO UNIDADEMEDIDA (CODIGOUNIDMED, SIGLAUNIDMED, DESCRUNIDMED) VALUES (@CODIGOUNIDMED, @SIGLAUNIDMED, @DESCRUNIDMED)"
                    Dim cmd = ConexaoBancoDadosFireBird.CriarComando(sqlinserir)

                    ' The new unit code is requested only on the insert path, after the lookup
                    ' found no match.
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@CODIGOUNIDMED", GetUltimoCodigoUnidadeMedidaFireBird(), dt)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@SIGLAUNIDMED", abreviatura, dt)
                    ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@DESCRUNIDMED", unidade, dt)

                    ConexaoBancoDadosFireBird.ExecutarComando(cmd)
                End If
            End Using
        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, Chr(13) & Chr(10), System.Reflection.MethodBase.GetCurrentMethod.Name), String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the item query for one invoice entry, joining each item to its material, CME, company
    ''' entity, material group and unit; inner joins leave out items missing any of these rows. Each
    ''' ISNULL takes the material's PIS/COFINS setting and falls back to the CME's, and the ISS
    ''' columns are fixed at zero.
    ''' </summary>
    Private Function RetornarPesquisaVenda(codigoLancamento As Integer) As String
        Dim stSQL = New StringBuilder

        stSQL.AppendLine("SELECT dbo.TBL_NOTAS_FATURAMENTO_ITENS.CD_LANCAMENTO, dbo.TBL_NOTAS_FATURAMENTO_ITENS.CD_MATERIAL,   ")
        stSQL.AppendLine("       dbo.TBL_NOTAS_FATURAMENTO_ITENS.DS_MATERIAL, dbo.TBL_NOTAS_FATURAMENTO_ITENS.DS_UNIDADE,   ")
        stSQL.AppendLine("       dbo.TBL_NOTAS_FATURAMENTO_ITENS.DS_SITTRIBUTARIA, dbo.TBL_MATERIAIS.CD_IDENTIFICACAO, dbo.TBL_MATERIAIS.CD_NCM,   ")
        stSQL.AppendLine("       dbo.TBL_MATERIAIS.CD_SUBGRUPO, dbo.TBL_MATERIAIS.X_GERA_DACON, dbo.TBL_MATERIAIS.X_INCENTIVO_FISCAL,   ")
        stSQL.AppendLine("       dbo.TBL_CME.DS_SITTRIBUTARIA AS CD_SITTRIBUTARIA, dbo.TBL_ENTIDADES.NR_CPFCNPJ AS NR_CPFCNPJ_EMPRESA,   ")
        stSQL.AppendLine("       dbo.TBL_MATERIAIS.X_RETEM_PIS, dbo.TBL_MATERIAIS.CD_TIPO_ITEM, TBL_MATERIAIS_GRUPO.CD_GRUPO_MIVORIO_TRIBUTARIO AS CD_GRUPO_MIVORIO_TRIBUTARIO,   ")
        stSQL.AppendLine(" ISNULL(dbo.TBL_MATERIAIS.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA,TBL_CME.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA) as CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA,  ")
        stSQL.AppendLine(" ISNULL(dbo.TBL_MATERIAIS.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA,TBL_CME.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA) as CD_SITTRIBUTARIA_PIS_COFINS_SAIDA,    ")
        stSQL.AppendLine("       ISNULL(dbo.TBL_MATERIAIS.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS,TBL_CME.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS) as CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS,  ")
        stSQL.AppendLine(" ISNULL(dbo.TBL_MATERIAIS.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS,TBL_CME.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS) as CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS,   ")
        stSQL.AppendLine("       dbo.TBL_MATERIAIS.AL_PIS_DACON, dbo.TBL_MATERIAIS.AL_COFINS_DACON, dbo.TBL_MATERIAIS.CD_TIPO_APURACAO_DACON,   ")
        stSQL.AppendLine("       dbo.TBL_MATERIAIS.CD_MATERIAL_DACON, dbo.TBL_MATERIAIS.X_SERVICO, 0 AS VL_BASE_ISS, 0 AS AL_ISS, 0 AS VL_ISS,   ")
        stSQL.AppendLine("       dbo.TBL_NOTAS_FATURAMENTO_ITENS.CD_ITEM, dbo.TBL_MATERIAIS.AL_PIS_DACON_ENTRADA, dbo.TBL_MATERIAIS.AL_COFINS_DACON_ENTRADA,   ")
        stSQL.AppendLine("       dbo.TBL_MATERIAIS.CD_REFERENCIA, dbo.TBL_MATERIAIS_UNIDADE.DS_ABREVIATURA, dbo.TBL_MATERIAIS.CD_CODBARRA,   ")
        stSQL.AppendLine("       dbo.TBL_MATERIAIS.CD_CONTA_CONTABIL_SPED, dbo.TBL_MATERIAIS_UNIDADE.DS_UNIDADE AS UNIDADEMEDIDA,  ")
        stSQL.AppendLine("       TBL_MATERIAIS.CD_PLANO_CONTA_RECEITA_EFD,TBL_MATERIAIS.CD_PLANO_CONTA_DESPESA_EFD  ")
        stSQL.AppendLine("FROM dbo.TBL_NOTAS_FATURAMENTO   ")
        stSQL.AppendLine("INNER JOIN dbo.TBL_NOTAS_FATURAMENTO_ITENS ON dbo.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = dbo.TBL_NOTAS_FATURAMENTO_ITENS.CD_LANCAMENTO   ")
        stSQL.AppendLine("INNER JOIN dbo.TBL_MATERIAIS ON dbo.TBL_NOTAS_FATURAMENTO_ITENS.CD_MATERIAL = dbo.TBL_MATERIAIS.CD_MATERIAL   ")
        stSQL.AppendLine("INNER JOIN dbo.TBL_CME ON dbo.TBL_NOTAS_FATURAMENTO_ITENS.CD_CME = dbo.TBL_CME.CD_CME   ")
        stSQL.AppendLine("INNER JOIN dbo.TBL_EMPRESAS ON dbo.TBL_NOTAS_FATURAMENTO.CD_EMPRESA = dbo.TBL_EMPRESAS.CD_EMPRESA   ")
        stSQL.AppendLine("INNER JOIN dbo.TBL_ENTIDADES ON dbo.TBL_EMPRESAS.CD_ENTIDADE = dbo.TBL_ENTIDADES.CD_ENTIDADE   ")
        stSQL.AppendLine("INNER JOIN dbo.TBL_MATERIAIS_SUBGRUPO ON dbo.TBL_MATERIAIS.CD_SUBGRUPO = dbo.TBL_MATERIAIS_SUBGRUPO.CD_SUBGRUPO   ")
        stSQL.AppendLine("INNER JOIN TBL_MATERIAIS_GRUPO ON TBL_MATERIAIS_GRUPO.CD_GRUPO = TBL_MATERIAIS_SUBGRUPO.CD_GRUPO  ")
        stSQL.AppendLine("INNER JOIN dbo.TBL_MATERIAIS_UNIDADE ON dbo.TBL_MATERIAIS.CD_UNIDADE = dbo.TBL_MATERIAIS_UNIDADE.CD_UNIDADE ")
        ' codigoLancamento is an Integer, so it is inserted as a plain numeric literal.
        stSQL.AppendLine(String.Format("WHERE TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO =  {0}", codigoLancamento))
        Return stSQL.ToString()
    End Function

    ''' <summary>
    ''' usarReferencia chooses whether existing Firebird products are matched by reference or by
    ''' code; atualizarProduto is passed on to GravarProdutoBancoTributario along with the
    ''' new-or-existing flag.
    ''' </summary>
    Private Sub CadastrarAtualizarProdutos(sqlPesquisa As String, usarReferencia As Boolean, atualizarProduto As Boolean)
        Dim produtos = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Produto)(sqlPesquisa).ToList()

        ' With no products nothing is written, and no empty IN () list is built.
        If produtos.Count > 0 Then
            ' References are quoted with apostrophes doubled because they are text; the codes on
            ' the next line are joined unquoted.
            Dim codigosReferencia = produtos.Select(Function(x) String.Format("'{0}'", Replace(x.CD_REFERENCIA, "'", "''"))).ToList()
            Dim referenciaQuery = String.Join(",", codigosReferencia.ToArray())

            Dim codigosProdutos = String.Join(",", produtos.Select(Function(x) x.CD_MATERIAL).ToList().ToArray())

            ' The lookup is limited to the tax-system company; for codes 10 and 20 without
            ' reference matching the filter reads CODIGOPRODUTO IN (10,20).
            Dim sqlConsultaProdutos = String.Format("SELECT CODIGOPRODUTO, REFERENPRODUTO FROM PRODUTO WHERE CODIGOEMPRESA = {0} AND {1}",
                                                    Codigo_Empresa_Mivorio_Tributario,
                                                    If(Not usarReferencia, String.Format("CODIGOPRODUTO IN ({0})", codigosProdutos), String.Format("REFERENPRODUTO IN({0})", referenciaQuery)))
            Dim produtosTrib = CType(RepositorioFirebird.BuscarTodosPorQuery(Of ProdutoTributario)(sqlConsultaProdutos), List(Of ProdutoTributario))


            Dim sql = ""

            For Each p In produtos
                ' A product the tax system already holds, by its reference (when integrated by
                ' reference) or by its code, is not new.
                Dim adicionarNovoRegistro = produtosTrib.Find(Function(x) (usarReferencia AndAlso x.REFERENPRODUTO = p.CD_REFERENCIA) OrElse x.CODIGOPRODUTO = p.CD_MATERIAL) Is Nothing

                ' Each product gets its own statement, chosen as insert or update by the flag
                ' computed above.
                sql = GravarProdutoBancoTributario(adicionarNovoRegistro, atualizarProduto, usarReferencia, p)
                ' The unit is ensured before the product statement runs, so the product can
                ' reference it.
                InserirUMTributário(p.DS_ABREVIATURA, p.UNIDADEMEDIDA)
                Try
                    ' A failure is rethrown with only its message, ending the loop; statements
                    ' already executed for earlier products stay in the database.
                    RepositorioFirebird.ExecutarComando(sql)
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            Next
        End If
    End Sub
#End Region

End Class

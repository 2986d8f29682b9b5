' Builds this user's inventory snapshot and then writes one LCTOINVCST row per stocked product
' through Variaveis.ConexaoBancoDadosFireBird. The constructor does all of the preparation. It
' clears and refills the current user's rows in DBO.TMP_INVENTARIO, then loads products with
' positive stock and positive cost from SEL_EXPORTA_SPED_FISCAL_H010, filtered by the same user,
' filial and empresa codes. IntegrarH020 must run after construction. It loads two lookup sets for
' the same products, the latest CST log and the resolved nature code, and uses the configured
' presentation mode to decide which products qualify. For each qualifying product it inserts or
' updates the target row. Progress is reported through controls on
' frm_Integracao_Mivorio_Tributario and Variaveis.st_Status.
Imports ADODB
Imports Mivorio.Empresarial.Dominio.Entidades.IntegracaoTributario
Imports Mivorio.Empresarial.Repositorio

''' <summary>
''' The constructor reads and writes the database, so creating an instance is already a database
''' operation. Any failure in it propagates to whoever builds the object.
''' </summary>
Public Class H020

    ''' <summary>
    ''' Supplies CodigoMovimentoApresentacaoInventario, which picks the qualifying rule and
    ''' MOTIVOINVENTARIO, and X_Webservice_Saida_Produto_Referencia, which picks how CODIGOPRODUTO
    ''' is sent.
    ''' </summary>
    Private ConfiguracaoCTB As Contabilidade.ConfiguracaoExportacaoCtb
    Private CodigoEmpresa As Integer
    Private CodigoFilial As Integer
    Private DataInicio As Date
    ''' <summary>
    ''' Cut-off for every kardex lookup in PopularTabelaTemporaria, written as yyyy-MM-dd and
    ''' converted with style 102.
    ''' </summary>
    Private DataFinal As Date
    ''' <summary>
    ''' Filled once in the constructor. IntegrarH020 iterates it and sizes the progress bar from its
    ''' Count.
    ''' </summary>
    Private MateriaisInventarios As List(Of InventarioH020)
    
    Public Sub New(configuracaoCTB As Contabilidade.ConfiguracaoExportacaoCtb, codigoEmpresa As Integer, codigoFilial As Integer, dataInicio As Date, dataFinal As Date)
        Me.ConfiguracaoCTB = configuracaoCTB
        Me.ConfiguracaoCTB = configuracaoCTB
        Me.CodigoEmpresa = codigoEmpresa
        Me.CodigoFilial = codigoFilial
        Me.DataInicio = dataInicio
        Me.DataFinal = dataFinal

        ' The user's temporary rows are rebuilt before the product query, because that query
        ' filters by the same Variaveis.Codigo_Usuario and expects this run's data.
        Me.PopularTabelaTemporaria()
        Dim repositorio As New RepositorioBase
        Try
            Me.MateriaisInventarios = _
                repositorio.BuscarTodosPorQuery(Of InventarioH020)(ObterSqlProdutosBlocoH020())
        Finally
            ' Disposing in Finally releases the repository even when the query throws. The
            ' exception still reaches the caller of New.
            repositorio.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the list was never loaded. Otherwise it returns each material code
    ''' once. The product query groups by many columns, so a material can come back in several rows;
    ''' for example, two rows for material 10 give a single 10 here.
    ''' </summary>
    Public Function ObterCodigoMateriais() As List(Of Int32)
        Return If(Me.MateriaisInventarios Is Nothing, Nothing, _
                    (From x In Me.MateriaisInventarios Select x.CodigoMaterial Distinct).ToList)
    End Function

    ''' <summary>
    ''' Returns the error messages collected during the run, so an empty list means every product
    ''' was written or skipped without error. A failure on one product is recorded and the loop
    ''' moves on. A failure outside the loop ends the run, and the messages gathered so far are
    ''' returned.
    ''' </summary>
    Public Function IntegrarH020() As List(Of String)
        Dim Cd_CST_Natureza As LogCstNatureza = New LogCstNatureza

        Dim repositorio As New RepositorioBase
        Dim codigoNaturezaMaterial As Integer = 0
        Dim listaNaturezaMaterial As New List(Of NaturezaMaterial)
        Dim listaLogCstNatureza As List(Of LogCstNatureza) = New List(Of LogCstNatureza)
        Dim dicNaturezaMaterial As New Dictionary(Of Integer, Integer)

        ' The rate is a percentage applied to each product's cost when building VALORIMPOSTO. A
        ' value of 18 means cost × 0.18.
        Dim nrValorAliquota As Double = Funcoes.BuscarAliquotaEstadoFilial(Variaveis.Codigo_Filial)

        listaLogCstNatureza = RetornarListaCstNatureza()
        listaNaturezaMaterial = RetornarListaNaturezaMaterial()
        ' Dictionary.Add throws if the nature query returns the same material twice. This line
        ' runs before the Try, so that exception reaches the caller instead of being added to the
        ' returned list.
        listaNaturezaMaterial.ForEach(Sub(x) dicNaturezaMaterial.Add(x.CodigoMaterial, x.CodigoNaturezaMaterial))

        Dim retornoIntegracao As New List(Of String)

        Dim registro = 1
        frm_Integracao_Mivorio_Tributario.ProgressBar.Visible = True
        frm_Integracao_Mivorio_Tributario.ProgressBar.Value = 0
        ' Dereferences MateriaisInventarios, so construction must have loaded the list.
        frm_Integracao_Mivorio_Tributario.ProgressBar.Maximum = Me.MateriaisInventarios.Count

        Application.DoEvents()
        Try
            Dim strSQL As String = ""
            Variaveis.st_Status.Text = "Aguarde... Gerando Inventário."
            Application.DoEvents()

            ' The initial date text is split on "/" and used as day/month/year parts. Text with
            ' fewer than three parts throws IndexOutOfRange, which the outer Catch records as a
            ' single message.
            Dim vdata As String = frm_Integracao_Mivorio_Tributario.txt_DtInicial.Text
            Dim vmesano() As String
            vmesano = vdata.Split("/")
            Dim vdata2 As String = String.Empty

            ' Both forms point to the first day of the typed month. For parts d, m, y, SQL Server
            ' gets "m/01/y" and any other database gets "01/m/y", matching the month/day order
            ' each side expects.
            If Variaveis.ConexaoBancoDadosFireBird.ObterTipoBanco() = Global.Mivorio.Empresarial.DBO.Enumeradoes.TipoBanco.SqlServer Then
                vdata2 = vmesano(1) & "/01/" & vmesano(2)
            Else
                vdata2 = "01/" & vmesano(1) & "/" & vmesano(2)
            End If

            For Each Item In MateriaisInventarios
                frm_Integracao_Mivorio_Tributario.Text = "Gerando Produtos: - " & Format(registro / Me.MateriaisInventarios.Count * 100, "Standard") & "% Concluído"
                frm_Integracao_Mivorio_Tributario.txt_Processados.Text = "Registro: " & registro & " de " & Me.MateriaisInventarios.Count & " Produto: " & Item.CodigoMaterial
                Application.DoEvents()

                Try
                    ' A material missing from the nature dictionary throws KeyNotFoundException.
                    ' The inner Catch records it, and the product gets no row.
                    codigoNaturezaMaterial = dicNaturezaMaterial.Item(Item.CodigoMaterial)
                    ' Find returns Nothing when the material has no CST log row. The later
                    ' null-conditional accesses rely on that.
                    Cd_CST_Natureza = listaLogCstNatureza.Find(Function(x) x.CodigoMaterial = Item.CodigoMaterial)

                    Dim desc_natureza As String
                    ' The TBL_CME lookup runs once per product and only when a nature code exists;
                    ' otherwise the value 0 is used. It matters only when no CST log row exists
                    ' (see the @CST parameter below).
                    desc_natureza = If(codigoNaturezaMaterial > 0, _
                                       Funcoes.retornarValorConsulta(Of String)(String.Format("SELECT TBL_CME.DS_SITTRIBUTARIA FROM TBL_CME WHERE CD_CME = {0}", codigoNaturezaMaterial), Nothing, False), 0)

                    ' Taken together, the two conditions process a product in two cases: the mode
                    ' is 2 or 4 and the nature code is positive, or the mode is 1 or 3 and the log
                    ' CST is not empty. Any other mode skips every product. Example: mode 3,
                    ' nature code 0 and a log CST present give a processed product.
                    If Not (ConfiguracaoCTB.CodigoMovimentoApresentacaoInventario = 4 Or ConfiguracaoCTB.CodigoMovimentoApresentacaoInventario = 2) OrElse codigoNaturezaMaterial <= 0 Then
                        If Not (ConfiguracaoCTB.CodigoMovimentoApresentacaoInventario = 1 Or ConfiguracaoCTB.CodigoMovimentoApresentacaoInventario = 3) OrElse String.IsNullOrEmpty(Cd_CST_Natureza?.CstNatureza) Then
                            ' Skipped products still advance the bar and the counter, so the bar
                            ' ends at Maximum and the percentage reaches 100.
                            frm_Integracao_Mivorio_Tributario.ProgressBar.Value += 1
                            registro += 1
                            Application.DoEvents()
                            Continue For
                        End If
                    End If


                    ' Looks for an existing row with the same empresa, estab, product and date to
                    ' choose between INSERT and UPDATE. The date uses dots in place of slashes, so
                    ' "m/01/y" becomes "m.01.y". This lookup uses Item.CodigoMaterial even when
                    ' the written product code comes from the reference.
                    strSQL = "SELECT * FROM LCTOINVCST WHERE " & _
                            "CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND " & _
                            "CODIGOESTAB = " & Item.CodigoFilialMivorio & " AND " & _
                            "CODIGOPRODUTO = " & Item.CodigoMaterial & " AND " & _
                            "DATAINVENT = '" & Replace(Replace(vdata2, "/", "."), "'", "''") & "'"

                    Dim da As Common.DbDataAdapter
                    da = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(strSQL)
                    Dim ds As New DataSet
                    ' FillSchema loads the column definitions before Fill. This way dt describes
                    ' LCTOINVCST even when no row matches, and dt is passed to every
                    ' AdicionarParametro call.
                    da.FillSchema(ds, SchemaType.Source, "LCTOINVCST")
                    da.Fill(ds, "LCTOINVCST")

                    Dim dt As DataTable = ds.Tables("LCTOINVCST")

                    ' No matching row means the product has no entry for this date yet, so it is
                    ' inserted. Otherwise the existing row is rewritten.
                    If (dt.Rows.Count <= 0) Then
                        strSQL = "INSERT INTO LCTOINVCST " & _
                                     "( CODIGOEMPRESA, " & _
                                     "CODIGOESTAB,  " & _
                                     "CODIGOPRODUTO,  " & _
                                     "DATAINVENT,  " & _
                                     "SEQ,  " & _
                                     "CST,  " & _
                                     "BASECALCULO,  " & _
                                     "VALORIMPOSTO,  " & _
                                     " MOTIVOINVENTARIO" & _
                                     ")" & _
                                     "VALUES " & _
                                     "             (" & _
                                     "@CODIGOEMPRESA, " & _
                                     " @CODIGOESTAB, " & _
                                     "@CODIGOPRODUTO, " & _
                                     "@DATAINVENT, " & _
                                     "@SEQ, " & _
                                     "@CST, " & _
                                     "@BASECALCULO, " & _
                                     "@VALORIMPOSTO, " & _
                                     "@MOTIVOINVENTARIO" & _
                                     ")"
                    Else

                        ' The SET list also rewrites the key columns, with the same parameter
                        ' values the WHERE clause matches on. Only SEQ, CST, BASECALCULO,
                        ' VALORIMPOSTO and MOTIVOINVENTARIO actually change.
                        strSQL = "UPDATE LCTOINVCST SET " & _
                                    "CODIGOEMPRESA = @CODIGOEMPRESA, " & _
                                    "CODIGOESTAB = @CODIGOESTAB, " & _
                                    "CODIGOPRODUTO = @CODIGOPRODUTO, " & _
                                    "DATAINVENT = @DATAINVENT, " & _
                                    "SEQ = @SEQ, " & _
                                    "CST = @CST, " & _
                                    "BASECALCULO = @BASECALCULO, " & _
                                    "VALORIMPOSTO = @VALORIMPOSTO, " & _
                                    "MOTIVOINVENTARIO = @MOTIVOINVENTARIO " & _
                                "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " & _
                                  "CODIGOESTAB = @CODIGOESTAB AND " & _
                                  "CODIGOPRODUTO = @CODIGOPRODUTO AND " & _
                                  "DATAINVENT = @DATAINVENT"

                    End If

                    Dim cmd As Common.DbCommand
                    cmd = Variaveis.ConexaoBancoDadosFireBird.CriarComando(strSQL)

                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, dt)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@CODIGOESTAB", Item.CodigoFilialMivorio, dt)

                    ' With the setting off, the internal material code is sent. With it on, the
                    ' code comes from Funcoes_Firebird.Get_Codigo_Produto_Firebird, looked up by
                    ' the material's CD_REFERENCIA.
                    If Not ConfiguracaoCTB.X_Webservice_Saida_Produto_Referencia Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@CODIGOPRODUTO", Item.CodigoMaterial, dt)
                    Else

                        Dim dt_Produto_FireBird As String = Funcoes_Firebird.Get_Codigo_Produto_Firebird(Item.CodigoReferencia)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@CODIGOPRODUTO", dt_Produto_FireBird, dt)

                    End If


                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@DATAINVENT", vdata2, dt)

                    ' Sent as text with five decimals. A comma produced by a comma-decimal culture
                    ' is turned into a dot, so 12,5 becomes "12.50000".
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd,
                                                                           "@BASECALCULO",
                                                                           Replace(Format(Item.ValorCustoMedioPosicao, "0.00000"), ",", "."),
                                                                           dt)

                    ' The tax is the cost times the rate divided by 100, formatted to two decimals
                    ' with a dot. Example: cost 100 and rate 18 give "18.00".
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd,
                                                                           "@VALORIMPOSTO",
                                                                           Replace(Format(Convert.ToDouble(Item.ValorCustoMedioPosicao) * (nrValorAliquota / 100), "0.00"), ",", "."),
                                                                           dt)

                    ' SEQ is always 1, so each empresa, estab, product and date has a single
                    ' sequence entry.
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@SEQ", 1, dt)

                    ' A CST log row wins whenever one exists, even in modes 2 and 4. The TBL_CME
                    ' description, or 0, is used only when the material has no log row.
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd,
                                                                           "@CST",
                                                                           If(Cd_CST_Natureza Is Nothing, desc_natureza, Cd_CST_Natureza?.CstNatureza),
                                                                           dt)


                    ' The stored reason is the configured mode plus one; for example, mode 3 is
                    ' written as 4.
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@MOTIVOINVENTARIO", ConfiguracaoCTB.CodigoMovimentoApresentacaoInventario + 1, dt)

                    Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmd)

                Catch ex As Exception
                    ' Only the exception message is kept, without the material code. The loop then
                    ' continues with the next product.
                    retornoIntegracao.Add(ex.Message)
                End Try

                ' Advanced once per processed or failed product, matching the increment on the
                ' skip path.
                frm_Integracao_Mivorio_Tributario.ProgressBar.Value += 1
                registro += 1
                Application.DoEvents()

            Next
            Application.DoEvents()
            Variaveis.st_Status.Text = "Pronto."
            Application.DoEvents()

            If retornoIntegracao.Count > 0 Then
                ' The header goes first only when at least one message exists, so callers can
                ' treat an empty list as success.
                retornoIntegracao.Insert(0, "Erros produtos inventário H020:")
            End If
            Return retornoIntegracao
        Catch ex As Exception
            retornoIntegracao.Add(ex.Message)
            Return retornoIntegracao
        Finally
            repositorio.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Runs RetornarSqlCstNatureza on its own repository. The repository is disposed even if the
    ''' query throws.
    ''' </summary>
    Private Function RetornarListaCstNatureza() As List(Of LogCstNatureza)
        Dim repositorio As New RepositorioBase
        Try
            Return repositorio.BuscarTodosPorQuery(Of LogCstNatureza)(RetornarSqlCstNatureza())
        Finally
            repositorio.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Same pattern, for the nature-code query. Its results feed the material-to-nature dictionary
    ''' in IntegrarH020.
    ''' </summary>
    Private Function RetornarListaNaturezaMaterial() As List(Of NaturezaMaterial)
        Dim repositorio As New RepositorioBase
        Try
            Return repositorio.BuscarTodosPorQuery(Of NaturezaMaterial)(RetornarSqlNaturezaMaterial)
        Finally
            repositorio.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Chooses which kardex cost column PopularTabelaTemporaria reads. Values 1, 2 and 3 select
    ''' specific columns; 0, negatives or any other value fall back to VL_CUSTO_MEDIO.
    ''' </summary>
    Private Function ObterNomeCampoCusto(nrPadraoValorUnitarioInventario As Int32) As String
        Select Case nrPadraoValorUnitarioInventario
            Case 1
                Return "VL_UNITARIO"

            Case 2
                Return "VL_CUSTO_FINAL_MATERIAL"

            Case 3
                Return "VL_CUSTO_FINAL_MEDIO"

            Case Else
                Return "VL_CUSTO_MEDIO"
        End Select
    End Function

    ''' <summary>
    ''' Rebuilds the current user's rows in DBO.TMP_INVENTARIO for CodigoEmpresa and CodigoFilial.
    ''' There are two variants, picked by a system flag: one takes cost from the filial's own
    ''' kardex, the other prefers the cost recorded for the headquarters filial.
    ''' </summary>
    Public Sub PopularTabelaTemporaria()
        Dim repositorio As New RepositorioBase
        Try
            ' Read as a late-bound Object, so the aliased columns are reached by name further
            ' down.
            Dim configuracoes As Object = repositorio.BuscarPorQuery(String.Format("SELECT DS_SUBGRUPO_NAO_MOSTRAR_INVENTARIO AS dsSubgrupoNaoMostrarInventario, NR_PADRAO_VALOR_UNITARIO_INVENTARIO AS nrPadraoValorUnitarioInventario FROM DBO.SEL_EXPORTA_SPED_FISCAL_ABERTURA_ARQUIVO_DIGITAL WHERE CD_FILIAL = {0} And CD_EMPRESA = {1}", _
                                                                                   Me.CodigoFilial, _
                                                                                   Me.CodigoEmpresa))
            Dim emitGeraInventarioMatriz As Boolean = repositorio.
                BuscarPorQuery(Of Boolean)("SELECT X_UTILIZA_CUSTO_MEDIO_MATRIZ_INVENTARIO AS xUtilizaCustoMedioMatrizInventario FROM TBL_CONFIGURACOES_PADRAO_SISTEMA")

            ' Finds the filial of this empresa whose NR_CPFCNPJ contains "/0001". That code is
            ' used only in the headquarters-cost branch.
            Dim cdFilialMatriz As String = Funcoes.Busca_Campo_Tabela("", _
                                                                      "CD_FILIAL", _
                                                                      "dbo.SEL_EMPRESAS_FILIAIS", _
                                                                      "NR_CPFCNPJ LIKE '%/0001%' AND CD_EMPRESA = " & Me.CodigoEmpresa, _
                                                                      "")
            ' The literal NULL keeps the generated SQL valid. Under default ANSI null handling,
            ' "CD_FILIAL = NULL" matches no row, so the headquarters lookup yields 0 and the CASE
            ' falls back to the filial's own cost.
            If Trim(cdFilialMatriz) = "" Then cdFilialMatriz = "NULL"

            Dim nomeCampoCusto As String = Me.ObterNomeCampoCusto(configuracoes.nrPadraoValorUnitarioInventario)
            ' Applies only when the unit-value setting is 1. It ends in AND so it can prefix the
            ' first condition, producing "WHERE  (CD_ORIGEM = 1) AND (CD_EMPRESA = ...".
            Dim filtroOrigem As String = If(configuracoes.nrPadraoValorUnitarioInventario = 1, " (CD_ORIGEM = 1) AND ", String.Empty)

            With New System.Text.StringBuilder(2035)
                ' A list stored as "3;7" becomes "3,7" here, so the later Split on ";" finds no
                ' separator and the NOT IN clause receives "3,7" as is.
                configuracoes.dsSubgrupoNaoMostrarInventario = Replace(configuracoes.dsSubgrupoNaoMostrarInventario, ";", ",")

                ' Deleting by user first lets a rerun replace this user's rows without duplicating
                ' them, while other users' rows stay untouched. The delete runs through the
                ' repository, and the insert runs later through Variaveis.CnBanco.
                repositorio.ExecutarComando(String.Format("DELETE FROM DBO.TMP_INVENTARIO WHERE CD_USUARIO = {0}", _
                                                          Variaveis.Codigo_Usuario))

                If Not emitGeraInventarioMatriz Then
                    ' Own-filial variant. Stock position is the latest kardex balance up to
                    ' DataFinal, and cost is the latest value of the chosen cost column from
                    ' SEL_MATERIAIS_KARDEX_CUSTO for the same filial.
                    .AppendLine("INSERT INTO DBO.TMP_INVENTARIO (CD_USUARIO, CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, NR_ESTOQUE_ATUAL, VL_CUSTO_MEDIO, NR_ESTOQUE_POSICAO, VL_CUSTO_MEDIO_POSICAO)")
                    .AppendLine(String.Format("SELECT {0},", Variaveis.Codigo_Usuario))
                    .AppendLine("    CD_EMPRESA,")
                    .AppendLine("    CD_MATERIAL,")
                    .AppendLine("    CD_FILIAL,")
                    .AppendLine("    CD_MARCA,")
                    .AppendLine("    DS_MARCA,")
                    .AppendLine("    DS_MATERIAL,")
                    .AppendLine("    DS_UNIDADE,")
                    .AppendLine("    DS_EMPRESA,")
                    .AppendLine("    CD_GRUPO,")
                    .AppendLine("    DS_GRUPO,")
                    .AppendLine("    CD_SUBGRUPO,")
                    .AppendLine("    DS_SUBGRUPO,")
                    .AppendLine("    NR_CNPJ_EMPRESA,")
                    .AppendLine("    NR_IE_EMPRESA,")
                    .AppendLine("    DS_FILIAL,")
                    .AppendLine("    NR_CNPJ_FILIAL,")
                    .AppendLine("    NR_IE_FILIAL,")
                    .AppendLine("    NR_ESTOQUE_DISPONIVEL,")
                    .AppendLine("    VL_CUSTO_MEDIO,")
                    ' "Latest" means the entry with the highest CD_CONTADOR among those with a
                    ' positive counter and a date not after DataFinal. When none exists, ISNULL
                    ' turns the missing balance into 0.
                    .AppendLine("    ISNULL((SELECT TOP 1 NR_SALDO ")
                    .AppendLine("            FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE")
                    .AppendLine("            WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) ")
                    .AppendLine("                AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) ")
                    .AppendLine("                AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) ")
                    .AppendLine(String.Format("                AND (DT_LANCAMENTO <= CONVERT(DATETIME, '{0}', 102))", Format(Me.DataFinal, "yyyy-MM-dd")))
                    .AppendLine("                AND (CD_CONTADOR > 0) ")
                    .AppendLine("            ORDER BY CD_CONTADOR DESC),0),")

                    ' Same latest-entry rule as the balance, applied to the cost column picked by
                    ' ObterNomeCampoCusto. The optional origin filter comes right after WHERE.
                    .AppendLine(String.Format("    ISNULL((SELECT TOP 1 {0} ", nomeCampoCusto))
                    .AppendLine("            FROM DBO.SEL_MATERIAIS_KARDEX_CUSTO")
                    .AppendLine(String.Format("            WHERE {0}", filtroOrigem))
                    .AppendLine("                (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) ")
                    .AppendLine("                AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) ")
                    .AppendLine("                AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) ")
                    .AppendLine(String.Format("                AND (DT_LANCAMENTO <= CONVERT(DATETIME, '{0}', 102))", Format(Me.DataFinal, "yyyy-MM-dd")))
                    .AppendLine("                AND (CD_CONTADOR > 0) ")
                    .AppendLine("            ORDER BY CD_CONTADOR DESC),0)")
                    .AppendLine("FROM DBO.SEL_MATERIAIS_ESTOQUE_SPEDFISCAL ")
                    .AppendLine(String.Format("WHERE CD_FILIAL = {0} ", Me.CodigoFilial))
                    .AppendLine(String.Format("    AND CD_EMPRESA = {0}", Me.CodigoEmpresa))

                    ' In this variant the CD_MATERIAL > 0 condition is added only together with
                    ' the subgroup exclusion. Without excluded subgroups, every material of the
                    ' filial is inserted.
                    If Not String.IsNullOrEmpty(configuracoes.dsSubgrupoNaoMostrarInventario) Then
                        .AppendLine(String.Format("       AND CD_MATERIAL > 0 AND CD_SUBGRUPO NOT IN ({0})",
                                                   String.Join(",", configuracoes.dsSubgrupoNaoMostrarInventario.ToString.Split(";"))))
                    End If

                    ' Builds and runs the whole INSERT ... SELECT in one statement, so the
                    ' temporary rows are produced in a single round trip.
                    Variaveis.CnBanco.Execute(.ToString)
                Else
                    ' Headquarters-cost variant. It also copies CD_ENTIDADE_PROPRIEDADE and always
                    ' restricts to CD_MATERIAL > 0.
                    .AppendLine("INSERT INTO DBO.TMP_INVENTARIO (CD_USUARIO, CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, CD_ENTIDADE_PROPRIEDADE, NR_ESTOQUE_ATUAL,       VL_CUSTO_MEDIO, NR_ESTOQUE_POSICAO, VL_CUSTO_MEDIO_POSICAO)")
                    .AppendLine(String.Format("SELECT {0},", Variaveis.Codigo_Usuario))
                    .AppendLine("    CD_EMPRESA,")
                    .AppendLine("    CD_MATERIAL,")
                    .AppendLine("    CD_FILIAL,")
                    .AppendLine("    CD_MARCA,")
                    .AppendLine("    DS_MARCA,")
                    .AppendLine("    DS_MATERIAL,")
                    .AppendLine("    DS_UNIDADE,")
                    .AppendLine("    DS_EMPRESA,")
                    .AppendLine("    CD_GRUPO,")
                    .AppendLine("    DS_GRUPO,")
                    .AppendLine("    CD_SUBGRUPO,")
                    .AppendLine("    DS_SUBGRUPO,")
                    .AppendLine("    NR_CNPJ_EMPRESA,")
                    .AppendLine("    NR_IE_EMPRESA,")
                    .AppendLine("    DS_FILIAL,")
                    .AppendLine("    NR_CNPJ_FILIAL,")
                    .AppendLine("    NR_IE_FILIAL,")
                    .AppendLine("    CD_ENTIDADE_PROPRIEDADE,")
                    .AppendLine("    NR_ESTOQUE_DISPONIVEL,")
                    .AppendLine("    VL_CUSTO_MEDIO,")
                    .AppendLine("    ISNULL((SELECT TOP 1 NR_SALDO ")
                    .AppendLine("            FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE")
                    .AppendLine("            WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) ")
                    .AppendLine("                AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) ")
                    .AppendLine("                AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) ")
                    .AppendLine(String.Format("                AND (DT_LANCAMENTO <= CONVERT(DATETIME, '{0}', 102))", Format(Me.DataFinal, "yyyy-MM-dd")))
                    .AppendLine("                AND (CD_CONTADOR > 0)")
                    .AppendLine("            ORDER BY CD_CONTADOR DESC),0),")

                    ' Takes the headquarters filial's latest cost when that cost is not 0, and
                    ' otherwise falls back to the filial's own latest cost. For example, a
                    ' headquarters cost of 0 or no entry uses the local cost, while 5.2 is taken
                    ' as is. This variant reads TBL_MATERIAIS_KARDEX_CUSTO directly.
                    .AppendLine(String.Format("    CASE WHEN ISNULL((SELECT TOP 1 {0} ", nomeCampoCusto))
                    .AppendLine("                      FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO ")
                    .AppendLine(String.Format("                      WHERE {0} ", filtroOrigem))
                    .AppendLine("                        (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) ")
                    .AppendLine(String.Format("                        AND (CD_FILIAL = {0}) ", cdFilialMatriz))
                    .AppendLine("                        AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) ")
                    .AppendLine(String.Format("                        AND (DT_LANCAMENTO <= CONVERT(DATETIME, '{0}', 102))", Format(Me.DataFinal, "yyyy-MM-dd")))
                    .AppendLine("                        AND (CD_CONTADOR > 0) ")
                    .AppendLine("                      ORDER BY CD_CONTADOR DESC),0) = 0  ")
                    .AppendLine("    THEN ")
                    .AppendLine(String.Format("        ISNULL((SELECT TOP 1 {0} FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO", nomeCampoCusto))
                    .AppendLine(String.Format("                WHERE {0} ", filtroOrigem))
                    .AppendLine("                    (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) ")
                    .AppendLine("                    AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) ")
                    .AppendLine("                    AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) ")
                    .AppendLine(String.Format("                    AND (DT_LANCAMENTO <= CONVERT(DATETIME, '{0}', 102))", Format(Me.DataFinal, "yyyy-MM-dd")))
                    .AppendLine("                    AND (CD_CONTADOR > 0) ")
                    .AppendLine("                ORDER BY CD_CONTADOR DESC),0)")
                    .AppendLine("    ELSE ")
                    .AppendLine(String.Format("        ISNULL((SELECT TOP 1 {0} ", nomeCampoCusto))
                    .AppendLine("                FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO")
                    .AppendLine(String.Format("                WHERE {0}", filtroOrigem))
                    .AppendLine("                    (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) ")
                    .AppendLine(String.Format("                    AND (CD_FILIAL = {0}) ", cdFilialMatriz))
                    .AppendLine("                    AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) ")
                    .AppendLine(String.Format("                    AND (DT_LANCAMENTO <= CONVERT(DATETIME, '{0}', 102))", Format(Me.DataFinal, "yyyy-MM-dd")))
                    .AppendLine("                    AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0) ")
                    .AppendLine("    END")
                    .AppendLine("FROM DBO.SEL_MATERIAIS_ESTOQUE_SPEDFISCAL ")
                    .AppendLine(String.Format("WHERE CD_FILIAL = {0}", Me.CodigoFilial))
                    .AppendLine(String.Format("    AND CD_EMPRESA = {0}", Me.CodigoEmpresa))
                    .AppendLine("    AND CD_MATERIAL > 0 ")

                    ' Adds the same subgroup exclusion as the other variant. Here it repeats
                    ' CD_MATERIAL > 0, which is harmless because that condition is already
                    ' present.
                    If Not String.IsNullOrEmpty(configuracoes.dsSubgrupoNaoMostrarInventario) Then
                        .AppendLine(String.Format("       AND CD_MATERIAL > 0 AND CD_SUBGRUPO NOT IN ({0})",
                                                  String.Join(",", configuracoes.dsSubgrupoNaoMostrarInventario.ToString.Split(";"))))
                    End If

                    Variaveis.CnBanco.Execute(.ToString)
                End If
            End With

        Finally
            repositorio.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Query behind MateriaisInventarios. Each alias matches an InventarioH020 property. Only rows
    ''' of this user, filial and empresa with positive stock position and positive cost are kept.
    ''' Correlated subqueries add the mapped filial and empresa codes and the material's reference
    ''' code. Grouping by many columns lets one material appear in more than one row when those
    ''' columns differ.
    ''' </summary>
    Private Function ObterSqlProdutosBlocoH020() As String

        Dim sql As New System.Text.StringBuilder

        sql.AppendLine("SELECT CD_FILIAL AS CodigoFilial")
        sql.AppendLine("	, CD_EMPRESA AS CodigoEmpresa")
        sql.AppendLine("	, (SELECT CD_FILIAL_MIVORIO FROM TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = SEL_EXPORTA_SPED_FISCAL_H010.CD_FILIAL) AS CodigoFilialMivorio")
        sql.AppendLine("	, (SELECT CD_EMPRESA_MIVORIO  FROM TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = SEL_EXPORTA_SPED_FISCAL_H010.CD_FILIAL) AS CodigoEmpresaMivorio")
        sql.AppendLine("	, CD_MATERIAL AS CodigoMaterial")
        sql.AppendLine("	, (SELECT CD_REFERENCIA FROM TBL_MATERIAIS WHERE CD_MATERIAL = SEL_EXPORTA_SPED_FISCAL_H010.CD_MATERIAL) AS CodigoReferencia")
        sql.AppendLine("	, NR_ESTOQUE_POSICAO AS NrEstoquePosicao")
        sql.AppendLine("	, VL_CUSTO_MEDIO_POSICAO AS ValorCustoMedioPosicao")
        sql.AppendLine("FROM DBO.SEL_EXPORTA_SPED_FISCAL_H010 ")
        sql.AppendLine(String.Format("WHERE (CD_USUARIO = {0}) ", Variaveis.Codigo_Usuario))
        sql.AppendLine(String.Format("    AND (CD_FILIAL = {0}) ", Me.CodigoFilial))
        sql.AppendLine(String.Format("    AND (CD_EMPRESA = {0}) ", Me.CodigoEmpresa))
        sql.AppendLine("    AND (NR_ESTOQUE_POSICAO > 0) ")
        sql.AppendLine("    AND (VL_CUSTO_MEDIO_POSICAO > 0) ")
        sql.AppendLine("GROUP BY CD_FILIAL,")
        sql.AppendLine("    CD_EMPRESA,")
        sql.AppendLine("    CD_MATERIAL,")
        sql.AppendLine("    CD_IDENTIFICACAO,")
        sql.AppendLine("    CD_USUARIO,")
        sql.AppendLine("    DS_MATERIAL,")
        sql.AppendLine("    DS_UNIDADE_ABREVIATURA,")
        sql.AppendLine("    NR_ESTOQUE_ATUAL,")
        sql.AppendLine("    VL_CUSTO_MEDIO_POSICAO,")
        sql.AppendLine("    NR_ESTOQUE_POSICAO,")
        sql.AppendLine("    VL_VENDA,")
        sql.AppendLine("    CD_CONTA_CONTABIL_SPED,")
        sql.AppendLine("    NR_INDICADOR_PROPRIEDADE,")
        sql.AppendLine("    CD_PARTICIPANTE")

        Return sql.ToString

    End Function


    ''' <summary>
    ''' For each material with positive stock position in this user's rows, returns the newest
    ''' TBL_LOG_CST_NATUREZA entry, meaning the highest CD_ID per material and empresa. A NULL new
    ''' value comes back as 0. Unlike the product query, this one does not require a positive cost.
    ''' </summary>
    Private Function RetornarSqlCstNatureza() As String
        Dim sql As New System.Text.StringBuilder


        sql.AppendLine("SELECT ISNULL(TBL_LOG_CST_NATUREZA.DADO_NOVO,0) as CstNatureza, ")
        sql.AppendLine("        TBL_LOG_CST_NATUREZA.CODIGO_MATERIAL as CodigoMaterial ")
        sql.AppendLine("FROM TBL_LOG_CST_NATUREZA ")
        sql.AppendLine("INNER JOIN (SELECT CD_FILIAL, CD_MATERIAL, CD_USUARIO, CD_EMPRESA, CD_GRADE_TRIBUTARIA,CD_CME_DUF, CD_SUBGRUPO ")
        sql.AppendLine("FROM DBO.SEL_EXPORTA_SPED_FISCAL_H010 ")
        sql.AppendLine(String.Format("WHERE (CD_USUARIO = {0}) AND ", Variaveis.Codigo_Usuario))
        sql.AppendLine(String.Format("(CD_FILIAL = {0}) AND ", Me.CodigoFilial))
        sql.AppendLine(String.Format("(CD_EMPRESA = {0}) AND ", Me.CodigoEmpresa))
        sql.AppendLine("(NR_ESTOQUE_POSICAO > 0) ")
        sql.AppendLine("GROUP BY CD_FILIAL, CD_EMPRESA, CD_MATERIAL, CD_IDENTIFICACAO, CD_USUARIO, ")
        sql.AppendLine("DS_MATERIAL, DS_UNIDADE_ABREVIATURA, NR_ESTOQUE_ATUAL, VL_CUSTO_MEDIO_POSICAO, ")
        sql.AppendLine("NR_ESTOQUE_POSICAO, VL_VENDA, CD_CONTA_CONTABIL_SPED, NR_INDICADOR_PROPRIEDADE, CD_PARTICIPANTE, ")
        sql.AppendLine("CD_GRADE_TRIBUTARIA,CD_CME_DUF, CD_SUBGRUPO) PRODUTO ")
        sql.AppendLine("ON TBL_LOG_CST_NATUREZA.CODIGO_EMPRESA = PRODUTO.CD_EMPRESA  AND ")
        sql.AppendLine("TBL_LOG_CST_NATUREZA.CODIGO_MATERIAL= PRODUTO.CD_MATERIAL ")
        ' The MAX(CD_ID) subquery, joined back on CD_ID, keeps only the latest log row per
        ' material. Without it, older entries would also match and Find would return whichever
        ' came first.
        sql.AppendLine("INNER JOIN  (SELECT MAX(CD_ID) as CD_ID, CODIGO_MATERIAL, CODIGO_EMPRESA ")
        sql.AppendLine("FROM TBL_LOG_CST_NATUREZA ")
        sql.AppendLine(String.Format("WHERE CODIGO_EMPRESA = {0} ", Me.CodigoEmpresa))
        sql.AppendLine("GROUP BY CODIGO_MATERIAL,CODIGO_EMPRESA) LOGS ")
        sql.AppendLine("ON LOGS.CODIGO_EMPRESA = TBL_LOG_CST_NATUREZA.CODIGO_EMPRESA AND ")
        sql.AppendLine("LOGS.CD_ID = TBL_LOG_CST_NATUREZA.CD_ID AND ")
        sql.AppendLine("LOGS.CODIGO_MATERIAL = TBL_LOG_CST_NATUREZA.CODIGO_MATERIAL ")

        Return sql.ToString
    End Function


    ''' <summary>
    ''' Resolves one nature code per product by taking the first non-NULL value in this order: the
    ''' newest item of the product's tax grade, the per-filial ICMS setting, the newest empresa CME
    ''' by DT_CADASTRO, the product's own code, its subgroup's code, and finally the filial's code.
    ''' </summary>
    Private Function RetornarSqlNaturezaMaterial() As String
        Dim sql As New System.Text.StringBuilder

        sql.AppendLine("SELECT ISNULL(TBL_GRADE_TRIBUTARIA_ITENS.CD_CME_SAIDA ,")
        sql.AppendLine("              ISNULL(TBL_MATERIAIS_ICMS_EMPRESA_FILIAL.CD_CME_DUF,")
        sql.AppendLine("			        ISNULL((SELECT TOP 1 CD_CME_DUF ")
        sql.AppendLine("						    FROM TBL_MATERIAIS_CME_EMPRESA")
        sql.AppendLine("						    WHERE CD_EMPRESA = PRODUTO.CD_EMPRESA AND")
        sql.AppendLine("						          TBL_MATERIAIS_CME_EMPRESA.CD_EMPRESA = PRODUTO.CD_EMPRESA AND")
        sql.AppendLine("						    	 CD_MATERIAL = PRODUTO.CD_MATERIAL							")
        sql.AppendLine("						    ORDER BY DT_CADASTRO DESC),")
        sql.AppendLine("							ISNULL(PRODUTO.CD_CME_DUF,")
        sql.AppendLine("							       ISNULL(TBL_MATERIAIS_SUBGRUPO.CD_CME_DUF,TBL_EMPRESAS_FILIAIS.CD_CME_DUF))))) as CodigoNaturezaMaterial,")
        sql.AppendLine("	    PRODUTO.CD_MATERIAL as CodigoMaterial")
        sql.AppendLine("FROM (SELECT CD_FILIAL, CD_MATERIAL, CD_USUARIO, CD_EMPRESA, CD_GRADE_TRIBUTARIA,CD_CME_DUF, CD_SUBGRUPO			      ")
        sql.AppendLine("			FROM DBO.SEL_EXPORTA_SPED_FISCAL_H010 ")
        sql.AppendLine(String.Format("			WHERE (CD_USUARIO = {0}) AND ", Variaveis.Codigo_Usuario))
        sql.AppendLine(String.Format("			      (CD_FILIAL = {0}) AND ", Me.CodigoFilial))
        sql.AppendLine(String.Format("					(CD_EMPRESA = {0}) AND ", Me.CodigoEmpresa))
        sql.AppendLine("					(NR_ESTOQUE_POSICAO > 0) ")
        sql.AppendLine("			GROUP BY CD_FILIAL, CD_EMPRESA, CD_MATERIAL, CD_IDENTIFICACAO, CD_USUARIO, ")
        sql.AppendLine("			         DS_MATERIAL, DS_UNIDADE_ABREVIATURA, NR_ESTOQUE_ATUAL, VL_CUSTO_MEDIO_POSICAO, ")
        sql.AppendLine("					 NR_ESTOQUE_POSICAO, VL_VENDA, CD_CONTA_CONTABIL_SPED, NR_INDICADOR_PROPRIEDADE, CD_PARTICIPANTE,")
        sql.AppendLine("					  CD_GRADE_TRIBUTARIA,CD_CME_DUF, CD_SUBGRUPO) PRODUTO ")
        sql.AppendLine("left JOIN TBL_EMPRESAS_FILIAIS")
        sql.AppendLine("		    ON PRODUTO.CD_EMPRESA = TBL_EMPRESAS_FILIAIS.CD_EMPRESA AND")
        sql.AppendLine("			   PRODUTO.CD_FILIAL = TBL_EMPRESAS_FILIAIS.CD_FILIAL 			   			")
        sql.AppendLine("left JOIN TBL_ENTIDADES ON TBL_EMPRESAS_FILIAIS.CD_ENTIDADE = TBL_ENTIDADES.CD_ENTIDADE")
        sql.AppendLine("LEFT JOIN TBL_ENDERECO_CIDADES ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE ")
        ' Picks the item with the highest CD_ID in each tax grade, so only that item's
        ' CD_CME_SAIDA takes part in the fallback chain.
        sql.AppendLine("left JOIN (SELECT MAX(CD_ID) as id, CD_GRADE")
        sql.AppendLine("            from  TBL_GRADE_TRIBUTARIA_ITENS")
        sql.AppendLine("			GROUP by CD_GRADE )  grade ON GRADE.CD_GRADE = PRODUTO.CD_GRADE_TRIBUTARIA ")
        sql.AppendLine("left join TBL_GRADE_TRIBUTARIA_ITENS on TBL_GRADE_TRIBUTARIA_ITENS.CD_ID = grade.id")
        sql.AppendLine("LEFT JOIN TBL_MATERIAIS_ICMS_EMPRESA_FILIAL ON TBL_MATERIAIS_ICMS_EMPRESA_FILIAL.CD_EMPRESA = PRODUTO.CD_EMPRESA AND")
        sql.AppendLine("                                               TBL_MATERIAIS_ICMS_EMPRESA_FILIAL.CD_FILIAL = PRODUTO.CD_FILIAL AND")
        sql.AppendLine("											   TBL_MATERIAIS_ICMS_EMPRESA_FILIAL.CD_MATERIAL = PRODUTO.CD_MATERIAL")
        sql.AppendLine("LEFT JOIN TBL_MATERIAIS_SUBGRUPO ON TBL_MATERIAIS_SUBGRUPO.CD_SUBGRUPO = PRODUTO.CD_SUBGRUPO")


        Return sql.ToString
    End Function

End Class

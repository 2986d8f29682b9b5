' Sends two tax exports for one company and branch over a date range, each started from this form:
' the SPED 1600 records and the inventory. Gerar_Arquivo_Arquivo_SPED_1600 reads distinct entity
' and issue-date pairs through ADODB and passes each pair to Mivorio_Tributario.SPED_1600.
' Gerar_Arquivo_Inventario builds SQL, loads inventory rows and their products through
' RepositorioBase, and then hands them to IntegrarProdutoInventario and IntegrarInventario. Both
' routines share the form's progress bar, the Nr_Registro counters and the t_inicioArquivo timer.
' The inventory routine collects integration errors as text and writes them through
' GravarLogExportacaoInventario once the run ends.
Imports ADODB
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.DBO.Repositorios
Imports nMivorio_Arquivos.Repositorios
Imports System.Text
Imports System.Convert
Imports jalneMex.Contabilidade

Partial Public Class frm_Integracao_Mivorio_Tributario
    Inherits System.Windows.Forms.Form

#Region " Declaracoes "
    '
    ' Rotina Carrega SPED 1600
    '


    Private Sub Gerar_Arquivo_SPED_1600()

        ' Declared outside the Try so the Catch block can close the recordset; it stays Nothing if
        ' the failure happens before the recordset is created.
        Dim Tabela As ADODB.Recordset = Nothing

        Try

            If MsgBox("Confirma Integração Registro SPED 1600 ?", vbYesNo + vbQuestion, My.Application.Info.Title) = vbNo Then Exit Sub

            ' Each failed check is flagged on its own control, so all four fields are checked
            ' before the single warning below is shown.
            If Not IsDate(txt_DtInicial.Text) Then Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")

            If Not IsNumeric(txt_Empresa.Text) Then Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If Not IsNumeric(txt_Filial.Text) Then Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

            ' The export stops here if any field is still flagged, before the timer starts or the
            ' database is queried.
            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then

                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Seta_Foco_Erro(ErrorProvider, Me)

                Exit Sub

            End If

            '
            ' Seta nome do Formulario na Variavel Publica para passar nome do Form dentro da Tree
            '
            frm_Chamou = Me.Name

            '------------------------------------------------
            t_inicioArquivo = Now
            '------------------------------------------------

            Call Loading_Inicia()

            Dim Ds_Where As String = ""

            '
            ' Montar cláusula WHERE para selecionar dados
            ' a serem exportados
            '
            Ds_Where = " (CD_FILIAL = " & txt_Filial.Text & ") AND (CD_EMPRESA = " & txt_Empresa.Text & ") "
            ' The period bounds are the month and year of each typed date, turned into 'MM/yyyy'
            ' text by SQL Server's FORMAT; a start date in March gives '03/' followed by the year.
            Ds_Where = Ds_Where & " AND " & _
                       "(DT_EMISSAO BETWEEN  " & _
                       "FORMAT(CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102), 'MM/yyyy')" & _
                       " AND" & _
                       " FORMAT(CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102), 'MM/yyyy'))"

            Dim cmd As String

            Tabela = New ADODB.Recordset
            Tabela.ActiveConnection = CnBanco
            ' A client-side cursor is set before Open so that RecordCount returns the real row
            ' count, which the progress bar and counters depend on.
            Tabela.CursorLocation = CursorLocationEnum.adUseClient

            ' GROUP BY reduces the view to distinct CD_ENTIDADE and DT_EMISSAO pairs, so each pair
            ' is sent to SPED_1600 only once.
            cmd = "SELECT CD_ENTIDADE, DT_EMISSAO " & _
                  "FROM DBO.SEL_EXPORTAR_MIVORIO_SPED_1600 " & _
                  "WHERE " & Ds_Where & _
                  " GROUP BY CD_ENTIDADE, DT_EMISSAO  "

            Tabela.Open(cmd, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

            cmd = String.Empty

            If Tabela.RecordCount > 0 Then
                '
                ' Inicia Processamento
                '
                '
                ' Carrega ProgressBar
                '
                Nr_Registro = Tabela.RecordCount
                ' The counter starts at 1 because it numbers the record being processed, not the
                ' ones already done.
                Nr_Registro_Atual = 1

                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = Tabela.RecordCount

                Application.DoEvents()

                '
                ' Buscar Codigo Mivorio da Filial
                '
                Variaveis.st_Status.Text = "Aguarde... Buscando Código Mivorio da Filial."
                Application.DoEvents()
                ' The branch's Mivorio code is looked up once here and reused for every record in
                ' the loop.
                Dim CodigoMivorioFilial As String = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_FILIAL_MIVORIO", "TBL_EMPRESAS_FILIAIS", "CD_EMPRESA = " & txt_Empresa.Text & " AND CD_FILIAL = " & txt_Filial.Text, "")

                Dim IntegrarMivorio As New Mivorio_Tributario

                Tabela.MoveFirst()

                Do Until Tabela.EOF

                    ' This shows the progress at the current record: record 3 of 12 gives 3/12*100
                    ' = 25, shown as "25.00" by the Standard format, and the last record shows
                    ' 100.
                    Text = "Gerando: - " & Format((Nr_Registro_Atual / Nr_Registro * 100), "Standard") & "% Concluído"

                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Data Emissão: " & Tabela.Fields("DT_EMISSAO").Value

                    Application.DoEvents()

                    ' CD_ENTIDADE is converted to Integer, while DT_EMISSAO is passed through as
                    ' the raw field value.
                    IntegrarMivorio.SPED_1600(CType(Tabela.Fields("CD_ENTIDADE").Value, Integer), Tabela.Fields("DT_EMISSAO").Value _
                                            , txt_Empresa.Text, txt_Filial.Text, CodigoMivorioFilial)

                    '
                    ' Atualiza Contador e ProgressBar
                    '
                    ProgressBar.Value = ProgressBar.Value + 1
                    Nr_Registro_Atual = Nr_Registro_Atual + 1

                    Application.DoEvents()

                    Tabela.MoveNext()

                Loop

                Call Loading_Fim()

                MsgBox("Integração - SPED 1600 Gerada com Sucesso!", vbInformation, My.Application.Info.Title)

            Else
                Call Loading_Fim()

                MsgBox("Nenhum Registro Localizado para Integração!", vbExclamation, My.Application.Info.Title)

            End If
            ' The success path writes no log entry; timing and the exception message are only
            ' logged from the Catch block.
            Tabela.Close()
            Tabela = Nothing

        Catch EX As Exception

            If Tabela IsNot Nothing AndAlso Tabela.State <> CInt(ObjectStateEnum.adStateClosed) Then Tabela.Close()
            Tabela = Nothing
            Call Loading_Fim()

            '----------------------------------------------
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim DiferencaTempoArquivo As String

            ' The same time span is shown in two units: 90 seconds gives "1.500000 minutos e
            ' 90.000000 segundos".
            DiferencaTempoArquivo = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos" _
                                    & " e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            Call Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, TreeView, EX.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                                       "Inicio: " & t_inicioArquivo.ToString & _
                                       "  " & _
                                       "Fim: " & t_fimArquivo.ToString & " " & _
                                       "Tempo Decorido: " & DiferencaTempoArquivo, _
                                       False)
            '--------------------------------------

        End Try

    End Sub
    ''' <summary>
    ''' Método de integração do inventário na Integração Mivorio Tributário.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Gerar_Arquivo_Inventario()

        Dim configuracaoCTB As New ConfiguracaoExportacaoCtb()
        ' The log name uses the time of day with its colons removed: at 14:05:09 it becomes
        ' "INV_Exp_140509_.txt". The same name is used for every log write in this run.
        Ds_Nome_Arquivo_Log = "INV_Exp_" & Replace(TimeString, ":", "") & "_.txt"
        Dim codigosMateriais As New List(Of Integer)
        Dim listaInventario As New List(Of IntegracaoTributarioInventario)
        Dim errosIntegracao As New List(Of String)

        Try

            If MsgBox("Confirma Integração ?", vbYesNo + vbQuestion, My.Application.Info.Title) = vbNo Then Exit Sub

            If Not IsDate(txt_DtInicial.Text) Then Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")

            If Not IsNumeric(txt_Empresa.Text) Then Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If Not IsNumeric(txt_Filial.Text) Then Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then

                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Seta_Foco_Erro(ErrorProvider, Me)

                Exit Sub

            End If

            ' The configuration is loaded for the typed company only after validation, so this
            ' conversion never sees non-numeric text.
            configuracaoCTB = ConfiguracaoExportacaoCtb.CarregarConfiguracao(Convert.ToInt32(txt_Empresa.Text))

            '
            ' Seta nome do Formulario na Variavel Publica para passar nome do Form dentro da Tree
            '
            frm_Chamou = Me.Name

            t_inicioArquivo = Now
            ' The log file is started before any work begins, and the error path later appends to
            ' this same file.
            CriarLogExportacaoInventario(Ds_Nome_Arquivo_Log)

            Call Loading_Inicia()

            Dim RepositorioBase As New RepositorioBase()
            ' One H020 instance, bound to company, branch and both dates, is used both to list
            ' participation materials and later to integrate them.
            Dim RepositorioH020 As New H020(configuracaoCTB, CInt(txt_Empresa.Text), CInt(txt_Filial.Text), CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text))
            Dim codigosMateriaisParticipacao As New List(Of Integer)

            ' Participation materials are only fetched when the configuration has a positive
            ' presentation movement code; otherwise the list stays empty.
            If configuracaoCTB.CodigoMovimentoApresentacaoInventario > 0 Then
                codigosMateriaisParticipacao = RepositorioH020.ObterCodigoMateriais()
            End If

            Dim stbInventario As New StringBuilder()

            ' The current user's code is placed in the SELECT list as a literal column, so every
            ' returned row carries it.
            stbInventario.AppendLine(String.Format( _
                " Select {0} As CodigoUsuario, CD_EMPRESA As CodigoEmpresa, CD_EMPRESA_MIVORIO As CodigoEmpresaMivorio, CD_MATERIAL As CodigoMaterial, CD_REFERENCIA As CodigoReferencia, " & _
                "CD_FILIAL As CodigoFilial, CD_FILIAL_MIVORIO As CodigoFilialMivorio, CD_MARCA As CodigoMarca, DS_MARCA As DescricaoMarca, DS_MATERIAL As DescricaoMaterial, " & _
                "DS_UNIDADE As DescricaoUnidade, DS_EMPRESA As DescricaoEmpresa, CD_GRUPO As CodigoGrupo, DS_GRUPO As DescricaoGrupo, CD_SUBGRUPO As CodigoSubGrupo, DS_SUBGRUPO As DescricaoSubGrupo, ", Variaveis.Codigo_Usuario))

            stbInventario.AppendLine( _
                " NR_CNPJ_EMPRESA As CNPJEmpresa, NR_IE_EMPRESA As IEEmpresa, DS_FILIAL As DescricaoFilial, NR_INDICADOR_PROPRIEDADE As IndicadorPropriedade, NR_CNPJ_FILIAL As CNPJFilial, " & _
                "NR_IE_FILIAL As IEFilial, NR_ESTOQUE_DISPONIVEL As EstoqueAtual, VL_CUSTO_MEDIO As ValorCustoMedio, CD_CONTA_CONTABIL As CodigoContaContabil, " & _
                "CD_ENTIDADE_PROPRIEDADE as CodigoPessoalParticipacao, ")

            ' EstoquePosicao is the balance on the stock kardex entry with the highest CD_CONTADOR
            ' dated on or before the final date. ISNULL turns "no such entry" into 0.
            stbInventario.AppendLine(String.Format( _
                " ISNULL((Select TOP 1 NR_SALDO FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE WHERE CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA And " & _
                "CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL And CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL And DT_LANCAMENTO <= {0} And CD_CONTADOR > 0 ORDER BY CD_CONTADOR DESC), 0) As EstoquePosicao, ", _
                FormatStandardDateTime(txt_DtFinal.Text)))

            ' ValorCustoMedioPosicao is found the same way from the cost kardex, giving the
            ' average cost at the final date or 0.
            stbInventario.AppendLine(String.Format( _
                " ISNULL((Select TOP 1 VL_CUSTO_MEDIO FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO WHERE CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA And " & _
                "CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL And CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL And DT_LANCAMENTO <= {0} And CD_CONTADOR > 0 ORDER BY CD_CONTADOR DESC), 0) As ValorCustoMedioPosicao ", _
                FormatStandardDateTime(txt_DtFinal.Text)))

            stbInventario.AppendLine(" FROM DBO.SEL_MATERIAIS_ESTOQUE ")
            stbInventario.AppendLine(String.Format(" WHERE CD_FILIAL = {0} And CD_EMPRESA = {1} And CD_MATERIAL > 0 ", txt_Filial.Text, txt_Empresa.Text))

            ' Both the Nothing check and the Count check are needed: the exclusion clause is only
            ' added when there is at least one subgroup, because an empty Not In () would be
            ' invalid SQL.
            If Not IsNothing(configuracaoCTB.Ds_Subgrupo_Nao_Mostrar_Inventario) Then
                If configuracaoCTB.Ds_Subgrupo_Nao_Mostrar_Inventario.Count > 0 Then

                    ' The subgroups are joined with commas: the subgroups 3 and 7 give "And
                    ' CD_SUBGRUPO Not In (3,7)".
                    stbInventario.AppendLine(String.Format(" And CD_SUBGRUPO Not In ({0}) ", String.Join(",", configuracaoCTB.Ds_Subgrupo_Nao_Mostrar_Inventario)))

                End If
            End If

            listaInventario = RepositorioBase.BuscarTodosPorQuery(Of IntegracaoTributarioInventario)(stbInventario.ToString()).ToList()
            ' This drops rows with zero or negative stock or cost at the final date, including
            ' materials that have no kardex entry and so got the default 0.
            listaInventario = listaInventario.Where(Function(x) x.EstoquePosicao > 0 AndAlso x.ValorCustoMedioPosicao > 0).ToList()

            ' EstoquePosicao, ValorCustoMedioPosicao and CodigoMaterial are read back as
            ' properties with the same names as the SQL aliases.
            codigosMateriais = listaInventario.Select(Function(x) x.CodigoMaterial).Distinct().ToList()

            ' The same two conditions that control the H020 integration further down also decide
            ' whether its materials are added to the product list.
            If configuracaoCTB.CodigoMovimentoApresentacaoInventario > 0 AndAlso codigosMateriaisParticipacao.Count > 0 Then
                codigosMateriais.AddRange(codigosMateriaisParticipacao)
            End If

            ' Made distinct again, so codigosMateriais holds each material that passed the stock and
            ' cost filter, plus the H020 participation materials, only once.
            codigosMateriais = codigosMateriais.Distinct().ToList()

            Dim listaProduto As New List(Of IntegracaoTributarioProdutoInventario)

            ' Product data is only queried when there is at least one code, because
            ' ObterSqlProdutosInventario would otherwise produce an empty IN ().
            If codigosMateriais.Count > 0 Then
                listaProduto = RepositorioBase.BuscarTodosPorQuery(Of IntegracaoTributarioProdutoInventario)(ObterSqlProdutosInventario(codigosMateriais)).ToList()
            End If

            ' Nothing is sent when the filtered inventory list is empty, even if H020
            ' participation materials were found. When something is sent, the order is products
            ' first, then inventory, then H020.
            If listaInventario.Count > 0 Then
                errosIntegracao.AddRange(IntegrarProdutoInventario(configuracaoCTB, listaProduto))
                errosIntegracao.AddRange(IntegrarInventario(configuracaoCTB, listaInventario))

                If configuracaoCTB.CodigoMovimentoApresentacaoInventario > 0 AndAlso codigosMateriaisParticipacao.Count > 0 Then
                    errosIntegracao.AddRange(RepositorioH020.IntegrarH020())
                End If

                MsgBox("Integração - Inventário Gerado com Sucesso!", vbInformation, My.Application.Info.Title)
            Else
                MsgBox("Nenhum Registro Localizado para Integração!", vbExclamation, My.Application.Info.Title)
            End If

            Call Loading_Fim()

            ' A non-empty error list is sent through the Catch block, so the same logging path
            ' records each collected error along with the timing line. This bare exception carries
            ' the framework's default message.
            If errosIntegracao.Count > 0 Then Throw New Exception
        Catch ex As Exception
            ' This path runs both for real failures and for the forced exception above. The errors
            ' collected up to that point are passed to the log either way.
            Call Loading_Fim()
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)

            Dim DiferencaTempoArquivo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos" & " e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
            Call GravarLogExportacaoInventario(Ds_Nome_Arquivo_Log, TreeView, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                "Inicio: " & t_inicioArquivo.ToString & "  " & "Fim: " & t_fimArquivo.ToString & " " & "Tempo Decorido: " & DiferencaTempoArquivo, errosIntegracao)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the product query for the given material codes. The list must not be empty, because
    ''' its codes are placed directly inside IN (...).
    ''' </summary>
    Private Function ObterSqlProdutosInventario(codigosMateriais As List(Of Integer)) As String
        Dim stbInventario As New StringBuilder()

        stbInventario.AppendLine("SELECT CD_MATERIAL as CodigoMaterial, DS_MATERIAL as DescricaoMaterial, CD_REFERENCIA as CodigoReferencia, CD_CODBARRA as CodigoBarras, CD_GRUPO_MIVORIO_TRIBUTARIO as CodigoGrupoMivorio, CD_NCM as CodigoNCM, ")
        stbInventario.AppendLine("DS_ABREVIATURA as DescricaoAbreviaturaUnidade, CD_TIPO_ITEM as TipoItem, X_GERA_DACON as GeraDacon, AL_PIS_DACON as AliquotaPisDacon, AL_COFINS_DACON as AliquotaCofinsDacon, AL_COFINS_DACON_ENTRADA as AliquotaCofinsDaconEntrada, ")
        stbInventario.AppendLine("AL_PIS_DACON_ENTRADA as AliquotaPisDaconEntrada, CD_TIPO_APURACAO_DACON as TipoApuracaoDacon, CD_MATERIAL_DACON as CodigomaterialDacon, CD_CONTA_CONTABIL_SPED as CodigoContaContabilSped, ")
        stbInventario.AppendLine("CD_PLANO_CONTA_RECEITA_EFD as CodigoReceitaEFD, CD_PLANO_CONTA_DESPESA_EFD as CodigoDespesaEFD, ")
        stbInventario.AppendLine("MATERIAL.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS as CodigoTabelaSpedDebitoPisCofins, ")
        stbInventario.AppendLine("MATERIAL.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS as CodigoTabelaSpedCreditoPisCofins, ")
        stbInventario.AppendLine("MATERIAL.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA as CodigoSituacaoTributariaPisCofinsSaida, ")
        stbInventario.AppendLine("MATERIAL.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA as CodigoSituacaoTributariaPisCofinsEntrada, ")
        stbInventario.AppendLine("MATERIAL.CD_SITTRIBUTARIA_COFINS_ENTRADA as CodigoCstCofinsEntrada, ")
        stbInventario.AppendLine("MATERIAL.CD_SITTRIBUTARIA_COFINS_SAIDA AS CodigoCstCofinsSaida, ")
        stbInventario.AppendLine("NATUREZA.CD_SITTRIBUTARIA_COFINS_ENTRADA as CodigoCstCofinsEntradaNatureza, ")
        stbInventario.AppendLine("NATUREZA.CD_SITTRIBUTARIA_COFINS_SAIDA as CodigoCstCofinsSaidaNatureza, ")
        stbInventario.AppendLine("NATUREZA.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA as CodigoCstPisEntradaNatureza, ")
        stbInventario.AppendLine("NATUREZA.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA as CodigoCstPisSaidaNatureza, ")
        stbInventario.AppendLine("NATUREZA.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS as CodigoTabelaCreditoPisCofinsNatureza, ")
        stbInventario.AppendLine("NATUREZA.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS as CodigoTabelaDebitoPisCofinsNatureza ")
        stbInventario.AppendLine(" FROM TBL_MATERIAIS MATERIAL ")
        stbInventario.AppendLine(" INNER JOIN TBL_MATERIAIS_SUBGRUPO SUBGRUPO ON MATERIAL.CD_SUBGRUPO = SUBGRUPO.CD_SUBGRUPO ")
        stbInventario.AppendLine(" INNER JOIN TBL_MATERIAIS_GRUPO GRUPO ON GRUPO.CD_GRUPO = SUBGRUPO.CD_GRUPO ")
        ' Because the unit table is right-joined and the CME table is left-joined, the natureza
        ' columns come back null for materials that have no matching CD_CME_DUF.
        stbInventario.AppendLine(" RIGHT JOIN TBL_MATERIAIS_UNIDADE AS UNIDADE ON UNIDADE.CD_UNIDADE = MATERIAL.CD_UNIDADE ")
        stbInventario.AppendLine(" LEFT JOIN TBL_CME AS NATUREZA ON NATUREZA.CD_CME = MATERIAL.CD_CME_DUF")
        ' The codes are joined with commas: the codes 10 and 25 give "WHERE CD_MATERIAL IN
        ' (10,25)".
        stbInventario.AppendLine(String.Format(" WHERE CD_MATERIAL IN ({0}) ", String.Join(Of Integer)(",", codigosMateriais)))

        Return stbInventario.ToString()

    End Function

#End Region
    ''' <summary>
    ''' Sends each product to Mivorio_Tributario one by one, updating the shared progress bar and
    ''' counters. It returns the error messages it collected and keeps going after a failed product.
    ''' </summary>
    Private Function IntegrarProdutoInventario(configuracaoCTB As ConfiguracaoExportacaoCtb, listaProdutosInventario As List(Of IntegracaoTributarioProdutoInventario)) As List(Of String)
        Dim integrarMivorio As New Mivorio_Tributario()
        Dim errosIntegrarProduto As List(Of String)

        ' The shared counters and the progress bar are reset here, so the inventory pass that runs
        ' next starts its own count from the beginning.
        Nr_Registro = listaProdutosInventario.Count
        Nr_Registro_Atual = 1

        errosIntegrarProduto = New List(Of String)()
        ProgressBar.Visible = True
        ProgressBar.Value = 0
        ProgressBar.Maximum = listaProdutosInventario.Count()

        Application.DoEvents()

        For Each produtoInventario In listaProdutosInventario

            Text = "Gerando Produtos: - " & Format(Nr_Registro_Atual / Nr_Registro * 100, "Standard") & "% Concluído"
            txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Produto: " & produtoInventario.CodigoMaterial
            Application.DoEvents()

            ' An empty or null return means success; any other text is kept as an error for the
            ' log.
            Dim mensagemErro As String = integrarMivorio.IntegrarProdutoInventario(produtoInventario, False, configuracaoCTB.X_Webservice_Atualiza_Produto_Saida)
            If Not String.IsNullOrEmpty(mensagemErro) Then
                errosIntegrarProduto.Add(mensagemErro)

            End If

            ProgressBar.Value = ProgressBar.Value + 1
            Nr_Registro_Atual = Nr_Registro_Atual + 1

            Application.DoEvents()
        Next

        ' A heading is added only when there are errors, so a clean run gives back an empty list
        ' and adds nothing to the caller's total.
        If errosIntegrarProduto.Count > 0 Then
            errosIntegrarProduto.Insert(0, "Erros produtos inventário:")
        End If

        Return errosIntegrarProduto

    End Function
    ''' <summary>
    ''' Sends each filtered inventory row with the export configuration, using the same progress and
    ''' error-collection pattern as IntegrarProdutoInventario.
    ''' </summary>
    Private Function IntegrarInventario(configuracaoCTB As ConfiguracaoExportacaoCtb, listaInventario As List(Of IntegracaoTributarioInventario)) As List(Of String)
        Dim integrarMivorio As New Mivorio_Tributario()
        Dim errosIntegracao As New List(Of String)

        Nr_Registro = listaInventario.Count
        Nr_Registro_Atual = 1

        ProgressBar.Visible = True
        ProgressBar.Value = 0
        ProgressBar.Maximum = listaInventario.Count()

        Application.DoEvents()

        For Each inventario In listaInventario

            Text = "Gerando Inventário: - " & Format(Nr_Registro_Atual / Nr_Registro * 100, "Standard") & "% Concluído"
            txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Produto: " & inventario.CodigoMaterial
            Application.DoEvents()

            ' Both Boolean flags are passed as False on every row of this export.
            Dim erroIntegracaoInventario As String = integrarMivorio.IntegrarInventario(inventario, False, False, configuracaoCTB)
            If Not String.IsNullOrEmpty(erroIntegracaoInventario) Then
                errosIntegracao.Add(erroIntegracaoInventario)

            End If

            ProgressBar.Value = ProgressBar.Value + 1
            Nr_Registro_Atual = Nr_Registro_Atual + 1

            Application.DoEvents()
        Next

        ' The heading lets the log tell inventory errors apart from product errors, since both
        ' lists end up in the same collection.
        If errosIntegracao.Count > 0 Then
            errosIntegracao.Insert(0, "Erros inventários:")
        End If

        Return errosIntegracao

    End Function

    ''' <summary>Starts the inventory export's log file.</summary>
    Private Sub CriarLogExportacaoInventario(ByVal Ds_Arquivo As String)
        ' This is called once, before Loading_Inicia, with the name built at the start of
        ' Gerar_Arquivo_Inventario. No TreeView or message is passed at this point.
        Gravar_Log_Exportacao(False, Ds_Arquivo, Nothing, "", "", "", True)
    End Sub

    ''' <summary>Logs each integration error, then the failure itself, and shows them in the TreeView.</summary>
    Private Sub GravarLogExportacaoInventario(ByVal Ds_Arquivo As String, ByVal TreeView As TreeView, ByVal Ds_Mensagem As String,
                                              ByVal Ds_Metodo As String, ByVal Ds_Tempo As String, ByVal erros As List(Of String))
        ' The collected errors are written first, each with an empty time field, so the timing
        ' appears only on the final line.
        For Each erro As String In erros
            Gravar_Log_Exportacao(True, Ds_Arquivo, TreeView, erro, Ds_Metodo, "", False)
        Next
        ' On the forced exception, Ds_Mensagem is the default exception text rather than a
        ' specific cause.
        Gravar_Log_Exportacao(True, Ds_Arquivo, TreeView, Ds_Mensagem, Ds_Metodo, Ds_Tempo, False)
    End Sub

End Class

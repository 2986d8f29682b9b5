' Moves accounting data between a Firebird database and the main ADODB connection, and builds SQL
' text for related lookups. inserirDadosLctoGer splits one accounting entry across cost centers
' and writes one LCTOGER row per center into Firebird. It first merges the cost-center rows by
' center with AgruparDesdobramentosDebitoImpostos, then decides each center's value from
' configuration flags and the source view name. Importar_Historico_contabil copies history codes
' from the Firebird HISTORICOCTB table into TBL_CONTABIL_HISTORICO and skips codes that already
' exist. Both routines share the module-level timing fields, the status label, the
' Loading_Inicia/Loading_Fim indicator and the same error-logging pattern.
Imports ADODB
Imports FirebirdSql.Data.FirebirdClient
Imports System
Imports System.Collections.Generic
Imports System.Data.Common
Imports nMivorio.IntegracaoContabil
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Text
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Entities.Model
Imports System.Linq
Imports Mivorio.Empresarial.DBO
Imports Mivorio.GeradorArquivoTexto
Partial Public Class Mivorio_Tributario


    ''' <summary>
    ''' Returns only the SELECT text for one launch from the NFC-e/PDV outputs view, and the caller
    ''' runs it. The Integer key is formatted straight into the WHERE clause, so exactly one
    ''' CD_LANCAMENTO value is filtered.
    ''' </summary>
    Private Function RetornaSqlCupomFiscalSaida(cd_Lancamento As Integer) As String


        Dim SqlCupomFiscal As New StringBuilder
        SqlCupomFiscal.AppendLine("SELECT CD_LANCAMENTO,")
        SqlCupomFiscal.AppendLine("       NR_IE_CLIENTE,")
        SqlCupomFiscal.AppendLine("       CD_TIPO_PAGAMENTO,")
        SqlCupomFiscal.AppendLine("       DS_ADICIONALISS,")
        SqlCupomFiscal.AppendLine("       NR_DOCUMENTO,")
        SqlCupomFiscal.AppendLine("       DS_ESPECIE_NF,")
        SqlCupomFiscal.AppendLine("       DS_SERIE,")
        SqlCupomFiscal.AppendLine("       DS_SUBSERIE,")
        SqlCupomFiscal.AppendLine("       CD_IMPRESSORA,")
        SqlCupomFiscal.AppendLine("       NR_SERIE,")
        SqlCupomFiscal.AppendLine("       CD_FILIAL_MIVORIO,")
        SqlCupomFiscal.AppendLine("       NR_CPFCNPJ_CLIENTE,")
        SqlCupomFiscal.AppendLine("       NR_CPFCNPJ_FILIAL,")
        SqlCupomFiscal.AppendLine("       NR_CPFCNPJ_FILIAL,")
        SqlCupomFiscal.AppendLine("       DT_EMISSAO,")
        SqlCupomFiscal.AppendLine("       CD_STATUS,")
        SqlCupomFiscal.AppendLine("       DS_UF_ORIGEM,")
        SqlCupomFiscal.AppendLine("       CD_RAIS,")
        SqlCupomFiscal.AppendLine("       NR_SEQUENCIAL,")
        SqlCupomFiscal.AppendLine("       CD_CODIGO_HIST_FIS,")
        SqlCupomFiscal.AppendLine("       DS_CODIGO_HIST_FIS,")
        SqlCupomFiscal.AppendLine("       CD_SINTEGRA,")
        SqlCupomFiscal.AppendLine("       NR_CHAVE_NFE,")
        SqlCupomFiscal.AppendLine("       NR_CHAVE_NFE_REF,")
        SqlCupomFiscal.AppendLine("       CD_FRETE,")
        SqlCupomFiscal.AppendLine("       DS_ADICIONALISS,")
        SqlCupomFiscal.AppendLine("       NR_DOCUMENTO_FINAL,")
        SqlCupomFiscal.AppendLine("       NR_DOCUMENTO_INICIAL,")
        SqlCupomFiscal.AppendLine("       VL_SEGURO,")
        SqlCupomFiscal.AppendLine("       VL_OUTRAS,")
        SqlCupomFiscal.AppendLine("       VL_FRETE,")
        SqlCupomFiscal.AppendLine("       VL_ABTNAOTRIBUTADO,")
        ' The discount column is the sum of the prorated discount and the item discount.
        SqlCupomFiscal.AppendLine("       VL_DESCONTO_RATEADO + VL_DESCONTO_ITEM As VL_DESCONTO,")
        ' The net total subtracts both discounts and adds both surcharges. For example, VL_TOTAL
        ' 100.00 with discounts 5.00 and 2.00 and surcharges 1.00 and 0.00 gives 94.00.
        SqlCupomFiscal.AppendLine("       VL_TOTAL - (VL_DESCONTO_RATEADO + VL_DESCONTO_ITEM) + (VL_ACRESCIMO_RATEADO + VL_ACRESCIMO_ITEM) As VL_TOTAL,")
        SqlCupomFiscal.AppendLine("       VL_BASE_IPI,")
        SqlCupomFiscal.AppendLine("       VL_IPI,")
        SqlCupomFiscal.AppendLine("       CD_PAIS_BACEN,")
        SqlCupomFiscal.AppendLine("       DS_UF,")
        SqlCupomFiscal.AppendLine("       X_PRODUTOR_RURAL,")
        SqlCupomFiscal.AppendLine("       CD_ENTIDADE,")
        SqlCupomFiscal.AppendLine("       NR_FORMA_PAGAMENTO_NFE")
        SqlCupomFiscal.AppendLine(String.Format(" FROM dbo.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_NFCE WHERE CD_LANCAMENTO = {0}", cd_Lancamento))


        Return SqlCupomFiscal.ToString()

    End Function

    Public Sub VerificaContaDebitoCreditoPelaClassificacaoConta()
        Dim RsBusca As New ADODB.Recordset
        Dim Sql As String

        Try
            With RsBusca
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                If .State = 1 Then .Close()
                .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            End With
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Builds the query that reads X_CONTA_IMPOSTO from the chart of accounts. The first argument
    ''' is compared with CD_CONTA and the second with CD_EMPRESA, and both integers are interpolated
    ''' directly. The function has no declared return type, and it returns the SQL string.
    ''' </summary>
    Private Function RetornarSqlPesquisaContaContabilRedutora(codigoLancamento As Integer, codigoEmpresa As Integer)
        Dim sql As New StringBuilder

        sql.AppendLine("SELECT X_CONTA_IMPOSTO ")
        sql.AppendLine("FROM TBL_CONTABIL_PLANO_CONTAS ")
        sql.AppendLine($"where CD_CONTA ={codigoLancamento} And ")
        sql.AppendLine($"       CD_EMPRESA = {codigoEmpresa}")

        Return sql.ToString
    End Function

    ''' <summary>
    ''' Collapses the rows to one entry per cost center, summing Percentual and ValorCusto and
    ''' stamping every entry with the given account. Rows (center 10, 30%, 300.00), (center 10, 20%,
    ''' 200.00) and (center 20, 50%, 500.00) become (10, 50%, 500.00) and (20, 50%, 500.00). Empty
    ''' input yields an empty list.
    ''' </summary>
    Private Function AgruparDesdobramentosDebitoImpostos(dadosDesdobramento As List(Of DadosDesdobramentoCusto), contaContabil As Integer) As List(Of DadosDesdobramentoCusto)
        Dim xListaRetorno As New List(Of DadosDesdobramentoCusto)
        Dim CodigoContaCTB As Integer = 0

        ' Distinct keeps the order in which centers first appear. That order decides which center
        ' is last, and inserirDadosLctoGer gives the last center the rounding remainder.
        For Each xCentro In dadosDesdobramento.Select(Function(x) x.CodigoCentroCusto).Distinct.ToList
            Dim xListaCusto As List(Of DadosDesdobramentoCusto) = dadosDesdobramento.Where(Function(x) x.CodigoCentroCusto = xCentro).ToList

            Dim xCusto As DadosDesdobramentoCusto = New DadosDesdobramentoCusto

            ' The variable is declared outside the loop, so it is reset here. Without the reset, a
            ' center whose first row has no account would inherit the previous center's code.
            CodigoContaCTB = 0
            ' Only the first row of each center supplies the account code and DataEntrada; later
            ' rows of the same center add only to the sums.
            If xListaCusto.First.CodigoContaCTB.HasValue Then
                CodigoContaCTB = xListaCusto.First.CodigoContaCTB.Value
            End If
            xCusto.CodigoCentroCusto = xCentro
            xCusto.CodigoContaContabil = contaContabil
            xCusto.DataEntrada = xListaCusto.First.DataEntrada
            xCusto.Percentual = xListaCusto.Select(Function(x) x.Percentual).Sum
            xCusto.ValorCusto = xListaCusto.Select(Function(x) x.ValorCusto).Sum
            xCusto.CodigoContaCTB = CodigoContaCTB
            xListaRetorno.Add(xCusto)
        Next

        Return xListaRetorno
    End Function

    ''' <summary>
    ''' Writes one LCTOGER row for each cost center of the entry in Integrar. The rows go on the
    ''' side, credit or debit, whose account is flagged for managerial entries in Firebird. A center
    ''' that already has a row with the same company, key and nature is not written again.
    ''' </summary>
    Public Sub inserirDadosLctoGer(Integrar As IntegracaoCtb, NomeView As String)
        Dim Codigo_Conta_Credito_Economatica As String = ""
        Dim Codigo_Nl As String = ""
        Dim str_Sql As String

        Dim Rs_Existe As Boolean = False
        Dim Ws_Existe As Boolean = False

        Dim codigoContaCredito As String
        ' A non-empty linked account takes precedence over the entry's own account. Both sides are
        ' resolved to Firebird codes so they can be checked below.
        codigoContaCredito = Funcoes_Firebird.Get_Codigo_Conta_CTB_Firebird(If(Integrar.contaCreditoVinculada <> "", Integrar.contaCreditoVinculada.ToString, Integrar.ContaCtbCred.ToString), Variaveis.Codigo_Empresa_Mivorio_Tributario)


        Dim codigoContaDebito As String
        codigoContaDebito = Funcoes_Firebird.Get_Codigo_Conta_CTB_Firebird(If(Integrar.contaDebitoVinculada <> "", Integrar.contaDebitoVinculada.ToString, Integrar.ContaCtbDeb.ToString), Variaveis.Codigo_Empresa_Mivorio_Tributario)

        ' Credit is tested first, so when both accounts qualify the credit side wins with nature
        ' "-1". Rs_Existe tells CarregarSqlCentroCusto which side is being split: True for credit,
        ' False for debit.
        If Funcoes_Firebird.Get_Codigo_Conta_CTB_Lancamento_Gerencial_Firebird(codigoContaCredito, Variaveis.Codigo_Empresa_Mivorio_Tributario) Then
            Codigo_Nl = "-1"
            If Integrar.contaCreditoVinculada <> "" Then
                Codigo_Conta_Credito_Economatica = Integrar.contaCreditoVinculada
            Else
                Codigo_Conta_Credito_Economatica = Integrar.ContaCtbCred
            End If

            Rs_Existe = True
            Ws_Existe = True
        ElseIf Funcoes_Firebird.Get_Codigo_Conta_CTB_Lancamento_Gerencial_Firebird(codigoContaDebito, Variaveis.Codigo_Empresa_Mivorio_Tributario) Then
            Codigo_Nl = "1"
            If Integrar.contaDebitoVinculada <> "" Then
                Codigo_Conta_Credito_Economatica = Integrar.contaDebitoVinculada
            Else
                Codigo_Conta_Credito_Economatica = Integrar.ContaCtbDeb
            End If

            Rs_Existe = False
            Ws_Existe = True
        End If

        ' When neither account qualifies, nothing is written and a failure line is logged instead.
        If Ws_Existe = True Then

            t_inicioArquivo = Now

            Try
                Dim dadosDesdobramento = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of DadosDesdobramentoCusto)(CarregarSqlCentroCusto(Integrar, Rs_Existe, NomeView))

                ' CInt needs a numeric account code. A non-numeric value throws, and the Catch
                ' below handles it.
                dadosDesdobramento = AgruparDesdobramentosDebitoImpostos(dadosDesdobramento, CInt(Codigo_Conta_Credito_Economatica))

                ' Both values persist across the loop. valorSomadorRateio collects the shares
                ' already assigned, so the last center can be balanced against ValorLctoCtb.
                Dim valorDesdobramento As Decimal = 0
                Dim valorSomadorRateio As Decimal = 0

                ' The flag is read once per call, using Variaveis.Codigo_Empresa, and is converted
                ' with CBool inside the loop.
                Dim paramIntegrarDesdobramentoCCCExatoVlrLctoContabil As String = Funcoes.Busca_Campo_Tabela("Integração", "X_INTEGRAR_DESDOBRAMENTO_CUSTO_CONFORME_VL_LANCAMENTO_CONTABIL", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & Variaveis.Codigo_Empresa, "")

                For Each objDesdobramento In dadosDesdobramento
                    ' The existence check runs per center on company, key, nature and center.
                    ' Because of it, running the method again only inserts centers that are still
                    ' missing.
                    str_Sql = String.Format("Select * FROM LCTOGER WHERE CODIGOEMPRESA = {0} And CHAVELCTOCTB = '{1}' AND NATURLCTOCTB = {2} AND CODIGOCENTROCUSTO = '{3}'", Integrar.CodigoEmpresa, Integrar.ChaveLctoCtb, Codigo_Nl, objDesdobramento.CodigoCentroCusto)

                    Dim Rs_LCTOGER = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(str_Sql)
                    Dim Ds_LCTOGER As New DataSet
                    Rs_LCTOGER.FillSchema(Ds_LCTOGER, SchemaType.Source, "LCTOGER")
                    Rs_LCTOGER.Fill(Ds_LCTOGER, "LCTOGER")
                    Dim Dt_LCTOGER As DataTable = Ds_LCTOGER.Tables("LCTOGER")

                    If Dt_LCTOGER.Rows.Count <= 0 Then
                        ' With the flag on and no managerial-plan distribution, shares are
                        ' percentage-based except in the billing view's non-tax case, and the
                        ' rounding remainder is always balanced onto the last center.
                        If CBool(paramIntegrarDesdobramentoCCCExatoVlrLctoContabil) Then
                            If Variaveis.X_DistribuirCentroCustoPlanoContasGerencial Then
                                valorDesdobramento = objDesdobramento.ValorCusto
                            Else
                                If NomeView = "SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS" Then
                                    If Integrar.DadosDoLancamento.ContaContabilDebitoImposto Then
                                        ' Decimal.Round uses round-half-to-even by default. For
                                        ' example, 100.10 × 25 / 100 = 25.025 rounds to 25.02, not
                                        ' 25.03.
                                        valorDesdobramento = Decimal.Round(Decimal.Divide(Decimal.Multiply(Integrar.DadosDoLancamento.Vl_Lancamento, objDesdobramento.Percentual), 100), 2)
                                    Else
                                        valorDesdobramento = objDesdobramento.ValorCusto
                                    End If
                                Else
                                    valorDesdobramento = Decimal.Round(Decimal.Divide(Decimal.Multiply(Integrar.DadosDoLancamento.Vl_Lancamento, objDesdobramento.Percentual), 100), 2)
                                End If

                                valorSomadorRateio += valorDesdobramento

                                ' Whichever center comes last in the grouped list absorbs the
                                ' rounding gap between ValorLctoCtb and the rounded shares already
                                ' summed. With 100.00 split 33.3333% three ways, each share is
                                ' 33.33 and the sum is 99.99, so the last center gets 33.34.
                                ' Centers that already have an LCTOGER row add their stored value
                                ' to the sum, and if the last center already has a row, no
                                ' balancing happens.
                                If objDesdobramento Is dadosDesdobramento.Last AndAlso Integrar.ValorLctoCtb <> valorSomadorRateio Then
                                    Dim valorDiferenca = Integrar.ValorLctoCtb - valorSomadorRateio
                                    valorDesdobramento += valorDiferenca
                                End If
                            End If
                        Else
                            ' With the flag off and a positive account on the grouped center, the
                            ' stored ValorCusto is used. A percentage share of Vl_Lancamento is
                            ' used only for the billing view with a tax debit account, and no
                            ' remainder balancing is done in this branch.
                            If objDesdobramento.CodigoContaCTB > 0 Then
                                If Not Variaveis.X_DistribuirCentroCustoPlanoContasGerencial Then
                                    If NomeView = "SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS" Then
                                        If Integrar.DadosDoLancamento.ContaContabilDebitoImposto Then
                                            valorDesdobramento = Decimal.Round(Decimal.Divide(Decimal.Multiply(Integrar.DadosDoLancamento.Vl_Lancamento, objDesdobramento.Percentual), 100), 2)
                                        Else
                                            valorDesdobramento = objDesdobramento.ValorCusto
                                        End If
                                    Else
                                        valorDesdobramento = objDesdobramento.ValorCusto
                                    End If
                                Else
                                    valorDesdobramento = objDesdobramento.ValorCusto
                                End If
                            Else
                                ' With the flag off and no account on the center, the values
                                ' follow the same rules as the flag-on branch, including balancing
                                ' the last center.
                                If Variaveis.X_DistribuirCentroCustoPlanoContasGerencial Then
                                    valorDesdobramento = objDesdobramento.ValorCusto
                                Else
                                    If NomeView = "SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS" Then
                                        If Integrar.DadosDoLancamento.ContaContabilDebitoImposto Then
                                            valorDesdobramento = Decimal.Round(Decimal.Divide(Decimal.Multiply(Integrar.DadosDoLancamento.Vl_Lancamento, objDesdobramento.Percentual), 100), 2)
                                        Else
                                            valorDesdobramento = objDesdobramento.ValorCusto
                                        End If
                                    Else
                                        valorDesdobramento = Decimal.Round(Decimal.Divide(Decimal.Multiply(Integrar.DadosDoLancamento.Vl_Lancamento, objDesdobramento.Percentual), 100), 2)
                                    End If

                                    valorSomadorRateio += valorDesdobramento

                                    If objDesdobramento Is dadosDesdobramento.Last AndAlso Integrar.ValorLctoCtb <> valorSomadorRateio Then
                                        Dim valorDiferenca = Integrar.ValorLctoCtb - valorSomadorRateio
                                        valorDesdobramento += valorDiferenca
                                    End If
                                End If
                            End If
                        End If

                        ' The insert is parameterised. The date comes from the grouped center's
                        ' first row, and ORIGEMDADO is fixed at "3". The LCTOGER schema loaded by
                        ' FillSchema is passed with each parameter.
                        str_Sql = "INSERT INTO LCTOGER (CHAVELCTOCTB, CODIGOEMPRESA, CODIGOCENTROCUSTO, CONTACTB, DATALCTOCTB, NATURLCTOCTB, VALORLCTOGER, ORIGEMDADO) VALUES (@CHAVELCTOCTB, @CODIGOEMPRESA, @CODIGOCENTROCUSTO, @CONTACTB, @DATALCTOCTB, @NATURLCTOCTB, @VALORLCTOGER, @ORIGEMDADO) "
                        Dim cmd As DbCommand = Variaveis.ConexaoBancoDadosFireBird.CriarComando(str_Sql)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@CHAVELCTOCTB", Integrar.ChaveLctoCtb, Dt_LCTOGER)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, Dt_LCTOGER)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@CODIGOCENTROCUSTO", objDesdobramento.CodigoCentroCusto, Dt_LCTOGER)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@CONTACTB", Codigo_Conta_Credito_Economatica, Dt_LCTOGER)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@DATALCTOCTB", objDesdobramento.DataEntrada, Dt_LCTOGER)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@NATURLCTOCTB", Codigo_Nl, Dt_LCTOGER)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@VALORLCTOGER", valorDesdobramento, Dt_LCTOGER)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmd, "@ORIGEMDADO", "3", Dt_LCTOGER)
                        Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmd)

                    Else
                        ' This condition matches exactly the branches above that balance the last
                        ' center. A stored value therefore counts toward the running sum only
                        ' where balancing would have applied.
                        If Not Variaveis.X_DistribuirCentroCustoPlanoContasGerencial AndAlso (objDesdobramento.CodigoContaCTB <= 0 OrElse CBool(paramIntegrarDesdobramentoCCCExatoVlrLctoContabil)) Then
                            valorSomadorRateio += CDec(Dt_LCTOGER.Compute("SUM(VALORLCTOGER)", ""))
                        End If
                    End If


                Next

                ' The status is reset and the indicator closed only after every center has been
                ' handled.
                Variaveis.st_Status.Text = "Pronto."
                Application.DoEvents()
                Loading_Fim()

            Catch ex As Exception
                ' Inserts already run for earlier centers are not undone by this method. The
                ' elapsed time and the message are logged, and then the error is shown.
                Loading_Fim()
                t_fimArquivo = Now
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                Dim t_duracaoArquivo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
                Gravar_Log_Exportacao(False, Variaveis.Ds_Nome_Arquivo_Log, My.Forms.frm_Integracao_Mivorio_Tributario.TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name, "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & t_duracaoArquivo, False)
                Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & vbCrLf, "frm_Integracao_WS_Mivorio_Tributario")
            End Try

        Else

            ' No managerial account was found, so the same timing-and-log pattern records the
            ' failure without throwing.
            Loading_Fim()
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim t_duracaoArquivo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
            Gravar_Log_Exportacao(False, Variaveis.Ds_Nome_Arquivo_Log, My.Forms.frm_Integracao_Mivorio_Tributario.TreeView, "Falha ao integrar dados na tabela LCTOGER.", System.Reflection.MethodBase.GetCurrentMethod.Name, "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & t_duracaoArquivo, False)
        End If

    End Sub

    ''' <summary>
    ''' After the user confirms, reads every Firebird history code and inserts those missing from
    ''' TBL_CONTABIL_HISTORICO. Codes that are already present are counted but never updated.
    ''' </summary>
    Public Sub Importar_Historico_contabil()
        Dim Rs As ADODB.Recordset = Nothing
        Try

            ' Answering No leaves before the loading indicator starts. The Finally block still
            ' runs, with Rs set to Nothing.
            If MsgBox("Confirma Importação dos Históricos Contábeis ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

            Variaveis.st_Status.Text = "Aguarde... Pesquisando Histórico Contábil para Importação."
            Application.DoEvents()

            Loading_Inicia()
            t_inicioArquivo = Now

            Dim str_Sql As String = String.Empty

            ' The constant flag and date columns only fill the table shape. The inserted rows take
            ' the flags from here, but their dates come from the server timestamp.
            str_Sql = " SELECT CODIGOHISTCTB, " &
                      "(0) AS CD_USUARIO," &
                      "(0) AS CD_USUARIOAT, " &
                      "DESCRHISTCTB, " &
                      "('TRUE') AS X_COMPLEMENTO, " &
                      "('TRUE') AS X_DOCUMENTO, " &
                      "('TRUE') AS X_ENTIDADE, " &
                      "('TRUE') AS X_PARCELA, " &
                      "('TRUE') AS X_CHEQUE, " &
                      "('TRUE') AS X_ATIVO, " &
                      "('2010-01-01') AS DT_CADASTRO, " &
                      "('2010-01-01') AS DT_ATUALIZACAO " &
                      " FROM HISTORICOCTB ORDER BY CODIGOHISTCTB "

            Dim Rs_Firebird = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(str_Sql)
            Dim Ds_Firebird As New DataSet
            Rs_Firebird.FillSchema(Ds_Firebird, SchemaType.Source, "HISTORICOCTB")
            Rs_Firebird.Fill(Ds_Firebird, "HISTORICOCTB")
            Dim Dt_Firebird As DataTable = Ds_Firebird.Tables("HISTORICOCTB")

            Rs = New ADODB.Recordset
            With Rs
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Dim str_Historico As String = String.Empty
            ' The server timestamp is fetched once, so every row inserted in this run gets the
            ' same registration and update time.
            Dim str_DataHora_Servidor As String = Funcoes.Busca_DataHora_Servidor(4)
            If Dt_Firebird.Rows.Count > 0 Then
                ' Nr_Total is set to the Firebird row count. Nr_Inseridos and Nr_Desconsiderados
                ' are only incremented here and are never reset.
                Variaveis.Nr_Total = Dt_Firebird.Rows.Count

                For i As Integer = 0 To Dt_Firebird.Rows.Count - 1
                    With Rs
                        ' One recordset is reused for every code, so it is closed before each
                        ' reopen.
                        If .State = 1 Then .Close()

                        str_Sql = " SELECT CD_HISTORICO, CD_HISTORICO_VINCULADO, CD_USUARIO, CD_USUARIOAT, DS_HISTORICO, X_COMPLEMENTO, X_DOCUMENTO, X_ENTIDADE, X_PARCELA, X_CHEQUE, X_ATIVO, DT_CADASTRO, " &
                                  "DT_ATUALIZACAO, X_USAR_OBSERVACOES_COMPLEMENTO FROM DBO.TBL_CONTABIL_HISTORICO WHERE CD_HISTORICO = " & Dt_Firebird.Rows(i).Item("CODIGOHISTCTB").ToString

                        ' The client cursor makes RecordCount reliable, and the pessimistic lock
                        ' lets AddNew and Update write through the same recordset.
                        .Open(str_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                        str_Sql = String.Empty

                        ' An empty result means the code is new. Otherwise the existing row is
                        ' left untouched and the code is counted as disregarded.
                        If .RecordCount <= 0 Then
                            .AddNew()

                            Variaveis.st_Status.Text = "Aguarde... Inserindo histórico: " & Dt_Firebird.Rows(i).Item("CODIGOHISTCTB").ToString & "."
                            Application.DoEvents()
                            .Fields("CD_HISTORICO").Value = Dt_Firebird.Rows(i).Item("CODIGOHISTCTB").ToString

                            ' The linked code is set equal to the history's own code.
                            .Fields("CD_HISTORICO_VINCULADO").Value = Dt_Firebird.Rows(i).Item("CODIGOHISTCTB").ToString
                            .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                            .Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario

                            str_Historico = Dt_Firebird.Rows(i).Item("DESCRHISTCTB").ToString()
                            ' Retirar_DIC processes the description before it is cut to its first
                            ' 100 characters. A shorter text passes through Mid whole.
                            str_Historico = Mid(Funcoes_Firebird.Retirar_DIC(str_Historico), 1, 100)

                            .Fields("DS_HISTORICO").Value = str_Historico
                            .Fields("X_COMPLEMENTO").Value = Dt_Firebird.Rows(i).Item("X_COMPLEMENTO").ToString
                            .Fields("X_DOCUMENTO").Value = Dt_Firebird.Rows(i).Item("X_DOCUMENTO").ToString
                            .Fields("X_ENTIDADE").Value = Dt_Firebird.Rows(i).Item("X_ENTIDADE").ToString
                            .Fields("X_PARCELA").Value = Dt_Firebird.Rows(i).Item("X_PARCELA").ToString
                            .Fields("X_CHEQUE").Value = Dt_Firebird.Rows(i).Item("X_CHEQUE").ToString
                            .Fields("X_ATIVO").Value = Dt_Firebird.Rows(i).Item("X_ATIVO").ToString

                            .Fields("DT_CADASTRO").Value = str_DataHora_Servidor
                            .Fields("DT_ATUALIZACAO").Value = str_DataHora_Servidor
                            ' Every imported history gets X_USAR_OBSERVACOES_COMPLEMENTO set to 1.
                            .Fields("X_USAR_OBSERVACOES_COMPLEMENTO").Value = 1

                            .Update()

                            Variaveis.Nr_Inseridos += 1
                        Else
                            Variaveis.st_Status.Text = "Aguarde... Histórico já existente: " & Dt_Firebird.Rows(i).Item("CODIGOHISTCTB").ToString & "."
                            Application.DoEvents()

                            Variaveis.Nr_Desconsiderados += 1
                        End If

                    End With
                Next i
            End If

            Variaveis.st_Status.Text = "Pronto."
            Application.DoEvents()
            Loading_Fim()

        Catch ex As Exception
            Loading_Fim()
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim t_duracaoArquivo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
            Gravar_Log_Exportacao(False, Variaveis.Ds_Nome_Arquivo_Log, My.Forms.frm_Integracao_Mivorio_Tributario.TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name, "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & t_duracaoArquivo, False)
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & vbCrLf, "frm_Integracao_WS_Mivorio_Tributario")
        Finally
            ' Closes the recordset whether the loop ended normally, failed or exited early,
            ' guarding against a recordset that is Nothing or already closed.
            If Rs IsNot Nothing AndAlso Rs.State = 1 Then Rs.Close()
        End Try
    End Sub

End Class

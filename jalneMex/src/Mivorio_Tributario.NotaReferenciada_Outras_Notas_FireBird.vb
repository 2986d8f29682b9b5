' Copies SPED C113 referenced-document data from views in the base repository into the Firebird
' tables LCTOFISSAISPEDC113 (outgoing) and LCTOFISENTSPEDC113 (incoming). Each of the two entry
' routines follows the same path. It reads the 0450 message view, and for outgoing notes also the
' C110 view. It then searches Firebird for a matching C113 row. Zero matches builds an INSERT and
' any match builds an UPDATE. The message code is registered in Firebird before that statement
' runs, and the follow-up statements run after it. The query selectors give the faturamento note
' code priority over the devolution code, and fall back to the entry-note views when neither is
' numeric.
Imports Mivorio.Empresarial.Repositorio
Imports System.Text
Imports Mivorio.Empresarial.Dominio.Entidades
Imports Mivorio.Empresarial.Aplicacao
Imports Mivorio.Empresarial.Componentes.Visual
Imports Mivorio.Empresarial.Telas
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Componentes
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Recursos
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Entidades
Imports Mivorio.Empresarial.BD

Partial Public Class Mivorio_Tributario
    ''' <summary>
    ''' Integrates the C113 reference for an outgoing note. Nothing is written unless the 0450 row
    ''' exists, the devolution key is found in Firebird, and a C110 row exists. Errors inside the
    ''' Try are shown to the user rather than rethrown. A message naming LCTOFISSAISPEDC113 gets the
    ''' "referenced note missing" text.
    ''' </summary>
    Private Sub InserirInformacoesNotaReferenciadaOutrasSaidas(ByVal codigoLancamento As String,
                                                               ByVal retornoViewExportaBlocoC113 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC113)
        Dim QueryObterInclusaoViewExportaSpedOutrasNotas As String
        Dim QueryObterInclusaoViewExportaC110 As String
        Dim retornoViewExportaSpedC110 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC110

        Dim retornoViewExportaSpedOutrasNotas0450 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalOutrasNotas0450

        Dim QueryObterLctoFisEntPorChaveMivorioTributario As String

        Dim QuantidadeLinhasTabela As Integer
        Dim QueryExecucaoFirebird As Object
        ' The same C113 row drives both this selector and the C110 selector, so both read from the
        ' same view family: faturamento, outras notas or entradas.
        QueryObterInclusaoViewExportaSpedOutrasNotas = SelecionarQueryUtilizadaViewExportaSpedOutrasNotas0450(codigoLancamento, retornoViewExportaBlocoC113)

        retornoViewExportaSpedOutrasNotas0450 = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalOutrasNotas0450)(QueryObterInclusaoViewExportaSpedOutrasNotas)

        If retornoViewExportaSpedOutrasNotas0450 IsNot Nothing Then
            ' Leaving here when the devolution key lookup returns Nothing also guarantees that
            ' retornoViewExportaSpedC110 is assigned before the check below.
            If BuscarChaveMivorioTributarioOutrasSaidas(retornoViewExportaBlocoC113.CodigoLancamentoDevolucao) IsNot Nothing Then
                QueryObterInclusaoViewExportaC110 = SelecionarQueryUtilizadaViewExportaSpedC110(codigoLancamento, retornoViewExportaBlocoC113)
                retornoViewExportaSpedC110 = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC110)(QueryObterInclusaoViewExportaC110)
            Else
                Exit Sub
            End If

            If retornoViewExportaSpedC110 IsNot Nothing Then
                QueryObterLctoFisEntPorChaveMivorioTributario = ObterQuerySpedC113FireBirdOutrasSaidas(retornoViewExportaBlocoC113, retornoViewExportaSpedOutrasNotas0450)
                ' Existing C113 rows matching company, launch key, reference key, message code and
                ' INDOPER 0. The count decides between INSERT and UPDATE.
                Dim lctoFisSaiSpedC113 As IEnumerable(Of LctoFisSaiSpedC113) = Variaveis.RepositorioFirebird.BuscarTodosPorQuery(Of LctoFisSaiSpedC113)(QueryObterLctoFisEntPorChaveMivorioTributario)
                Try
                    QueryExecucaoFirebird = ObterQueryExecucaoFirebirdOutrasSaidas(lctoFisSaiSpedC113.Count, retornoViewExportaBlocoC113, retornoViewExportaSpedOutrasNotas0450, retornoViewExportaSpedC110)

                    ' The message code must exist in Firebird before the C113 row that refers to
                    ' it is inserted or updated, so this check runs first.
                    If VerificarExistenciaMensagemFireBird(retornoViewExportaSpedOutrasNotas0450.CodigoMensagem) = False Then
                        CadastrarNovaMensagemMivorioTributario(retornoViewExportaSpedOutrasNotas0450.CodigoMensagem)
                    End If

                    ' The C113 statement runs first. The two follow-up steps below run only if it
                    ' did not throw.
                    Variaveis.RepositorioFirebird.ExecutarComando(QueryExecucaoFirebird)

                    Variaveis.RepositorioFirebird.ExecutarComando(retornarSQLSpedC113(retornoViewExportaBlocoC113))

                    PreencherChaveNotaFiscalOutrasSaidasFireBird(codigoLancamento, retornoViewExportaBlocoC113)
                Catch ex As Exception
                    If ex.Message.Contains("LCTOFISSAISPEDC113") Then
                        MsgBox("Integração do registro C113 - Referência da nota, não integrado, devido a não existência da nota referenciada no tributário.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Else
                        MsgBox("Integração do registro C113 - Referência da nota, não integrado, problema ao realizar integração. Por gentileza, contate o suporte.")
                    End If
                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' Integrates the C113 reference for an incoming note whose code is codigoNota. It loads the
    ''' C113 and 0450 view rows. On a concurrent-type Firebird connection it stops if transactions
    ''' are open. The work goes ahead only when the tax key is non-empty or a matching outgoing
    ''' Firebird note still lacks an origin key. Errors are shown in message boxes.
    ''' </summary>
    Private Sub InserirNotaReferenciadaOutrasEntradas(ByVal codigoNota As String)
        Dim codigoChaveNotaFiscal As String
        Dim QueryObterC113AdicionarChaveTributario As String
        Dim QueryObterViewExportaOutrasNotas0450 As String
        Dim QueryObterLctoFisEntPorChaveMivorioTributario As String
        Dim retornoViewExportaC113 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC113
        Dim retornoViewExportaOutrasNotas0450 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalOutrasNotas0450
        Dim retornoViewExportaSpedC110 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC110
        Dim quantidadeLinhasTabela As Integer
        Dim queryAdicionarOutrasNotas As String = ""
        Dim resultadoOutrasNotas As Integer
        Dim chaveNotaPossuiTributario As String = ""
        QueryObterC113AdicionarChaveTributario = MontarQueryViewExportaC113(codigoNota)
        QueryObterViewExportaOutrasNotas0450 = MontarQueryViewExportaOutrasNotas0450(codigoNota)

        ''-- procura chave da nota fiscal
        codigoChaveNotaFiscal = BuscarChaveNotaFiscalEmitida(codigoNota)
        ''-- retorno view exporta c113
        retornoViewExportaC113 = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC113)(QueryObterC113AdicionarChaveTributario)
        retornoViewExportaOutrasNotas0450 = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalOutrasNotas0450)(QueryObterViewExportaOutrasNotas0450)

        ' The open-transaction check applies only to the concurrent bank type. Other types skip
        ' it.
        If Variaveis.ConexaoBancoDadosFireBird.ObterTipoBanco = Mivorio.Empresarial.DBO.Enumeradoes.TipoBanco.Concomitante Then

            If VerificarTransacoesAbertasMivorioTributarioOutrasEntradas() = True Then
                MsgBox("Integração do registro C113 - Referência da nota, não integrado, devido à existência de uma transação no banco do tributário.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

        End If

        ' Both view rows are required. If either lookup returns Nothing, the method ends silently.
        If IsNothing(retornoViewExportaC113) = False AndAlso IsNothing(retornoViewExportaOutrasNotas0450) = False Then
            ''-- Busca a chave Mivorio tributario na ViewExportaC113
            chaveNotaPossuiTributario = ObterChaveMivorioTributarioOutrasEntradas(retornoViewExportaC113)

            ' AndAlso keeps the key lookup and the Firebird probe from running when the
            ' faturamento code is not numeric. For example, "1050" triggers them and an empty code
            ' does not.
            Dim buscarNotaFiscalSaida As Boolean = IsNumeric(retornoViewExportaC113.CodigoNotaFaturamentoImportada) AndAlso VerificarExistenciaNotaFiscalSaidaFireBird(BuscarChaveNotaFiscalFaturamento(retornoViewExportaC113.CodigoNotaFaturamentoImportada))

            If chaveNotaPossuiTributario <> "" OrElse buscarNotaFiscalSaida = True Then

                ' Linking first sets CHAVEORIGEM on the outgoing Firebird note. After that, the
                ' same note no longer passes the CHAVEORIGEM IS NULL probe on later runs.
                If buscarNotaFiscalSaida = True Then
                    PreencherCodigoChaveIntegracaoTributario(retornoViewExportaC113.CodigoNotaFaturamentoImportada, BuscarChaveNotaFiscalFaturamento(retornoViewExportaC113.CodigoNotaFaturamentoImportada))
                End If

                QueryObterLctoFisEntPorChaveMivorioTributario = ObterQuerySpedC113FireBird(retornoViewExportaC113, retornoViewExportaOutrasNotas0450)
                Dim lctoFisEntSpedC113 As IEnumerable(Of LctoFisEntSpedC113) = Variaveis.RepositorioFirebird.BuscarTodosPorQuery(Of LctoFisEntSpedC113)(QueryObterLctoFisEntPorChaveMivorioTributario)
                Try
                    ' Count is zero or more, so this path is always taken.
                    ' ObterQueryExecucaoFirebirdOutrasEntradas turns zero into an INSERT and one
                    ' or more into an UPDATE.
                    quantidadeLinhasTabela = lctoFisEntSpedC113.Count
                    If quantidadeLinhasTabela >= 0 Then
                        queryAdicionarOutrasNotas = ObterQueryExecucaoFirebirdOutrasEntradas(lctoFisEntSpedC113.Count, retornoViewExportaC113, retornoViewExportaOutrasNotas0450)

                        If VerificarExistenciaMensagemFireBird(retornoViewExportaOutrasNotas0450.CodigoMensagem) = False Then
                            CadastrarNovaMensagemMivorioTributario(retornoViewExportaOutrasNotas0450.CodigoMensagem)
                        End If

                        Variaveis.RepositorioFirebird.ExecutarComando(queryAdicionarOutrasNotas)
                        ' This overload gets the key string found above, not the C113 entity used
                        ' in the outgoing flow.
                        Variaveis.RepositorioFirebird.ExecutarComando(retornarSQLSpedC113(chaveNotaPossuiTributario))
                    Else
                        MsgBox("Integração do registro C113 - Referência da nota, não integrado, devido a não existência da nota referenciada no tributário.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If
                Catch ex As Exception
                    ' The table name in the error text separates a missing referenced note from
                    ' other failures.
                    If ex.Message.Contains("LCTOFISENTSPEDC113") Then
                        MsgBox("Integração do registro C113 - Referência da nota, não integrado, devido a não existência da nota referenciada no tributário.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Else
                        MsgBox("Integração do registro C113 - Referência da nota, não integrado, problema ao realizar integração. Por gentileza, contate o suporte.")
                    End If
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Links a faturamento note to its Firebird outgoing launch by NF-e key. If a launch key is
    ''' found, it is written back to TBL_NOTAS_EMITIDAS. The Firebird row's CHAVEORIGEM is always
    ''' stamped afterwards.
    ''' </summary>
    Private Sub PreencherCodigoChaveIntegracaoTributario(ByVal codigoNotaFiscalImportada As String, ByVal codigoChaveNotaFiscal As String)
        ' An empty code or key stops the method before any query, so neither database is touched.
        If codigoNotaFiscalImportada = "" Or codigoChaveNotaFiscal = "" Then
            Exit Sub
        End If

        Dim sqlEmpresarial As New System.Text.StringBuilder
        Dim sqlTributario As New System.Text.StringBuilder
        ' The NF-e key is quoted with embedded quotes doubled. The numeric note code later goes in
        ' unquoted and must be numeric for the UPDATE to parse.
        Dim sqlBuscaTributario As String = String.Format("SELECT CHAVELCTOFISSAI FROM LCTOFISSAI WHERE CHAVENFESAI = '{0}' AND CHAVELCTOFISSAI IS NOT NULL", Replace(codigoChaveNotaFiscal, "'", "''"))
        Dim chaveIntegracaoTributario As String = ""
        ' Builds the origin tag. For note 1234 the tag is "QEMP_COMP_OUT_1234".
        Dim codigoChaveOrigem As String = String.Format("QEMP_COMP_OUT_{0}", codigoNotaFiscalImportada)


        chaveIntegracaoTributario = Variaveis.RepositorioFirebird.BuscarPorQuery(Of String)(sqlBuscaTributario)

        ' The base-repository update happens only when Firebird returned a non-empty launch key.
        If chaveIntegracaoTributario <> "" Then
            sqlEmpresarial.AppendLine("UPDATE TBL_NOTAS_EMITIDAS")
            sqlEmpresarial.AppendLine(String.Format("SET CD_CHAVE_MIVORIO_TRIBUTARIO = '{0}'", Replace(chaveIntegracaoTributario, "'", "''")))
            sqlEmpresarial.AppendLine(String.Format("WHERE CD_NOTA = {0}", codigoNotaFiscalImportada))
            RepositorioBaseEmpresarial.ObterInstancia.Query(sqlEmpresarial.ToString())
        End If

        ' This runs even when no launch key was found, and affects every LCTOFISSAI row with that
        ' NF-e key.
        sqlTributario.AppendLine("UPDATE LCTOFISSAI")
        sqlTributario.AppendLine(String.Format("SET CHAVEORIGEM = '{0}'", Replace(codigoChaveOrigem, "'", "''")))
        sqlTributario.AppendLine(String.Format("WHERE CHAVENFESAI = '{0}'", Replace(codigoChaveNotaFiscal, "'", "''")))
        Variaveis.RepositorioFirebird.ExecutarComando(sqlTributario.ToString())

    End Sub

    ''' <summary>
    ''' Returns NR_CHAVE_NFE for an issued note. codigoNota is inserted unquoted, so it must be
    ''' numeric text.
    ''' </summary>
    Private Function BuscarChaveNotaFiscalEmitida(ByVal codigoNota As String) As String
        Dim sql As New System.Text.StringBuilder

        sql.AppendLine("SELECT NR_CHAVE_NFE")
        sql.AppendLine("FROM TBL_NOTAS_EMITIDAS")
        sql.AppendLine(String.Format("WHERE CD_NOTA = {0}", codigoNota))

        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)(sql.ToString)
    End Function

    ''' <summary>
    ''' Same lookup as above, but reads TBL_NOTAS_FATURAMENTO by CD_LANCAMENTO, the faturamento
    ''' launch code.
    ''' </summary>
    Private Function BuscarChaveNotaFiscalFaturamento(ByVal codigoNota As String) As String
        Dim sql As New System.Text.StringBuilder

        sql.AppendLine("SELECT NR_CHAVE_NFE")
        sql.AppendLine("FROM TBL_NOTAS_FATURAMENTO")
        sql.AppendLine(String.Format("WHERE CD_LANCAMENTO = {0}", codigoNota))

        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)(sql.ToString)
    End Function

    ''' <summary>
    ''' Chooses the statement for an incoming C113 row. A count of zero or less gives a full INSERT.
    ''' Otherwise the UPDATE gets an extra filter on CHAVELCTOFISENT, so only this note's row
    ''' changes.
    ''' </summary>
    Private Function ObterQueryExecucaoFirebirdOutrasEntradas(ByVal quantidadeLinhasTabela As Integer,
                                                              ByVal retornoViewExportaBlocoC113 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC113,
                                                              ByVal retornoViewExportaSpedOutrasNotas0450 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalOutrasNotas0450) As Object
        Dim QueryExecucaoFirebird As Object
        If quantidadeLinhasTabela <= 0 Then
            Dim chaveMivorioTributario As String = ObterChaveMivorioTributarioOutrasEntradas(retornoViewExportaBlocoC113)
            QueryExecucaoFirebird = MontarQueryInsertFireBirdGerarOutrasEntradas(retornoViewExportaBlocoC113, retornoViewExportaSpedOutrasNotas0450, chaveMivorioTributario)
        Else
            ' The UPDATE text ends with a line break from AppendLine, so the appended AND clause
            ' starts on its own line. For key 812 the last line reads "AND CHAVELCTOFISENT = 812".
            QueryExecucaoFirebird = CStr(MontarQueryUpdateFireBirdGerarOutrasEntradas(retornoViewExportaSpedOutrasNotas0450)) &
                String.Format("AND CHAVELCTOFISENT = {0}", retornoViewExportaBlocoC113.CodigoChaveMivorioTributario)
        End If

        Return QueryExecucaoFirebird
    End Function

    ''' <summary>
    ''' Outgoing counterpart. The same count rule applies, with the C110 row supplying the
    ''' complementary description and the filter on CHAVELCTOFISSAI.
    ''' </summary>
    Private Function ObterQueryExecucaoFirebirdOutrasSaidas(ByVal quantidadeLinhasTabela As Integer,
                                                              ByVal retornoViewExportaBlocoC113 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC113,
                                                              ByVal retornoViewExportaSpedOutrasNotas0450 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalOutrasNotas0450,
                                                                ByVal retornoViewExportaSpedC110 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC110) As Object
        Dim QueryExecucaoFirebird As Object
        If quantidadeLinhasTabela <= 0 Then
            Dim chaveMivorioTributario As String = ObterChaveMivorioTributarioOutrasSaidas(retornoViewExportaBlocoC113)
            QueryExecucaoFirebird = MontarQueryInsertFireBirdGerarOutrasSaidas(retornoViewExportaBlocoC113, retornoViewExportaSpedOutrasNotas0450, retornoViewExportaSpedC110, chaveMivorioTributario)
        Else
            QueryExecucaoFirebird = CStr(MontarQueryUpdateFireBirdGerarOutrasSaidas(retornoViewExportaSpedOutrasNotas0450, retornoViewExportaSpedC110)) &
                String.Format("AND CHAVELCTOFISSAI = {0}", retornoViewExportaBlocoC113.CodigoChaveMivorioTributario)
        End If

        Return QueryExecucaoFirebird
    End Function

    ''' <summary>
    ''' Checks whether Firebird has an outgoing launch with this NF-e key that has no CHAVEORIGEM
    ''' yet. The key is converted to text, and its quotes are doubled before quoting.
    ''' </summary>
    Private Function VerificarExistenciaNotaFiscalSaidaFireBird(ByVal codigoChaveNotaFiscal As Object) As Boolean
        Dim VerificarExistencia As Boolean
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT 1")
        sql.AppendLine("FROM LCTOFISSAI")
        sql.AppendLine(String.Format("WHERE CHAVENFESAI = '{0}'", Replace(Convert.ToString(codigoChaveNotaFiscal), "'", "''")))
        sql.AppendLine("AND CHAVEORIGEM IS NULL")

        Try
            VerificarExistencia = Variaveis.RepositorioFirebird.BuscarPorQuery(Of Boolean)(sql.ToString)

        Catch ex As Exception
            ' On a query failure the user is warned and the Boolean keeps its default False.
            ' Callers then treat the note as absent and skip the linking.
            MsgBox($"Não foi possível buscar a chave {codigoChaveNotaFiscal} no banco. Integração não realizada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
        End Try

        Return VerificarExistencia

    End Function

    ''' <summary>
    ''' Returned as Object. The caller converts it with CStr before appending the launch-key filter.
    ''' </summary>
    Private Function MontarQueryUpdateFireBirdGerarOutrasEntradas(ByVal retornoViewExportaSpedOutrasNotas0450 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalOutrasNotas0450) As Object
        Dim QueryInsertFireBirdC113 As New System.Text.StringBuilder
        ' The filter is company plus message code; the caller appends the note's launch key, so
        ' only that note's C113 entry row is touched. CODIGOINFCOMPL keeps its value, and only
        ' COMPLINFCOMPL is emptied.
        QueryInsertFireBirdC113.AppendLine("UPDATE LCTOFISENTSPEDC113")
        QueryInsertFireBirdC113.AppendLine("SET")
        QueryInsertFireBirdC113.AppendLine(String.Format("CODIGOINFCOMPL = {0},", retornoViewExportaSpedOutrasNotas0450.CodigoMensagem))
        QueryInsertFireBirdC113.AppendLine("COMPLINFCOMPL = ''")
        QueryInsertFireBirdC113.AppendLine(String.Format("WHERE CODIGOEMPRESA = {0}", Variaveis.Codigo_Empresa_Mivorio_Tributario))
        QueryInsertFireBirdC113.AppendLine(String.Format("AND CODIGOINFCOMPL = {0}", retornoViewExportaSpedOutrasNotas0450.CodigoMensagem))

        Return QueryInsertFireBirdC113.ToString

    End Function

    ''' <summary>
    ''' Unlike the incoming UPDATE, this one also refreshes COMPLINFCOMPL with the C110 description.
    ''' The caller adds the CHAVELCTOFISSAI filter.
    ''' </summary>
    Private Function MontarQueryUpdateFireBirdGerarOutrasSaidas(ByVal retornoViewExportaSpedOutrasNotas0450 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalOutrasNotas0450,
                                                                ByVal retornoViewExportaSpedC110 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC110) As Object
        Dim QueryInsertFireBirdC113 As New System.Text.StringBuilder
        QueryInsertFireBirdC113.AppendLine("UPDATE LCTOFISSAISPEDC113")
        QueryInsertFireBirdC113.AppendLine("SET")
        QueryInsertFireBirdC113.AppendLine(String.Format("CODIGOINFCOMPL = {0},", retornoViewExportaSpedOutrasNotas0450.CodigoMensagem))
        ' Embedded quotes are doubled so the description stays one literal. For example, it's
        ' becomes it''s.
        QueryInsertFireBirdC113.AppendLine(String.Format("COMPLINFCOMPL = '{0}'", Replace(retornoViewExportaSpedC110.DescricaoMensagem, "'", "''")))
        QueryInsertFireBirdC113.AppendLine(String.Format("WHERE CODIGOEMPRESA = {0}", Variaveis.Codigo_Empresa_Mivorio_Tributario))
        QueryInsertFireBirdC113.AppendLine(String.Format("AND CODIGOINFCOMPL = {0}", retornoViewExportaSpedOutrasNotas0450.CodigoMensagem))

        Return QueryInsertFireBirdC113.ToString

    End Function

    ''' <summary>
    ''' Builds a full incoming C113 INSERT. SEQENTSPEDC113 is fixed at 1, and COMPLINFCOMPL is left
    ''' as an empty string.
    ''' </summary>
    Private Function MontarQueryInsertFireBirdGerarOutrasEntradas(ByVal retornoViewExportaSpedC113 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC113,
                                                            ByVal retornoViewExportaSpedOutrasNotas0450 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalOutrasNotas0450,
                                                                  ByVal chaveMivorioTributario As String) As String
        Dim QueryInsertFireBirdC113 As New System.Text.StringBuilder

        QueryInsertFireBirdC113.AppendLine("INSERT INTO LCTOFISENTSPEDC113 (CODIGOEMPRESA,  CODIGOESTAB,  " &
                                           "CHAVELCTOFISENT,  SEQENTSPEDC113,  DATALCTOFIS,  INDOPER,  CHAVELCTOFISSAIREF,  CHAVELCTOFISENTREF,  CODIGOINFCOMPL,  COMPLINFCOMPL)")
        QueryInsertFireBirdC113.AppendLine("VALUES (")
        QueryInsertFireBirdC113.AppendLine(String.Format("{0},", Variaveis.Codigo_Empresa_Mivorio_Tributario))
        QueryInsertFireBirdC113.AppendLine(String.Format("{0},", retornoViewExportaSpedC113.CodigoFilialMivorio))
        QueryInsertFireBirdC113.AppendLine(String.Format("{0},", retornoViewExportaSpedC113.CodigoChaveMivorioTributario))
        QueryInsertFireBirdC113.AppendLine("1,")
        ' DataEmissao.Value requires a date to be present, and it is written as a quoted
        ' yyyy-MM-dd text. For example, 5 March 2024 becomes '2024-03-05'.
        QueryInsertFireBirdC113.AppendLine(String.Format("'{0}',", Format(retornoViewExportaSpedOutrasNotas0450.DataEmissao.Value, "yyyy-MM-dd")))

        ' A numeric faturamento code marks the reference as an outgoing note. The row gets INDOPER
        ' 1 with the key in CHAVELCTOFISSAIREF; otherwise it gets INDOPER 0 with the key in
        ' CHAVELCTOFISENTREF. This matches the two filters in ObterQuerySpedC113FireBird.
        If IsNumeric(retornoViewExportaSpedC113.CodigoNotaFaturamentoImportada) Then
            QueryInsertFireBirdC113.AppendLine("1,")
            QueryInsertFireBirdC113.AppendLine(String.Format("{0},", chaveMivorioTributario))
            QueryInsertFireBirdC113.AppendLine("NULL,")
        Else
            QueryInsertFireBirdC113.AppendLine("0,")
            QueryInsertFireBirdC113.AppendLine("NULL,")
            QueryInsertFireBirdC113.AppendLine(String.Format("{0},", chaveMivorioTributario))
        End If

        QueryInsertFireBirdC113.AppendLine(String.Format("{0},", retornoViewExportaSpedOutrasNotas0450.CodigoMensagem))
        QueryInsertFireBirdC113.AppendLine("'')")

        Return QueryInsertFireBirdC113.ToString
    End Function

    ''' <summary>
    ''' Builds a full outgoing C113 INSERT. The launch key comes from the C113 row, SEQSAISPEDC113
    ''' is fixed at 1, and the complementary text is the C110 description.
    ''' </summary>
    Private Function MontarQueryInsertFireBirdGerarOutrasSaidas(ByVal retornoViewExportaSpedC113 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC113,
                                                            ByVal retornoViewExportaSpedOutrasNotas0450 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalOutrasNotas0450,
                                                            ByVal retornoViewExportaSpedC110 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC110,
                                                                  ByVal chaveMivorioTributario As String) As String
        Dim QueryInsertFireBirdC113 As New System.Text.StringBuilder
        QueryInsertFireBirdC113.AppendLine("INSERT INTO LCTOFISSAISPEDC113 (CODIGOEMPRESA,  CODIGOESTAB,  " &
                                           "CHAVELCTOFISSAI,  SEQSAISPEDC113,  DATALCTOFIS,  INDOPER,  CHAVELCTOFISSAIREF,  CHAVELCTOFISENTREF,  CODIGOINFCOMPL,  COMPLINFCOMPL)")
        QueryInsertFireBirdC113.AppendLine("VALUES (")
        QueryInsertFireBirdC113.AppendLine(String.Format("{0},", Variaveis.Codigo_Empresa_Mivorio_Tributario))
        QueryInsertFireBirdC113.AppendLine(String.Format("{0},", retornoViewExportaSpedC113.CodigoFilialMivorio))
        QueryInsertFireBirdC113.AppendLine(String.Format("{0},", retornoViewExportaSpedC113.CodigoChaveMivorioTributario))
        QueryInsertFireBirdC113.AppendLine("1,")
        ' Here the date text is wrapped in CAST AS TIMESTAMP, while the incoming INSERT passes it
        ' as a plain quoted string.
        QueryInsertFireBirdC113.AppendLine(String.Format("CAST('{0}' AS TIMESTAMP),", Format(retornoViewExportaSpedOutrasNotas0450.DataEmissao.Value, "yyyy-MM-dd")))

        ' Both branches insert INDOPER 0. They differ only in which reference columns receive the
        ' C110 key and chaveMivorioTributario.
        If IsNumeric(retornoViewExportaSpedC113.CodigoLancamentoDevolucao) Then
            QueryInsertFireBirdC113.AppendLine("0,")
            QueryInsertFireBirdC113.AppendLine(String.Format("{0},", retornoViewExportaSpedC110.CodigoChaveMivorioTributario))
            QueryInsertFireBirdC113.AppendLine(String.Format("{0},", chaveMivorioTributario))
        Else
            QueryInsertFireBirdC113.AppendLine("0,")
            QueryInsertFireBirdC113.AppendLine("NULL,")
            QueryInsertFireBirdC113.AppendLine(String.Format("{0},", retornoViewExportaSpedC110.CodigoChaveMivorioTributario))
        End If
        QueryInsertFireBirdC113.AppendLine(String.Format("{0},", retornoViewExportaSpedOutrasNotas0450.CodigoMensagem))
        ' This is the final column. The closing parenthesis ends the VALUES list.
        QueryInsertFireBirdC113.AppendLine(String.Format("'{0}')", Replace(retornoViewExportaSpedC110.DescricaoMensagem, "'", "''")))

        Return QueryInsertFireBirdC113.ToString
    End Function

    ''' <summary>
    ''' Appends the WHERE clause for finding existing incoming C113 rows to the base SELECT from
    ''' MontarQueryLancamentoFiscalEntradaSpedC113. In this search the message code is compared as a
    ''' quoted literal.
    ''' </summary>
    Private Function ObterQuerySpedC113FireBird(ByVal retornoViewExportaSpedC113 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC113,
                                                ByVal retornoViewExportaSpedOutrasNotas0450 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalOutrasNotas0450) As String
        Dim SQl_PesquisaC113 As System.Text.StringBuilder
        ''-- Montar Query personalizada
        SQl_PesquisaC113 = MontarQueryLancamentoFiscalEntradaSpedC113()

        ' A faturamento reference is matched on CHAVELCTOFISSAIREF with INDOPER 1, using the
        ' faturamento tax key from the view row.
        If IsNumeric(retornoViewExportaSpedC113.CodigoNotaFaturamentoImportada) = True Then
            SQl_PesquisaC113.AppendLine(String.Format("WHERE CODIGOEMPRESA = {0} AND CHAVELCTOFISENT = {1} AND CHAVELCTOFISSAIREF = {2} AND CODIGOINFCOMPL = '{3}' AND INDOPER = 1",
                                                      Variaveis.Codigo_Empresa_Mivorio_Tributario, retornoViewExportaSpedC113.CodigoChaveMivorioTributario,
                                                      retornoViewExportaSpedC113.CodigoChaveMivorioTributarioFaturamento, retornoViewExportaSpedOutrasNotas0450.CodigoMensagem))
        Else
            ' Other references are matched on CHAVELCTOFISENTREF with INDOPER 0. The key is
            ' computed again by ObterChaveMivorioTributarioOutrasEntradas, the same call the
            ' INSERT path uses.
            SQl_PesquisaC113.AppendLine(String.Format("WHERE CODIGOEMPRESA = {0} AND CHAVELCTOFISENT = {1} AND CHAVELCTOFISENTREF = {2} AND CODIGOINFCOMPL = '{3}' AND INDOPER = 0",
                                                      Variaveis.Codigo_Empresa_Mivorio_Tributario, retornoViewExportaSpedC113.CodigoChaveMivorioTributario,
                                                      ObterChaveMivorioTributarioOutrasEntradas(retornoViewExportaSpedC113), retornoViewExportaSpedOutrasNotas0450.CodigoMensagem))
        End If

        Return SQl_PesquisaC113.ToString()
    End Function

    ''' <summary>
    ''' Outgoing counterpart of the search above, built on MontarQueryLancamentoFiscalSaidaSpedC113.
    ''' INDOPER is always '0'. Only the source of the CHAVELCTOFISENTREF condition changes between
    ''' the branches.
    ''' </summary>
    Private Function ObterQuerySpedC113FireBirdOutrasSaidas(ByVal retornoViewExportaSpedC113 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC113,
                                                ByVal retornoViewExportaSpedOutrasNotas0450 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalOutrasNotas0450) As String
        Dim SQl_PesquisaC113 As System.Text.StringBuilder
        ''-- Montar Query personalizada
        SQl_PesquisaC113 = MontarQueryLancamentoFiscalSaidaSpedC113()

        ' IIf evaluates both arguments, so ToString runs even when IS NULL is chosen. If the
        ' devolution key compares equal to False, the condition becomes CHAVELCTOFISENTREF IS
        ' NULL.
        If IsNumeric(retornoViewExportaSpedC113.CodigoLancamentoDevolucao) = True Then
            SQl_PesquisaC113.AppendLine(String.Format("WHERE CODIGOEMPRESA = {0} AND CHAVELCTOFISSAI = {1} AND {2} AND CODIGOINFCOMPL = '{3}' AND INDOPER = '0'",
                                                      Variaveis.Codigo_Empresa_Mivorio_Tributario, retornoViewExportaSpedC113.CodigoChaveMivorioTributario,
                                                      IIf(retornoViewExportaSpedC113.CodigoChaveMivorioTributarioDevolucao = False, "CHAVELCTOFISENTREF IS NULL", "CHAVELCTOFISENTREF = " + retornoViewExportaSpedC113.CodigoChaveMivorioTributarioDevolucao.ToString()),
                                                      retornoViewExportaSpedOutrasNotas0450.CodigoMensagem))
        Else
            ' Without a devolution code, the entry key is used. For example, 57 gives
            ' "CHAVELCTOFISENTREF = 57" and 0 gives "CHAVELCTOFISENTREF IS NULL".
            SQl_PesquisaC113.AppendLine(String.Format("WHERE CODIGOEMPRESA = {0} AND CHAVELCTOFISSAI = {1} AND {2} AND CODIGOINFCOMPL = '{3}' AND INDOPER = '0'",
                                                      Variaveis.Codigo_Empresa_Mivorio_Tributario, retornoViewExportaSpedC113.CodigoChaveMivorioTributario,
                                                      IIf(retornoViewExportaSpedC113.CodigoChaveMivorioTributarioEntrada = 0, "CHAVELCTOFISENTREF IS NULL", "CHAVELCTOFISENTREF = " + retornoViewExportaSpedC113.CodigoChaveMivorioTributarioEntrada.ToString()),
                                                      retornoViewExportaSpedOutrasNotas0450.CodigoMensagem))
        End If

        Return SQl_PesquisaC113.ToString()
    End Function

    ''' <summary>
    ''' Picks the 0450 view query in priority order: faturamento code, then devolution code, then
    ''' entry code. The column aliases match the properties of ViewExportaSpedFiscalOutrasNotas0450.
    ''' </summary>
    Private Function SelecionarQueryUtilizadaViewExportaSpedOutrasNotas0450(ByVal codigoLancamento As String,
                                                                            ByVal retornoViewExportaBlocoC113 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC113) As String
        Dim query As String

        ' When both codes are numeric, the faturamento view wins. Its rows must already have a tax
        ' key.
        If IsNumeric(retornoViewExportaBlocoC113.CodigoNotaFaturamentoImportada) Then
            query = String.Format("SELECT CD_CHAVE_MIVORIO_TRIBUTARIO AS CodigoChaveMivorioTributario, CD_MENSAGEM AS CodigoMensagem, " &
                                  "DT_EMISSAO AS DataEmissao, DS_MENSAGEM AS DescricaoMensagem FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_0450 " &
                                  "WHERE (CD_LANCAMENTO = {0}) AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)", retornoViewExportaBlocoC113.CodigoNotaFaturamentoImportada)
        ElseIf IsNumeric(retornoViewExportaBlocoC113.CodigoLancamentoDevolucao) Then
            ' This branch filters by the caller's codigoLancamento rather than a field of the C113
            ' row, and has no non-null key condition.
            query = String.Format("SELECT CD_CHAVE_MIVORIO_TRIBUTARIO AS CodigoChaveMivorioTributario, CD_MENSAGEM AS CodigoMensagem, " &
                                  "DT_EMISSAO AS DataEmissao, DS_MENSAGEM AS DescricaoMensagem FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_0450 " &
                                  "WHERE (CD_NOTA = {0}) ", codigoLancamento)
        Else
            ' Fallback: reads the entries view by CodigoNotaEntradaImportada, keeping only rows
            ' that already have a tax key.
            query = String.Format("SELECT CD_CHAVE_MIVORIO_TRIBUTARIO AS CodigoChaveMivorioTributario, CD_MENSAGEM AS CodigoMensagem, " &
                  "DT_EMISSAO AS DataEmissao, DS_MENSAGEM AS DescricaoMensagem FROM DBO.SEL_EXPORTA_SPED_FISCAL_ENTRADAS_0450 " &
                  "WHERE (CD_ENTRADA = {0}) AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)", retornoViewExportaBlocoC113.CodigoNotaEntradaImportada)
        End If

        Return query
    End Function

    ''' <summary>
    ''' Picks the C110 view with the same priority as the 0450 selector. Every branch reads WITH
    ''' (NOLOCK) and requires a non-null tax key.
    ''' </summary>
    Private Function SelecionarQueryUtilizadaViewExportaSpedC110(ByVal codigoLancamento As String,
                                                                 ByVal retornoViewExportaBlocoC113 As Mivorio.Empresarial.Dominio.Entidades.ViewExportaSpedFiscalC113) As String
        Dim query As String

        ' Faturamento rows expose CD_LANCAMENTO under the CodigoNota alias, so all branches fill
        ' the same property.
        If IsNumeric(retornoViewExportaBlocoC113.CodigoNotaFaturamentoImportada) Then
            query = String.Format("SELECT CD_LANCAMENTO AS CodigoNota, CD_STATUS AS CodigoStatus, DS_MENSAGEM AS DescricaoMensagem, CD_MENSAGEM AS CodigoMensagem, " &
                 "CD_SINTEGRA AS CodigoSintegra, CD_FILIAL_MIVORIO AS CodigoFilialMivorio, CD_CHAVE_MIVORIO_TRIBUTARIO AS CodigoChaveMivorioTributario " &
                 "FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_C110 with(NOLOCK) " &
                 "WHERE (CD_LANCAMENTO = {0}) AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)", retornoViewExportaBlocoC113.CodigoNotaFaturamentoImportada)
        ElseIf IsNumeric(retornoViewExportaBlocoC113.CodigoLancamentoDevolucao) Then
            ' Only the outras notas branch also returns CD_OPERACAO, and it filters by the
            ' caller's codigoLancamento.
            query = String.Format("SELECT CD_NOTA AS CodigoNota, CD_STATUS AS CodigoStatus, DS_MENSAGEM AS DescricaoMensagem, CD_MENSAGEM AS CodigoMensagem, " &
                                 "CD_SINTEGRA AS CodigoSintegra, CD_FILIAL_MIVORIO AS CodigoFilialMivorio, CD_CHAVE_MIVORIO_TRIBUTARIO AS CodigoChaveMivorioTributario, " &
                                 "CD_OPERACAO AS CodigoOperacao FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C110 with(NOLOCK) WHERE (CD_NOTA = {0}) AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)", codigoLancamento)
        Else
            ' The entries branch leaves out CD_SINTEGRA, so that property is not filled from this
            ' query.
            query = String.Format("SELECT CD_ENTRADA AS CodigoNota, CD_STATUS AS CodigoStatus, DS_MENSAGEM AS DescricaoMensagem, CD_MENSAGEM AS CodigoMensagem, " &
              "CD_FILIAL_MIVORIO AS CodigoFilialMivorio, CD_CHAVE_MIVORIO_TRIBUTARIO AS CodigoChaveMivorioTributario FROM DBO.SEL_EXPORTA_SPED_FISCAL_ENTRADAS_C110 with(NOLOCK) WHERE (CD_ENTRADA = {0}) AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)", retornoViewExportaBlocoC113.CodigoNotaEntradaImportada)
        End If

        Return query
    End Function

End Class

' Reads one company's chart of accounts from a Firebird database and turns each row into a
' PlanoDeContasQE for the local company. Each public method runs three queries through
' ImportaPlano: one for every account of the company, one for accounts linked to persons through
' CONTACTBCLI, and one for accounts linked through CONTACTBFOR. The two public methods differ only
' in the link table they join. Linked rows take precedence: an account from the first query is
' kept only when no linked row has its number, and the merged list is sorted by account number.
' ImportaPlano sets the start-time field t_inicioArquivo, which every Firebird catch block uses to
' write the elapsed time to the export log.
Imports System.Data.Common
Imports nMivorio.IntegracaoContabil.Contabilidade.Interface
Imports nMivorio.IntegracaoContabil.Contabilidade
Imports nMivorio.IntegracaoContabil.Comum
Imports nMivorio.Utils
Imports nMivorio.IntegracaoContabil.Contabilidade.Modelo
Imports jalneMex.bd_Firebird
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresaria.DBO

Partial Public Class Mivorio_Tributario

#Region " VARIAVEIS GERAIS "

#End Region

#Region "Plano de Contas Contábeis"
    ''' <summary>
    ''' Runs Sql with the company code appended and maps every returned row to a PlanoDeContasQE.
    ''' Sql must end in a comparison that takes a bare number, as the callers' "WHERE
    ''' L.CODIGOEMPRESA = " does; for code 7 the executed text ends "L.CODIGOEMPRESA = 7". Only
    ''' CONTACTB, DESCRCONTA, CLASSIFCONTA, APELIDOCONTA, NR_CPFCNPJ, NR_NATUREZA, X_TIPO and
    ''' X_ATRIBUTO are read. The query's constant user, date, level and active columns are ignored,
    ''' and values set here replace them.
    ''' </summary>
    Private Function ImportaPlano(ByVal Sql As String, ByVal CodigoEmpresaMivorio As Integer) As List(Of IPlanoDeContasQE)

        Dim _planoDeContas As List(Of IPlanoDeContasQE) = New List(Of IPlanoDeContasQE)

        Dim str As String = String.Empty
        Dim dsLoad As DataSet = Nothing

        Try

            frm_Principal.st_Status.Text = "Aguarde... Importando Todos os Planos da Conta Contábil do Mivorio Tributário."
            Application.DoEvents()
            Procedures.Loading_Inicia()
            Procedures.Libera_Memoria()

            ' The start time is kept in a class field rather than a local so that the catch blocks
            ' here and in the public methods can report the elapsed time. The public methods
            ' therefore measure from the start of the latest ImportaPlano call.
            t_inicioArquivo = Now

            str = Sql & CodigoEmpresaMivorio

            ' The adapter is built from the finished SQL text, with the company code already
            ' inside the string rather than passed as a parameter.
            Dim adpConsulta As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(str)

            dsLoad = New DataSet

            ' FillSchema first gives the table the source column types and any key the provider
            ' reports. If a primary key is set this way, Fill merges rows that share that key
            ' instead of adding them twice. Both calls use the table name that is read back just
            ' below.
            adpConsulta.FillSchema(dsLoad, SchemaType.Source, "PLANOESPEC")
            adpConsulta.Fill(dsLoad, "PLANOESPEC")

            Dim dtPlano As DataTable = dsLoad.Tables("PLANOESPEC")

            ' One server timestamp is taken before the loop, so every account mapped in this call
            ' gets the same Dt_Cadastro and Dt_Atualizacao.
            Dim dtGeracao As DateTime = Funcoes.Busca_DataHora_Servidor(4)

            ' An empty result skips the loop, and the method returns an empty list.
            If dtPlano.Rows.Count > 0 Then

                For contador As Integer = 0 To dtPlano.Rows.Count - 1

                    ' A NULL in CONTACTB, NR_NATUREZA or X_ATRIBUTO makes its cast throw, which
                    ' ends the loop. A NULL DESCRCONTA or CLASSIFCONTA becomes an empty string.
                    ' Cd_Empresa is the local company, not the Firebird CODIGOEMPRESA.
                    _planoDeContas.Add(New PlanoDeContasQE With {
                                                                .Cd_Conta = CType(dtPlano.Rows(contador)("CONTACTB"), Integer),
                                                                .Cd_Empresa = Variaveis.Codigo_Empresa,
                                                                .Cd_Usuario = Variaveis.Codigo_Usuario,
                                                                .Cd_Usuarioat = Variaveis.Codigo_Usuario,
                                                                .Ds_Conta = dtPlano.Rows(contador)("DESCRCONTA").ToString(),
                                                                .Ds_Classificacao = dtPlano.Rows(contador)("CLASSIFCONTA").ToString(),
                                                                .Ds_Abreviacao = dtPlano.Rows(contador)("APELIDOCONTA"),
                                                                .Dt_Cadastro = dtGeracao,
                                                                .Dt_Atualizacao = dtGeracao,
                                                                .Nr_Nivel = 1,
                                                                .Nr_CpfCnpj = dtPlano.Rows(contador)("NR_CPFCNPJ"),
                                                                .Nr_Natureza = CType(dtPlano.Rows(contador)("NR_NATUREZA"), Char),
                                                                .X_Tipo = If(dtPlano.Rows(contador)("X_TIPO").ToString.Contains("TRUE"), True, False),
                                                                .X_Ativo = True,
                                                                .X_Atributo = Convert.ToInt32(dtPlano.Rows(contador)("X_ATRIBUTO")),
                                                                .Cd_Entidade = Nothing
                                                            })
                Next
            End If

        Catch ex As FirebirdSql.Data.FirebirdClient.FbException
            ' Writes the Firebird error with start, end and elapsed time to the export log before
            ' rethrowing. TotalMinutes and TotalSeconds each express the whole span, so 90 seconds
            ' reads as "1.500000 minutos e 90.000000 segundos".
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim contadorTotalTempo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
            Procedures.Gravar_Log_Exportacao(True, Variaveis.Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name, "Inicio: " & t_inicioArquivo.ToString() & "  Fim: " & t_fimArquivo.ToString() & " Tempo Decorido: " & contadorTotalTempo, False)
            ' The caller receives the original FbException. In the public methods it therefore
            ' reaches the Firebird handler, not the general one.
            Throw
        Catch ex As Exception
            ' Non-Firebird errors, such as a failed cast on a NULL column, are reported here and
            ' not rethrown, so the method still returns the accounts mapped before the failing
            ' row. The StackTrace built from ex starts at the frame where the exception was
            ' thrown, and that frame's file line goes into the message.
            Dim _stExc As New System.Diagnostics.StackTrace(True)

            _stExc = New System.Diagnostics.StackTrace(ex, True)

            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine & "Linha: " & _stExc.GetFrame(0).GetFileLineNumber.ToString(), GetType(Mivorio_Tributario).Name)
        End Try
        Return _planoDeContas
    End Function

    ''' <summary>
    ''' Builds the company's chart of accounts from three queries that use PESSOACONTACTB for the
    ''' person links. X_ATRIBUTO records where a row came from: 0 for the plain account list, 1 for
    ''' accounts named in CONTACTBCLI and 2 for accounts named in CONTACTBFOR. Firebird errors reach
    ''' the caller as a new Exception; other errors are reported, and the list built so far is
    ''' returned.
    ''' </summary>
    Public Function Importar_Plano_Contas_Ctb() As List(Of IPlanoDeContasQE)

        Dim r_listaPlanoContas As New List(Of IPlanoDeContasQE)
        Dim _planoDeContas As New List(Of IPlanoDeContasQE)

        Dim strSqlFornecedor As String = String.Empty
        Dim planoDeContasFornecedor As New List(Of IPlanoDeContasQE)

        Dim strSqlCliente As String = String.Empty
        Dim planoDeContasCliente As New List(Of IPlanoDeContasQE)

        Dim strSqlCCusto As String = String.Empty
        Dim planoDeContasCCusto As New List(Of IPlanoDeContasQE)

        Try

            ' The same status text and loading call are repeated inside each ImportaPlano call.
            frm_Principal.st_Status.Text = "Aguarde... Importando Todos os Planos da Conta Contábil do Mivorio Tributário."
            Application.DoEvents()
            Procedures.Loading_Inicia()
            Procedures.Libera_Memoria()

            ' Selects every account of the company, with no CPF/CNPJ. NATURSALDO '1' maps to 'D'
            ' and any other value, NULL included, maps to 'C'; TIPOCONTA '1' maps to 'TRUE' and
            ' anything else to 'FALSE'. The text ends in "= " because ImportaPlano appends the
            ' company code.
            strSqlFornecedor = " SELECT L.CONTACTB, " &
                                        " L.CODIGOEMPRESA, " &
                                        " (0) AS USUARIO, " &
                                        " (0) AS USUARIOAT, " &
                                        " L.DESCRCONTA, " &
                                        " L.CLASSIFCONTA, " &
                                        " L.APELIDOCONTA, " &
                                        " ('2010-01-01') AS DATA_CADASTRO, " &
                                        " ('2010-01-01') AS DATA_ATUALIZACAO, " &
                                        " (1) AS NR_NIVEL, " &
                                        " (NULL) AS NR_CPFCNPJ, " &
                                        " CASE L.NATURSALDO WHEN '1' THEN 'D' ELSE 'C' END AS NR_NATUREZA, " &
                                        " CASE L.TIPOCONTA WHEN '1' THEN 'TRUE' ELSE 'FALSE' END AS X_TIPO, " &
                                        " ('TRUE') AS X_ATIVO, " &
                                        " (0) AS X_ATRIBUTO " &
                                        "   FROM PLANOESPEC L " &
                                        "       WHERE L.CODIGOEMPRESA = "

            planoDeContasFornecedor = ImportaPlano(strSqlFornecedor, Variaveis.Codigo_Empresa_Mivorio_Tributario)

            ' Joins each account to the persons whose CONTACTBCLI points at it and takes the
            ' person's INSCRFEDERAL as NR_CPFCNPJ. DISTINCT covers all selected columns, so an
            ' account linked to two persons with different INSCRFEDERAL still yields two rows.
            strSqlCliente = " SELECT DISTINCT L.CONTACTB, " &
                                        " L.CODIGOEMPRESA, " &
                                        " (0) AS USUARIO, " &
                                        " (0) AS USUARIOAT, " &
                                        " L.DESCRCONTA, " &
                                        " L.CLASSIFCONTA, " &
                                        " L.APELIDOCONTA, " &
                                        " ('2010-01-01') AS DATA_CADASTRO, " &
                                        " ('2010-01-01') AS DATA_ATUALIZACAO, " &
                                        " (1) AS NR_NIVEL, " &
                                        " U.INSCRFEDERAL AS NR_CPFCNPJ, " &
                                        " CASE L.NATURSALDO WHEN '1' THEN 'D' ELSE 'C' END AS NR_NATUREZA, " &
                                        " CASE L.TIPOCONTA WHEN '1' THEN 'TRUE' ELSE 'FALSE' END AS X_TIPO, " &
                                        " ('TRUE') AS X_ATIVO, " &
                                        " (1) AS X_ATRIBUTO " &
                                        "   FROM PLANOESPEC L " &
                                        "     JOIN PESSOACONTACTB K " &
                                        "       ON L.CODIGOEMPRESA=K.CODIGOEMPRESA " &
                                        "       AND L.CONTACTB = K.CONTACTBCLI " &
                                        "   JOIN PESSOA U " &
                                        "     ON K.CODIGOPESSOA=U.CODIGOPESSOA " &
                                        " WHERE L.CODIGOEMPRESA = "

            planoDeContasCliente = ImportaPlano(strSqlCliente, Variaveis.Codigo_Empresa_Mivorio_Tributario)

            ' _planoDeContas collects only the linked rows, those with attribute 1 first and
            ' attribute 2 after them; these rows take precedence over the plain list.
            _planoDeContas.AddRange(planoDeContasCliente.ToList())

            ' Same join on CONTACTBFOR with X_ATRIBUTO 2 but without DISTINCT, so one row comes
            ' back per matching link row unless the key merge in ImportaPlano folds them together.
            strSqlCCusto = " SELECT L.CONTACTB, " &
                                            " L.CODIGOEMPRESA, " &
                                            " (0) AS USUARIO, " &
                                            " (0) AS USUARIOAT, " &
                                            " L.DESCRCONTA, " &
                                            " L.CLASSIFCONTA, " &
                                            " L.APELIDOCONTA, " &
                                            " ('2010-01-01') AS DATA_CADASTRO, " &
                                            " ('2010-01-01') AS DATA_ATUALIZACAO, " &
                                            " (1) AS NR_NIVEL, " &
                                            " U.INSCRFEDERAL AS NR_CPFCNPJ, " &
                                            " CASE L.NATURSALDO WHEN '1' THEN 'D' ELSE 'C' END AS NR_NATUREZA, " &
                                            " CASE L.TIPOCONTA WHEN '1' THEN 'TRUE' ELSE 'FALSE' END AS X_TIPO, " &
                                            " ('TRUE') AS X_ATIVO, " &
                                            " (2) AS X_ATRIBUTO " &
                                        "   FROM PLANOESPEC L " &
                                        "     JOIN PESSOACONTACTB K " &
                                        "       ON L.CODIGOEMPRESA=K.CODIGOEMPRESA " &
                                        "       AND L.CONTACTB = K.CONTACTBFOR " &
                                        "   JOIN PESSOA U " &
                                        "     ON K.CODIGOPESSOA=U.CODIGOPESSOA " &
                                        " WHERE L.CODIGOEMPRESA = "

            planoDeContasCCusto = ImportaPlano(strSqlCCusto, Variaveis.Codigo_Empresa_Mivorio_Tributario)

            _planoDeContas.AddRange(planoDeContasCCusto.ToList())

            ' A plain account is kept only if no linked row has its number. Example: the plain
            ' list has 10, 20 and 30, CONTACTBCLI names 20, and CONTACTBFOR names 30 for two
            ' persons. Only 10 survives from the plain list, with attribute 0.
            For Each conta In planoDeContasFornecedor
                Dim param As IPlanoDeContasQE
                param = conta
                ' Where scans the whole linked list for each plain account, so the work grows with
                ' the product of the two list sizes.
                If _planoDeContas.Where(Function(x) x.Cd_Conta = param.Cd_Conta).ToList.Count = 0 Then
                    r_listaPlanoContas.Add(param)
                End If
            Next
            ' The linked rows go after the kept plain ones. An account named in both link columns
            ' appears once for each linked row; in the example this gives 10, 20 (1), 30 (2), 30
            ' (2).
            r_listaPlanoContas.AddRange(_planoDeContas)
            ' OrderBy is stable, so for equal Cd_Conta values the CONTACTBCLI rows stay ahead of
            ' the CONTACTBFOR rows.
            r_listaPlanoContas = r_listaPlanoContas.ToList().OrderBy(Function(x) (x.Cd_Conta)).ToList()

        Catch ex As FirebirdSql.Data.FirebirdClient.FbException
            ' This catch also receives the FbException that ImportaPlano rethrows, so such an
            ' error is written to the export log twice. The time here is measured from the start
            ' field set by the latest ImportaPlano call.
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim contadorTotalTempo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
            Procedures.Gravar_Log_Exportacao(True, Variaveis.Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name, "Inicio: " & t_inicioArquivo.ToString() & "  Fim: " & t_fimArquivo.ToString() & " Tempo Decorrido: " & contadorTotalTempo, False)
            ' The new Exception carries the FbException's message, but its inner exception is the
            ' FbException's own inner exception rather than the FbException itself. It leaves the
            ' method because an exception thrown inside a Catch block is not handled by the
            ' sibling Catch.
            Throw New Exception(ex.Message, ex.InnerException)
        Catch ex As Exception

            ' Reached by non-Firebird errors raised directly in this method. Mapping failures
            ' inside ImportaPlano never arrive here, because that method reports them itself and
            ' returns normally.
            Dim _stExc As New System.Diagnostics.StackTrace(True)

            _stExc = New System.Diagnostics.StackTrace(ex, True)

            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine & "Linha: " & _stExc.GetFrame(0).GetFileLineNumber.ToString(), GetType(Mivorio_Tributario).Name)
        End Try
        ' After such an error this holds whatever was added before it, which is empty unless the
        ' failure came during the merge or the sort.
        Return r_listaPlanoContas
    End Function

    ''' <summary>
    ''' Same three-query merge as Importar_Plano_Contas_Ctb, but the person links come from
    ''' GRUPESSOACONTACTB. In these joins a link row is matched only by account number, because the
    ''' ON clause compares L.CODIGOEMPRESA with the company code rather than with K.CODIGOEMPRESA.
    ''' </summary>
    Public Function Importar_Plano_Contas_Ctb_Grupo() As List(Of IPlanoDeContasQE)

        Dim r_listaPlanoContas As New List(Of IPlanoDeContasQE)
        Dim _planoDeContas As New List(Of IPlanoDeContasQE)

        Dim strSqlFornecedor As String = String.Empty
        Dim planoDeContasFornecedor As New List(Of IPlanoDeContasQE)

        Dim strSqlCliente As String = String.Empty
        Dim planoDeContasCliente As New List(Of IPlanoDeContasQE)

        Dim strSqlCCusto As String = String.Empty
        Dim planoDeContasCCusto As New List(Of IPlanoDeContasQE)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Importando Todos os Planos da Conta Contábil do Mivorio Tributário."
            Application.DoEvents()
            Procedures.Loading_Inicia()
            Procedures.Libera_Memoria()

            ' Identical to the unfiltered query of Importar_Plano_Contas_Ctb. It yields the
            ' attribute 0 rows that linked rows override.
            strSqlFornecedor = " SELECT L.CONTACTB, " &
                                        " L.CODIGOEMPRESA, " &
                                        " (0) AS USUARIO, " &
                                        " (0) AS USUARIOAT, " &
                                        " L.DESCRCONTA, " &
                                        " L.CLASSIFCONTA, " &
                                        " L.APELIDOCONTA, " &
                                        " ('2010-01-01') AS DATA_CADASTRO, " &
                                        " ('2010-01-01') AS DATA_ATUALIZACAO, " &
                                        " (1) AS NR_NIVEL, " &
                                        " (NULL) AS NR_CPFCNPJ, " &
                                        " CASE L.NATURSALDO WHEN '1' THEN 'D' ELSE 'C' END AS NR_NATUREZA, " &
                                        " CASE L.TIPOCONTA WHEN '1' THEN 'TRUE' ELSE 'FALSE' END AS X_TIPO, " &
                                        " ('TRUE') AS X_ATIVO, " &
                                        " (0) AS X_ATRIBUTO " &
                                        "   FROM PLANOESPEC L " &
                                        "       WHERE L.CODIGOEMPRESA = "

            planoDeContasFornecedor = ImportaPlano(strSqlFornecedor, Variaveis.Codigo_Empresa_Mivorio_Tributario)

            ' The company code is concatenated into the ON clause here, and ImportaPlano also
            ' appends it to the WHERE clause, so both conditions compare L.CODIGOEMPRESA with the
            ' same value.
            strSqlCliente = " SELECT DISTINCT L.CONTACTB, " &
                                        " L.CODIGOEMPRESA, " &
                                        " (0) AS USUARIO, " &
                                        " (0) AS USUARIOAT, " &
                                        " L.DESCRCONTA, " &
                                        " L.CLASSIFCONTA, " &
                                        " L.APELIDOCONTA, " &
                                        " ('2010-01-01') AS DATA_CADASTRO, " &
                                        " ('2010-01-01') AS DATA_ATUALIZACAO, " &
                                        " (1) AS NR_NIVEL, " &
                                        " U.INSCRFEDERAL AS NR_CPFCNPJ, " &
                                        " CASE L.NATURSALDO WHEN '1' THEN 'D' ELSE 'C' END AS NR_NATUREZA, " &
                                        " CASE L.TIPOCONTA WHEN '1' THEN 'TRUE' ELSE 'FALSE' END AS X_TIPO, " &
                                        " ('TRUE') AS X_ATIVO, " &
                                        " (1) AS X_ATRIBUTO " &
                                        "   FROM PLANOESPEC L " &
                                        "     JOIN GRUPESSOACONTACTB K " &
                                        "       ON L.CODIGOEMPRESA= " & Variaveis.Codigo_Empresa_Mivorio_Tributario &
                                        "       AND L.CONTACTB = K.CONTACTBCLI " &
                                        "   JOIN PESSOA U " &
                                        "     ON K.CODIGOPESSOA=U.CODIGOPESSOA " &
                                        " WHERE L.CODIGOEMPRESA = "

            planoDeContasCliente = ImportaPlano(strSqlCliente, Variaveis.Codigo_Empresa_Mivorio_Tributario)

            _planoDeContas.AddRange(planoDeContasCliente.ToList())

            ' The CONTACTBFOR counterpart, with X_ATRIBUTO 2 and no DISTINCT, so each matching
            ' GRUPESSOACONTACTB row can produce its own row.
            strSqlCCusto = " SELECT L.CONTACTB, " &
                                            " L.CODIGOEMPRESA, " &
                                            " (0) AS USUARIO, " &
                                            " (0) AS USUARIOAT, " &
                                            " L.DESCRCONTA, " &
                                            " L.CLASSIFCONTA, " &
                                            " L.APELIDOCONTA, " &
                                            " ('2010-01-01') AS DATA_CADASTRO, " &
                                            " ('2010-01-01') AS DATA_ATUALIZACAO, " &
                                            " (1) AS NR_NIVEL, " &
                                            " U.INSCRFEDERAL AS NR_CPFCNPJ, " &
                                            " CASE L.NATURSALDO WHEN '1' THEN 'D' ELSE 'C' END AS NR_NATUREZA, " &
                                            " CASE L.TIPOCONTA WHEN '1' THEN 'TRUE' ELSE 'FALSE' END AS X_TIPO, " &
                                            " ('TRUE') AS X_ATIVO, " &
                                            " (2) AS X_ATRIBUTO " &
                                        "   FROM PLANOESPEC L " &
                                        "     JOIN GRUPESSOACONTACTB K " &
                                        "       ON L.CODIGOEMPRESA= " & Variaveis.Codigo_Empresa_Mivorio_Tributario &
                                        "       AND L.CONTACTB = K.CONTACTBFOR " &
                                        "   JOIN PESSOA U " &
                                        "     ON K.CODIGOPESSOA=U.CODIGOPESSOA " &
                                        " WHERE L.CODIGOEMPRESA = "

            planoDeContasCCusto = ImportaPlano(strSqlCCusto, Variaveis.Codigo_Empresa_Mivorio_Tributario)

            _planoDeContas.AddRange(planoDeContasCCusto.ToList())

            ' Same precedence rule as above: a plain account survives only when no
            ' GRUPESSOACONTACTB-linked row shares its Cd_Conta.
            For Each conta In planoDeContasFornecedor
                Dim param As IPlanoDeContasQE
                param = conta
                If _planoDeContas.Where(Function(x) x.Cd_Conta = param.Cd_Conta).ToList.Count = 0 Then
                    r_listaPlanoContas.Add(param)
                End If
            Next
            ' The linked rows are appended and the whole list is sorted by Cd_Conta, exactly as in
            ' the other public method, keeping client-link rows ahead of supplier-link rows for
            ' equal numbers.
            r_listaPlanoContas.AddRange(_planoDeContas)
            r_listaPlanoContas = r_listaPlanoContas.ToList().OrderBy(Function(x) (x.Cd_Conta)).ToList()

        Catch ex As FirebirdSql.Data.FirebirdClient.FbException
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim contadorTotalTempo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
            Procedures.Gravar_Log_Exportacao(True, Variaveis.Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name, "Inicio: " & t_inicioArquivo.ToString() & "  Fim: " & t_fimArquivo.ToString() & " Tempo Decorrido: " & contadorTotalTempo, False)
            ' As in the other public method, the caller receives a plain Exception whose inner
            ' exception is the FbException's own inner exception.
            Throw New Exception(ex.Message, ex.InnerException)
        Catch ex As Exception

            Dim _stExc As New System.Diagnostics.StackTrace(True)

            _stExc = New System.Diagnostics.StackTrace(ex, True)

            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine & "Linha: " & _stExc.GetFrame(0).GetFileLineNumber.ToString(), GetType(Mivorio_Tributario).Name)
        End Try
        Return r_listaPlanoContas
    End Function

#End Region

End Class

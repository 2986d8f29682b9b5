' Reads tax-integration settings and a purchase value for the current company.
' BuscarValorPR_STMaterial asks the enterprise repository for the PR_ST of a material's newest
' entry invoice. The other two methods query the Firebird configuration database: one for whether
' a default person group is used, the other for that group's code. Both Firebird methods update
' the main form's status bar, start the loading indicator and stamp t_inicioArquivo before
' querying, so their Firebird handlers can log elapsed time. A Firebird error is logged and
' rethrown; any other error goes to Procedures.Trata_Erros and is not rethrown.
Imports FirebirdSql.Data.FirebirdClient
Imports System.Data.Common
Imports TalneTix.DBO

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Returns the PR_ST of the most recent entry invoice with status 2 for this material in the
    ''' current branch and company, or 0 when that column is null.
    ''' </summary>
    Public Function BuscarValorPR_STMaterial(codigoMaterial As String) As Decimal
        Dim consulta As New System.Text.StringBuilder

        consulta.AppendLine("SELECT TOP 1 ISNULL(PR_ST, 0)")
        consulta.AppendLine(vbTab & "FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA")
        consulta.AppendLine("JOIN TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS ")
        consulta.AppendLine(vbTab & "ON TBL_COMPRAS_NOTAFISCAL_ENTRADA.CD_ENTRADA = TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS.CD_ENTRADA")
        consulta.AppendLine("WHERE CD_STATUS = 2")
        ' Parsing and writing back with the invariant culture keeps the SQL literal independent of
        ' the machine's culture; for example "00150" becomes 150. Text that is not a number throws
        ' FormatException before any query runs.
        Dim materialNumerico As Decimal = Decimal.Parse(codigoMaterial, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture)
        consulta.AppendLine($"AND CD_MATERIAL = {materialNumerico.ToString(System.Globalization.CultureInfo.InvariantCulture)}")
        consulta.AppendLine($"AND CD_FILIAL = {Variaveis.Codigo_Filial}")
        consulta.AppendLine($"AND CD_EMPRESA = {Variaveis.Codigo_Empresa}")
        ' Together with TOP 1, the descending entry date keeps only the newest invoice.
        consulta.AppendLine("ORDER BY DT_ENTRADA DESC")

        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Decimal)(consulta.ToString)
    End Function

    ''' <summary>
    ''' Stores the group code in GrupoPessoaPadraoCodigo only when a row is found; otherwise the
    ''' field keeps its previous value.
    ''' </summary>
    Friend Sub SetGrupoPessoaPadrao(codigoEmpresaMivorio As String)
        Dim Str_Sql_Query As String = String.Empty
        Dim Ds_DataSet As DataSet = Nothing

        Try

            frm_Principal.st_Status.Text = "Aguarde... Buscando Código de Grupo do Mivorio Tributário."
            ' Lets the form repaint the status text before the blocking query runs.
            Application.DoEvents()

            Loading_Inicia()
            Libera_Memoria()
            t_inicioArquivo = Now

            Str_Sql_Query = "SELECT CODIGOGRUPESSOA FROM CFGPLANOESPEC WHERE CODIGOEMPRESA = @CODIGOEMPRESA"

            Dim Da_Adaptador As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(Str_Sql_Query)
            ' The company code is bound as a parameter rather than written into the SQL text.
            Dim Prm_CodigoEmpresa As DbParameter = Da_Adaptador.SelectCommand.CreateParameter()
            Prm_CodigoEmpresa.ParameterName = "@CODIGOEMPRESA"
            Prm_CodigoEmpresa.Value = codigoEmpresaMivorio
            Da_Adaptador.SelectCommand.Parameters.Add(Prm_CodigoEmpresa)

            Ds_DataSet = New System.Data.DataSet
            ' FillSchema loads column types from the source before Fill adds the rows.
            Da_Adaptador.FillSchema(Ds_DataSet, System.Data.SchemaType.Source, "CFGPLANOESPEC")
            Da_Adaptador.Fill(Ds_DataSet, "CFGPLANOESPEC")

            Dim Dt_Tabela As DataTable = Ds_DataSet.Tables("CFGPLANOESPEC")

            If (Dt_Tabela.Rows.Count > 0) Then
                GrupoPessoaPadraoCodigo = CStr(Dt_Tabela.Rows(0).Item("CODIGOGRUPESSOA"))
            End If

        Catch ex As FbException
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            ' Both totals measure the same span, so 90 seconds reads "1.500000 minutos e 90.000000
            ' segundos".
            Dim msg As String = _
            t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & _
            t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
            Procedures.Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & msg, False)
            ' The new exception carries the original message and the original's inner exception.
            ' It leaves the method, because the next Catch does not handle exceptions thrown from
            ' this one.
            Throw New Exception(ex.Message, ex.InnerException)

        Catch ex As Exception
            Dim stackTrace As StackTrace = New StackTrace(True)
            ' Building the trace from the exception makes frame 0 the frame that threw; its line
            ' number is 0 when no debug symbols are available.
            stackTrace = New StackTrace(ex, True)

            Procedures.Trata_Erros(ex.Message & vbNewLine & _
                                     "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & _
                                     "Linha: " & stackTrace.GetFrame(0).GetFileLineNumber().ToString(), GetType(Mivorio_Tributario).Name)

        End Try

    End Sub

    ''' <summary>
    ''' Returns False when no configuration row exists or when a non-Firebird error is handled
    ''' below.
    ''' </summary>
    Friend Function IsGrupoPessoaPadrao(codigo_Empresa_Mivorio_Tributario As Long) As Boolean
        Dim Str_Sql_Query As String = String.Empty
        Dim usaGrupoPadrao As Boolean = False
        Dim Ds_DataSet As DataSet = Nothing

        Try

            frm_Principal.st_Status.Text = "Aguarde... Buscando Configuração de Grupo do Mivorio Tributário."
            Application.DoEvents()

            Loading_Inicia()
            Libera_Memoria()
            t_inicioArquivo = Now

            Str_Sql_Query = $"SELECT USAGRUPESSOAPADRAO FROM CFGEMPRESAGEM WHERE CODIGOEMPRESA = {codigo_Empresa_Mivorio_Tributario}"

            Dim Da_Adaptador As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(Str_Sql_Query)

            Ds_DataSet = New System.Data.DataSet
            Da_Adaptador.FillSchema(Ds_DataSet, System.Data.SchemaType.Source, "CFGEMPRESAGEM")
            Da_Adaptador.Fill(Ds_DataSet, "CFGEMPRESAGEM")

            Dim Dt_Tabela As DataTable = Ds_DataSet.Tables("CFGEMPRESAGEM")

            If (Dt_Tabela.Rows.Count > 0) Then
                ' CBool turns a nonzero numeric value into True. A DBNull here raises
                ' InvalidCastException, which the general Catch handles, leaving the result False.
                usaGrupoPadrao = CBool(Dt_Tabela.Rows(0).Item("USAGRUPESSOAPADRAO"))
            End If

        Catch ex As FbException
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim msg As String = _
            t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & _
            t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
            Procedures.Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & msg, False)
            Throw New Exception(ex.Message, ex.InnerException)

        Catch ex As Exception
            Dim stackTrace As StackTrace = New StackTrace(True)
            stackTrace = New StackTrace(ex, True)

            Procedures.Trata_Erros(ex.Message & vbNewLine & _
                                     "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & _
                                     "Linha: " & stackTrace.GetFrame(0).GetFileLineNumber().ToString(), GetType(Mivorio_Tributario).Name)

        End Try

        ' Reached after a normal query or after a handled non-Firebird error.
        Return usaGrupoPadrao
    End Function

End Class

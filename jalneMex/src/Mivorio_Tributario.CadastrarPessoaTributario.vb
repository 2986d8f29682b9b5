' Copies one registered entity from the main database, read through ADODB on Variaveis.CnBanco,
' into the PESSOA table of a Firebird database, and offers two lookups: an accounting account for
' a CPF/CNPJ and a receivable entry code for an invoice. CadastrarPessoaTributario reads the
' entity, probes PESSOA by federal registration, sequence and state, then builds a parameterized
' INSERT or UPDATE. Every parameter is added with the schema-filled PESSOA table passed alongside
' it. Both ADODB methods write progress to Variaveis.st_Status and pump the message loop before
' querying. They catch their own errors and report them through Procedures.Trata_Erros, so callers
' see no exception from them.
Imports Mivorio.Empresarial.Utilitarios
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Text
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Negocios
Imports nMivorio.Configuracoes


Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Upserts one PESSOA row for the entity CodigoEntidade under the registration cnpjRegistro;
    ''' the row is matched on INSCRFEDERAL, SEQUENCIA and SIGLAESTADO. It returns silently when the
    ''' entity is not found.
    ''' </summary>
    Private Sub CadastrarPessoaTributario(ByVal CodigoEntidade As Int64, ByVal cnpjRegistro As String)
        Dim Siglaestado As String = ""
        Dim comando As New StringBuilder
        Dim sql As String
        Dim rec As New ADODB.Recordset

        ' DoEvents lets the status label repaint before the database calls block the UI thread.
        Variaveis.st_Status.Text = "Aguarde... Gerando Pessoas."
        Application.DoEvents()


        Try
            rec.ActiveConnection = Variaveis.CnBanco
            ' 3 is adUseClient; a client-side cursor gives a real RecordCount, which the check
            ' below depends on.
            rec.CursorLocation = 3
            Dim sqlEntidade As New StringBuilder()
            With sqlEntidade
                .AppendLine("SELECT SEL_ENTIDADES.* ,TBL_ENDERECO_CIDADES.X_ESTRANGEIRA")
                .AppendLine("FROM SEL_ENTIDADES")
                .AppendLine("INNER JOIN TBL_ENDERECO_CIDADES ON TBL_ENDERECO_CIDADES.CD_CIDADE = SEL_ENTIDADES.CD_CIDADE")
                .AppendLine(String.Format("WHERE CD_ENTIDADE = {0}", CodigoEntidade))
            End With
            ' 2 and 1 are adOpenDynamic and adLockReadOnly; the recordset is only read.
            rec.Open(sqlEntidade.ToString(), , 2, 1)

            sql = String.Empty

            ' No entity row means nothing to copy; the Finally block still closes the recordset.
            If rec.RecordCount <= 0 Then Exit Sub

            ' For country code 1058 the state comes from the entity's own DS_UF; for any other
            ' country it comes from Get_Estado_Entidade_Firebird. In both branches it is cut to
            ' two characters.
            If rec.Fields("CD_PAIS_BACEN").Value = 1058 Then
                If Not IsDBNull(rec.Fields("DS_UF").Value) Then Siglaestado = Strings.Left(rec.Fields("DS_UF").Value, 2)
                ' A null DS_UF must be matched with IS NULL, because "= NULL" never matches in
                ' SQL; quotes are doubled to keep literals intact.
                Dim filtroEstado As String = If(IsDBNull(rec.Fields("DS_UF").Value), "SIGLAESTADO IS NULL", String.Format("SIGLAESTADO = '{0}'", Replace(Siglaestado, "'", "''")))
                sql = String.Format("SELECT * FROM PESSOA WHERE INSCRFEDERAL = '{0}' AND SEQUENCIA = {1} AND {2}", Replace(cnpjRegistro, "'", "''"), rec.Fields("NR_SEQUENCIAL").Value, filtroEstado)
            Else
                Siglaestado = Strings.Left(Get_Estado_Entidade_Firebird(rec.Fields("CD_PAIS_BACEN").Value), 2)
                sql = String.Format("SELECT * FROM PESSOA WHERE INSCRFEDERAL = '{0}' AND SEQUENCIA = {1} AND SIGLAESTADO = '{2}'", Replace(cnpjRegistro, "'", "''"), rec.Fields("NR_SEQUENCIAL").Value, Replace(Siglaestado, "'", "''"))
            End If

            ' FillSchema runs before Fill so the DataTable carries column metadata even when Fill
            ' returns no rows; that table is then handed to every AdicionarParametro call.
            Dim Rst_Fields As Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(sql)
            Dim ds_Fields As DataSet = New DataSet
            Rst_Fields.FillSchema(ds_Fields, SchemaType.Source, "PESSOA")

            Rst_Fields.Fill(ds_Fields, "PESSOA")
            Dim Tbl_Fields As DataTable
            Tbl_Fields = ds_Fields.Tables("PESSOA")

            ' Zero matching rows selects INSERT, which also supplies CODIGOPESSOA; otherwise
            ' UPDATE rewrites every other column of the matched row.
            If Tbl_Fields.Rows.Count <= 0 Then
                comando.Append("INSERT INTO PESSOA ( ")
                comando.Append("           CODIGOPESSOA, NOMEPESSOA, INSCRFEDERAL, SEQUENCIA, CODIGOMUNIC, CODIGOATIVFEDERAL, FORMADUPLICATAPARCELA, CODIGOUSUARIO, DATAHORALCTO, ")
                comando.Append("           ENDERECOPESSOA, BAIRROENDERPESSOA, SIGLAESTADO, CEPENDERPESSOA, INSCRMUNIC, SUFRAMA, EMAIL, PAGINAINTERNET, LOGRADPESSOA, ")
                comando.Append("           COMPLENDERPESSOA, NUMENDERPESSOA, DDDFONE, NUMEROFONE, TIPOINSCR, PRODUTRURAL, INSCRPROD, INSCRESTAD, TIPOFORNECEDOR, ALIQSIMPLESNACIONAL")
                comando.Append("       ) ")
                comando.Append("VALUES ( ")
                comando.Append("           @CODIGOPESSOA, @NOMEPESSOA, @INSCRFEDERAL, @SEQUENCIA, @CODIGOMUNIC, @CODIGOATIVFEDERAL, @FORMADUPLICATAPARCELA, @CODIGOUSUARIO, @DATAHORALCTO, ")
                comando.Append("           @ENDERECOPESSOA, @BAIRROENDERPESSOA, @SIGLAESTADO, @CEPENDERPESSOA, @INSCRMUNIC, @SUFRAMA, @EMAIL, @PAGINAINTERNET, @LOGRADPESSOA, ")
                comando.Append("           @COMPLENDERPESSOA, @NUMENDERPESSOA, @DDDFONE, @NUMEROFONE, @TIPOINSCR, @PRODUTRURAL, @INSCRPROD, @INSCRESTAD, @TIPOFORNECEDOR, @ALIQSIMPLESNACIONAL ")
                comando.Append("       ) ")
            Else
                comando.Append("UPDATE PESSOA ")
                comando.Append("   SET NOMEPESSOA = @NOMEPESSOA, ")
                comando.Append("       INSCRFEDERAL = @INSCRFEDERAL, ")
                comando.Append("       SEQUENCIA = @SEQUENCIA, ")
                comando.Append("       CODIGOMUNIC = @CODIGOMUNIC, ")
                comando.Append("       CODIGOATIVFEDERAL = @CODIGOATIVFEDERAL, ")
                comando.Append("       FORMADUPLICATAPARCELA = @FORMADUPLICATAPARCELA, ")
                comando.Append("       CODIGOUSUARIO = @CODIGOUSUARIO, ")
                comando.Append("       DATAHORALCTO = @DATAHORALCTO, ")
                comando.Append("       ENDERECOPESSOA = @ENDERECOPESSOA, ")
                comando.Append("       BAIRROENDERPESSOA = @BAIRROENDERPESSOA, ")
                comando.Append("       SIGLAESTADO = @SIGLAESTADO, ")
                comando.Append("       CEPENDERPESSOA = @CEPENDERPESSOA, ")
                comando.Append("       INSCRMUNIC = @INSCRMUNIC, ")
                comando.Append("       SUFRAMA = @SUFRAMA, ")
                comando.Append("       EMAIL = @EMAIL, ")
                comando.Append("       PAGINAINTERNET = @PAGINAINTERNET, ")
                comando.Append("       LOGRADPESSOA = @LOGRADPESSOA, ")
                comando.Append("       COMPLENDERPESSOA = @COMPLENDERPESSOA, ")
                comando.Append("       NUMENDERPESSOA = @NUMENDERPESSOA, ")
                comando.Append("       DDDFONE = @DDDFONE, ")
                comando.Append("       NUMEROFONE = @NUMEROFONE, ")
                comando.Append("       TIPOINSCR = @TIPOINSCR, ")
                comando.Append("       PRODUTRURAL = @PRODUTRURAL, ")
                comando.Append("       INSCRPROD = @INSCRPROD, ")
                comando.Append("       INSCRESTAD = @INSCRESTAD, ")
                comando.Append("       TIPOFORNECEDOR = @TIPOFORNECEDOR, ")
                comando.Append("       ALIQSIMPLESNACIONAL = @ALIQSIMPLESNACIONAL ")
                ' The WHERE reuses the same parameters as the SET, so the key columns are
                ' rewritten with the values they are matched on.
                comando.Append(" WHERE INSCRFEDERAL = @INSCRFEDERAL ")
                comando.Append("   AND SEQUENCIA = @SEQUENCIA ")
                ' IS NOT DISTINCT FROM treats two nulls as equal, matching the IS NULL probe used
                ' when DS_UF is null.
                comando.Append("   AND SIGLAESTADO IS NOT DISTINCT FROM @SIGLAESTADO")
            End If

            Dim objCmd As Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(comando.ToString())

            ' Only the INSERT text contains @CODIGOPESSOA, so the new code from
            ' Get_Max_Pessoa_Firebird is requested only when no row exists.
            If Tbl_Fields.Rows.Count <= 0 Then
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CODIGOPESSOA", Get_Max_Pessoa_Firebird(), Tbl_Fields)
            End If
            ' Strings.Left truncates each text to a fixed width (here 50) and returns the whole
            ' string when it is shorter.
            ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@NOMEPESSOA", Strings.Left(rec.Fields("DS_ENTIDADE").Value, 50), Tbl_Fields)
            ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@INSCRFEDERAL", cnpjRegistro, Tbl_Fields)
            ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@SEQUENCIA", rec.Fields("NR_SEQUENCIAL").Value, Tbl_Fields)
            ' The municipality lookup depends on Siglaestado computed above, so the state must be
            ' resolved first; for a 1058 entity with null DS_UF it receives "".
            ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CODIGOMUNIC", Get_Municipio_Firebird(CInt(rec.Fields("CD_RAIS").Value), Siglaestado), Tbl_Fields)
            ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CODIGOATIVFEDERAL", System.DBNull.Value, Tbl_Fields)
            ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@FORMADUPLICATAPARCELA", System.DBNull.Value, Tbl_Fields)
            ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CODIGOUSUARIO", 0, Tbl_Fields)
            ' The entry timestamp comes from Dt_Servidor; CODIGOUSUARIO is fixed at 0.
            ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@DATAHORALCTO", Dt_Servidor, Tbl_Fields)
            ' Each optional address field follows one pattern: a null source becomes DBNull,
            ' otherwise the value is truncated to its width.
            If Not IsDBNull(rec.Fields("DS_ENDERECO").Value) = True Then
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@ENDERECOPESSOA", Strings.Left(rec.Fields("DS_ENDERECO").Value, 40), Tbl_Fields)
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@ENDERECOPESSOA", System.DBNull.Value, Tbl_Fields)
            End If
            If Not IsDBNull(rec.Fields("DS_BAIRRO").Value) = True Then
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@BAIRROENDERPESSOA", Strings.Left(rec.Fields("DS_BAIRRO").Value, 30), Tbl_Fields)
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@BAIRROENDERPESSOA", System.DBNull.Value, Tbl_Fields)
            End If
            ' Recomputes the state with the same branching as the probe query, so the stored value
            ' equals the one the UPDATE matches on.
            If rec.Fields("CD_PAIS_BACEN").Value = 1058 Then
                If Not IsDBNull(rec.Fields("DS_UF").Value) = True Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@SIGLAESTADO", Strings.Left(rec.Fields("DS_UF").Value, 2), Tbl_Fields)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@SIGLAESTADO", System.DBNull.Value, Tbl_Fields)
                End If
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@SIGLAESTADO", Strings.Left(Get_Estado_Entidade_Firebird(rec.Fields("CD_PAIS_BACEN").Value), 2), Tbl_Fields)
            End If
            If Not IsDBNull(rec.Fields("NR_CEP").Value) = True Then
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CEPENDERPESSOA", Strings.Left(rec.Fields("NR_CEP").Value, 10), Tbl_Fields)
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CEPENDERPESSOA", System.DBNull.Value, Tbl_Fields)
            End If
            If Not IsDBNull(rec.Fields("NR_INSCMUNICIPAL").Value) = True Then
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@INSCRMUNIC", Strings.Left(rec.Fields("NR_INSCMUNICIPAL").Value, 25), Tbl_Fields)
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@INSCRMUNIC", System.DBNull.Value, Tbl_Fields)
            End If
            If Not IsDBNull(rec.Fields("NR_IE_SUFRAMA").Value) = True Then
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@SUFRAMA", Strings.Left(rec.Fields("NR_IE_SUFRAMA").Value, 9), Tbl_Fields)
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@SUFRAMA", System.DBNull.Value, Tbl_Fields)
            End If
            If Not IsDBNull(rec.Fields("DS_EMAIL").Value) = True Then
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@EMAIL", Strings.Left(rec.Fields("DS_EMAIL").Value, 100), Tbl_Fields)
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@EMAIL", System.DBNull.Value, Tbl_Fields)
            End If
            If Not IsDBNull(rec.Fields("DS_HOME_PAGE").Value) = True Then
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@PAGINAINTERNET", Strings.Left(rec.Fields("DS_HOME_PAGE").Value, 100), Tbl_Fields)
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@PAGINAINTERNET", System.DBNull.Value, Tbl_Fields)
            End If
            ' DS_COMPLEMENTO feeds both LOGRADPESSOA (first 15 chars) and COMPLENDERPESSOA (first
            ' 20 chars).
            If Not IsDBNull(rec.Fields("DS_COMPLEMENTO").Value) = True Then
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@LOGRADPESSOA", Strings.Left(rec.Fields("DS_COMPLEMENTO").Value, 15), Tbl_Fields)
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@LOGRADPESSOA", System.DBNull.Value, Tbl_Fields)
            End If
            If Not IsDBNull(rec.Fields("DS_COMPLEMENTO").Value) = True Then
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@COMPLENDERPESSOA", Strings.Left(rec.Fields("DS_COMPLEMENTO").Value, 20), Tbl_Fields)
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@COMPLENDERPESSOA", System.DBNull.Value, Tbl_Fields)
            End If
            ' IsNumeric is False for DBNull and for text such as "S/N", so those give a null
            ' street number.
            If IsNumeric(rec.Fields("NR_NUMERO").Value) = True Then
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@NUMENDERPESSOA", rec.Fields("NR_NUMERO").Value, Tbl_Fields)
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@NUMENDERPESSOA", System.DBNull.Value, Tbl_Fields)
            End If
            If IsNumeric(rec.Fields("NR_DDD").Value) = True Then
                ' Keeps at most the first three characters; for example "0119" becomes "011".
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@DDDFONE", Mid(rec.Fields("NR_DDD").Value, 1, 3), Tbl_Fields)
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@DDDFONE", System.DBNull.Value, Tbl_Fields)
            End If
            If Not IsDBNull(rec.Fields("NR_TELEFONE").Value) = True Then
                ' Hyphens are removed and the first 8 characters must be numeric; "3333-4444"
                ' becomes "33334444", while "(11) 3333-4444" yields "(11) 333" and is stored as
                ' null.
                If IsNumeric(Mid(Replace(rec.Fields("NR_TELEFONE").Value, "-", ""), 1, 8)) = True Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@NUMEROFONE", Mid(Replace(rec.Fields("NR_TELEFONE").Value, "-", ""), 1, 8), Tbl_Fields)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@NUMEROFONE", System.DBNull.Value, Tbl_Fields)
                End If
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@NUMEROFONE", System.DBNull.Value, Tbl_Fields)
            End If
            ' A foreign city gives type 4. Otherwise an 18-character registration, the length of a
            ' punctuated CNPJ such as 12.345.678/0001-90, gives 2, and any other length gives 1.
            If rec.Fields("X_ESTRANGEIRA").Value = True Then
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@TIPOINSCR", 4, Tbl_Fields)
            Else
                If Len(cnpjRegistro) = 18 Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@TIPOINSCR", 2, Tbl_Fields)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@TIPOINSCR", 1, Tbl_Fields)
                End If
            End If
            ' The rural producer flag is stored as 1 or 0.
            If rec.Fields("X_PRODUTOR_RURAL").Value = True Then
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@PRODUTRURAL", 1, Tbl_Fields)
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@PRODUTRURAL", 0, Tbl_Fields)
            End If
            ' NR_IE goes to INSCRPROD for rural producers and to INSCRESTAD otherwise; the other
            ' column is set to null, so at most one of the two is filled.
            If rec.Fields("X_PRODUTOR_RURAL").Value = True Then
                If Not IsDBNull(rec.Fields("NR_IE").Value) = True Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@INSCRPROD", Strings.Left(rec.Fields("NR_IE").Value, 25), Tbl_Fields)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@INSCRPROD", System.DBNull.Value, Tbl_Fields)
                End If
            Else
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@INSCRPROD", System.DBNull.Value, Tbl_Fields)
            End If
            If rec.Fields("X_PRODUTOR_RURAL").Value = True Then
                ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@INSCRESTAD", System.DBNull.Value, Tbl_Fields)
            Else
                If Not IsDBNull(rec.Fields("NR_IE").Value) = True Then
                    ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@INSCRESTAD", Strings.Left(rec.Fields("NR_IE").Value, 25), Tbl_Fields)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@INSCRESTAD", System.DBNull.Value, Tbl_Fields)
                End If
            End If

            ' TIPOFORNECEDOR is passed through unchanged, including a null.
            ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@TIPOFORNECEDOR", rec.Fields("TIPOFORNECEDOR").Value, Tbl_Fields)
            ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@ALIQSIMPLESNACIONAL", 0, Tbl_Fields)

            ' One statement performs either the insert or the update.
            ConexaoBancoDadosFireBird.ExecutarComando(objCmd)

        Catch ex As Exception
            ' Frame 0 of the exception's trace is where it was thrown; its line number is 0 when
            ' no debug symbols are available.
            Dim st As New StackTrace(ex, True)
            ' The error is reported and swallowed, so the caller cannot tell a failed upsert from
            ' a successful one.
            Procedures.Trata_Erros(ex.Message & vbNewLine & _
                                   "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine & _
                                   "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString, _
                                   GetType(Mivorio_Tributario).Name)

        Finally
            ' 1 is adStateOpen; the recordset is closed only when open, since closing an already
            ' closed recordset raises an error.
            If rec.State = 1 Then rec.Close()
            rec = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Finds the accounting account for a CPF/CNPJ under the current Codigo_Empresa and writes it
    ''' into PlanoContas, which is passed ByRef. It returns True only when a row was found. Errors
    ''' are reported and also give False.
    ''' </summary>
    Private Function CarregarPlanoContas(ByRef PlanoContas As PlanoContas, ByVal CPFCNPJ As String, ByVal PessoaTipoCliente As Boolean, ByVal UtilizarContaContabilMatrizFilial As Boolean) As Boolean
        Dim rec As New ADODB.Recordset
        Variaveis.st_Status.Text = String.Format("Aguarde... Pesquisando Conta Contábil {0}.", CPFCNPJ)
        Application.DoEvents()
        Dim cpfCnpjQuery As String = String.Empty
        Dim CodigoEmpresaQuery As String = String.Empty
        ' A client is X_ATRIBUTO 1 and any other party is 2.
        Dim TipoPessoa As String = CStr(IIf(PessoaTipoCliente, "X_ATRIBUTO = 1", "X_ATRIBUTO = 2"))

        ' Longer than 14 characters is taken as a punctuated CNPJ. With the matrix/branch option
        ' it matches on the first 10 characters, so "12.345.678/0001-90" becomes LIKE
        ' '%12.345.678%' and hits every branch sharing that root; without the option the match is
        ' exact.
        If CPFCNPJ.Length > 14 Then
            cpfCnpjQuery = CStr(IIf(UtilizarContaContabilMatrizFilial = True,
                      String.Format("NR_CPFCNPJ Like '%{0}%'", Replace(Strings.Mid(CPFCNPJ, 1, 10), "'", "''")),
                      String.Format("NR_CPFCNPJ = '{0}'", Replace(CPFCNPJ, "'", "''"))))
        Else
            ' Without wildcards this LIKE acts as equality, unless the value itself contains % or
            ' _.
            cpfCnpjQuery = String.Format("NR_CPFCNPJ like '{0}'", Replace(CPFCNPJ, "'", "''"))
        End If

        Dim encontrada As Boolean = False
        Dim Query As New StringBuilder()
        ' CodigoEmpresaQuery is still empty here, so it adds nothing. TOP(1) without ORDER BY does
        ' not fix which row is returned when several match.
        Query.Append(String.Format("SELECT TOP(1) CD_CONTA, CD_CONTA_VINCULADA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE ({0} And {1} And CD_EMPRESA = {2} {3})", cpfCnpjQuery, TipoPessoa, Codigo_Empresa, CodigoEmpresaQuery))

        Try
            rec.ActiveConnection = Variaveis.CnBanco
            rec.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            rec.Open(Query.ToString, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            ' The text has already been sent by Open, so clearing the builder does not affect the
            ' query.
            Query.Clear()
            If rec.RecordCount > 0 Then
                PlanoContas.CodigoContaEmpresarial = CInt(rec.Fields("CD_CONTA").Value)
                ' A null linked account leaves CodigoContaVinculada as it was in the caller's
                ' object.
                If Not IsDBNull(rec.Fields("CD_CONTA_VINCULADA").Value) Then PlanoContas.CodigoContaVinculada = CInt(rec.Fields("CD_CONTA_VINCULADA").Value)
                encontrada = True
            End If

        Catch ex As Exception
            Dim st As New StackTrace(ex, True)
            Procedures.Trata_Erros(String.Format("{0}{1}Natureza do Evento {2}{3}Linha: {4}", ex.Message, vbCrLf, System.Reflection.MethodInfo.GetCurrentMethod.Name, vbCrLf, st.GetFrame(0).GetFileLineNumber().ToString), _
                                   GetType(Mivorio_Tributario).Name)
        Finally
            ' Same close-if-open guard as in the upsert; it runs on success and on error.
            If rec.State = 1 Then rec.Close()
            rec = Nothing
        End Try

        Return encontrada
    End Function

    ''' <summary>
    ''' Returns the CD_LANCAMENTO of the receivable title whose CD_NOTA_FATURAMENTO equals the
    ''' argument. There is no Try here, so repository errors reach the caller, unlike the two
    ''' methods above.
    ''' </summary>
    Private Function RetornarCodigoLancamentoBaixa(ByVal codigoLancamentoContabil As Integer) As Integer
        Dim SqlQuery As New StringBuilder()
        SqlQuery.AppendLine("SELECT CD_LANCAMENTO")
        SqlQuery.AppendLine("FROM TBL_FINANCEIRO_TITULOS_ARECEBER ")
        SqlQuery.AppendLine(String.Format("WHERE CD_NOTA_FATURAMENTO = {0}", codigoLancamentoContabil))

        ' BuscarPorQuery(Of Integer) performs the read and the conversion; this method adds no
        ' handling of its own for a missing row.
        Dim codigoLancamentoBaixa As Integer = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(SqlQuery.ToString)

        Return codigoLancamentoBaixa
    End Function
End Class

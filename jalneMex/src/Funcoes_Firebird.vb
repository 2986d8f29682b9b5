' Reads single values, and proposes next free keys, from the Firebird database reached through
' Variaveis.ConexaoBancoDadosFireBird, plus one text-cleaning helper. Each query function builds a
' SELECT and gets a DbDataAdapter from ObterAdapter inside a Using block. It then calls FillSchema
' and Fill into a fresh DataSet and reads the table under the name it gave Fill; when no row
' matches, a fixed fallback is returned instead of an exception. Most queries embed values with
' String.Format, doubling single quotes in text arguments, while a few bind named parameters
' through AdicionarParametro before Fill runs. Exceptions raised inside each Try go to Trata_Erros
' with the method name and become a fallback return value, often a text beginning with
' "Function:". The functions named Get_Max plus GetUltimoCodigoUnidadeMedidaFireBird add one to a
' MAX aggregate, and Get_Dados_Tabela_CTB also refills the shared list
' Variaveis.Lista_TabelaCTBFis.
Imports Mivorio.Empresaria.DBO
Imports System.Data.Common
Imports Mivorio.Empresarial.Repositorio
Imports nMivorio.SATCFe
Module Funcoes_Firebird
    ''' <summary>
    ''' Parameters and result are Object because no types are declared; both codes are bound as
    ''' query parameters. The function returns the refilled list when at least one row matches, and
    ''' DBNull.Value otherwise.
    ''' </summary>
    Public Function Get_Dados_Tabela_CTB(ByVal Cod_TabCTBFis, ByVal Cod_Empresa)
        ' DBNull.Value is the result both when no row matches and when an exception is caught,
        ' because the list is assigned to the result only after the loop finishes.
        Get_Dados_Tabela_CTB = DBNull.Value
        Try
            ' Replaces the shared list with a new empty one before querying, so after each call
            ' Variaveis.Lista_TabelaCTBFis holds only this call's rows; code that kept a reference
            ' to the previous list still sees the old instance. If an exception occurs midway, the
            ' shared list keeps the rows added before the failure.
            Variaveis.Lista_TabelaCTBFis = New List(Of TabelaCTBFis)

            Dim cCmd As String

            ' Both placeholders are bound below by name, so no caller value is spliced into this
            ' text.
            cCmd = "SELECT CODIGOHISTCTB, CONTACTB, ORIGEMCONTACTB, NATURLCTOCTB, SEQ FROM TABELACTBFISLCTOCTB " &
                   "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOTABCTBFIS = @CODIGOTABCTBFIS"

            ' The adapter is disposed at End Using; its SelectCommand carries this text and
            ' receives the parameters added next.
            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                ' Parameters must be added before FillSchema and Fill, because those calls execute
                ' the SelectCommand; without them the placeholders would have no value.
                AdicionarParametro(cmd, "@CODIGOEMPRESA", Cod_Empresa)
                AdicionarParametro(cmd, "@CODIGOTABCTBFIS", Cod_TabCTBFis)

                Dim Table As New DataSet

                ' FillSchema with SchemaType.Source creates the table with the source column types
                ' and key information, then Fill loads rows into that same named table.
                cmd.FillSchema(Table, SchemaType.Source, "TABELACTBFISLCTOCTB")
                cmd.Fill(Table, "TABELACTBFISLCTOCTB")
                Dim dt As DataTable = Table.Tables("TABELACTBFISLCTOCTB")
                ' A zero row count skips the loop, leaving the shared list empty and the
                ' DBNull.Value result in place.
                If dt.Rows.Count > 0 Then

                    ' Each rdr is a DataRow; ToString on a DBNull column gives an empty string, so
                    ' null columns become "" in the TabelaCTBFis properties rather than Nothing,
                    ' and SEQ is stored as text.
                    For Each rdr In dt.Rows

                        Variaveis.Lista_TabelaCTBFis.Add(New TabelaCTBFis() With {.CodHistCTB = rdr("CODIGOHISTCTB").ToString,
                                                                                   .ContaCTB = rdr("CONTACTB").ToString,
                                                                                   .OrigemContaCTB = rdr("ORIGEMCONTACTB").ToString,
                                                                                   .NaturezaCTB = rdr("NATURLCTOCTB").ToString,
                                                                                   .SEQ = rdr("SEQ").ToString})


                    Next
                    Get_Dados_Tabela_CTB = Variaveis.Lista_TabelaCTBFis

                End If
            End Using
        Catch ex As Exception
            ' The logged text is the exception message, a line break and the current method name
            ' obtained through reflection; the same pattern is repeated in every handler below.
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
        End Try
    End Function

    ''' <summary>
    ''' Looks up CODIGO in MOEDAEXP by symbol. It returns the first matching code, "790" when
    ''' nothing matches, or a "Function: ..." text on error.
    ''' </summary>
    Public Function Get_Moeda_Firebird(ByVal Ds_Simbolo As String) As String
        Try
            Dim cCmd As String
            ' Doubling each single quote keeps a symbol containing an apostrophe inside the SQL
            ' literal: O'X becomes 'O''X'.
            cCmd = String.Format("SELECT CODIGO FROM MOEDAEXP WHERE SIMBOLO = '{0}'", Replace(Ds_Simbolo, "'", "''"))

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "MOEDAEXP")
                cmd.Fill(Table, "MOEDAEXP")
                Dim dt As DataTable = Table.Tables("MOEDAEXP")
                If dt.Rows.Count > 0 Then
                    ' When several rows match, only the first one returned is used; the query has
                    ' no ORDER BY, so which row comes first is not fixed by the query.
                    Get_Moeda_Firebird = dt.Rows(0)("CODIGO").ToString
                Else
                    Get_Moeda_Firebird = "790" 'Não Informada.
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            ' A failure therefore returns descriptive text, not a code, in the same String result.
            Get_Moeda_Firebird = String.Format("Function: Get_Moeda_Firebird {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Matches a municipality by RAIS code and state acronym. It returns "1" when none matches and
    ''' error text on failure.
    ''' </summary>
    Public Function Get_Municipio_Firebird(ByVal Cd_Rais As Integer, ByVal Ds_UF As String) As String
        Try
            Dim cCmd As String
            ' Cd_Rais is an Integer, so it goes into the SQL unquoted; only the UF text needs
            ' quote doubling. For example, 123 and "XX" give CODIGORAIS = 123 AND SIGLAESTADO =
            ' 'XX'.
            cCmd = String.Format("SELECT CODIGOMUNIC FROM MUNICIPIO WHERE CODIGORAIS = {0} AND SIGLAESTADO = '{1}'",
                                 Cd_Rais, Replace(Ds_UF, "'", "''"))

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "MUNICIPIO")
                cmd.Fill(Table, "MUNICIPIO")
                Dim dt As DataTable = Table.Tables("MUNICIPIO")
                If dt.Rows.Count > 0 Then
                    Get_Municipio_Firebird = dt.Rows(0)("CODIGOMUNIC").ToString
                Else
                    Get_Municipio_Firebird = "1"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), String.Empty)
            Get_Municipio_Firebird = String.Format("Function: Get_Municipio_FDB {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Searches only the company held in Variaveis.Codigo_Empresa_Mivorio_Tributario, not one
    ''' passed in.
    ''' </summary>
    Public Function Get_Codigo_Produto_Firebird(ByVal Cd_Referencia As String) As String
        Try

            Dim cCmd As String

            ' The company code is read from Variaveis.Codigo_Empresa_Mivorio_Tributario at call
            ' time and formatted unquoted, so it must hold a numeric value; otherwise the query
            ' fails and the handler's text is returned. The product reference is quote-doubled.
            cCmd = String.Format("SELECT CODIGOPRODUTO FROM PRODUTO WHERE CODIGOEMPRESA = {0} AND REFERENPRODUTO = '{1}'", Variaveis.Codigo_Empresa_Mivorio_Tributario, Replace(Cd_Referencia, "'", "''"))

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd.ToString)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "PRODUTO")
                cmd.Fill(Table, "PRODUTO")
                Dim dt As DataTable = Table.Tables("PRODUTO")
                If dt.Rows.Count > 0 Then
                    Get_Codigo_Produto_Firebird = dt.Rows(0)("CODIGOPRODUTO").ToString
                Else
                    ' "1" is returned when no product in that company carries the reference.
                    Get_Codigo_Produto_Firebird = "1"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), String.Empty)
            Get_Codigo_Produto_Firebird = String.Format("Function: Get_Municipio_FDB {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns CODIGOTABCTBFISVLRCONTABIL from the CFOP row for the company, establishment and CFOP
    ''' code, not the CFOP code itself. "9999999" is returned in every other case.
    ''' </summary>
    Public Function Get_CFOP_Firebird(ByVal CodigoEmpresa As Int64, ByVal CodigoFilial As Int64, ByVal Codigocfop As Int64) As String
        Try
            ' All three inputs are Int64 and are formatted unquoted, so no quote handling is
            ' needed.
            Dim cCmd As String = String.Format("SELECT CODIGOTABCTBFISVLRCONTABIL, CODIGOCFOP FROM CFOP " &
                                               "WHERE (CODIGOEMPRESA = {0} AND CODIGOESTAB = {1} AND CODIGOCFOP = {2})", CodigoEmpresa,
                                               CodigoFilial, Codigocfop)

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "CFOP")
                cmd.Fill(Table, "CFOP")
                Dim dt As DataTable = Table.Tables("CFOP")
                If dt.Rows.Count > 0 Then

                    Dim contaExt As Object = dt.Rows(0)("CODIGOTABCTBFISVLRCONTABIL")
                    ' IsDBNull is checked first, so a null column and a blank or whitespace value
                    ' both fall to the fixed result; for example, "  " makes IsNullOrWhiteSpace
                    ' true and gives "9999999".
                    If Not IsDBNull(contaExt) AndAlso Not String.IsNullOrWhiteSpace(contaExt.ToString) Then
                        Return contaExt.ToString()
                    Else
                        Return "9999999"
                    End If
                Else
                    Return "9999999"
                End If

            End Using
        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), String.Empty)
            ' The failure path returns the same "9999999" as a missing row or empty column, so the
            ' result alone does not show which case occurred.
            Return "9999999"
        End Try
    End Function

    ''' <summary>
    ''' Finds the SAT equipment code by serial number within the company and establishment,
    ''' returning "1" when no equipment matches.
    ''' </summary>
    Public Function Get_CodigoSAT_Firebird(ByVal Nr_Serie As String, ByVal CodigoEmpresa As Int64, ByVal CodigoFilial As Int64) As String
        Try

            Dim cCmd As String

            cCmd = String.Format("SELECT CODIGOSAT FROM EQUIPAMENTOSAT WHERE NUMEROSERIESAT = '{0}' AND CODIGOEMPRESA = {1} AND CODIGOESTAB = {2}", Replace(Nr_Serie, "'", "''"), CodigoEmpresa, CodigoFilial)

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "EQUIPAMENTOSAT")
                cmd.Fill(Table, "EQUIPAMENTOSAT")
                Dim dt As DataTable = Table.Tables("EQUIPAMENTOSAT")
                If dt.Rows.Count > 0 Then
                    Get_CodigoSAT_Firebird = dt.Rows(0)("CODIGOSAT").ToString
                Else
                    Get_CodigoSAT_Firebird = "1"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            Get_CodigoSAT_Firebird = String.Format("Function: Get_Pessoa {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Resolves CODIGOPESSOA by federal registration, sequence and state. It returns "1" when no
    ''' person matches and a "Function: ..." text on error.
    ''' </summary>
    Public Function Get_Pessoa_Firebird(ByVal CnpjCpf As String, ByVal Nr_Sequencial As String, ByVal Cd_Pais As Int64, ByVal DS_UF As String, ByVal X_PRODUTOR_RURAL As Boolean) As String
        Dim cCmd As String

        Try
            ' A non-numeric sequence, including an empty string or Nothing, is replaced so that
            ' the unquoted SEQUENCIA comparison still forms valid SQL; assigning the Integer 0 to
            ' this String parameter stores "0".
            If Not IsNumeric(Nr_Sequencial) Then

                Nr_Sequencial = 0

            End If

            ' For any country code other than 1058, the given UF is discarded and replaced by the
            ' state acronym that Get_Estado_Entidade_Firebird returns for that country. Left keeps
            ' at most two characters of whatever that lookup returns, including its "EX" fallback.
            If Cd_Pais <> 1058 Then
                DS_UF = Left(Get_Estado_Entidade_Firebird(Cd_Pais), 2)
            End If

            ' The sequence goes in unquoted, and the registration and UF are quote-doubled; the
            ' sequence text is either one IsNumeric accepted or the "0" substitute.
            cCmd = String.Format("SELECT CODIGOPESSOA FROM PESSOA WHERE INSCRFEDERAL = '{0}' AND SEQUENCIA = {1} AND SIGLAESTADO = '{2}'",
                                 Replace(CnpjCpf, "'", "''"), Nr_Sequencial, Replace(DS_UF, "'", "''"))

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "PESSOA")
                cmd.Fill(Table, "PESSOA")
                Dim dt As DataTable = Table.Tables("PESSOA")
                If dt.Rows.Count > 0 Then
                    ' The column value is converted to String implicitly by the function's String
                    ' return type.
                    Return dt.Rows(0)("CODIGOPESSOA")

                Else
                    Return "1"

                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), String.Empty)
            Return String.Format("Function: Get_Pessoa {0}", ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Returns the output fiscal entry key whose CHAVEORIGEM matches within the company, or "0"
    ''' when none does.
    ''' </summary>
    Public Function Get_Chave_Lcto_Fis_Sai_Firebird(ByVal ChaveOrigem As String, ByVal CodigoEmpresa As Int64) As String
        Dim cCmd As String

        Try
            cCmd = String.Format("SELECT CHAVELCTOFISSAI FROM LCTOFISSAI WHERE CHAVEORIGEM = '{0}' AND CODIGOEMPRESA = {1}", Replace(ChaveOrigem, "'", "''"), CodigoEmpresa)

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "LCTOFISSAI")
                cmd.Fill(Table, "LCTOFISSAI")
                Dim dt As DataTable = Table.Tables("LCTOFISSAI")
                If dt.Rows.Count > 0 Then
                    Get_Chave_Lcto_Fis_Sai_Firebird = dt.Rows(0)("CHAVELCTOFISSAI")
                Else
                    Get_Chave_Lcto_Fis_Sai_Firebird = "0"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), String.Empty)
            Get_Chave_Lcto_Fis_Sai_Firebird = String.Format("Function: Get_Pessoa {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same lookup by CHAVEORIGEM, but in LCTOFISSAIREDUCAOZ, returning CODIGOREDUCAOZ or "0".
    ''' </summary>
    Public Function Get_Chave_Lcto_Fis_Sai_Red_Z_Firebird(ByVal ChaveOrigem As String, ByVal CodigoEmpresa As Int64) As String
        Dim cCmd As String

        Try
            cCmd = String.Format("SELECT CODIGOREDUCAOZ FROM LCTOFISSAIREDUCAOZ WHERE CHAVEORIGEM = '{0}' AND CODIGOEMPRESA = {1}", Replace(ChaveOrigem, "'", "''"), CodigoEmpresa)

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "LCTOFISSAIREDUCAOZ")
                cmd.Fill(Table, "LCTOFISSAIREDUCAOZ")
                Dim dt As DataTable = Table.Tables("LCTOFISSAIREDUCAOZ")
                If dt.Rows.Count > 0 Then
                    Get_Chave_Lcto_Fis_Sai_Red_Z_Firebird = dt.Rows(0)("CODIGOREDUCAOZ").ToString
                Else
                    Get_Chave_Lcto_Fis_Sai_Red_Z_Firebird = "0"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            Get_Chave_Lcto_Fis_Sai_Red_Z_Firebird = String.Format("Function: Get_Chave_Lcto_Fis_Sai_Red_Z {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Finds the Z reduction code for one company, establishment, fiscal printer and date; the Long
    ''' values go into the interpolated SQL unquoted.
    ''' </summary>
    Public Function Get_Codigo_Red_Z_Firebird(CodigoEmpresa As Long, CodigoEstab As Long, CodigoImpressora As Long, DatalctoFis As DateTime) As String
        Dim cCmd As String

        Try
            ' The :yyyy.MM.dd format keeps only the date part of DatalctoFis, so the match is by
            ' day whatever time component is passed in. It writes a four-digit year and two-digit
            ' month and day, separated by periods.
            cCmd = $"SELECT CODIGOREDUCAOZ FROM LCTOFISSAIREDUCAOZ WHERE CODIGOEMPRESA = {CodigoEmpresa} AND CODIGOESTAB = {CodigoEstab} AND CODIGOIMPRESSORAFISCAL = {CodigoImpressora} AND DATALCTOFIS = '{DatalctoFis:yyyy.MM.dd}'"

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "LCTOFISSAIREDUCAOZ")
                cmd.Fill(Table, "LCTOFISSAIREDUCAOZ")
                Dim dt As DataTable = Table.Tables("LCTOFISSAIREDUCAOZ")
                If dt.Rows.Count > 0 Then
                    Return dt.Rows(0)("CODIGOREDUCAOZ").ToString
                Else
                    Return "0"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            Return String.Format("Function: Get_Chave_Lcto_Fis_Sai_Red_Z {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Input-side counterpart of the output lookup: matches CHAVEORIGEM in LCTOFISENT within the
    ''' company and returns CHAVELCTOFISENT or "0".
    ''' </summary>
    Public Function Get_Chave_Lcto_Fis_Ent_Firebird(ByVal ChaveOrigem As String, ByVal CodigoEmpresa As Int64) As String
        Dim cCmd As String

        Try
            cCmd = String.Format("SELECT CHAVELCTOFISENT FROM LCTOFISENT WHERE CHAVEORIGEM = '{0}' AND CODIGOEMPRESA = {1}", Replace(ChaveOrigem, "'", "''"), CodigoEmpresa)

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "LCTOFISENT")
                cmd.Fill(Table, "LCTOFISENT")
                Dim dt As DataTable = Table.Tables("LCTOFISENT")
                If dt.Rows.Count > 0 Then
                    Get_Chave_Lcto_Fis_Ent_Firebird = dt.Rows(0)("CHAVELCTOFISENT").ToString
                Else
                    Get_Chave_Lcto_Fis_Ent_Firebird = "0"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            Get_Chave_Lcto_Fis_Ent_Firebird = String.Format("Function: Get_Pessoa {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Proposes the next output fiscal entry key as the company's MAX(CHAVELCTOFISSAI) plus one.
    ''' </summary>
    Public Function Get_Max_Lcto_Fis_Sai_Firebird(ByVal CodigoEmpresa As Integer) As String
        Try

            Dim cCmd As String = String.Format("SELECT MAX(CHAVELCTOFISSAI) AS CHAVELCTOFISSAI FROM LCTOFISSAI " &
                                                "WHERE (CODIGOEMPRESA = {0})", CodigoEmpresa)

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "LCTOFISSAI")
                cmd.Fill(Table, "LCTOFISSAI")
                Dim dt As DataTable = Table.Tables("LCTOFISSAI")
                ' An aggregate without GROUP BY returns one row even when the company has no
                ' entries, holding NULL. IsNumeric(DBNull) is False, so that case yields 1 and the
                ' "0" branch is not reached for this query.
                If dt.Rows.Count > 0 Then
                    Dim TCodigoLcto As Object = dt.Rows(0)("CHAVELCTOFISSAI")

                    ' The If yields a Double, which the String return type converts: a maximum of
                    ' 41 gives 42.0, returned as "42".
                    Return If(IsNumeric(TCodigoLcto), CDbl(TCodigoLcto) + 1, 1)
                Else
                    Return "0"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), String.Empty)
            Return String.Format("Function: Get_Max_LctoFisSai_FDB {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Proposes the next SAT equipment code as MAX(CODIGOSAT) for the company and establishment
    ''' plus one.
    ''' </summary>
    Public Function Get_Max_Impressora_Firebird(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer) As String
        Try

            Dim cCmd As String = String.Format("SELECT MAX(CODIGOSAT) AS CODIGOSAT FROM EQUIPAMENTOSAT " &
                                                "WHERE CODIGOEMPRESA = {0} AND CODIGOESTAB = {1}",
                                                CodigoEmpresa, CodigoFilial)

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "EQUIPAMENTOSAT")
                cmd.Fill(Table, "EQUIPAMENTOSAT")
                Dim dt As DataTable = Table.Tables("EQUIPAMENTOSAT")
                If dt.Rows.Count > 0 Then
                    ' ToString turns a NULL maximum into "", which IsNumeric rejects, so an
                    ' establishment without equipment gets "1".
                    Dim TCodigoProduto As String = dt.Rows(0)("CODIGOSAT").ToString

                    If IsNumeric(TCodigoProduto) Then
                        Return (CDbl(TCodigoProduto) + 1).ToString

                    Else
                        Return "1"

                    End If
                Else
                    Return "0"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            Get_Max_Impressora_Firebird = String.Format("Function: Get_Max_Produto_Firebird {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Proposes the next product code for the company with the same MAX-plus-one rule; a company
    ''' without products gets 1.
    ''' </summary>
    Public Function Get_Max_Produto_Firebird(ByVal CodigoEmpresa As Integer) As String
        Try

            Dim cCmd As String = String.Format("SELECT MAX(CODIGOPRODUTO) AS CODIGOPRODUTO FROM PRODUTO " &
                                                "WHERE CODIGOEMPRESA = {0}", CodigoEmpresa)

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "PRODUTO")
                cmd.Fill(Table, "PRODUTO")
                Dim dt As DataTable = Table.Tables("PRODUTO")
                If dt.Rows.Count > 0 Then
                    Dim TCodigoProduto As Object = dt.Rows(0)("CODIGOPRODUTO")

                    Return If(IsNumeric(TCodigoProduto), CDbl(TCodigoProduto) + 1, 1)
                Else
                    Return "0"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), String.Empty)
            Return String.Format("Function: Get_Max_Produto_Firebird {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Proposes the next input fiscal entry key for the company; the maximum is read as text, so
    ''' NULL becomes "" and yields "1".
    ''' </summary>
    Public Function Get_Max_Lcto_Fis_Ent_Firebird(ByVal CodigoEmpresa As Integer) As String
        Try

            Dim cCmd As String = String.Format("SELECT MAX(CHAVELCTOFISENT) AS CHAVELCTOFISENT FROM LCTOFISENT " &
                                                "WHERE CODIGOEMPRESA = {0}", CodigoEmpresa)

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "LCTOFISENT")
                cmd.Fill(Table, "LCTOFISENT")
                Dim dt As DataTable = Table.Tables("LCTOFISENT")
                If dt.Rows.Count > 0 Then
                    Dim TCodigoLcto As String = dt.Rows(0)("CHAVELCTOFISENT").ToString

                    If IsNumeric(TCodigoLcto) Then
                        Return (CDbl(TCodigoLcto) + 1).ToString
                    Else
                        Return "1"
                    End If

                Else
                    Return "0"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            Get_Max_Lcto_Fis_Ent_Firebird = String.Format("Function: Get_Max_LctoFisSai_FDB {0}", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Proposes the next Z reduction code from the maximum across all of the company's rows in
    ''' LCTOFISSAIREDUCAOZ.
    ''' </summary>
    Public Function Get_Max_Lcto_Fis_Sai_Red_Z_Firebird(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer) As String
        Dim cCmd As String

        Try
            cCmd = String.Format("SELECT MAX(CODIGOREDUCAOZ) AS CODIGOREDUCAOZ FROM LCTOFISSAIREDUCAOZ " &
                                 "WHERE CODIGOEMPRESA = {0}", CodigoEmpresa)

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "LCTOFISSAIREDUCAOZ")
                cmd.Fill(Table, "LCTOFISSAIREDUCAOZ")
                Dim dt As DataTable = Table.Tables("LCTOFISSAIREDUCAOZ")
                If dt.Rows.Count > 0 Then
                    Dim TCodigoLcto As String = dt.Rows(0)("CODIGOREDUCAOZ").ToString

                    If IsNumeric(TCodigoLcto) Then
                        Return (CDbl(TCodigoLcto) + 1).ToString
                    Else
                        Return "1"
                    End If

                Else
                    Return "0"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            Return String.Format("Function: Get_Max_LctoFisSai_FDB {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Proposes the next person code from the maximum over the whole PESSOA table, with no company
    ''' filter.
    ''' </summary>
    Public Function Get_Max_Pessoa_Firebird() As String
        Dim cCmd As String

        Try
            cCmd = "SELECT MAX(CODIGOPESSOA) AS CODIGOPESSOA FROM PESSOA"

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "PESSOA")
                cmd.Fill(Table, "PESSOA")
                Dim dt As DataTable = Table.Tables("PESSOA")
                If dt.Rows.Count > 0 Then
                    Dim TCodigo As Object = dt.Rows(0)("CODIGOPESSOA")

                    Return If(IsNumeric(TCodigo), CDbl(TCodigo) + 1, 1)
                Else
                    ' The Integer 0 is converted to "0" by the String return type.
                    Return 0
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), String.Empty)
            Return String.Format("Function: Get_Max_Pessoa {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Proposes the next unit-of-measure code from the maximum over the whole UNIDADEMEDIDA table.
    ''' </summary>
    Public Function GetUltimoCodigoUnidadeMedidaFireBird() As String
        Dim cCmd As String

        Try
            cCmd = "SELECT MAX(CODIGOUNIDMED) AS CODIGOUNIDMED FROM UNIDADEMEDIDA"

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "UNIDADEMEDIDA")
                cmd.Fill(Table, "UNIDADEMEDIDA")
                Dim dt As DataTable = Table.Tables("UNIDADEMEDIDA")
                If dt.Rows.Count > 0 Then
                    Dim TCodigo As Object = dt.Rows(0)("CODIGOUNIDMED")

                    Return If(IsNumeric(TCodigo), CDbl(TCodigo) + 1, 1)
                Else
                    Return "0"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), String.Empty)
            Return String.Format("Function: Get_Max_UM {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Proposes the next accounting entry key for the company.
    ''' </summary>
    Public Function Get_Max_Lcto_Ctb_Firebird(ByVal CodigoEmpresa As Int64) As String
        Dim cCmd As String

        Try
            cCmd = String.Format("SELECT MAX(CHAVELCTOCTB) AS CHAVELCTOCTB FROM LCTOCTB WHERE CODIGOEMPRESA = {0}", CodigoEmpresa)

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "LCTOCTB")
                cmd.Fill(Table, "LCTOCTB")
                Dim dt As DataTable = Table.Tables("LCTOCTB")
                If dt.Rows.Count > 0 Then
                    Dim TCodigo As Object = dt.Rows(0)("CHAVELCTOCTB")

                    ' Here the fallback 0 sits inside the If and the 1 is added afterwards, so
                    ' NULL gives 0 + 1 = 1 and 57 gives 58; the Double is then converted to
                    ' String.
                    Return If(IsNumeric(TCodigo), CDbl(TCodigo), 0) + 1
                Else
                    Return "0"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            Get_Max_Lcto_Ctb_Firebird = String.Format("Function: Get_Municipio_FDB {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns a SIGLAESTADO from ESTADO for the given country code. It returns "EX" when that
    ''' country has no state row and error text on failure; the untyped argument is bound as a
    ''' parameter.
    ''' </summary>
    Public Function Get_Estado_Entidade_Firebird(ByVal CodigoBacen) As String
        Dim cCmd As String

        Try
            cCmd = "SELECT SIGLAESTADO FROM ESTADO WHERE CODIGOPAIS = @CODIGOPAIS"

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                AdicionarParametro(cmd, "@CODIGOPAIS", CodigoBacen)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "ESTADO")
                cmd.Fill(Table, "ESTADO")
                Dim dt As DataTable = Table.Tables("ESTADO")
                If dt.Rows.Count > 0 Then
                    ' When a country has several states, the first row returned is used; the query
                    ' has no ORDER BY.
                    Return dt.Rows(0)("SIGLAESTADO")
                Else
                    Return "EX"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), String.Empty)
            Return String.Format("Function: Get_Estado_Entidade {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Looks up the entry bill key for a company, establishment and input fiscal entry key; the
    ''' codes arrive as strings and are bound as parameters.
    ''' </summary>
    Public Function Get_Chave_Cobranca_Ent(ByVal CodigoEmpresa As String, ByVal CodigoEstab As String, ByVal CodigoLcto As String) As Long
        Dim cCmd As String

        Try
            cCmd = "SELECT CHAVEDUPLICATAENT FROM DUPLICATAENT WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOESTAB = @CODIGOESTAB AND CHAVELCTOFISENT = @CHAVELCTOFISENT"

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                AdicionarParametro(cmd, "@CODIGOEMPRESA", CodigoEmpresa)
                AdicionarParametro(cmd, "@CODIGOESTAB", CodigoEstab)
                AdicionarParametro(cmd, "@CHAVELCTOFISENT", CodigoLcto)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "DUPLICATAENT")
                cmd.Fill(Table, "DUPLICATAENT")
                Dim dt As DataTable = Table.Tables("DUPLICATAENT")
                If dt.Rows.Count > 0 Then
                    ' The text is converted back to Long by the return type; a value that cannot
                    ' convert throws inside the Try, and the handler then returns 0.
                    Return dt.Rows(0)("CHAVEDUPLICATAENT").ToString
                Else
                    Return 0
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            ' 0 is both the no-bill result and the failure result.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Proposes the next entry bill key as a Long: the company's maximum plus one, or 1 when there
    ''' is none.
    ''' </summary>
    Public Function Get_Max_Chave_Cobranca_Ent(ByVal CodigoEmpresa As String, ByVal CodigoEstab As String) As Long
        Dim cCmd As String

        Try
            cCmd = "SELECT MAX(CHAVEDUPLICATAENT) AS CHAVEDUPLICATAENT FROM DUPLICATAENT WHERE CODIGOEMPRESA = @CODIGOEMPRESA"

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                AdicionarParametro(cmd, "@CODIGOEMPRESA", CodigoEmpresa)

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "DUPLICATAENT")
                cmd.Fill(Table, "DUPLICATAENT")
                Dim dt As DataTable = Table.Tables("DUPLICATAENT")
                If dt.Rows.Count > 0 Then
                    Dim TCodigo As String = dt.Rows(0)("CHAVEDUPLICATAENT").ToString

                    If IsNumeric(TCodigo) Then
                        ' The text maximum is converted with CLng before adding one, so "41" gives
                        ' 42.
                        Return CLng(TCodigo) + 1
                    Else
                        Return 1
                    End If

                Else
                    Return 1
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            ' Failure returns 0, which lies below the range of 1 or more that successful paths
            ' produce.
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Proposes the next fiscal printer code for the company and establishment.
    ''' </summary>
    Public Function Get_Max_ECF_Firebird(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer) As String
        Dim cCmd As String

        Try
            cCmd = String.Format("SELECT MAX(CODIGOIMPRESSORAFISCAL) AS CODIGOIMPRESSORAFISCAL FROM IMPRESSORAFISCAL WHERE CODIGOEMPRESA = {0} AND CODIGOESTAB = {1}", CodigoEmpresa, CodigoFilial)

            ' The DataSet is created before the Using block here, but it stays local and is filled
            ' only by this adapter.
            Dim Table As New DataSet

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                cmd.FillSchema(Table, SchemaType.Source, "IMPRESSORAFISCAL")
                cmd.Fill(Table, "IMPRESSORAFISCAL")
                Dim dt As DataTable = Table.Tables("IMPRESSORAFISCAL")
                If dt.Rows.Count > 0 Then
                    ' The maximum is read as text, so a NULL maximum becomes "" and takes the "1"
                    ' branch.
                    Dim TCodigoLcto As String = dt.Rows(0)("CODIGOIMPRESSORAFISCAL").ToString

                    If Not IsNumeric(TCodigoLcto) Then
                        Return "1"
                    Else
                        Return (CDbl(TCodigoLcto) + 1).ToString
                    End If

                Else
                    Return "0"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            Get_Max_ECF_Firebird = String.Format("Function: Get_Max_LctoFisEnt {0}", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns the fiscal printer code for a serial number within the company and establishment, or
    ''' "0" when no printer matches.
    ''' </summary>
    Public Function Get_Chave_ECF_Firebird(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer, ByVal NrSerieImpressora As String) As String
        Dim cCmd As String

        Try
            cCmd = String.Format("SELECT CODIGOIMPRESSORAFISCAL FROM IMPRESSORAFISCAL WHERE CODIGOEMPRESA = {0} AND NUMEROSERIE = '{1}' AND CODIGOESTAB = {2}", CodigoEmpresa, Replace(NrSerieImpressora, "'", "''"), CodigoFilial)

            Dim Table As New DataSet

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                cmd.FillSchema(Table, SchemaType.Source, "IMPRESSORAFISCAL")
                cmd.Fill(Table, "IMPRESSORAFISCAL")
                Dim dt As DataTable = Table.Tables("IMPRESSORAFISCAL")
                If dt.Rows.Count > 0 Then
                    Return dt.Rows(0)("CODIGOIMPRESSORAFISCAL").ToString
                Else
                    Return "0"
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            Get_Chave_ECF_Firebird = String.Format("Function: Get_Chave_ECF_Firebird {0}", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Proposes the next SEQ in LCTOFISSAICOMPL for one output fiscal entry. The string key is
    ''' converted to Long before binding.
    ''' </summary>
    Public Function Get_Max_Lcto_Fis_Sai_Compl(ByVal CodigoEmpresa As Integer, ByVal CodigoEstab As Integer, ByVal ChaveLctoFisSai As String) As Integer
        Dim cCmd As String

        Try
            cCmd = "SELECT MAX(SEQ) AS SEQ FROM LCTOFISSAICOMPL WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOESTAB = @CODIGOESTAB AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI"

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                AdicionarParametro(cmd, "@CODIGOEMPRESA", CodigoEmpresa)
                AdicionarParametro(cmd, "@CODIGOESTAB", CodigoEstab)
                ' CLng runs inside the Try, so a key that cannot convert throws and the handler
                ' returns 0.
                AdicionarParametro(cmd, "@CHAVELCTOFISSAI", CLng(ChaveLctoFisSai))

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "LCTOFISSAICOMPL")
                cmd.Fill(Table, "LCTOFISSAICOMPL")

                Dim Dt As DataTable = Table.Tables("LCTOFISSAICOMPL")

                If Dt.Rows.Count > 0 Then
                    Dim TCodigoLcto As Object = Dt.Rows(0)("SEQ")

                    ' The Double from If is narrowed to the Integer result: a maximum of 3 gives
                    ' 4, and an entry without complements (NULL maximum) gives 1.
                    Return If(IsNumeric(TCodigoLcto), CDbl(TCodigoLcto) + 1, 1)
                Else
                    Return 0
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            Get_Max_Lcto_Fis_Sai_Compl = 0
        End Try
    End Function
    ''' <summary>
    ''' Input-side counterpart for LCTOFISENTCOMPL; both a NULL maximum and an empty result give 1,
    ''' and failure gives 0.
    ''' </summary>
    Public Function Get_Max_Lcto_Fis_Ent_Compl(ByVal CodigoEmpresa As Integer, ByVal CodigoEstab As Integer, ByVal ChaveLctoFisEnt As String) As Integer
        Dim cCmd As String

        Try
            cCmd = "SELECT MAX(SEQ) AS SEQ FROM LCTOFISENTCOMPL WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOESTAB = @CODIGOESTAB AND CHAVELCTOFISENT = @CHAVELCTOFISENT"

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)

                AdicionarParametro(cmd, "@CODIGOEMPRESA", CodigoEmpresa)
                AdicionarParametro(cmd, "@CODIGOESTAB", CodigoEstab)
                AdicionarParametro(cmd, "@CHAVELCTOFISENT", CLng(ChaveLctoFisEnt))

                Dim Table As New DataSet

                cmd.FillSchema(Table, SchemaType.Source, "LCTOFISENTCOMPL")
                cmd.Fill(Table, "LCTOFISENTCOMPL")
                Dim dt As DataTable = Table.Tables("LCTOFISENTCOMPL")
                If dt.Rows.Count > 0 Then
                    Dim TCodigoLcto As String = dt.Rows(0)("SEQ").ToString

                    If IsNumeric(TCodigoLcto) Then
                        ' The text maximum is converted with CInt before adding one, so "3" gives
                        ' 4.
                        Return CInt(TCodigoLcto) + 1
                    Else
                        Return 1
                    End If

                Else
                    Return 1
                End If

            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            Get_Max_Lcto_Fis_Ent_Compl = 0
        End Try
    End Function
    ''' <summary>
    ''' Returns CLASSIFCONTA for an account number in the company's PLANOESPEC, or "0" for a blank
    ''' code or no match; the result type is Object because none is declared.
    ''' </summary>
    Public Function Get_Codigo_Conta_CTB_Firebird(ByVal Cod_ContaCTB As String, ByVal CodigoEmpresa As Int64)
        ' Blank, whitespace-only or Nothing codes return "0" before any query is built.
        If String.IsNullOrWhiteSpace(Cod_ContaCTB) Then
            Return "0"
        End If

        Dim Cta_Classif As String
        ' CDbl runs here, outside the Try, so an account code that cannot convert throws straight
        ' to the caller instead of reaching Trata_Erros. A numeric one loses leading zeros:
        ' "00123" gives CONTACTB = 123.
        Dim cCmd As String = String.Format("SELECT CLASSIFCONTA FROM PLANOESPEC " &
                                           "WHERE CONTACTB = {0} AND CODIGOEMPRESA = {1}", CDbl(Cod_ContaCTB), CodigoEmpresa)

        Dim Table As New DataSet

        Try

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(cCmd)
                cmd.FillSchema(Table, SchemaType.Source, "PLANOESPEC")
                cmd.Fill(Table, "PLANOESPEC")
                Dim Dt As DataTable = Table.Tables("PLANOESPEC")

                If Dt.Rows.Count > 0 Then
                    Cta_Classif = Dt.Rows(0)("CLASSIFCONTA").ToString
                    Return Cta_Classif
                End If

                ' Reached only when no row matched, because the row branch has already returned.
                Return "0"
            End Using

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            Get_Codigo_Conta_CTB_Firebird = String.Format("Function: Get_Codigo_Conta_CTB_Firebird {0}", ex.Message)
        End Try
    End Function

    ' Procura a Conta no Plano Específico de Centro de Custo para saber se está na lista de contas liberadas
    Public Function Get_Codigo_Conta_CTB_Lancamento_Gerencial_Firebird(ByVal Cod_ContaCTB As String, ByVal CodigoEmpresa As Int64)
        ' Valor is assigned on every path before the Return: in the else branch, or in each loop
        ' iteration.
        Dim Cta_Classif As String
        Dim Valor As String
        Dim Table As New DataSet
        Dim s As String

        Try
            ' Loads the classification of every account listed in PLESPECCENCUS for the company,
            ' taken from PLANOESPEC, so rows are tested in ascending classification order.
            s = String.Format("SELECT P.CLASSIFCONTA " &
                              "FROM PLESPECCENCUS PL " &
                              "JOIN PLANOESPEC P ON P.CODIGOEMPRESA = PL.CODIGOEMPRESA AND P.CONTACTB = PL.CONTACTB " &
                              "WHERE PL.CODIGOEMPRESA = {0} " &
                              "ORDER BY P.CLASSIFCONTA", CodigoEmpresa)

            Using cmd As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(s)
                cmd.FillSchema(Table, SchemaType.Source, "PLESPECCENCUS")
                cmd.Fill(Table, "PLESPECCENCUS")
                Dim Dt As DataTable = Table.Tables("PLESPECCENCUS")
                If Dt.Rows.Count > 0 Then
                    ' Rows are tested until one matches. A match sets "1" and leaves the loop;
                    ' otherwise Valor is reset to "0" and the next row is tried, so the final
                    ' value is "1" when any row matched and "0" otherwise.
                    For Each Dr In Dt.Rows
                        Cta_Classif = Dr("CLASSIFCONTA").ToString
                        ' Select Case True takes the first case whose expression is True. The
                        ' first four cases compare prefixes of 10, 5, 3 and 1 characters; Mid
                        ' returns the whole remainder when the length exceeds the string.
                        Select Case True
                            Case (Mid(Cod_ContaCTB, 1, 10) = Cta_Classif)
                                Valor = "1"
                                Exit For
                            Case (Mid(Cod_ContaCTB, 1, 5) = Cta_Classif)
                                Valor = "1"
                                Exit For
                            Case (Mid(Cod_ContaCTB, 1, 3) = Cta_Classif)
                                Valor = "1"
                                Exit For
                            Case (Mid(Cod_ContaCTB, 1, 1) = Cta_Classif)
                                Valor = "1"
                                Exit For
                            ' A numeric classification is used as a prefix length, capped at
                            ' Integer.MaxValue, and the next case uses its character length
                            ' instead. For account "310205" and classification "3102", lengths 10,
                            ' 5, 3 and 1 give "310205", "31020", "310" and "3", none matching;
                            ' 3102 gives "310205"; Len 4 gives "3102", which matches, so the
                            ' result is "1".
                            Case (IsNumeric(Cta_Classif) AndAlso (Mid(Cod_ContaCTB, 1, Math.Min(CDbl(Cta_Classif), Integer.MaxValue)) = Cta_Classif))
                                Valor = "1"
                                Exit For
                            Case (IsNumeric(Cta_Classif) AndAlso (Mid(Cod_ContaCTB, 1, Len(Cta_Classif)) = Cta_Classif))
                                Valor = "1"
                                Exit For
                        End Select
                        Valor = "0"
                    Next
                Else
                    ' An empty result set for the company gives "0".
                    Valor = "0"
                End If
            End Using

            ' The Return follows End Using, so the adapter is disposed before the value leaves.
            Return Valor

        Catch ex As Exception
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodInfo.GetCurrentMethod.Name), "")
            Get_Codigo_Conta_CTB_Lancamento_Gerencial_Firebird = String.Format("Function: Get_Codigo_Conta_CTB_Lancamento_Gerencial_Firebird ${0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Creates a provider-specific parameter through the adapter's SelectCommand and appends it;
    ''' callers use it before FillSchema and Fill so the query runs with the value bound.
    ''' </summary>
    Private Sub AdicionarParametro(ByVal Adapter As DbDataAdapter, ByVal Nome As String, ByVal Valor As Object)
        Dim Parametro As DbParameter = Adapter.SelectCommand.CreateParameter()
        Parametro.ParameterName = Nome
        ' If(Valor, DBNull.Value) maps Nothing to DBNull.Value, the value ADO.NET uses for SQL
        ' NULL; any other value, including an empty string, is passed unchanged.
        Parametro.Value = If(Valor, DBNull.Value)
        Adapter.SelectCommand.Parameters.Add(Parametro)
    End Sub

    ''' <summary>
    ''' Strips a fixed set of bracketed [DIC...] tokens from a text and trims the surrounding
    ''' spaces.
    ''' </summary>
    Public Function Retirar_DIC(ByVal Texto As String) As String
        Dim Valor As String = String.Empty

        ' The innermost Replace runs first, removing "[DICANO]", and each enclosing call removes
        ' its token from that result. Tokens include both brackets, so "[DICDATA]" cannot remove
        ' part of "[DICDATACAD]", and a token listed twice finds nothing on its second pass.
        ' Replace is called without a Compare argument, so matching is binary and case-sensitive.
        ' LTrim and RTrim drop only spaces: "  [DICTEXTO] Nome " becomes "Nome".
        Valor = LTrim(RTrim(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Texto, "[DICANO]", ""), "[DICARQUIVOSALVAR]", ""), "[DICARQUIVOABRIR]", ""), "[DICCEP]", ""), "[DICDATADIAMES]", ""), "[DICDATAMESANO]", ""), "[DICDATAMESANOANTERIOR]", ""), "[DICDATAMESANOATUAL]", ""), "[DICDATA]", ""), "[DICDATACAD]", ""), "[DICTEXTOCONTACRED]", ""), "[DICTEXTOCONTACREDUPPER]", ""), "[DICTEXTOCONTACREDLOWER]", ""), "[DICTEXTOCONTADEB]", ""), "[DICTEXTOCONTADEBUPPER]", ""), "[DICTEXTOCONTADEBLOWER]", ""), "[DICTEXTOCONTADEB]", ""), "[DICTEXTOCONTADEBUPPER]", ""), "[DICTEXTOCONTADEBLOWER]", ""), "[DICAVALATENDIMENTO]", ""), "[DICDATAHORA]", ""), "[DICDOUBLE]", ""), "[DICINTERGER]", ""), "[DICNOSSONUMEROCEF]", ""), "[DICSMALLINT]", ""), "[DICSTR10]", ""), "[DICSTR100]", ""), "[DICSTR15]", ""), "[DICSTR250]", ""), "[DICSTR250HISTORICO]", ""), "[DICSTR30]", ""), "[DICSTR60]", ""), "[DICHORA]", ""), "[DICINSCFEDERAL]", ""), "[DICLISTBOX]", ""), "[DICNOMERELATORIO]", ""), "[DICNOTIFICACAO]", ""), "[DICNUMERICO]", ""), "[DICEDITORMEMO]", ""), "[DICDIRETORIO]", ""), "[DICPERCENTUAL]", ""), "[DICQTDHORA]", ""), "[DICINSCFEDERAL]", ""), "[DICLISTBOX]", ""), "[DICNOMERELATORIO]", ""), "[DICNOTIFICACAO]", ""), "[DICNUMERICO]", ""), "[DICEDITORMEMO]", ""), "[DICDIRETORIO]", ""), "[DICPERCENTUAL]", ""), "[DICQTDHORA]", ""), "[DICSITUACAO]", ""), "[DICTEXTO]", ""), "[DICTEXTOUPPER]", ""), "[DICTEXTOLOWER]", ""), "[DICMEMO]", ""), "[DICTIPOCONTROLEPONTO]", ""), "[DICINTEIRO6]", ""), "[DICINTEIRO5]", ""), "[DICINTEIRO2]", ""), "[DICINTEIRO3]", ""), "[DICINTEIRO4]", ""), "[DICSIMNAO]", ""), "[DICVALOR]", ""), "[DICVALOR3]", ""), "[DICVALOR4]", "")))

        Return Valor

    End Function
End Module

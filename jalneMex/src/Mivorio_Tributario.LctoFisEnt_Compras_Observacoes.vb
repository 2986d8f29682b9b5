' Copies the observation and complementary-data records of one purchase entry from views read over
' the ADO connection CnBanco into Firebird tables, using ConexaoBancoDadosFireBird for the writes.
' Five steps run in a fixed order: codes into SPEDFIS0450, note messages into SPEDFIS0460,
' per-operation amounts into LCTOFISENTCOMPL, and then the C110 and C195 messages as further
' LCTOFISENTCOMPL rows. The last two steps run only when the third step found rows. Each step
' reads a view filtered by CD_ENTRADA, looks up each row in Firebird, and issues an INSERT when
' nothing matches or an UPDATE otherwise. In web-service mode the views are still read but every
' write loop is jumped over, and any exception ends the remaining steps and is reported.
Imports nMivorio.Tools

Partial Public Class Mivorio_Tributario


    Public Sub LctoFisEnt_Compras_Observacoes(Cd_Lancamento As Integer,
                                              Chave_Gerada As String,
                                              Dt_Lancamento As String,
                                              X_Exportacao_Unica As Boolean,
                                              X_Integracao_WebService As Boolean)

        Dim xWriter As System.Xml.XmlTextWriter
        Dim ds_Retorno_WebService As String = ""
        Dim retorno_requisicao As String = String.Empty

        Call Libera_Memoria()

        ' The start time is stored in a class-level field on every call, before any query is
        ' opened, so it is set even when the first query throws.
        t_inicioArquivo = Now

        'Recordsets                                                                                     '
        Dim rst_Observacao_Lancamento_Fiscal_Mivorio As New ADODB.Recordset
        Dim rst_Mensagens_NF_Entrada_Mivorio As New ADODB.Recordset
        Dim rst_Mensagens_C110_Entrada_Mivorio As New ADODB.Recordset
        Dim rst_Mensagens_C195_Entrada_Mivorio As New ADODB.Recordset
        Dim rst_Mensagens_Lcto_Fis_C197_Entrada_Mivorio As New ADODB.Recordset

        ' Holds the C197 view's row count after the third step. It is the only thing that decides
        ' whether the C110 and C195 steps run, so it must be set before they are reached.
        Dim qtd_Registros_Lcto_Fis_C197_Entrada_Mivorio As Integer

        ' Shared by the C197, C110 and C195 loops. Each loop assigns it again for every row before
        ' it is used, so no value carries over between steps.
        Dim seq As Integer = 0

        Try

            Dim xmlDocument As New System.Xml.XmlDocument
            'DECLARACOES                                                                                    '

            Dim ds_SQL As String = ""

            'DETALHE                                                                                        '
            With rst_Observacao_Lancamento_Fiscal_Mivorio
                .ActiveConnection = CnBanco
                ' The cursor location must be set before Open. With a client-side cursor ADO
                ' supplies a static cursor whatever cursor type is requested, so RecordCount gives
                ' the real count. A server-side forward-only cursor can report -1, and then the >
                ' 0 test below would skip the loop entirely.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' GROUP BY over all three selected columns yields one row per distinct branch,
                ' code and text combination. The same CD_MENSAGEM can therefore appear twice when
                ' its branch or text differs, and both rows then target the same SPEDFIS0450 key,
                ' because the lookup below filters only by company and code.
                ds_SQL = "SELECT CD_FILIAL_MIVORIO, " +
                                "CD_MENSAGEM, " +
                                "DS_MENSAGEM " +
                           "FROM DBO.SEL_EXPORTA_SPED_FISCAL_ENTRADAS_0450 " +
                               "WHERE (CD_ENTRADA = " & Cd_Lancamento & ") " +
                           "GROUP BY CD_FILIAL_MIVORIO, " +
                                    "CD_MENSAGEM, " +
                                    "DS_MENSAGEM"

                .Open(ds_SQL, ,
                      ADODB.CursorTypeEnum.adOpenDynamic,
                      ADODB.LockTypeEnum.adLockReadOnly)

                ds_SQL = String.Empty

                If .RecordCount > 0 Then
                    ' In web-service mode the jump lands on the label, which still closes the
                    ' recordset. The query has already run, but nothing is written to SPEDFIS0450.
                    ' When there are no rows, the jump is not needed because the loop would not
                    ' run anyway.
                    If X_Integracao_WebService Then
                        'Sai fora!
                        GoTo Pula_Observacao_Lancamento_Fiscal_Mivorio
                    End If

                    ' Runs once per grouped view row and ends at EOF. The MoveNext at the bottom
                    ' of the loop is what guarantees it terminates.
                    Do While Not .EOF

                        ' Apostrophes in the code are doubled so the SQL literal stays intact,
                        ' e.g. a code A'B becomes 'A''B'. The company code is concatenated without
                        ' quotes, so it must be numeric text.
                        ds_SQL = "SELECT * FROM SPEDFIS0450 " +
                                  "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " +
                                        "CODIGOINFCOMPL = '" & .Fields("CD_MENSAGEM").Value.ToString.Replace("'", "''") & "'"

                        Dim _Rst_Mensagens_NF_Entrada_Mivorio_Tributario As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(ds_SQL)
                        Dim ds_Rst_Mensagens_NF_Entrada_Mivorio_Tributario As New DataSet

                        ' FillSchema loads the source columns and key information first, so the
                        ' SPEDFIS0450 DataTable exists with its column metadata even when Fill
                        ' then finds no rows. That same table is what every AdicionarParametro
                        ' call receives.
                        _Rst_Mensagens_NF_Entrada_Mivorio_Tributario.FillSchema(ds_Rst_Mensagens_NF_Entrada_Mivorio_Tributario, SchemaType.Source, "SPEDFIS0450")
                        _Rst_Mensagens_NF_Entrada_Mivorio_Tributario.Fill(ds_Rst_Mensagens_NF_Entrada_Mivorio_Tributario, "SPEDFIS0450")

                        Dim Tabela_Mensagens_NF_Entrada_Mivorio_Tributario As DataTable = ds_Rst_Mensagens_NF_Entrada_Mivorio_Tributario.Tables("SPEDFIS0450")

                        ' The lookup row count chooses the statement. With zero rows a new code is
                        ' inserted; with one or more rows only the description of the existing
                        ' code is rewritten. If two view rows share a code, the second one takes
                        ' the UPDATE branch once the first write is visible, so the later text
                        ' wins.
                        If Tabela_Mensagens_NF_Entrada_Mivorio_Tributario.Rows.Count <= 0 Then
                            ' The tabs and spaces after VALUES are only whitespace inside the SQL
                            ' text and have no effect on the statement.
                            ds_SQL = "INSERT INTO SPEDFIS0450 ( CODIGOEMPRESA, " +
                                                           "CODIGOINFCOMPL, " +
                                                           "DESCRINFCOMPL)" +
                                     "VALUES " + vbTab + vbTab + "    " + vbTab + "   " +
                                            "(@CODIGOEMPRESA," +
                                              "@CODIGOINFCOMPL," +
                                              "@DESCRINFCOMPL)"
                        Else
                            ds_SQL = "UPDATE SPEDFIS0450 SET " +
                                                            "DESCRINFCOMPL = @DESCRINFCOMPL " +
                                            "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " +
                                                  "CODIGOINFCOMPL = @CODIGOINFCOMPL"

                        End If

                        Dim _Comando_SQL_Firebird As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(ds_SQL)

                        ' The INSERT and the UPDATE use the same three parameter names, so one
                        ' binding sequence serves whichever statement was chosen.
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, Tabela_Mensagens_NF_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODIGOINFCOMPL", .Fields("CD_MENSAGEM").Value, Tabela_Mensagens_NF_Entrada_Mivorio_Tributario)
                        ' DS_MENSAGEM is passed here at full length, unlike the SPEDFIS0460 and
                        ' C195 steps, which cut the text to 300 characters.
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@DESCRINFCOMPL", .Fields("DS_MENSAGEM").Value, Tabela_Mensagens_NF_Entrada_Mivorio_Tributario)

                        ConexaoBancoDadosFireBird.ExecutarComando(_Comando_SQL_Firebird)

                        .MoveNext()
                    Loop
                End If
Pula_Observacao_Lancamento_Fiscal_Mivorio:

                ' State 1 is the ADO open state. Closing only when open avoids the error that
                ' Close raises on a closed recordset, and this line is reached both after the loop
                ' and through the web-service jump.
                If rst_Observacao_Lancamento_Fiscal_Mivorio.State = 1 Then rst_Observacao_Lancamento_Fiscal_Mivorio.Close()

            End With


            '----------------------------------------------- '
            ' Inclui mensagens de registros C110 da Nota   '
            '------ --------------------------------------- '
            With rst_Mensagens_NF_Entrada_Mivorio
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Same grouped shape as the first step, but read from the note-messages view and
                ' written to SPEDFIS0460, keyed by company and CODIGOOBS.
                ds_SQL = "SELECT CD_FILIAL_MIVORIO, " +
                                "CD_MENSAGEM, " +
                                "DS_MENSAGEM " +
                          "FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_COMPRAS_ENTRADAS_MENSAGENS " +
                               "WHERE (CD_ENTRADA = " & Cd_Lancamento & ") " +
                          "GROUP BY CD_FILIAL_MIVORIO, " +
                                  "CD_MENSAGEM, " +
                                  "DS_MENSAGEM"

                .Open(ds_SQL, ,
                      ADODB.CursorTypeEnum.adOpenDynamic,
                      ADODB.LockTypeEnum.adLockReadOnly)

                ds_SQL = String.Empty

                If .RecordCount > 0 Then
                    If X_Integracao_WebService Then
                        'Sai fora!
                        GoTo Pula_Mensagens_NF_Entrada_Mivorio_Tributario
                    End If

                    Do While Not .EOF

                        ' Uses the same quote doubling as the SPEDFIS0450 lookup, and filters only
                        ' by company and code. Rows from different branches that share a code
                        ' therefore end up in one SPEDFIS0460 record.
                        ds_SQL = "SELECT * FROM SPEDFIS0460 " +
                                  "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " +
                                        "CODIGOOBS = '" & .Fields("CD_MENSAGEM").Value.ToString.Replace("'", "''") & "'"

                        Dim _Rst_Mensagens_NF_Entrada_Mivorio_Tributario As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(ds_SQL)
                        Dim ds_Rst_Mensagens_NF_Entrada_Mivorio_Tributario As New DataSet

                        _Rst_Mensagens_NF_Entrada_Mivorio_Tributario.FillSchema(ds_Rst_Mensagens_NF_Entrada_Mivorio_Tributario, SchemaType.Source, "SPEDFIS0460")
                        _Rst_Mensagens_NF_Entrada_Mivorio_Tributario.Fill(ds_Rst_Mensagens_NF_Entrada_Mivorio_Tributario, "SPEDFIS0460")

                        Dim Tabela_Mensagens_NF_Entrada_Mivorio_Tributario As DataTable = ds_Rst_Mensagens_NF_Entrada_Mivorio_Tributario.Tables("SPEDFIS0460")

                        ' Zero matching rows means insert; otherwise only DESCROBS is replaced for
                        ' that company and code.
                        If Tabela_Mensagens_NF_Entrada_Mivorio_Tributario.Rows.Count <= 0 Then
                            ds_SQL = "INSERT INTO SPEDFIS0460 ( CODIGOEMPRESA, " +
                                                           "CODIGOOBS, " +
                                                           "DESCROBS)" +
                                     "VALUES " + vbTab + vbTab + "    " + vbTab + "   " +
                                            "(@CODIGOEMPRESA," +
                                              "@CODIGOOBS," +
                                              "@DESCROBS)"
                        Else
                            ds_SQL = "UPDATE SPEDFIS0460 SET " +
                                                            "DESCROBS = @DESCROBS " +
                                            "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " +
                                                  "CODIGOOBS = @CODIGOOBS"
                        End If

                        Dim _Comando_SQL_Firebird As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(ds_SQL)

                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, Tabela_Mensagens_NF_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODIGOOBS", .Fields("CD_MENSAGEM").Value, Tabela_Mensagens_NF_Entrada_Mivorio_Tributario)
                        ' Left keeps at most the first 300 characters, so a 450-character message
                        ' is stored as its first 300. A database null becomes an empty string
                        ' through ToString before the cut.
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@DESCROBS", Left(rst_Mensagens_NF_Entrada_Mivorio.Fields("DS_MENSAGEM").Value.ToString, 300), Tabela_Mensagens_NF_Entrada_Mivorio_Tributario)

                        ConexaoBancoDadosFireBird.ExecutarComando(_Comando_SQL_Firebird)

                        .MoveNext()
                    Loop
                End If
Pula_Mensagens_NF_Entrada_Mivorio_Tributario:

                If rst_Mensagens_NF_Entrada_Mivorio.State = 1 Then rst_Mensagens_NF_Entrada_Mivorio.Close()

            End With

            ' The count is reset before the C197 query is opened, so it holds only this call's
            ' C197 result.
            qtd_Registros_Lcto_Fis_C197_Entrada_Mivorio = 0

            '----------------------------------------------- '
            ' Inclui os Outras Obrigacoes do lcto fiscal   '
            '------ --------------------------------------- '
            With rst_Mensagens_Lcto_Fis_C197_Entrada_Mivorio
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                If .State = 1 Then .Close()

                ' There is no GROUP BY here, so each view row becomes its own LCTOFISENTCOMPL row.
                ' The loop needs CD_OPERACAO_FISCAL, CD_FILIAL_MIVORIO, VL_BASE_COMPLEMENTAR,
                ' AL_COMPLEMENTAR and VL_COMPLEMENTAR from the view.
                ds_SQL = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_ENTRADAS_C197 " +
                              "WHERE (CD_ENTRADA = " & Cd_Lancamento & ")"


                ' With the client cursor set above, RecordCount on this recordset is the exact
                ' number of view rows. That number is then copied into the gating count.
                .Open(ds_SQL,
                      ,
                      ADODB.CursorTypeEnum.adOpenDynamic,
                      ADODB.LockTypeEnum.adLockReadOnly)

                ' The count is taken before the web-service check. In web-service mode it can
                ' therefore still be positive, so the C110 and C195 steps open their queries and
                ' then jump past their own loops.
                qtd_Registros_Lcto_Fis_C197_Entrada_Mivorio = rst_Mensagens_Lcto_Fis_C197_Entrada_Mivorio.RecordCount

                If qtd_Registros_Lcto_Fis_C197_Entrada_Mivorio > 0 Then
                    If X_Integracao_WebService Then
                        'Sai fora!
                        GoTo Pula_Mensagens_Lcto_Fis_C197_Entrada_Mivorio
                    End If

                    Do While Not .EOF

                        ' The fiscal operation id is fetched per row from the helper, given the
                        ' entry code and the row's CD_OPERACAO_FISCAL converted to a Long. The
                        ' same id is used in both the lookup filter and the @CODIGOOPERACAOFIS
                        ' parameter, so both refer to one operation.
                        Dim id_Operacao_Fiscal As Long = ObterVerificarOperacaoFiscalCadastrada(Cd_Lancamento, .Fields("CD_OPERACAO_FISCAL").Value.ToString.ToLongNew)

                        ' The sequence is asked for using the company, this row's branch and the
                        ' generated key. The lookup below then checks whether a row with exactly
                        ' that SEQ already exists.
                        seq = Get_Max_Lcto_Fis_Ent_Compl(Codigo_Empresa_Mivorio_Tributario, .Fields("CD_FILIAL_MIVORIO").Value, Chave_Gerada)

                        ' Chave_Gerada and CD_FILIAL_MIVORIO are concatenated without quotes, so
                        ' both must be numeric text. The five filter columns are the same ones the
                        ' UPDATE below matches on.
                        ds_SQL = "SELECT * FROM LCTOFISENTCOMPL WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND CHAVELCTOFISENT = " & Chave_Gerada & " AND " +
                                                                      "CODIGOESTAB = " & .Fields("CD_FILIAL_MIVORIO").Value & " AND " +
                                                                      "CODIGOOPERACAOFIS = " & id_Operacao_Fiscal & " AND SEQ = " & seq

                        Dim _Identificar_Lcto_Fis_Ent_Mivorio_Tributario As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(ds_SQL)
                        Dim ds_Identificar_Lcto_Fis_Ent_Mivorio_Tributario As New DataSet

                        _Identificar_Lcto_Fis_Ent_Mivorio_Tributario.FillSchema(ds_Identificar_Lcto_Fis_Ent_Mivorio_Tributario, SchemaType.Source, "LCTOFISENTCOMPL")
                        _Identificar_Lcto_Fis_Ent_Mivorio_Tributario.Fill(ds_Identificar_Lcto_Fis_Ent_Mivorio_Tributario, "LCTOFISENTCOMPL")

                        Dim Tabela_Mensagens_Lcto_Fis_C197_Entrada_Mivorio_Tributario As DataTable = ds_Identificar_Lcto_Fis_Ent_Mivorio_Tributario.Tables("LCTOFISENTCOMPL")

                        ' An empty lookup inserts a full LCTOFISENTCOMPL row. A found row keeps
                        ' its five key columns and has only its date and three amounts rewritten.
                        If Tabela_Mensagens_Lcto_Fis_C197_Entrada_Mivorio_Tributario.Rows.Count <= 0 Then
                            ds_SQL = "INSERT INTO LCTOFISENTCOMPL ( CODIGOEMPRESA, " +
                                                           " CODIGOESTAB, " +
                                                           " CODIGOOPERACAOFIS, " +
                                                           " CHAVELCTOFISENT, " +
                                                           " DATALCTOFIS, " +
                                                           " BASECALCULOCOMPL, " +
                                                           " ALIQCOMPL, " +
                                                           " VALORCOMPL, " +
                                                           "SEQ)" +
                                     "VALUES " + vbTab + vbTab + "    " + vbTab + "       " +
                                            "(@CODIGOEMPRESA, " +
                                               "@CODIGOESTAB, " +
                                               "@CODIGOOPERACAOFIS, " +
                                               "@CHAVELCTOFISENT, " +
                                               "@DATALCTOFIS, " +
                                               "@BASECALCULOCOMPL, " +
                                               "@ALIQCOMPL, " +
                                               "@VALORCOMPL, " +
                                               "@SEQ)"
                        Else
                            ds_SQL = "UPDATE LCTOFISENTCOMPL SET " +
                                                            "DATALCTOFIS = @DATALCTOFIS, " +
                                                            "BASECALCULOCOMPL = @BASECALCULOCOMPL, " +
                                                            "ALIQCOMPL = @ALIQCOMPL, " +
                                                            "VALORCOMPL = @VALORCOMPL " +
                                            "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " +
                                                  "CODIGOESTAB = @CODIGOESTAB AND " +
                                                  "CHAVELCTOFISENT = @CHAVELCTOFISENT AND " +
                                                  "CODIGOOPERACAOFIS = @CODIGOOPERACAOFIS AND " +
                                                  "SEQ = @SEQ"
                        End If

                        Dim _Comando_SQL_Firebird As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(ds_SQL)

                        ' All nine parameter names appear in both the INSERT and the UPDATE, so
                        ' every parameter is bound whichever statement was chosen.
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, Tabela_Mensagens_Lcto_Fis_C197_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, Tabela_Mensagens_Lcto_Fis_C197_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODIGOOPERACAOFIS", id_Operacao_Fiscal, Tabela_Mensagens_Lcto_Fis_C197_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CHAVELCTOFISENT", Chave_Gerada, Tabela_Mensagens_Lcto_Fis_C197_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@SEQ", seq, Tabela_Mensagens_Lcto_Fis_C197_Entrada_Mivorio_Tributario)
                        ' The date goes in exactly as the caller passed it, as a string. No
                        ' conversion is done here.
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@DATALCTOFIS", Dt_Lancamento, Tabela_Mensagens_Lcto_Fis_C197_Entrada_Mivorio_Tributario)

                        ' CDbl throws InvalidCastException when the view returns a database null.
                        ' The Catch then ends the method, so this row and every later step,
                        ' including C110 and C195, are not written. For example,
                        ' VL_BASE_COMPLEMENTAR 1000 with AL_COMPLEMENTAR 12 and VL_COMPLEMENTAR
                        ' 120 are stored as 1000, 12 and 120 exactly as read.
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@BASECALCULOCOMPL", CDbl(.Fields("VL_BASE_COMPLEMENTAR").Value), Tabela_Mensagens_Lcto_Fis_C197_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@ALIQCOMPL", CDbl(.Fields("AL_COMPLEMENTAR").Value), Tabela_Mensagens_Lcto_Fis_C197_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@VALORCOMPL", CDbl(.Fields("VL_COMPLEMENTAR").Value), Tabela_Mensagens_Lcto_Fis_C197_Entrada_Mivorio_Tributario)

                        ConexaoBancoDadosFireBird.ExecutarComando(_Comando_SQL_Firebird)

                        .MoveNext()

                    Loop

                End If

Pula_Mensagens_Lcto_Fis_C197_Entrada_Mivorio:

                ' Reached both after the loop and through the web-service jump, so the recordset
                ' is closed on both paths.
                If rst_Mensagens_Lcto_Fis_C197_Entrada_Mivorio.State = 1 Then rst_Mensagens_Lcto_Fis_C197_Entrada_Mivorio.Close()

            End With

            ' The C110 and C195 steps run only when the C197 view returned at least one row for
            ' this entry. With no C197 rows, neither of those views is even queried.
            If qtd_Registros_Lcto_Fis_C197_Entrada_Mivorio > 0 Then


                ' INICIO - Inclui Codigo de Anexo do Lancamento'
                ' -------------------------------------------- '
                With rst_Mensagens_C110_Entrada_Mivorio
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' Grouped the same way as the earlier message steps. Its rows become
                    ' LCTOFISENTCOMPL rows under the fixed operation code 1789, with the code and
                    ' text in the CODOBS0450 and COMPLOBS0450 columns.
                    ds_SQL = "SELECT CD_FILIAL_MIVORIO, " +
                                    "CD_MENSAGEM, " +
                                    "DS_MENSAGEM " +
                               "FROM DBO.SEL_EXPORTA_SPED_FISCAL_ENTRADAS_C110 " +
                                   "WHERE (CD_ENTRADA = " & Cd_Lancamento & ") " +
                               "GROUP BY CD_FILIAL_MIVORIO, " +
                                        "CD_MENSAGEM, " +
                                        "DS_MENSAGEM"

                    .Open(ds_SQL, ,
                          ADODB.CursorTypeEnum.adOpenDynamic,
                          ADODB.LockTypeEnum.adLockReadOnly)

                    ds_SQL = String.Empty

                    ' Each row from the grouped query is visited in turn and written.
                    If .RecordCount > 0 Then
                        If X_Integracao_WebService Then
                            'Sai fora!
                            GoTo Pula_Mensagens_C110_Entrada_Mivorio_Tributario
                        End If

                        Do While Not .EOF

                        ' seq is fetched for each row, from that row's branch, and applies to the
                        ' row being written.
                        seq = Get_Max_Lcto_Fis_Ent_Compl(Codigo_Empresa_Mivorio_Tributario, .Fields("CD_FILIAL_MIVORIO").Value, Chave_Gerada)

                        ' The lookup filters on the fixed operation code 1789 and the sequence
                        ' fetched for this row, using the same column set as the C197 lookup.
                        ds_SQL = "SELECT * FROM LCTOFISENTCOMPL WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND CHAVELCTOFISENT = " & Chave_Gerada & " AND " +
                                                                      "CODIGOESTAB = " & .Fields("CD_FILIAL_MIVORIO").Value & " AND " +
                                                                      "CODIGOOPERACAOFIS = " & 1789 & " AND SEQ = " & seq

                        Dim _Identificar_Lcto_Fis_Ent_Mivorio_Tributario As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(ds_SQL)
                        Dim ds_Identificar_Lcto_Fis_Ent_Mivorio_Tributario As New DataSet

                        _Identificar_Lcto_Fis_Ent_Mivorio_Tributario.FillSchema(ds_Identificar_Lcto_Fis_Ent_Mivorio_Tributario, SchemaType.Source, "LCTOFISENTCOMPL")
                        _Identificar_Lcto_Fis_Ent_Mivorio_Tributario.Fill(ds_Identificar_Lcto_Fis_Ent_Mivorio_Tributario, "LCTOFISENTCOMPL")

                        Dim Tabela_Mensagens_C110_Entrada_Mivorio_Tributario As DataTable = ds_Identificar_Lcto_Fis_Ent_Mivorio_Tributario.Tables("LCTOFISENTCOMPL")

                        ' No match inserts a new row with zero amounts. A match updates only
                        ' COMPLOBS0450.
                        If Tabela_Mensagens_C110_Entrada_Mivorio_Tributario.Rows.Count <= 0 Then
                            ds_SQL = "INSERT INTO LCTOFISENTCOMPL ( CODIGOEMPRESA, " +
                                                           " CODIGOESTAB, " +
                                                           " CODIGOOPERACAOFIS, " +
                                                           " CHAVELCTOFISENT, " +
                                                           " DATALCTOFIS, " +
                                                           " CODOBS0450, " +
                                                           " COMPLOBS0450, " +
                                                           " BASECALCULOCOMPL, " +
                                                           " ALIQCOMPL, " +
                                                           " VALORCOMPL, " +
                                                           "SEQ)" +
                                     "VALUES " + vbTab + vbTab + "    " + vbTab + "       " +
                                            "(@CODIGOEMPRESA, " +
                                               "@CODIGOESTAB, " +
                                               "@CODIGOOPERACAOFIS, " +
                                               "@CHAVELCTOFISENT, " +
                                               "@DATALCTOFIS, " +
                                               "@CODOBS0450, " +
                                               "@COMPLOBS0450, " +
                                               "@BASECALCULOCOMPL, " +
                                               "@ALIQCOMPL, " +
                                               "@VALORCOMPL, " +
                                               "@SEQ)"
                        Else
                            ' The UPDATE matches on company, branch, key, CODOBS0450 and SEQ. It
                            ' does not include the operation code that the lookup used.
                            ds_SQL = "UPDATE LCTOFISENTCOMPL SET " +
                                                            "COMPLOBS0450 = @COMPLOBS0450 " +
                                            "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " +
                                                  "CODIGOESTAB = @CODIGOESTAB AND " +
                                                  "CHAVELCTOFISENT = @CHAVELCTOFISENT AND " +
                                                  "CODOBS0450 = @CODOBS0450 AND " +
                                                  "SEQ = @SEQ"
                        End If

                        Dim _Comando_SQL_Firebird As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(ds_SQL)

                        ' The operation code, date and the three zero amounts appear only in the
                        ' INSERT text. They are bound only when that statement was chosen, and
                        ' both decisions test the same Rows.Count, so the SQL text and its
                        ' parameter set always agree.
                        If Tabela_Mensagens_C110_Entrada_Mivorio_Tributario.Rows.Count <= 0 Then
                            ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODIGOOPERACAOFIS", 1789, Tabela_Mensagens_C110_Entrada_Mivorio_Tributario)
                            ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@DATALCTOFIS", Dt_Lancamento, Tabela_Mensagens_C110_Entrada_Mivorio_Tributario)
                            ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@BASECALCULOCOMPL", 0, Tabela_Mensagens_C110_Entrada_Mivorio_Tributario)
                            ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@ALIQCOMPL", 0, Tabela_Mensagens_C110_Entrada_Mivorio_Tributario)
                            ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@VALORCOMPL", 0, Tabela_Mensagens_C110_Entrada_Mivorio_Tributario)
                        End If

                        ' These six parameters appear in both the C110 INSERT and UPDATE, so they
                        ' are bound on every row.
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@SEQ", seq, Tabela_Mensagens_C110_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, Tabela_Mensagens_C110_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, Tabela_Mensagens_C110_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODOBS0450", .Fields("CD_MENSAGEM").Value, Tabela_Mensagens_C110_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CHAVELCTOFISENT", Chave_Gerada, Tabela_Mensagens_C110_Entrada_Mivorio_Tributario)
                        ' The C110 text is passed untrimmed here, unlike the 300-character cut in
                        ' the C195 step.
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@COMPLOBS0450", .Fields("DS_MENSAGEM").Value, Tabela_Mensagens_C110_Entrada_Mivorio_Tributario)

                        ConexaoBancoDadosFireBird.ExecutarComando(_Comando_SQL_Firebird)

                        .MoveNext()
                        Loop

                    End If
Pula_Mensagens_C110_Entrada_Mivorio_Tributario:

                    ' Closed on both the normal path and the web-service jump path.
                    If rst_Mensagens_C110_Entrada_Mivorio.State = 1 Then rst_Mensagens_C110_Entrada_Mivorio.Close()

                End With


                '----------------------------------------------- '
                ' Inclui mensagens de registros C195 da Nota   '
                '------ --------------------------------------- '

                With rst_Mensagens_C195_Entrada_Mivorio
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' Same grouped query shape, read from the C195 view. Its rows become
                    ' LCTOFISENTCOMPL rows under the fixed operation code 1788, with the code and
                    ' text in CODIGOOBS and COMPLOBS.
                    ds_SQL = "SELECT CD_FILIAL_MIVORIO, " +
                                    "CD_MENSAGEM, " +
                                    "DS_MENSAGEM " +
                              "FROM DBO.SEL_EXPORTA_SPED_FISCAL_ENTRADAS_C195 " +
                                   "WHERE (CD_ENTRADA = " & Cd_Lancamento & ") " +
                              "GROUP BY CD_FILIAL_MIVORIO, " +
                                      "CD_MENSAGEM, " +
                                      "DS_MENSAGEM"

                    .Open(ds_SQL, ,
                          ADODB.CursorTypeEnum.adOpenDynamic,
                          ADODB.LockTypeEnum.adLockReadOnly)

                    ds_SQL = String.Empty

                    ' As in the C110 step, each grouped row is visited in turn and written.
                    If .RecordCount > 0 Then

                        If X_Integracao_WebService Then
                            'Sai fora!
                            GoTo Pula_Mensagens_C195_Entrada_Mivorio_Tributario
                        End If

                        Do While Not .EOF

                        ' As in the C110 step, seq is taken from each row's branch and used
                        ' for the row being written.
                        seq = Get_Max_Lcto_Fis_Ent_Compl(Codigo_Empresa_Mivorio_Tributario, .Fields("CD_FILIAL_MIVORIO").Value, Chave_Gerada)

                        ' Filters on the fixed operation code 1788 and this row's sequence, so
                        ' C195 rows are looked up separately from the C110 rows stored under 1789.
                        ds_SQL = "SELECT * FROM LCTOFISENTCOMPL WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " +
                                                                      "CODIGOESTAB = " & .Fields("CD_FILIAL_MIVORIO").Value & " AND " +
                                                                      "CHAVELCTOFISENT = " & Chave_Gerada & " AND " +
                                                                      "CODIGOOPERACAOFIS = " & 1788 & " AND SEQ = " & seq

                        Dim _Identificar_Lcto_Fis_Ent_Mivorio_Tributario As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(ds_SQL)
                        Dim ds_Identificar_Lcto_Fis_Ent_Mivorio_Tributario As New DataSet

                        _Identificar_Lcto_Fis_Ent_Mivorio_Tributario.FillSchema(ds_Identificar_Lcto_Fis_Ent_Mivorio_Tributario, SchemaType.Source, "LCTOFISENTCOMPL")
                        _Identificar_Lcto_Fis_Ent_Mivorio_Tributario.Fill(ds_Identificar_Lcto_Fis_Ent_Mivorio_Tributario, "LCTOFISENTCOMPL")

                        Dim Tabela_Mensagens_C195_Entrada_Mivorio_Tributario As DataTable = ds_Identificar_Lcto_Fis_Ent_Mivorio_Tributario.Tables("LCTOFISENTCOMPL")

                        ' No match inserts a row with zero amounts. A match replaces only
                        ' COMPLOBS.
                        If Tabela_Mensagens_C195_Entrada_Mivorio_Tributario.Rows.Count <= 0 Then
                            ds_SQL = "INSERT INTO LCTOFISENTCOMPL ( CODIGOEMPRESA, " +
                                                           " CODIGOESTAB, " +
                                                           " CODIGOOPERACAOFIS, " +
                                                           " CHAVELCTOFISENT, " +
                                                           " DATALCTOFIS, " +
                                                           " CODIGOOBS, " +
                                                           " COMPLOBS, " +
                                                           " BASECALCULOCOMPL, " +
                                                           " ALIQCOMPL, " +
                                                           " VALORCOMPL, " +
                                                           "SEQ)" +
                                     "VALUES " + vbTab + vbTab + "    " + vbTab + "       " +
                                            "(@CODIGOEMPRESA, " +
                                               "@CODIGOESTAB, " +
                                               "@CODIGOOPERACAOFIS, " +
                                               "@CHAVELCTOFISENT, " +
                                               "@DATALCTOFIS, " +
                                               "@CODIGOOBS, " +
                                               "@COMPLOBS, " +
                                               "@BASECALCULOCOMPL, " +
                                               "@ALIQCOMPL, " +
                                               "@VALORCOMPL, " +
                                               "@SEQ)"
                        Else
                            ' This UPDATE matches on company, branch, CODIGOOBS and SEQ only. The
                            ' key and the operation code are not part of its WHERE clause.
                            ds_SQL = "UPDATE LCTOFISENTCOMPL SET " +
                                                            "COMPLOBS = @COMPLOBS " +
                                            "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " +
                                                  "CODIGOESTAB = @CODIGOESTAB AND " +
                                                  "CODIGOOBS = @CODIGOOBS AND " +
                                                  "SEQ = @SEQ"
                        End If


                        Dim _Comando_SQL_Firebird As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(ds_SQL)

                        ' As in the C110 step, the INSERT-only parameters are bound only when the
                        ' INSERT was chosen, because the UPDATE text has no placeholders for them.
                        If Tabela_Mensagens_C195_Entrada_Mivorio_Tributario.Rows.Count <= 0 Then
                            ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODIGOOPERACAOFIS", 1788, Tabela_Mensagens_C195_Entrada_Mivorio_Tributario)
                            ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@DATALCTOFIS", Dt_Lancamento, Tabela_Mensagens_C195_Entrada_Mivorio_Tributario)
                            ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@BASECALCULOCOMPL", 0, Tabela_Mensagens_C195_Entrada_Mivorio_Tributario)
                            ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@ALIQCOMPL", 0, Tabela_Mensagens_C195_Entrada_Mivorio_Tributario)
                            ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@VALORCOMPL", 0, Tabela_Mensagens_C195_Entrada_Mivorio_Tributario)
                        End If

                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@SEQ", seq, Tabela_Mensagens_C195_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, Tabela_Mensagens_C195_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, Tabela_Mensagens_C195_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CODIGOOBS", .Fields("CD_MENSAGEM").Value, Tabela_Mensagens_C195_Entrada_Mivorio_Tributario)
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@CHAVELCTOFISENT", Chave_Gerada, Tabela_Mensagens_C195_Entrada_Mivorio_Tributario)
                        ' Left caps the stored text at 300 characters. A database null becomes an
                        ' empty string through ToString first.
                        ConexaoBancoDadosFireBird.AdicionarParametro(_Comando_SQL_Firebird, "@COMPLOBS", Left(rst_Mensagens_C195_Entrada_Mivorio.Fields("DS_MENSAGEM").Value.ToString, 300), Tabela_Mensagens_C195_Entrada_Mivorio_Tributario)

                        ConexaoBancoDadosFireBird.ExecutarComando(_Comando_SQL_Firebird)

                        .MoveNext()
                        Loop

                    End If

Pula_Mensagens_C195_Entrada_Mivorio_Tributario:

                    ' Closed on both the normal path and the web-service jump path.
                    If rst_Mensagens_C195_Entrada_Mivorio.State = 1 Then rst_Mensagens_C195_Entrada_Mivorio.Close()

                End With
            End If



            '  Fim - Dados Complementares'
            '----------------------------- '
            ' Fim - Dados Complementares '
            '----------------------------

            Variaveis.st_Status.Text = "Pronto."
            ' Processes pending window messages so the status label change is drawn before control
            ' returns. The label is set only when every step finished without an exception.
            System.Windows.Forms.Application.DoEvents()

        Catch Ex As Exception

            ' Any failure while closing the writer is swallowed here, so the error report below
            ' still runs.
            Try

                xWriter.Close()
                xWriter = Nothing

            Catch ex0 As Exception

            End Try

            ' Outside web-service mode the failure goes to the export log together with the form's
            ' tree view and the method name. Writes that were already executed before the
            ' exception are not undone in this method.
            If Not X_Integracao_WebService Then
                Call Gravar_Log_Exportacao(False,
                                           Variaveis.Ds_Nome_Arquivo_Log,
                                           frm_Integracao_Mivorio_Tributario.TreeView,
                                           Ex.Message,
                                           System.Reflection.MethodBase.GetCurrentMethod().Name,
                                           "",
                                           False)
            Else
                ' In web-service mode the message, the method name and the web-service return text
                ' are combined into one string for Trata_Erros, tagged with the web-service form's
                ' name.
                Call Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name +
                                 vbCrLf + "Retorno WebService: " + ds_Retorno_WebService, "frm_Integracao_WS_Mivorio_Tributario")
            End If

        End Try
    End Sub

End Class

' Copies one inbound fiscal entry's referenced-document records from the main database, read
' through ADO, into the SPED Fiscal tables of a Firebird database. The routine first reads the
' entry's C113 reference rows, then walks the entry's 0450 complementary-information messages. For
' each message it upserts the SPEDFIS0450 master row, finds the referenced note's key in either
' the sales-invoice or the purchase-entry table, upserts the matching LCTOFISENTSPEDC113 row and
' runs the statement built by retornarSQLSpedC113. In web-service integration mode no Firebird
' writes happen. Errors are caught here and logged or reported, never rethrown to the caller.
Partial Public Class Mivorio_Tributario

#Region "Variaveis Mivorio Tributario"

#End Region

#Region "Lancamento Fiscais Entrada"

#Region "Lancamento Fiscais de Entrada - Notas Referenciadas de Entrada (SPED Fiscal C113)"
    Public Sub LctoFisEnt_Outras_Notas_Entradas_NF_Referenciada(ByVal Cd_Lancamento As Integer, _
                                                                ByVal X_Exportacao_Unica As Boolean, _
                                                                ByVal X_Integracao_WebService As Boolean)


        ' Only read in the web-service branch of the Catch, where it is appended to the reported
        ' error text.
        Dim b_validacao_webservice As String = ""

        Dim x_ChaveMivorioTributario_Nota As String = String.Empty
        Dim x_ChaveMivorioTributario_NotaReferenciada As String = ""

        Call Procedures.Libera_Memoria()

        ' Start time kept in a class-level field so the Catch block can log how long the run took
        ' before failing.
        t_inicioArquivo = Now

        ' Dcmto3 holds the C113 reference rows, Dcmto1 the 0450 messages and Dcmto2 the lookup of
        ' the referenced note's key. All three share one connection.
        Dim Dcmto1 As ADODB.Recordset = New ADODB.Recordset
        Dim Dcmto2 As ADODB.Recordset = New ADODB.Recordset
        Dim Dcmto3 As ADODB.Recordset = New ADODB.Recordset

        Dcmto1.ActiveConnection = Variaveis.CnBanco
        ' A client-side cursor gives a static snapshot, so RecordCount holds the real row count
        ' that the If tests below rely on.
        Dcmto1.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        Dcmto2.ActiveConnection = Variaveis.CnBanco
        Dcmto2.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        Dcmto3.ActiveConnection = Variaveis.CnBanco
        Dcmto3.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        Try

            Dim Requisicao As New System.Xml.XmlDocument
            Dim x_sql As String = ""
            Dim x_Cd_Mensagem_ApuracaoICMS As String = ""

            Dim Dcmto As ADODB.Recordset
            ' Dcmto is only another name for Dcmto3, so the Fields reads through Dcmto3 further
            ' down see this same C113 query.
            Dcmto = Dcmto3

#Region "SELECT - Tabelas de Movimento"

            ' Grouping on every selected column works like DISTINCT. The filters keep only
            ' operation 0 rows that have a tax-system key and point to an imported sales invoice
            ' or purchase entry, e.g. CD_NOTA_FATURAMENTO_IMPORTADA = 57 or
            ' CD_NOTA_ENTRADA_IMPORTADA = 12.
            x_sql = "SELECT CD_CHAVE_MIVORIO_TRIBUTARIO, " _
                  & "CD_OPERACAO, " _
                  & "CD_ENTIDADE, " _
                  & "CD_MODELO, " _
                  & "DT_EMISSAO, " _
                  & "NR_DOCUMENTO, " _
                  & "CD_FILIAL_MIVORIO, " _
                  & "NR_SERIE_FATURAMENTO, " _
                  & "NR_DOCUMENTO_FATURAMENTO, " _
                  & "DT_EMISSAO_FATURAMENTO, " _
                  & "CD_NOTA_FATURAMENTO_IMPORTADA, " _
                  & "CD_NOTA_ENTRADA_IMPORTADA " _
                  & "FROM DBO.SEL_EXPORTA_SPED_FISCAL_C113 " _
                  & "WHERE (CD_NOTA = " & Cd_Lancamento & ") " _
                  & "AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL) " _
                  & "AND (CD_NOTA_FATURAMENTO_IMPORTADA > 0 OR " _
                  & "CD_NOTA_ENTRADA_IMPORTADA > 0) " _
                  & "AND (CD_OPERACAO = 0) " _
                  & "GROUP BY CD_CHAVE_MIVORIO_TRIBUTARIO, " _
                  & "CD_OPERACAO, " _
                  & "CD_ENTIDADE, " _
                  & "CD_MODELO, " _
                  & "DT_EMISSAO, " _
                  & "NR_DOCUMENTO, " _
                  & "CD_FILIAL_MIVORIO, " _
                  & "NR_SERIE_FATURAMENTO, " _
                  & "NR_DOCUMENTO_FATURAMENTO, " _
                  & "DT_EMISSAO_FATURAMENTO, " _
                  & "CD_NOTA_FATURAMENTO_IMPORTADA, " _
                  & "CD_NOTA_ENTRADA_IMPORTADA"

            Dcmto.Open(x_sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

#End Region

            x_sql = String.Empty

            'Montando o SQL 450 de C113
            If Dcmto.RecordCount > 0 Then

                With Dcmto1

                    x_sql = "SELECT CD_CHAVE_MIVORIO_TRIBUTARIO, " _
                          & "CD_MENSAGEM, " _
                          & "DT_EMISSAO, " _
                          & "DS_MENSAGEM " _
                          & "FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_0450 " _
                          & "WHERE (CD_NOTA = " & Cd_Lancamento & ") " _
                          & "AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"

                    .Open(x_sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                    x_sql = String.Empty

                    ' The C113 rows are written only inside the message loop, so an entry that has
                    ' reference rows but no 0450 message gets nothing written.
                    If .RecordCount > 0 Then

                        ' In web-service integration mode both queries are still opened, but no
                        ' Firebird table is touched.
                        If Not X_Integracao_WebService Then

                            ' The loop advances Dcmto1 only. Dcmto3 never moves, so every message
                            ' is paired with the current (first) C113 row.
                            Do While Not .EOF

                                x_Cd_Mensagem_ApuracaoICMS = ""

                                ' Appending "" turns a null message code into empty text, and
                                ' doubling single quotes keeps an apostrophe in the code from
                                ' ending the SQL literal.
                                x_sql = "SELECT * " _
                                      & "FROM SPEDFIS0450 " _
                                      & "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " " _
                                      & "AND CODIGOINFCOMPL = '" & Replace(.Fields("CD_MENSAGEM").Value & "", "'", "''") & "'"

                                'Inserindo/Alterando Mestre 0450 - Informação Complementar
                                Dim Mestre0450Adapter As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(x_sql)
                                Dim Mestre0450DataSet As DataSet = New DataSet()
                                ' FillSchema loads the column definitions before Fill. The
                                ' resulting table decides between insert and update and is also
                                ' passed to each AdicionarParametro call.
                                Mestre0450Adapter.FillSchema(Mestre0450DataSet, SchemaType.Source, "SPEDFIS0450")
                                Mestre0450Adapter.Fill(Mestre0450DataSet, "SPEDFIS0450")

                                Dim Mestre0450DataTable As DataTable = Mestre0450DataSet.Tables("SPEDFIS0450")

                                ' Keyed on company plus message code, so a repeat export rewrites
                                ' the description instead of adding a duplicate master row.
                                If Mestre0450DataTable.Rows.Count <= 0 Then
                                    x_sql = "INSERT INTO SPEDFIS0450 ( CODIGOEMPRESA, " _
                                          & "CODIGOINFCOMPL, " _
                                          & "DESCRINFCOMPL" _
                                          & ")" _
                                          & "VALUES " & vbTab & vbTab & "    " & vbTab & "   (@CODIGOEMPRESA," _
                                          & "@CODIGOINFCOMPL," _
                                          & "@DESCRINFCOMPL" _
                                          & ")"
                                Else
                                    x_sql = "UPDATE SPEDFIS0450 " _
                                          & "SET DESCRINFCOMPL = @DESCRINFCOMPL " _
                                          & "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " _
                                          & "AND CODIGOINFCOMPL = @CODIGOINFCOMPL"
                                End If

                                Dim Mestre0450Command As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(x_sql)
                                ConexaoBancoDadosFireBird.AdicionarParametro(Mestre0450Command, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, Mestre0450DataTable)
                                ConexaoBancoDadosFireBird.AdicionarParametro(Mestre0450Command, "@CODIGOINFCOMPL", .Fields("CD_MENSAGEM").Value, Mestre0450DataTable)
                                ConexaoBancoDadosFireBird.AdicionarParametro(Mestre0450Command, "@DESCRINFCOMPL", .Fields("DS_MENSAGEM").Value, Mestre0450DataTable)
                                ConexaoBancoDadosFireBird.ExecutarComando(Mestre0450Command)

                                ' IsNumeric is False for a DBNull value, so only a non-zero number
                                ' counts as a sales-invoice code.
                                Dim X_Nota_Faturamento As Boolean = IsNumeric(Dcmto3.Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value) AndAlso CDbl(Dcmto3.Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value) <> 0

                                With Dcmto2

                                    ' State 1 means open. Dcmto2 is reopened on every pass, and
                                    ' opening an already open ADO recordset raises an error.
                                    If .State = 1 Then
                                        .Close()
                                    End If

                                    ' A null or zero sales-invoice code sends the lookup to the
                                    ' purchase-entry table; any other number picks the
                                    ' sales-invoice table.
                                    If X_Nota_Faturamento Then

                                        x_sql = "SELECT CD_LANCAMENTO, " _
                                              & "CD_CHAVE_MIVORIO_TRIBUTARIO " _
                                              & "FROM DBO.TBL_NOTAS_FATURAMENTO " _
                                              & "WHERE (CD_LANCAMENTO = " & Dcmto3.Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value & ") " _
                                              & "AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"

                                    Else

                                        x_sql = "SELECT CD_ENTRADA, " _
                                              & "CD_CHAVE_MIVORIO_TRIBUTARIO " _
                                              & "FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA " _
                                              & "WHERE (CD_ENTRADA = " & Dcmto3.Fields("CD_NOTA_ENTRADA_IMPORTADA").Value & ") " _
                                              & "AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"

                                    End If

                                    ' Only rows that already carry a tax-system key are returned,
                                    ' so an imported note not yet sent to the tax system yields no
                                    ' row.
                                    .Open(x_sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                                    x_sql = String.Empty

                                    If .RecordCount > 0 Then
                                        ' Declared outside the loop, so with no matching row this
                                        ' keeps the value from an earlier pass, or String.Empty on
                                        ' the first one.
                                        x_ChaveMivorioTributario_Nota = .Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value
                                    End If

                                    x_Cd_Mensagem_ApuracaoICMS = ""

                                End With


                                ' String.Empty and any non-numeric key fail IsNumeric, which skips
                                ' the C113 write for this message. The key is later concatenated
                                ' straight into SQL, so it must be numeric.
                                If IsNumeric(x_ChaveMivorioTributario_Nota) AndAlso Not X_Integracao_WebService Then

                                    ' From here the With block again refers to Dcmto1, because the
                                    ' inner With Dcmto2 has ended. .Fields therefore reads the
                                    ' current message.
                                    If X_Nota_Faturamento Then
                                        ' A sales-invoice reference is matched on
                                        ' CHAVELCTOFISSAIREF with INDOPER 1, and a purchase-entry
                                        ' reference on CHAVELCTOFISENTREF with INDOPER 0. The
                                        ' INSERT and UPDATE below use the same pairing.
                                        x_sql = "SELECT * " _
                                              & "FROM LCTOFISENTSPEDC113 " _
                                              & "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " " _
                                              & "AND CHAVELCTOFISENT = " & Dcmto3.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value & " " _
                                              & "AND CHAVELCTOFISSAIREF = " & x_ChaveMivorioTributario_Nota & " " _
                                              & "AND CODIGOINFCOMPL = '" & Replace(.Fields("CD_MENSAGEM").Value & "", "'", "''") & "' " _
                                              & "AND INDOPER = 1"
                                    Else
                                        x_sql = "SELECT * " _
                                              & "FROM LCTOFISENTSPEDC113 " _
                                              & "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " " _
                                              & "AND CHAVELCTOFISENT = " & Dcmto3.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value & " " _
                                              & "AND CHAVELCTOFISENTREF = " & x_ChaveMivorioTributario_Nota & " " _
                                              & "AND CODIGOINFCOMPL = '" & Replace(.Fields("CD_MENSAGEM").Value & "", "'", "''") & "' " _
                                              & "AND INDOPER = 0"
                                    End If

                                    'Inserindo/Alterando outras Notas
                                    Dim OutrasNotasAdapter As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(x_sql)
                                    Dim OutrasNotasDataSet As DataSet = New DataSet()
                                    OutrasNotasAdapter.FillSchema(OutrasNotasDataSet, SchemaType.Source, "LCTOFISENTSPEDC113")
                                    OutrasNotasAdapter.Fill(OutrasNotasDataSet, "LCTOFISENTSPEDC113")

                                    Dim OutrasNotasDataTable As DataTable = OutrasNotasDataSet.Tables("LCTOFISENTSPEDC113")

                                    If OutrasNotasDataTable.Rows.Count <= 0 Then
                                        x_sql = "INSERT INTO LCTOFISENTSPEDC113 ( CODIGOEMPRESA, " _
                                              & " CODIGOESTAB, " _
                                              & " CHAVELCTOFISENT, " _
                                              & " SEQENTSPEDC113, " _
                                              & " DATALCTOFIS, " _
                                              & " INDOPER, " _
                                              & " CHAVELCTOFISSAIREF, " _
                                              & " CHAVELCTOFISENTREF, " _
                                              & " CODIGOINFCOMPL, " _
                                              & " COMPLINFCOMPL" _
                                              & ")" _
                                              & "VALUES " & vbTab & vbTab & "    " & vbTab & "          (@CODIGOEMPRESA, " _
                                              & "@CODIGOESTAB, " _
                                              & "@CHAVELCTOFISENT, " _
                                              & "@SEQENTSPEDC113, " _
                                              & "@DATALCTOFIS, " _
                                              & "@INDOPER, " _
                                              & "@CHAVELCTOFISSAIREF, " _
                                              & "@CHAVELCTOFISENTREF, " _
                                              & "@CODIGOINFCOMPL, " _
                                              & "@COMPLINFCOMPL" _
                                              & ")"
                                    Else
                                        ' The UPDATE changes only the message fields. The target
                                        ' row is chosen by the same entry key, reference column
                                        ' and INDOPER used in the existence check above.
                                        x_sql = "UPDATE LCTOFISENTSPEDC113 " _
                                              & "SET CODIGOINFCOMPL = @CODIGOINFCOMPL, " _
                                              & "COMPLINFCOMPL = @COMPLINFCOMPL " _
                                              & "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " _
                                              & "AND CODIGOINFCOMPL = @CODIGOINFCOMPL " _
                                              & "AND CHAVELCTOFISENT = " & Dcmto3.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value & " " _
                                              & "AND " & IIf(X_Nota_Faturamento, "CHAVELCTOFISSAIREF = ", "CHAVELCTOFISENTREF = ") & x_ChaveMivorioTributario_Nota & " " _
                                              & "AND INDOPER = " & IIf(X_Nota_Faturamento, "1", "0")
                                    End If

                                    Dim OutrasNotasCommand As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(x_sql)

                                    ' Only the INSERT needs the establishment, entry key,
                                    ' sequence, date and reference parameters. The UPDATE text has
                                    ' those values concatenated in, so it takes just
                                    ' @CODIGOEMPRESA here plus the two shared parameters below.
                                    If OutrasNotasDataTable.Rows.Count <= 0 Then
                                        ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, OutrasNotasDataTable)
                                        ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@CODIGOESTAB", Dcmto3.Fields("CD_FILIAL_MIVORIO").Value, OutrasNotasDataTable)
                                        ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@CHAVELCTOFISENT", Dcmto3.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value, OutrasNotasDataTable)
                                        ' The sequence is fixed at 1, so each insert starts the
                                        ' sequence at one. Distinct rows differ only by entry key,
                                        ' reference and message code.
                                        ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@SEQENTSPEDC113", "1", OutrasNotasDataTable)

                                        'Verifica se é NF de Faturamento ou NF de Entrada
                                        If X_Nota_Faturamento Then
                                            ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@INDOPER", "1", OutrasNotasDataTable)
                                            ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@CHAVELCTOFISSAIREF", x_ChaveMivorioTributario_Nota, OutrasNotasDataTable)
                                            ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@CHAVELCTOFISENTREF", System.DBNull.Value, OutrasNotasDataTable)
                                        Else
                                            ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@INDOPER", "0", OutrasNotasDataTable)
                                            ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@CHAVELCTOFISENTREF", x_ChaveMivorioTributario_Nota, OutrasNotasDataTable)
                                            ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@CHAVELCTOFISSAIREF", System.DBNull.Value, OutrasNotasDataTable)
                                        End If

                                        ' The launch date comes from the message row (Dcmto1), not
                                        ' from the C113 row.
                                        ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@DATALCTOFIS", Dcmto1.Fields("DT_EMISSAO").Value, OutrasNotasDataTable)

                                    Else
                                        ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, OutrasNotasDataTable)
                                    End If

                                    ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@CODIGOINFCOMPL", .Fields("CD_MENSAGEM").Value, OutrasNotasDataTable)

                                    ' An empty or all-blank complement is stored as null rather
                                    ' than as an empty string.
                                    If Trim(x_Cd_Mensagem_ApuracaoICMS) <> "" Then
                                        ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@COMPLINFCOMPL", x_Cd_Mensagem_ApuracaoICMS, OutrasNotasDataTable)
                                    Else
                                        ConexaoBancoDadosFireBird.AdicionarParametro(OutrasNotasCommand, "@COMPLINFCOMPL", System.DBNull.Value, OutrasNotasDataTable)
                                    End If

                                    ConexaoBancoDadosFireBird.ExecutarComando(OutrasNotasCommand)

                                    ' The statement from retornarSQLSpedC113 is built from the
                                    ' referenced note's key and runs only after the C113 row has
                                    ' been written.
                                    x_sql = retornarSQLSpedC113(x_ChaveMivorioTributario_Nota)

                                    Dim EscrituracaoCommand As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(x_sql)
                                    ConexaoBancoDadosFireBird.ExecutarComando(EscrituracaoCommand)

                                End If

                                ' Moves the message recordset, because this call sits in the outer
                                ' With Dcmto1.
                                .MoveNext()

                            Loop

                        End If

                    End If 'OutraNotas

                    .Close()

                    ' Clearing the reference makes the Finally check skip Dcmto1, which is already
                    ' closed here.
                    Dcmto1 = Nothing

                End With

            End If 'Dcmto

            ' On the normal path Dcmto2 is left open here and is closed only in Finally.
            Call Dcmto.Close()
            Dcmto3 = Nothing

            Dcmto = Nothing

            st_Status.Text = "Pronto."

            ' Lets the form repaint the status label before control returns.
            Application.DoEvents()


        Catch ex As Exception

            ' The exception is handled here and not rethrown, so the caller gets no sign of
            ' failure beyond the log or the error handler.
            If Not X_Integracao_WebService Then

                t_fimArquivo = Now
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)

                ' Both totals measure the whole span rather than a minutes-and-seconds split.
                ' Example: 90 seconds gives "1.500000 minutos e 90.000000 segundos".
                Dim tempoGasto As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

                ' Desktop mode writes the failure, the method name and the start, end and elapsed
                ' times to the export log shown in the integration form's TreeView.
                Procedures.Gravar_Log_Exportacao(False, Variaveis.Ds_Nome_Arquivo_Log, My.Forms.frm_Integracao_Mivorio_Tributario.TreeView, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & tempoGasto, False)

            Else

                ' Web-service mode hands the message and method name to the shared error handler,
                ' tagged with the web-service form's name.
                Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & "Retorno WebService: " & b_validacao_webservice, "frm_Integracao_WS_Mivorio_Tributario")

            End If
        Finally
            ' Closes whatever is still open. After an exception that can be any of the three; on
            ' the normal path it is only Dcmto2.
            If Dcmto1 IsNot Nothing AndAlso Dcmto1.State = 1 Then Dcmto1.Close()
            If Dcmto2 IsNot Nothing AndAlso Dcmto2.State = 1 Then Dcmto2.Close()
            If Dcmto3 IsNot Nothing AndAlso Dcmto3.State = 1 Then Dcmto3.Close()
        End Try

    End Sub

#End Region

#End Region

End Class

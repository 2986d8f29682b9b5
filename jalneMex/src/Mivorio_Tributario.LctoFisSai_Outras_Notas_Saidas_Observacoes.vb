' Copies the observation and complementary-entry data of one output fiscal note from views read
' through ADO on CnBanco into Firebird tables through ConexaoBancoDadosFireBird, inserting or
' updating one target row per source row. It runs five passes in a fixed order: 0450 messages into
' SPEDFIS0450, issued-note messages into SPEDFIS0460, C197 complements into LCTOFISSAICOMPL under
' the note's own fiscal operation, then C110 messages under operation 1789 and C195 messages under
' operation 1788 into LCTOFISSAICOMPL. The last two passes run only when the C197 view returned
' rows. In each pass every source row is looked up in the target table, INSERT or UPDATE is chosen
' by whether the lookup found anything, and the parameters are bound and the command executed. In
' web-service mode the views are still opened but nothing is written, and any exception stops the
' remaining passes and is reported by mode.
Imports ADODB
Imports System.Xml
Imports nMivorio.Tools.MetodosExtensao

Partial Public Class Mivorio_Tributario

#Region "Declarações"

#End Region

#Region "Funções SPED Fiscal - Outras Notas - Versão 009 ou superior"

    ''' <summary>
    ''' Cd_Lancamento selects the note in every source view. Chave_Gerada and Dt_Lancamento become
    ''' the key and the date of the LCTOFISSAICOMPL rows. X_Integracao_WebService both skips every
    ''' write and chooses how an error is reported.
    ''' </summary>
    Public Sub LctoFisSai_Outras_Notas_Saidas_Observacoes(ByVal Cd_Lancamento As Integer,
                                                          ByVal Chave_Gerada As String,
                                                          ByVal Dt_Lancamento As String,
                                                          ByVal X_Exportacao_Unica As Boolean,
                                                          ByVal X_Integracao_WebService As Boolean)
        Dim xArq As System.Xml.XmlTextWriter = Nothing
        Dim sRetorno As String = ""
        Dim data_nota As String = String.Empty

        Call Libera_Memoria()

        ' t_inicioArquivo is a class field, set to the current time before any view is read.
        t_inicioArquivo = Now

        '--
        '-- Recordset(s)
        '--
        Dim rsCaptacao_sp As New ADODB.Recordset
        Dim rsCaptacao_sp_2 As New ADODB.Recordset
        Dim rsCaptacao_sp_4 As New ADODB.Recordset
        Dim rsCaptacao_sp_3 As New ADODB.Recordset
        Dim rscmdDados As New ADODB.Recordset
        ' rsDados is replaced by a new DataSet for every lookup in all five passes, so it only
        ' ever holds the table of the current row.
        Dim rsDados As New DataSet
        Dim seq As Integer = 0

        '--
        '-- Arquivos Texto
        '--
        Dim Fluxodearquivo_Texto As TextStreamWriter
        Dim iTotal_Arquivos As Integer = 1

        Try

            Dim xDoc As New XmlDocument
            Dim Dados_Xml As XmlElement
            Dim sComando As String = ""
            Dim msgResult As String = ""
            Dim Elemento_Geral As XmlElement
            Dim Elemento_Autorizacao_Acesso As XmlElement
            Dim Elemento_Retorno_Processamento As XmlElement
            Dim operacao_retorno_processamento As String = ""

            Dim cd_mivorio As Integer = 0
            Dim tp_arquivo As String = ""
            Dim count As Integer = 0

            Dim integration_code As String = ""

            Dim y_grava_arquivo As Boolean = False

            Dim mensagem As String = "", resultado As String = ""


            ' The GROUP BY covers all three selected columns, so it returns each distinct branch,
            ' code and text combination once. If one code comes with two different texts, both
            ' rows come back and both write the same SPEDFIS0450 key, and the text of whichever
            ' row is processed last remains.
            sComando = "SELECT CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_0450 " &
                            "WHERE (CD_NOTA = " & Cd_Lancamento & ") " &
                            "GROUP BY CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM"

            With rsCaptacao_sp
                ' A client-side cursor makes ADO fetch the whole result into a static snapshot.
                ' RecordCount below is then the real number of rows rather than -1, and the
                ' dynamic cursor type asked for in Open does not apply under this location.
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                .Open(sComando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                sComando = String.Empty

                If .RecordCount > 0 Then

                    ' This branch is empty. When called for web-service integration the rows are
                    ' read and dropped, and SPEDFIS0450 is left unchanged.
                    If X_Integracao_WebService Then

                    Else
                        While Not .EOF


                            ' The company code is concatenated into the SQL text, while the
                            ' message code is bound as a string parameter.
                            sComando = "SELECT * FROM SPEDFIS0450 " &
                                        "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " &
                                        "CODIGOINFCOMPL = @CODIGOINFCOMPL"

                            Dim oDataAdapter_SPEDFIS0450 As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(sComando)

                            AdicionarParametroConsulta(oDataAdapter_SPEDFIS0450, "@CODIGOINFCOMPL", .Fields("CD_MENSAGEM").Value.ToString)

                            ' FillSchema first gives the named table the source columns, types and
                            ' keys, then Fill loads any matching row into that same table. The new
                            ' DataSet keeps the previous row's result from being counted again.
                            rsDados = New DataSet
                            oDataAdapter_SPEDFIS0450.FillSchema(rsDados, SchemaType.Source, "SPEDFIS0450")
                            oDataAdapter_SPEDFIS0450.Fill(rsDados, "SPEDFIS0450")

                            Dim dt_spedfis0450 As DataTable = rsDados.Tables("SPEDFIS0450")

                            ' An empty lookup means this company and code are not stored yet, so
                            ' the INSERT is chosen. Any row found leads to an UPDATE of the
                            ' description only. Example: code 12 not stored leads to an INSERT,
                            ' and a later run for the same code leads to an UPDATE with the same
                            ' key.
                            If dt_spedfis0450.Rows.Count <= 0 Then
                                ' The tabs and spaces joined in before the value list are only
                                ' whitespace inside the SQL text and do not change the statement.
                                sComando = "INSERT INTO SPEDFIS0450 ( " &
            "CODIGOEMPRESA, " &
            "CODIGOINFCOMPL, " &
            "DESCRINFCOMPL)" &
            "VALUES " &
            vbTab & vbTab & "    " & vbTab & "   " &
            "(@CODIGOEMPRESA,@CODIGOINFCOMPL,@DESCRINFCOMPL)"
                            Else
                                sComando = "UPDATE SPEDFIS0450 SET " &
            "DESCRINFCOMPL = @DESCRINFCOMPL " &
            "WHERE " &
            "CODIGOEMPRESA = @CODIGOEMPRESA AND " &
            "CODIGOINFCOMPL = @CODIGOINFCOMPL"
                            End If

                            ' The three parameters below are added whichever statement was chosen,
                            ' because both the INSERT and the UPDATE name all three. The filled
                            ' lookup table goes with each value.
                            Dim oCmd_SPEDFIS0450 As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(sComando)

                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_SPEDFIS0450,
                                                                         "@CODIGOEMPRESA",
                                                                         Codigo_Empresa_Mivorio_Tributario,
                                                                         dt_spedfis0450)
                            ' The raw field value is bound here, whereas the lookup above bound
                            ' its string form.
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_SPEDFIS0450,
                                                                         "@CODIGOINFCOMPL",
                                                                         .Fields("CD_MENSAGEM").Value,
                                                                         dt_spedfis0450)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_SPEDFIS0450,
                                                                         "@DESCRINFCOMPL",
                                                                         .Fields("DS_MENSAGEM").Value,
                                                                         dt_spedfis0450)

                            ConexaoBancoDadosFireBird.ExecutarComando(oCmd_SPEDFIS0450)

                            ' MoveNext has to stay the last step of the loop body. Without it the
                            ' While never reaches EOF.
                            .MoveNext()
                        End While


                    End If

                End If

                ' Runs whether the view was empty, the mode was web service, or every row was
                ' written, so the recordset is released before the next pass starts.
                If rsCaptacao_sp.State = ObjectStateEnum.adStateOpen Then
                    rsCaptacao_sp.Close()
                End If

            End With

            '--
            '-- Registro C195
            '--
            With rsCaptacao_sp_2
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Source of the SPEDFIS0460 observations, grouped over the same three columns as
                ' the 0450 pass, so the same distinct-row rule applies.
                sComando = "SELECT CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_EMITIDAS_MENSAGENS " &
                                "WHERE (CD_NOTA = " & Cd_Lancamento & ") " &
                                "GROUP BY CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM"

                .Open(sComando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                sComando = String.Empty

                If .RecordCount > 0 Then

                    If X_Integracao_WebService Then

                    Else
                        While Not .EOF
                            ' The lookup matches the company, concatenated into the text, and the
                            ' observation code, bound as a string parameter. The UPDATE below
                            ' filters on the same two columns.
                            sComando = "SELECT * FROM SPEDFIS0460 " &
                                        "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " &
                                        "CODIGOOBS = @CODIGOOBS"

                            Dim oDataAdapter_SPEDFIS0460 As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(sComando)

                            AdicionarParametroConsulta(oDataAdapter_SPEDFIS0460, "@CODIGOOBS", .Fields("CD_MENSAGEM").Value.ToString)

                            rsDados = New DataSet
                            oDataAdapter_SPEDFIS0460.FillSchema(rsDados, SchemaType.Source, "SPEDFIS0460")
                            oDataAdapter_SPEDFIS0460.Fill(rsDados, "SPEDFIS0460")

                            Dim dt_spedfis0460 As DataTable = rsDados.Tables("SPEDFIS0460")

                            ' An empty lookup leads to an INSERT of company, code and text. A
                            ' match leads to an UPDATE of DESCROBS only.
                            If dt_spedfis0460.Rows.Count <= 0 Then
                                sComando = "INSERT INTO SPEDFIS0460 ( " &
            "CODIGOEMPRESA, " &
            "CODIGOOBS, " &
            "DESCROBS)" &
            "VALUES " &
            vbTab & vbTab & "    " & vbTab & "   " &
            "(@CODIGOEMPRESA,@CODIGOOBS,@DESCROBS)"
                            Else
                                sComando = "UPDATE SPEDFIS0460 SET " &
            "DESCROBS = @DESCROBS " &
            "WHERE " &
            "CODIGOEMPRESA = @CODIGOEMPRESA AND " &
            "CODIGOOBS = @CODIGOOBS"
                            End If

                            Dim oCmd_SPEDFIS0460 As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(sComando)

                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_SPEDFIS0460,
                                                                         "@CODIGOEMPRESA",
                                                                         Codigo_Empresa_Mivorio_Tributario,
                                                                         dt_spedfis0460)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_SPEDFIS0460,
                                                                         "@CODIGOOBS",
                                                                         .Fields("CD_MENSAGEM").Value,
                                                                         dt_spedfis0460)
                            ' Texts longer than 300 characters are cut to their first 300. For
                            ' shorter ones Substring is given the text's own length, which keeps
                            ' them whole. Example: a 450-character message stores characters 0 to
                            ' 299, and a 120-character message is stored unchanged. The 0450 pass
                            ' applies no such cut.
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_SPEDFIS0460,
                                                                         "@DESCROBS",
                                                                         rsCaptacao_sp_2.Fields("DS_MENSAGEM").Value.ToString.Substring(0, If(rsCaptacao_sp_2.Fields("DS_MENSAGEM").Value.ToString.Length > 300,
                                                                                                                                300, rsCaptacao_sp_2.Fields("DS_MENSAGEM").Value.ToString.Length)),
                                                                         dt_spedfis0460)

                            ConexaoBancoDadosFireBird.ExecutarComando(oCmd_SPEDFIS0460)

                            .MoveNext()
                        End While

                    End If

                End If

                If rsCaptacao_sp_2.State = ObjectStateEnum.adStateOpen Then
                    rsCaptacao_sp_2.Close()
                End If

            End With

            ' Holds the row count of the C197 view for this note. Besides guarding its own loop,
            ' it later decides whether the C110 and C195 passes run at all.
            Dim m_Qtde_NF_C195 As Integer = 0

            '
            'Pegando a quantidde de notas do mês
            '
            With rscmdDados

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' ADO raises an error when Open is called on a recordset that is already open, so
                ' an open recordset is closed first.
                If .State = ObjectStateEnum.adStateOpen Then
                    .Close()
                End If

                ' Unlike the other views this one is not grouped, so every C197 row of the note is
                ' written as its own LCTOFISSAICOMPL entry.
                sComando = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C197 WHERE (CD_NOTA = " & Cd_Lancamento & ")"
                .Open(sComando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                ' Read before the loop. With the client cursor it equals the number of rows the
                ' While below will visit.
                m_Qtde_NF_C195 = rscmdDados.RecordCount

                If m_Qtde_NF_C195 > 0 Then

                    If X_Integracao_WebService Then

                    Else
                        While Not .EOF

                            ' The row's fiscal operation code is converted with the ToLongNew
                            ' extension and passed with the note to
                            ' ObterVerificarOperacaoFiscalCadastrada. The returned value, not the
                            ' raw field, is what the lookup matches and what the write stores.
                            Dim oper_fiscal_2 As Long = ObterVerificarOperacaoFiscalCadastrada(Cd_Lancamento, .Fields("CD_OPERACAO_FISCAL").Value.ToString.ToLongNew())

                            ' SEQ comes from Get_Max_Lcto_Fis_Sai_Compl for the company, this
                            ' row's branch and the generated key. It is requested again for each
                            ' row, and the lookup and the write that follow both use exactly this
                            ' value.
                            seq = Get_Max_Lcto_Fis_Sai_Compl(Codigo_Empresa_Mivorio_Tributario,
                                                             .Fields("CD_FILIAL_MIVORIO").Value,
                                                             Chave_Gerada)

                            ' The lookup matches company, key, branch, operation and SEQ, the same
                            ' five columns the UPDATE filters on. An UPDATE is therefore chosen
                            ' only when it will reach the row that was found.
                            sComando = "SELECT * FROM LCTOFISSAICOMPL " &
                                        "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " &
                                        "CHAVELCTOFISSAI = @CHAVELCTOFISSAI AND " &
                                        "CODIGOESTAB = " & .Fields("CD_FILIAL_MIVORIO").Value & " AND " &
                                        "CODIGOOPERACAOFIS = " & oper_fiscal_2 & " AND " &
                                        "SEQ = " & seq


                            Dim oDataAdapter As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(sComando)

                            AdicionarParametroConsulta(oDataAdapter, "@CHAVELCTOFISSAI", Chave_Gerada)

                            rsDados = New DataSet
                            oDataAdapter.FillSchema(rsDados, SchemaType.Source, "LCTOFISSAICOMPL")
                            oDataAdapter.Fill(rsDados, "LCTOFISSAICOMPL")

                            Dim dt_LctoFisSaiCompl As DataTable = rsDados.Tables("LCTOFISSAICOMPL")

                            ' No match leads to an INSERT of all nine columns. A match leads to an
                            ' UPDATE of date, base, rate and value, which keeps the five key
                            ' columns as they are.
                            If dt_LctoFisSaiCompl.Rows.Count <= 0 Then
                                sComando = "INSERT INTO LCTOFISSAICOMPL ( " &
                                    "CODIGOEMPRESA, " &
                                    " CODIGOESTAB, " &
                                    " CODIGOOPERACAOFIS, " &
                                    " CHAVELCTOFISSAI, " &
                                    " DATALCTOFIS, " &
                                    " BASECALCULOCOMPL, " &
                                    " ALIQCOMPL, " &
                                    " VALORCOMPL, " &
                                    "SEQ)" &
                                    "VALUES " &
                                    vbTab & vbTab & "    " & vbTab & "       " &
                                    "(@CODIGOEMPRESA, @CODIGOESTAB, @CODIGOOPERACAOFIS, @CHAVELCTOFISSAI, @DATALCTOFIS, @BASECALCULOCOMPL, @ALIQCOMPL, @VALORCOMPL, @SEQ)"
                            Else
                                sComando = "UPDATE LCTOFISSAICOMPL SET " &
                                    "DATALCTOFIS = @DATALCTOFIS, " &
                                    "BASECALCULOCOMPL = @BASECALCULOCOMPL, " &
                                    "ALIQCOMPL = @ALIQCOMPL, " &
                                    "VALORCOMPL = @VALORCOMPL " &
                                    "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " &
                                    "CODIGOESTAB = @CODIGOESTAB AND " &
                                    "CHAVELCTOFISSAI = @CHAVELCTOFISSAI AND " &
                                    "CODIGOOPERACAOFIS = @CODIGOOPERACAOFIS AND " &
                                    "SEQ = @SEQ"
                            End If

                            Dim oCmd_LctoFisSaiCompl As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(sComando)

                            ' All nine parameters are added for either statement. Each one appears
                            ' in the INSERT, and the UPDATE uses every one of them in its SET or
                            ' WHERE part.
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LctoFisSaiCompl,
                                                                         "@CODIGOEMPRESA",
                                                                         Codigo_Empresa_Mivorio_Tributario,
                                                                         dt_LctoFisSaiCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LctoFisSaiCompl,
                                                                         "@CODIGOESTAB",
                                                                         .Fields("CD_FILIAL_MIVORIO").Value,
                                                                         dt_LctoFisSaiCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LctoFisSaiCompl,
                                                                         "@CODIGOOPERACAOFIS",
                                                                         oper_fiscal_2,
                                                                         dt_LctoFisSaiCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LctoFisSaiCompl,
                                                                         "@CHAVELCTOFISSAI",
                                                                         Chave_Gerada,
                                                                         dt_LctoFisSaiCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LctoFisSaiCompl,
                                                                         "@DATALCTOFIS",
                                                                         Dt_Lancamento,
                                                                         dt_LctoFisSaiCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LctoFisSaiCompl,
                                                                         "@SEQ",
                                                                         seq,
                                                                         dt_LctoFisSaiCompl)
                            ' CDbl throws if VL_BASE_COMPLEMENTAR, AL_COMPLEMENTAR or
                            ' VL_COMPLEMENTAR is DBNull. That sends the method to the Catch, with
                            ' the 0450 and 0460 passes and any earlier C197 rows already executed.
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LctoFisSaiCompl,
                                                                         "@BASECALCULOCOMPL",
                                                                         CDbl(.Fields("VL_BASE_COMPLEMENTAR").Value),
                                                                         dt_LctoFisSaiCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LctoFisSaiCompl,
                                                                         "@ALIQCOMPL",
                                                                         CDbl(.Fields("AL_COMPLEMENTAR").Value),
                                                                         dt_LctoFisSaiCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LctoFisSaiCompl,
                                                                         "@VALORCOMPL",
                                                                         CDbl(.Fields("VL_COMPLEMENTAR").Value),
                                                                         dt_LctoFisSaiCompl)

                            ConexaoBancoDadosFireBird.ExecutarComando(oCmd_LctoFisSaiCompl)

                            ' Moves to the next C197 row. Each row gets its own SEQ lookup and its
                            ' own INSERT or UPDATE.
                            .MoveNext()

                        End While

                    End If

                End If

                If rscmdDados.State = ObjectStateEnum.adStateOpen Then
                    rscmdDados.Close()
                End If

            End With

            '
            '-- Totalizando nota no lançamento de saída complementar
            '
            If m_Qtde_NF_C195 > 0 Then

                '-- 09- 0460 - Observações do Lançamento Fiscal e C195

                With rsCaptacao_sp_4
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' Grouped the same way as the other message views. Each distinct branch, code
                    ' and text row becomes one operation-1789 entry.
                    sComando = "SELECT CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C110 " &
                                    "WHERE (CD_NOTA = " & Cd_Lancamento & ") " &
                                    "GROUP BY CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM"

                    .Open(sComando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                    sComando = String.Empty

                    If .RecordCount > 0 Then

                        If X_Integracao_WebService Then

                        Else
                            ' Every C110 message of the document is written in turn. The branch,
                            ' message code and text all come from the current row.
                            While Not .EOF
                            ' Same SEQ source as in the C197 pass, but here the branch comes from
                            ' the C110 row.
                            seq = Get_Max_Lcto_Fis_Sai_Compl(Codigo_Empresa_Mivorio_Tributario,
                                                             rsCaptacao_sp_4.Fields("CD_FILIAL_MIVORIO").Value,
                                                             Chave_Gerada)

                            ' Operation 1789 is written into the SQL text as a literal both here
                            ' and in the UPDATE, while the INSERT binds it through
                            ' @CODIGOOPERACAOFIS.
                            sComando = "SELECT * FROM LCTOFISSAICOMPL " &
                                        "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " &
                                        "CHAVELCTOFISSAI = @CHAVELCTOFISSAI AND " &
                                        "CODIGOESTAB = " & rsCaptacao_sp_4.Fields("CD_FILIAL_MIVORIO").Value & " AND " &
                                        "CODIGOOPERACAOFIS = " & 1789 & " AND " &
                                        "SEQ = " & seq

                            Dim oDataAdapter_LCTOFISSAICOMPL As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(sComando)

                            AdicionarParametroConsulta(oDataAdapter_LCTOFISSAICOMPL, "@CHAVELCTOFISSAI", Chave_Gerada)

                            rsDados = New DataSet
                            oDataAdapter_LCTOFISSAICOMPL.FillSchema(rsDados, SchemaType.Source, "LCTOFISSAICOMPL")
                            oDataAdapter_LCTOFISSAICOMPL.Fill(rsDados, "LCTOFISSAICOMPL")

                            Dim dt_LCTOFISSAICOMPL As DataTable = rsDados.Tables("LCTOFISSAICOMPL")

                            ' No row for this SEQ under operation 1789 leads to an INSERT. It
                            ' stores the message code in CODOBS0450 and the text in COMPLOBS0450,
                            ' with zero base, rate and value.
                            If dt_LCTOFISSAICOMPL.Rows.Count <= 0 Then
                                sComando = "INSERT INTO LCTOFISSAICOMPL ( " &
                            "CODIGOEMPRESA, " &
                            " CODIGOESTAB, " &
                            " CODIGOOPERACAOFIS, " &
                            " CHAVELCTOFISSAI, " &
                            " DATALCTOFIS, " &
                            " CODOBS0450, " &
                            " COMPLOBS0450, " &
                            " BASECALCULOCOMPL, " &
                            " ALIQCOMPL, " &
                            " VALORCOMPL, " &
                            "SEQ)" &
                            "VALUES " &
                            vbTab & vbTab & "    " & vbTab & "       " &
                            "(@CODIGOEMPRESA, @CODIGOESTAB, @CODIGOOPERACAOFIS, @CHAVELCTOFISSAI, @DATALCTOFIS, @CODOBS0450, @COMPLOBS0450, @BASECALCULOCOMPL, @ALIQCOMPL, @VALORCOMPL, @SEQ)"
                            Else
                                ' On update only COMPLOBS0450 and CODOBS0450 change. The operation,
                                ' date, base, rate and value already stored are kept. The row is
                                ' matched by operation code, as in the lookup above.
                                sComando = "UPDATE LCTOFISSAICOMPL SET " &
                            "COMPLOBS0450 = @COMPLOBS0450, " &
                            "CODOBS0450 = @CODOBS0450 " &
                            "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " &
                            "CODIGOESTAB = @CODIGOESTAB AND " &
                            "CHAVELCTOFISSAI = @CHAVELCTOFISSAI AND " &
                            "CODIGOOPERACAOFIS = " & 1789 & " AND " &
                            "SEQ = @SEQ"
                            End If

                            Dim oCmd_LCTOFISSAICOMPL As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(sComando)

                            ' Checks the same table that decided between INSERT and UPDATE. The
                            ' five extra parameters are therefore added exactly when the INSERT
                            ' text, which names them, was chosen, because the UPDATE text has no
                            ' placeholders for operation, date, base, rate or value.
                            If rsDados.Tables("LCTOFISSAICOMPL").Rows.Count <= 0 Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@CODIGOOPERACAOFIS",
                                         1789,
                                         dt_LCTOFISSAICOMPL)
                                ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@DATALCTOFIS",
                                         Dt_Lancamento,
                                         dt_LCTOFISSAICOMPL)
                                ' Base, rate and value are bound as the integer 0 on insert. They
                                ' are not changed on a later update.
                                ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@BASECALCULOCOMPL",
                                         0,
                                         dt_LCTOFISSAICOMPL)
                                ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@ALIQCOMPL",
                                         0,
                                         dt_LCTOFISSAICOMPL)
                                ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@VALORCOMPL",
                                         0,
                                         dt_LCTOFISSAICOMPL)
                            End If

                            ' These six parameters (SEQ, company, branch, key, code and text)
                            ' appear in both the INSERT and the UPDATE, so they are bound in every
                            ' case.
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                                             "@SEQ",
                                                             seq,
                                                             dt_LCTOFISSAICOMPL)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                                             "@CODIGOEMPRESA",
                                                             Codigo_Empresa_Mivorio_Tributario,
                                                             dt_LCTOFISSAICOMPL)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                                             "@CODIGOESTAB",
                                                             rsCaptacao_sp_4.Fields("CD_FILIAL_MIVORIO").Value,
                                                             dt_LCTOFISSAICOMPL)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                                             "@CHAVELCTOFISSAI",
                                                             Chave_Gerada,
                                                             dt_LCTOFISSAICOMPL)
                            ' CODOBS0450 and COMPLOBS0450 take the raw field values with no length
                            ' cut, unlike DESCROBS in the 0460 pass.
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                                             "@CODOBS0450",
                                                             rsCaptacao_sp_4.Fields("CD_MENSAGEM").Value,
                                                             dt_LCTOFISSAICOMPL)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                                             "@COMPLOBS0450",
                                                             rsCaptacao_sp_4.Fields("DS_MENSAGEM").Value,
                                                             dt_LCTOFISSAICOMPL)

                            ConexaoBancoDadosFireBird.ExecutarComando(oCmd_LCTOFISSAICOMPL)

                            .MoveNext()
                            End While

                        End If

                    End If

                    ' Released before the C195 pass opens its own recordset on the same
                    ' connection.
                    If rsCaptacao_sp_4.State = ObjectStateEnum.adStateOpen Then
                        rsCaptacao_sp_4.Close()
                    End If

                End With

                '-- 09- 0460 - Observações do Lançamento Fiscal e C195

                With rsCaptacao_sp_3
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' Same grouping as the C110 view. Each distinct row becomes one operation-1788
                    ' entry that carries its code in CODIGOOBS and its text in COMPLOBS.
                    sComando = "SELECT CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C195 " &
                                    "WHERE (CD_NOTA = " & Cd_Lancamento & ") " &
                                    "GROUP BY CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM"

                    .Open(sComando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                    sComando = String.Empty

                    If .RecordCount > 0 Then

                        If X_Integracao_WebService Then

                        Else
                            While Not .EOF
                            ' Same SEQ source, with the branch taken from the C195 row.
                            seq = Get_Max_Lcto_Fis_Sai_Compl(Codigo_Empresa_Mivorio_Tributario,
                                                             rsCaptacao_sp_3.Fields("CD_FILIAL_MIVORIO").Value,
                                                             Chave_Gerada)

                            ' The C195 lookup filters on operation 1788 and on the document key,
                            ' as does the update below.
                            sComando = "SELECT * FROM LCTOFISSAICOMPL " &
                                        "WHERE CODIGOEMPRESA = " & Codigo_Empresa_Mivorio_Tributario & " AND " &
                                        "CODIGOESTAB = " & rsCaptacao_sp_3.Fields("CD_FILIAL_MIVORIO").Value & " AND " &
                                        "CHAVELCTOFISSAI = @CHAVELCTOFISSAI AND " &
                                        "CODIGOOPERACAOFIS = " & 1788 & " AND " &
                                        "SEQ = @SEQ"

                            Dim oDataAdapter_LCTOFISSAICOMPL As System.Data.Common.DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(sComando)

                            AdicionarParametroConsulta(oDataAdapter_LCTOFISSAICOMPL, "@CHAVELCTOFISSAI", Chave_Gerada)
                            ' SEQ is bound as a parameter here rather than concatenated into the
                            ' text, as it is in the C197 and C110 lookups.
                            AdicionarParametroConsulta(oDataAdapter_LCTOFISSAICOMPL, "@SEQ", seq)

                            rsDados = New DataSet
                            oDataAdapter_LCTOFISSAICOMPL.FillSchema(rsDados, SchemaType.Source, "LCTOFISSAICOMPL")
                            oDataAdapter_LCTOFISSAICOMPL.Fill(rsDados, "LCTOFISSAICOMPL")

                            Dim dt_LCTOFISSAICOMPL As DataTable = rsDados.Tables("LCTOFISSAICOMPL")

                            ' An empty result leads to an INSERT that stores CD_MENSAGEM in
                            ' CODIGOOBS and the text in COMPLOBS, with zero base, rate and value.
                            If dt_LCTOFISSAICOMPL.Rows.Count <= 0 Then
                                sComando = "INSERT INTO LCTOFISSAICOMPL ( " &
            "CODIGOEMPRESA, " &
            " CODIGOESTAB, " &
            " CODIGOOPERACAOFIS, " &
            " CHAVELCTOFISSAI, " &
            " DATALCTOFIS, " &
            " CODIGOOBS, " &
            " COMPLOBS, " &
            " BASECALCULOCOMPL, " &
            " ALIQCOMPL, " &
            " VALORCOMPL, " &
            " SEQ)" &
            "VALUES " &
            vbTab & vbTab & "    " & vbTab & "       " &
            "(@CODIGOEMPRESA, @CODIGOESTAB, @CODIGOOPERACAOFIS, @CHAVELCTOFISSAI, @DATALCTOFIS, @CODIGOOBS, @COMPLOBS, @BASECALCULOCOMPL, @ALIQCOMPL, @VALORCOMPL, @SEQ)"
                            Else
                                ' This UPDATE matches on company, branch, document key, operation
                                ' 1788, CODIGOOBS and SEQ.
                                sComando = "UPDATE LCTOFISSAICOMPL SET " &
            "COMPLOBS = @COMPLOBS " &
            "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " &
            "CODIGOESTAB = @CODIGOESTAB AND " &
            "CHAVELCTOFISSAI = @CHAVELCTOFISSAI AND " &
            "CODIGOOPERACAOFIS = " & 1788 & " AND " &
            "CODIGOOBS = @CODIGOOBS AND " &
            "SEQ = @SEQ"
                            End If

                            ' The lookup found the row without looking at CODIGOOBS, but the
                            ' UPDATE also requires CODIGOOBS to equal this row's CD_MENSAGEM. If
                            ' the stored code differs, the UPDATE changes no row and no INSERT
                            ' takes its place.
                            Dim oCmd_LCTOFISSAICOMPL As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(sComando)

                            ' On insert, the operation, key, date and zero amounts are bound. On
                            ' update only the key is bound here, because the UPDATE text carries
                            ' the operation as a literal and has no date or amount placeholders.
                            ' Either way CHAVELCTOFISSAI is bound exactly once.
                            If rsDados.Tables("LCTOFISSAICOMPL").Rows.Count <= 0 Then
                                ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                                             "@CODIGOOPERACAOFIS",
                                                             1788,
                                                             dt_LCTOFISSAICOMPL)
                                ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@CHAVELCTOFISSAI",
                                         Chave_Gerada,
                                         dt_LCTOFISSAICOMPL)
                                ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@DATALCTOFIS",
                                         Dt_Lancamento,
                                         dt_LCTOFISSAICOMPL)
                                ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@BASECALCULOCOMPL",
                                         0,
                                         dt_LCTOFISSAICOMPL)
                                ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@ALIQCOMPL",
                                         0,
                                         dt_LCTOFISSAICOMPL)
                                ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@VALORCOMPL",
                                         0,
                                         dt_LCTOFISSAICOMPL)
                            Else
                                ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@CHAVELCTOFISSAI",
                                         Chave_Gerada,
                                         dt_LCTOFISSAICOMPL)
                            End If

                            ' SEQ, company, branch, CODIGOOBS and COMPLOBS are named by both
                            ' statements, so they are bound after the branch.
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@SEQ",
                                         seq,
                                         dt_LCTOFISSAICOMPL)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@CODIGOEMPRESA",
                                         Codigo_Empresa_Mivorio_Tributario,
                                         dt_LCTOFISSAICOMPL)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@CODIGOESTAB",
                                         rsCaptacao_sp_3.Fields("CD_FILIAL_MIVORIO").Value,
                                         dt_LCTOFISSAICOMPL)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@CODIGOOBS",
                                         rsCaptacao_sp_3.Fields("CD_MENSAGEM").Value,
                                         dt_LCTOFISSAICOMPL)
                            ConexaoBancoDadosFireBird.AdicionarParametro(oCmd_LCTOFISSAICOMPL,
                                         "@COMPLOBS",
                                         rsCaptacao_sp_3.Fields("DS_MENSAGEM").Value,
                                         dt_LCTOFISSAICOMPL)

                            ConexaoBancoDadosFireBird.ExecutarComando(oCmd_LCTOFISSAICOMPL)

                            ' Moves to the next C195 row. If two rows share a branch, each gets
                            ' its own SEQ request.
                            .MoveNext()
                            End While

                        End If

                    End If

                    If rsCaptacao_sp_3.State = ObjectStateEnum.adStateOpen Then
                        rsCaptacao_sp_3.Close()
                    End If

                End With

            End If

            ' Reached only when all passes have finished without an exception. DoEvents lets the
            ' form repaint the status text before the method returns.
            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch Ex As Exception

            ' The empty inner Catch keeps an error raised while closing xArq from replacing the
            ' exception being reported.
            Try
                xArq.Close()
                xArq = Nothing
            Catch
            End Try

            ' Outside web-service mode the error goes to the export log file and the integration
            ' form's tree view, tagged with this method's name through reflection. In web-service
            ' mode it goes to Trata_Erros together with the method name and sRetorno, naming the
            ' web-service form.
            If Not X_Integracao_WebService Then
                Call Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, Ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, "", False)
            Else
                Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Retorno WebService: " & sRetorno, "frm_Integracao_WS_Mivorio_Tributario")
            End If

        End Try

    End Sub

#End Region

End Class

' Copies the referenced-document data of one outgoing note into the Firebird fiscal tables:
' message codes go to SPEDFIS0450 and reference links go to LCTOFISSAISPEDC113. The note's
' referenced document is read from SQL Server through ADODB recordsets. One of three source
' families (imported billing note, return launch, imported entry) is picked by which reference
' field of that row is numeric. The same family then selects the 0450 message view, the C110
' complement view and the C113 columns filled. For each message row the 0450 record is upserted,
' then the C113 link is upserted when a C110 key is found. Errors are logged or passed to
' Trata_Erros, never rethrown.
Imports System.Data.SqlClient
Imports iTextSharp.text.pdf
Imports nMivorio.Tools
Imports System.Text.RegularExpressions
Imports Mivorio.Empresarial.BD.Conectores
Imports Mivorio.Empresarial.BD.Comandos

Partial Public Class Mivorio_Tributario

  ''' <summary>
  ''' Cd_Lancamento is matched against CD_NOTA in the SQL Server views; X_Integracao_WebService both
  ''' skips every Firebird write and switches how errors are reported.
  ''' </summary>
  Public Sub LctoFisSai_Outras_Notas_Saidas_NF_Referenciada(ByVal Cd_Lancamento As Integer, ByVal X_Exportacao_Unica As Boolean, ByVal X_Integracao_WebService As Boolean)

    ' Msg_Erro stays empty in this method; it is only appended to the error text passed to
    ' Trata_Erros.
    Dim Msg_Erro As String = ""
    Dim Busca_Arquivo As String = String.Empty
    ' Key of the referenced document read from the C110 view; it gates the C113 write and is
    ' stored as the reference key for the billing and entry sources.
    Dim vChvLctoFisSai_Ref_NFer As String = ""
    ' Key of the return note read from TBL_NOTAS_EMITIDAS, used only by the return branch; a
    ' non-numeric value makes the existing-row lookup test CHAVELCTOFISENTREF IS NULL.
    Dim vChvLctoFisSai_Ref_NFe As String = String.Empty

    Procedures.Libera_Memoria()

    'Exportação automática
    t_inicioArquivo = Now

    'Recordset MENSAGEM NF
    Dim rst As New ADODB.Recordset
    Dim rst_Ref As New ADODB.Recordset
    Dim rst_MENSAGEM As New ADODB.Recordset
    ' All three recordsets share the Variaveis.CnBanco connection and use client-side cursors, so
    ' RecordCount is known right after Open.
    rst.ActiveConnection = Variaveis.CnBanco
    rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient
    rst_Ref.ActiveConnection = Variaveis.CnBanco
    rst_Ref.CursorLocation = ADODB.CursorLocationEnum.adUseClient
    rst_MENSAGEM.ActiveConnection = Variaveis.CnBanco
    rst_MENSAGEM.CursorLocation = ADODB.CursorLocationEnum.adUseClient

    Try

      Dim Obj_Xml As New System.Xml.XmlDocument
      Dim vSQL As String = ""
      Dim vSQL_NFe_Mensagem As String = ""

      With rst_MENSAGEM
        ' Union of three sources for this note, all limited to CD_OPERACAO = 1: imported billing
        ' or entry notes, plus two views that supply only CD_LANCAMENTO_DEVOLUCAO. Column names
        ' come from the first SELECT, so its NULL AS CD_LANCAMENTO_DEVOLUCAO names that column for
        ' the other two. UNION drops duplicate rows, and the GROUP BY over every selected column
        ' does the same inside the first source.
        vSQL = "SELECT CD_CHAVE_MIVORIO_TRIBUTARIO, " & _
                    "CD_OPERACAO, " & _
                    "CD_ENTIDADE, " & _
                    "CD_MODELO, " & _
                    "DT_EMISSAO, " & _
                    "NR_DOCUMENTO, " & _
                    "CD_FILIAL_MIVORIO, " & _
                    "NR_SERIE_FATURAMENTO, " & _
                    "NR_DOCUMENTO_FATURAMENTO, " & _
                    "DT_EMISSAO_FATURAMENTO, " & _
                    "CD_NOTA_FATURAMENTO_IMPORTADA, " & _
                    "CD_NOTA_ENTRADA_IMPORTADA, " & _
                    "NULL AS CD_LANCAMENTO_DEVOLUCAO " & _
                "FROM DBO.SEL_EXPORTA_SPED_FISCAL_C113 " & _
                "WHERE (CD_NOTA = " & Cd_Lancamento & ") AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL) AND (CD_NOTA_FATURAMENTO_IMPORTADA > 0 OR CD_NOTA_ENTRADA_IMPORTADA > 0) AND (CD_OPERACAO = 1) " & _
                "GROUP BY CD_CHAVE_MIVORIO_TRIBUTARIO, " & _
                         "CD_OPERACAO, " & _
                         "CD_ENTIDADE, " & _
                         "CD_MODELO, " & _
                         "DT_EMISSAO, " & _
                         "NR_DOCUMENTO, " & _
                         "CD_FILIAL_MIVORIO, " & _
                         "NR_SERIE_FATURAMENTO, " & _
                         "NR_DOCUMENTO_FATURAMENTO, " & _
                         "DT_EMISSAO_FATURAMENTO, " & _
                         "CD_NOTA_FATURAMENTO_IMPORTADA, " & _
                         "CD_NOTA_ENTRADA_IMPORTADA  " & _
                "UNION   " & _
                "SELECT CD_CHAVE_MIVORIO_TRIBUTARIO, " & _
                       "CD_OPERACAO, " & _
                       "CD_ENTIDADE, " & _
                       "CD_MODELO, " & _
                       "DT_EMISSAO, " & _
                       "NR_DOCUMENTO, " & _
                       "CD_FILIAL_MIVORIO, " & _
                       "NULL AS NR_SERIE_FATURAMENTO, " & _
                       "NULL AS NR_DOCUMENTO_FATURAMENTO, " & _
                       "NULL AS  DT_EMISSAO_FATURAMENTO, " & _
                       "NULL AS  CD_NOTA_FATURAMENTO_IMPORTADA, " & _
                       "NULL AS  CD_NOTA_ENTRADA_IMPORTADA, " & _
                       "CD_LANCAMENTO_DEVOLUCAO " & _
                "FROM SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C113_OUTRAS_NOTAS  " & _
                "WHERE (CD_NOTA = " & Cd_Lancamento & ") AND (CD_OPERACAO = 1) " & _
                "UNION " & _
                String.Format("SELECT CD_CHAVE_MIVORIO_TRIBUTARIO, " & _
                            "CD_OPERACAO, " & _
                            "CD_ENTIDADE, " & _
                            "CD_MODELO, " & _
                            "DT_EMISSAO, " & _
                            "NR_DOCUMENTO, " & _
                            "CD_FILIAL_MIVORIO, " & _
                            "NULL AS NR_SERIE_FATURAMENTO, " & _
                            "NULL AS NR_DOCUMENTO_FATURAMENTO, " & _
                            "NULL AS  DT_EMISSAO_FATURAMENTO, " & _
                            "NULL AS  CD_NOTA_FATURAMENTO_IMPORTADA, " & _
                            "NULL AS  CD_NOTA_ENTRADA_IMPORTADA, " & _
                            "CD_LANCAMENTO_DEVOLUCAO " & _
                       "FROM SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C113_COMPRAS WHERE (CD_NOTA = {0} AND CD_OPERACAO = 1)", Cd_Lancamento)
        ' Cursor type 2 and lock type 1 are ADO's dynamic cursor and read-only lock; only the
        ' first row of this result is read, since this recordset is never moved.
        .Open(vSQL, , 2, 1)

        vSQL = String.Empty

        ' RecordCount is tested first so no field is read on an empty result; the row is processed
        ' only if at least one of the three reference codes is numeric.
        If .RecordCount > 0 AndAlso (IsNumeric(.Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value) OrElse IsNumeric(.Fields("CD_LANCAMENTO_DEVOLUCAO").Value) OrElse IsNumeric(.Fields("CD_NOTA_ENTRADA_IMPORTADA").Value)) Then
          With rst
            ' Branch order sets priority: billing import first, then return launch, then entry
            ' import. Example: a row with CD_NOTA_FATURAMENTO_IMPORTADA = 57 queries the billing
            ' view with CD_LANCAMENTO = 57 even if another code is also set. The same order is
            ' repeated for the C110 query, the existing-row lookup and the INDOPER parameters, so
            ' all four must change together.
            If IsNumeric(rst_MENSAGEM.Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value) Then
              vSQL = "SELECT CD_CHAVE_MIVORIO_TRIBUTARIO, " & _
                            "CD_MENSAGEM, " & _
                            "DT_EMISSAO, " & _
                            "DS_MENSAGEM " & _
                       "FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_0450 " & _
                       "WHERE (CD_LANCAMENTO = " & rst_MENSAGEM.Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value & ") AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"

            ElseIf IsNumeric(rst_MENSAGEM.Fields("CD_LANCAMENTO_DEVOLUCAO").Value) Then
              ' The return branch filters by this note's own code, not by the return launch code.
              vSQL = "SELECT CD_CHAVE_MIVORIO_TRIBUTARIO, " & _
                            "CD_MENSAGEM, " & _
                            "DT_EMISSAO, " & _
                            "DS_MENSAGEM " & _
                       "FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_0450 " & _
                       "WHERE (CD_NOTA = " & Cd_Lancamento & ") "
            Else
              ' Reached when neither the billing nor the return code is numeric, so the entry code
              ' is the one that passed the check above.
              vSQL = "SELECT CD_CHAVE_MIVORIO_TRIBUTARIO, " & _
                            "CD_MENSAGEM, " & _
                            "DT_EMISSAO, " & _
                            "DS_MENSAGEM " & _
                       "FROM DBO.SEL_EXPORTA_SPED_FISCAL_ENTRADAS_0450 " & _
                       "WHERE (CD_ENTRADA = " & rst_MENSAGEM.Fields("CD_NOTA_ENTRADA_IMPORTADA").Value & ") AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"
            End If


            ' Each row of this result is one message (CD_MENSAGEM, DS_MENSAGEM) and drives one
            ' pass of the loop below.
            .Open(vSQL, , 2, 1)
            vSQL = String.Empty
            If .RecordCount > 0 Then

              ' In web-service integration nothing is written to Firebird; the recordsets are only
              ' opened and closed.
              If Not X_Integracao_WebService Then

                If IsNumeric(rst_MENSAGEM.Fields("CD_LANCAMENTO_DEVOLUCAO").Value) Then
                  ' Looked up once before the loop because it depends only on the return launch
                  ' code, not on the message row.
                  vChvLctoFisSai_Ref_NFe = Busca_Campo_Tabela("", "CD_CHAVE_MIVORIO_TRIBUTARIO", "TBL_NOTAS_EMITIDAS", "CD_NOTA =" & rst_MENSAGEM.Fields("CD_LANCAMENTO_DEVOLUCAO").Value, "")
                End If

                While Not .EOF

                  '  Arquivo SPEDFIS0450.
                  vSQL_NFe_Mensagem = ""
                  ' The message code is embedded as a literal with single quotes doubled;
                  ' appending "" turns a null code into an empty string.
                  vSQL = "SELECT * FROM SPEDFIS0450 WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND " & _
              "CODIGOINFCOMPL = '" & Replace(rst.Fields("CD_MENSAGEM").Value & "", "'", "''") & "'"

                  Dim dbdAdapterFiscGenerico As System.Data.Common.DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(vSQL)
                  Dim dstRegistroFiscGenerico As New DataSet
                  ' FillSchema loads the column definitions before Fill, so the table handed to
                  ' AdicionarParametro carries the Firebird column types; the row count then
                  ' chooses insert or update.
                  dbdAdapterFiscGenerico.FillSchema(dstRegistroFiscGenerico, SchemaType.Source, "SPEDFIS0450")
                  dbdAdapterFiscGenerico.Fill(dstRegistroFiscGenerico, "SPEDFIS0450")
                  Dim dttRegistroFiscGenerico As DataTable = dstRegistroFiscGenerico.Tables("SPEDFIS0450")

                  ' Keyed by company and message code: a new code is inserted, while an existing
                  ' one has its description overwritten with the current DS_MENSAGEM.
                  If dttRegistroFiscGenerico.Rows.Count <= 0 Then
                    vSQL = "INSERT INTO SPEDFIS0450 ( " & _
    "CODIGOEMPRESA, " & _
    "CODIGOINFCOMPL, " & _
    "DESCRINFCOMPL)" & _
    "VALUES 		    	   (@CODIGOEMPRESA,@CODIGOINFCOMPL,@DESCRINFCOMPL)"
                  Else
                    vSQL = "UPDATE SPEDFIS0450 SET " & _
                            "DESCRINFCOMPL = @DESCRINFCOMPL " & _
                            "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOINFCOMPL = @CODIGOINFCOMPL"

                  End If
                  Dim cmdRegistroFiscGenerico As System.Data.Common.DbCommand = Variaveis.ConexaoBancoDadosFireBird.CriarComando(vSQL)
                  Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdRegistroFiscGenerico, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, dttRegistroFiscGenerico)
                  Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdRegistroFiscGenerico, "@CODIGOINFCOMPL", rst.Fields("CD_MENSAGEM").Value, dttRegistroFiscGenerico)
                  Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdRegistroFiscGenerico, "@DESCRINFCOMPL", rst.Fields("DS_MENSAGEM").Value, dttRegistroFiscGenerico)

                  Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmdRegistroFiscGenerico)

                  With rst_Ref
                    ' rst_Ref is reused on every pass and must be closed before reopening, because
                    ' ADO refuses to open a recordset that is already open (state 1).
                    If .State = 1 Then .Close()
                    If IsNumeric(rst_MENSAGEM.Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value) Then
                      vSQL = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_C110 " & _
                             "WHERE (CD_LANCAMENTO = " & rst_MENSAGEM.Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value & ") AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"
                    ElseIf IsNumeric(rst_MENSAGEM.Fields("CD_LANCAMENTO_DEVOLUCAO").Value) Then
                      vSQL = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C110 " & _
                             "WHERE (CD_NOTA = " & Cd_Lancamento & ") AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"
                    Else
                      vSQL = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_ENTRADAS_C110 " & _
                             "WHERE (CD_ENTRADA = " & rst_MENSAGEM.Fields("CD_NOTA_ENTRADA_IMPORTADA").Value & ") AND (CD_CHAVE_MIVORIO_TRIBUTARIO IS NOT NULL)"
                    End If

                    .Open(vSQL, , 2, 1)
                    vSQL = String.Empty
                    If .RecordCount > 0 Then
                      ' Only the first C110 row is used; its text becomes the complement and its
                      ' key becomes the reference key.
                      vSQL_NFe_Mensagem = Trim(rst_Ref.Fields("DS_MENSAGEM").Value & "")
                      vChvLctoFisSai_Ref_NFer = rst_Ref.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value
                    Else
                      vSQL_NFe_Mensagem = ""
                      ' Clearing both values makes the IsNumeric check below fail, so a message
                      ' without a C110 row still gets its 0450 record but no C113 link.
                      vChvLctoFisSai_Ref_NFer = ""
                    End If

                  End With

                  If IsNumeric(vChvLctoFisSai_Ref_NFer) Then
                    'Se não for primeira exportação, verificar se os itens já foram gravados

                    If Not X_Integracao_WebService Then
                      ' The existing-row check uses the same branch as the parameters below. The
                      ' return and entry branches match on CHAVELCTOFISENTREF instead of CHAVELCTOFISSAIREF.
                      If IsNumeric(rst_MENSAGEM.Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value) Then
                        vSQL = "SELECT * FROM LCTOFISSAISPEDC113 WHERE " & _
                                "CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND " & _
                                "CHAVELCTOFISSAI = " & rst_MENSAGEM.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value & " AND " & _
                                "CHAVELCTOFISSAIREF = " & rst.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value & _
                                " AND CODIGOINFCOMPL = '" & Replace(rst.Fields("CD_MENSAGEM").Value & "", "'", "''") & "' AND INDOPER = 1"
                      ElseIf IsNumeric(rst_MENSAGEM.Fields("CD_LANCAMENTO_DEVOLUCAO").Value) Then
                        vSQL = "SELECT * FROM LCTOFISSAISPEDC113 WHERE " & _
                                "CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND " & _
                                "CHAVELCTOFISSAI = " & rst_MENSAGEM.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value & " AND " & _
                                "CHAVELCTOFISENTREF " & If(IsNumeric(vChvLctoFisSai_Ref_NFe), "= " & vChvLctoFisSai_Ref_NFe, "IS NULL") & _
                                " AND CODIGOINFCOMPL = '" & Replace(rst.Fields("CD_MENSAGEM").Value & "", "'", "''") & "' AND INDOPER = 0"
                      Else
                        vSQL = "SELECT * FROM LCTOFISSAISPEDC113 WHERE " & _
                                "CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND " & _
                                "CHAVELCTOFISSAI = " & rst_MENSAGEM.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value & " AND " & _
                                "CHAVELCTOFISENTREF = " & rst.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value & _
                                " AND CODIGOINFCOMPL = '" & Replace(rst.Fields("CD_MENSAGEM").Value & "", "'", "''") & "' AND INDOPER = 0"
                      End If

                      Dim dbdAdapterLctoFisSaiSPED As System.Data.Common.DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(vSQL)
                      Dim dstRegistroLctoFisSaiSPED As New DataSet
                      ' Same schema-then-fill step as for SPEDFIS0450; an empty result means no
                      ' link exists yet for this note, reference and message code.
                      dbdAdapterLctoFisSaiSPED.FillSchema(dstRegistroLctoFisSaiSPED, SchemaType.Source, "LCTOFISSAISPEDC113")
                      dbdAdapterLctoFisSaiSPED.Fill(dstRegistroLctoFisSaiSPED, "LCTOFISSAISPEDC113")
                      Dim dttRegistro As DataTable = dstRegistroLctoFisSaiSPED.Tables("LCTOFISSAISPEDC113")

                      If dttRegistro.Rows.Count <= 0 Then
                        vSQL = "INSERT INTO LCTOFISSAISPEDC113 ( " & _
                            "CODIGOEMPRESA, " & _
                            " CODIGOESTAB, " & _
                            " CHAVELCTOFISSAI, " & _
                            " SEQSAISPEDC113, " & _
                            " DATALCTOFIS, " & _
                            " INDOPER, " & _
                            " CHAVELCTOFISSAIREF, " & _
                            " CHAVELCTOFISENTREF, " & _
                            " CODIGOINFCOMPL, " & _
                            " COMPLINFCOMPL)" & _
                            "VALUES 		    	          (@CODIGOEMPRESA, @CODIGOESTAB, @CHAVELCTOFISSAI, @SEQSAISPEDC113, @DATALCTOFIS, @INDOPER, @CHAVELCTOFISSAIREF, @CHAVELCTOFISENTREF, @CODIGOINFCOMPL, @COMPLINFCOMPL)"
                      Else
                        ' The update matches only company, sale key and message code, so it
                        ' rewrites the complement on every row with that message code for this
                        ' note, whatever reference key those rows hold.
                        vSQL = "UPDATE LCTOFISSAISPEDC113 SET CODIGOINFCOMPL = @CODIGOINFCOMPL, COMPLINFCOMPL = @COMPLINFCOMPL WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI AND CODIGOINFCOMPL = @CODIGOINFCOMPL"
                      End If

                      Dim cmdLctoFisSaiSPED As System.Data.Common.DbCommand = Variaveis.ConexaoBancoDadosFireBird.CriarComando(vSQL)
                      Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, dttRegistro)
                      Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@CODIGOESTAB", rst_MENSAGEM.Fields("CD_FILIAL_MIVORIO").Value, dttRegistro)
                      Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@CHAVELCTOFISSAI", rst_MENSAGEM.Fields("CD_CHAVE_MIVORIO_TRIBUTARIO").Value, dttRegistro)
                      ' The sequence is always 1, so every inserted link uses the first sequence
                      ' number.
                      Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@SEQSAISPEDC113", "1", dttRegistro)
                      ' Billing imports get INDOPER 1 with the sale reference filled; the other
                      ' two branches use INDOPER 0 and fill the entry reference, leaving the other
                      ' reference column NULL.
                      If IsNumeric(rst_MENSAGEM.Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value) Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@INDOPER", "1", dttRegistro)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@CHAVELCTOFISSAIREF", vChvLctoFisSai_Ref_NFer, dttRegistro)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@CHAVELCTOFISENTREF", DBNull.Value, dttRegistro)
                      ElseIf IsNumeric(rst_MENSAGEM.Fields("CD_LANCAMENTO_DEVOLUCAO").Value) Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@INDOPER", "0", dttRegistro)
                        ' The return key comes from TBL_NOTAS_EMITIDAS, while the entry branch
                        ' below uses the key read from the C110 view.
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@CHAVELCTOFISENTREF", vChvLctoFisSai_Ref_NFe, dttRegistro)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@CHAVELCTOFISSAIREF", DBNull.Value, dttRegistro)
                      Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@INDOPER", "0", dttRegistro)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@CHAVELCTOFISENTREF", vChvLctoFisSai_Ref_NFer, dttRegistro)
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@CHAVELCTOFISSAIREF", DBNull.Value, dttRegistro)
                      End If
                      ' Date and message code come from the 0450 message row, not from the note
                      ' row.
                      Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@DATALCTOFIS", rst.Fields("DT_EMISSAO").Value, dttRegistro)
                      Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@CODIGOINFCOMPL", rst.Fields("CD_MENSAGEM").Value, dttRegistro)

                      ' A blank complement is stored as NULL rather than as an empty string.
                      If Trim(vSQL_NFe_Mensagem) <> "" Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@COMPLINFCOMPL", vSQL_NFe_Mensagem, dttRegistro)
                      Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(cmdLctoFisSaiSPED, "@COMPLINFCOMPL", DBNull.Value, dttRegistro)
                      End If

                      Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(cmdLctoFisSaiSPED)
                    End If
                  End If

                  ' Advances the message recordset; the 0450 and C113 writes above run once per
                  ' message row.
                  .MoveNext()
                End While
              End If 'Integração webservice

            End If

            ' Setting rst to Nothing after closing lets the Finally block skip it; rst_Ref is
            ' never set to Nothing, so only its state is checked there.
            .Close()
            rst = Nothing
          End With

        End If

        .Close()
        rst_MENSAGEM = Nothing
      End With

      ' Reached only when no exception occurred; DoEvents lets the status bar repaint before
      ' control returns.
      Variaveis.st_Status.Text = "Pronto."
      Application.DoEvents()

    Catch ex As Exception

      ' Errors are not rethrown: outside web-service integration they go to the export log with
      ' the elapsed time, otherwise to Trata_Erros, and the caller continues either way.
      If Not X_Integracao_WebService Then

        t_fimArquivo = Now
        t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
        ' Both figures are totals, not minutes plus a remainder: a 90-second run logs 1.500000
        ' minutes and 90.000000 seconds.
        Dim tempoFinal As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
        Procedures.Gravar_Log_Exportacao(False, Variaveis.Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, ex.Message, Reflection.MethodBase.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & tempoFinal, False)

      Else

        ' The method name is taken by reflection so the message identifies where the failure
        ' happened.
        Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Retorno WebService: " & Msg_Erro, "frm_Integracao_WS_Mivorio_Tributario")

      End If

    Finally

      ' Closes whatever recordsets are still open after a failure; on success rst and rst_MENSAGEM
      ' are already Nothing and are skipped.
      If rst IsNot Nothing AndAlso rst.State = 1 Then rst.Close()
      If rst_Ref.State = 1 Then rst_Ref.Close()
      If rst_MENSAGEM IsNot Nothing AndAlso rst_MENSAGEM.State = 1 Then rst_MENSAGEM.Close()

    End Try

  End Sub

End Class

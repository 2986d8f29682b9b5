' Copies the fiscal messages and adjustment values of one billing entry from SQL Server views,
' read through ADODB, into the Firebird tables SPEDFIS0450, SPEDFIS0460 and LCTOFISSAICOMPL. Each
' write uses the same upsert pattern: select by key into a fresh DataSet, choose UPDATE when a row
' came back and INSERT otherwise, bind values through AdicionarParametro with the filled table,
' then execute. The steps run in a fixed order: 0450 messages, then 0460 observations, then one
' complementary row per C197 row. The C110 row (operation 1789) and the C195 row (operation 1788)
' are written only when C197 returned something. Any exception stops the remaining steps and is
' reported either to the export log or to Trata_Erros, depending on the web-service flag.
Imports System.Xml
Imports ADODB
Imports nMivorio.Utils
Imports nMivorio.Tools

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Cd_Lancamento filters every SQL Server view read here. Chave_Gerada is placed unquoted into
    ''' the Firebird SELECT filters and bound as a parameter in the writes, so it has to be text the
    ''' Firebird query accepts as a literal. Dt_Lancamento is passed to DATALCTOFIS unchanged, as a
    ''' string. When X_Integracao_WebService is True, the 0450 and 0460 syncs are skipped and errors
    ''' go to Trata_Erros instead of the export log.
    ''' </summary>
    Public Sub LctoFisSai_Faturamento_Observacoes(ByVal Cd_Lancamento As Integer,
                                                  ByVal Chave_Gerada As String,
                                                  ByVal Dt_Lancamento As String,
                                                  ByVal X_Exportacao_Unica As Boolean,
                                                  ByVal X_Integracao_WebService As Boolean)

        ' Holds the C197 row count once that view is read, and decides whether the 1789 and 1788
        ' steps run at all.
        Dim CONT As Integer = 0
        Dim Objeto_XML As XmlDocument
        Dim Grava_XML As XmlTextWriter
        Dim Vr_XML_Enviado As String = ""
        ' Reused for every Firebird lookup; each block overwrites it before building its adapter.
        Dim St_Sql As String = String.Empty

        Procedures.Libera_Memoria()

        ' t_inicioArquivo is not declared in this method, so the start moment stays available
        ' outside this call.
        t_inicioArquivo = Now

        ' One recordset per view: Rst_Filiais reads the 0450 view,
        ' Rst_Sped_Fiscal_Observacao_Lancamento reads the messages view,
        ' Rst_Operacao_Fiscal_Standard reads C197, Rst_Sped_Fiscal_Obs_Lancto_Fiscal reads C110
        ' and Rst_Sped_Fiscal_Lancamento_Compl reads C195.
        Dim Rst_Filiais As New ADODB.Recordset
        Dim Rst_Sped_Fiscal_Observacao_Lancamento As New ADODB.Recordset
        Dim Rst_Sped_Fiscal_Lancamento_Compl As New ADODB.Recordset
        Dim Rst_Operacao_Fiscal_Standard As New ADODB.Recordset
        Dim Rst_Sped_Fiscal_Obs_Lancto_Fiscal As New ADODB.Recordset
        ' Replaced by a new DataSet before every fill, so each key lookup sees only the rows of
        ' its own query and never those left over from an earlier table.
        Dim Dataset_Galileo As New DataSet

        ' SEQ value that forms part of the LCTOFISSAICOMPL key; it is fetched again before every
        ' write to that table.
        Dim seqMaxLctoFisSaiCompl As Integer = 0

        Try

            Objeto_XML = New XmlDocument

            Dim ST_SQL_Filiais As String = ""

            ' A client-side cursor is set before opening, so RecordCount holds the real number of
            ' rows and the "> 0" tests below can rely on it.
            With Rst_Filiais
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Grouping by establishment, code and description collapses repeated messages from
                ' different items of the same entry, so each code/description pair is upserted
                ' once per establishment.
                ST_SQL_Filiais = "SELECT CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM " & _
                      "FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_0450 " & _
                      String.Format("WHERE CD_LANCAMENTO = {0} ", Cd_Lancamento) & _
                      "GROUP BY CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM"

                ' With a client-side cursor ADO supplies a static cursor whatever type is
                ' requested; the read-only lock is enough because rows are only read.
                .Open(ST_SQL_Filiais, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                If .RecordCount > 0 Then

                    ' Under web-service integration the 0450 rows are not written, although the
                    ' recordset is still opened and then closed below.
                    If X_Integracao_WebService = False Then

                        While Not .EOF
                            Dim codigoInformacaoComplementar = .Fields("CD_MENSAGEM").Value
                            Dim descricaoComplementar = .Fields("DS_MENSAGEM").Value

                            ' The code goes into the lookup as a quoted string with apostrophes
                            ' doubled, while the company code is inserted as a bare number.
                            St_Sql = String.Format("SELECT * FROM SPEDFIS0450 WHERE CODIGOEMPRESA = {0} AND CODIGOINFCOMPL = '{1}'",
                                                   Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                                   Convert.ToString(codigoInformacaoComplementar).Replace("'", "''"))

                            Using Da = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(St_Sql)
                                Dataset_Galileo = New DataSet

                                ' FillSchema runs before Fill so the DataTable has the Firebird
                                ' column definitions even when no row matches. That table is
                                ' passed to every AdicionarParametro call below, so its schema is
                                ' available there on both the insert and the update path.
                                Da.FillSchema(Dataset_Galileo, SchemaType.Source, "SPEDFIS0450")
                                Da.Fill(Dataset_Galileo, "SPEDFIS0450")
                                Dim Tabela = Dataset_Galileo.Tables("SPEDFIS0450")
                                ' Upsert choice: if the company/code pair already exists, only
                                ' DESCRINFCOMPL is overwritten; otherwise all three columns are
                                ' inserted. For example, a code already present with an older text
                                ' gets the new text, and a code seen for the first time gets a new
                                ' row.
                                Dim St_Sql_Linha_Tabela As String =
                                    If(Tabela.Rows.Count > 0,
                                       "UPDATE SPEDFIS0450 SET " &
                                           "DESCRINFCOMPL = @DESCRINFCOMPL " &
                                       "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " &
                                           "AND CODIGOINFCOMPL = @CODIGOINFCOMPL",
                                       "INSERT INTO SPEDFIS0450 (" &
                                           "CODIGOEMPRESA" &
                                           ", CODIGOINFCOMPL" &
                                           ", DESCRINFCOMPL" &
                                            ") VALUES (" &
                                           "@CODIGOEMPRESA" &
                                           ", @CODIGOINFCOMPL" &
                                           ", @DESCRINFCOMPL" &
                                       ")")
                                ' All three placeholders appear in both the UPDATE and the INSERT
                                ' text, so the same three bindings serve either statement.
                                Using Cmd = Variaveis.ConexaoBancoDadosFireBird.CriarComando(St_Sql_Linha_Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOINFCOMPL", codigoInformacaoComplementar, Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@DESCRINFCOMPL", descricaoComplementar, Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(Cmd)
                                End Using
                            End Using

                            ' Moving to the next record inside the loop is what ends it at EOF;
                            ' each message is written before the cursor advances.
                            .MoveNext()

                        End While

                    End If

                End If

                ' Closed only when open, so that a failed Open does not raise a second error here.
                If .State = ADODB.ObjectStateEnum.adStateOpen Then
                    .Close()
                End If

            End With

            With Rst_Sped_Fiscal_Observacao_Lancamento
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Same shape of query as the 0450 step, but against the messages view; its rows
                ' feed SPEDFIS0460, keyed by CODIGOOBS.
                ST_SQL_Filiais = "SELECT CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM " & _
                      "FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_MENSAGENS " & _
                      String.Format("WHERE CD_LANCAMENTO = {0} ", Cd_Lancamento) & _
                      "GROUP BY CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM"

                .Open(ST_SQL_Filiais, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                If .RecordCount > 0 Then

                    ' The 0460 sync is also skipped under web-service integration. The C197 step
                    ' below still looks observations up in SPEDFIS0460, so in that mode it depends
                    ' on rows already in Firebird.
                    If X_Integracao_WebService = False Then

                        While Not .EOF
                            Dim codigoObservacao = .Fields("CD_MENSAGEM").Value
                            ' The description is cut to at most 300 characters; Math.Min keeps
                            ' Substring in range for shorter texts. A 450-character message keeps
                            ' its first 300 characters, and a 20-character one is kept whole.
                            Dim complementoObservacao = .Fields("DS_MENSAGEM").Value.ToString.Substring(
                                0,
                                Math.Min(300, .Fields("DS_MENSAGEM").Value.ToString.Length))

                            ' Lookup key for SPEDFIS0460 is company plus CODIGOOBS, with the
                            ' observation code quoted and apostrophes doubled.
                            St_Sql = String.Format("SELECT * FROM SPEDFIS0460 WHERE CODIGOEMPRESA = {0} AND CODIGOOBS = '{1}'",
                                               Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                               Convert.ToString(codigoObservacao).Replace("'", "''"))
                            Using Da = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(St_Sql)
                                Dataset_Galileo = New DataSet

                                Da.FillSchema(Dataset_Galileo, SchemaType.Source, "SPEDFIS0460")
                                Da.Fill(Dataset_Galileo, "SPEDFIS0460")
                                Dim Tabela = Dataset_Galileo.Tables("SPEDFIS0460")
                                ' When the observation code exists, only DESCROBS is replaced,
                                ' using the truncated text; otherwise a new row is inserted with
                                ' company, code and truncated description.
                                Dim St_Sql_Linha_Tabela As String =
                                    If(Tabela.Rows.Count > 0,
                                    "UPDATE SPEDFIS0460 SET " &
                                        "DESCROBS = @DESCROBS " &
                                    "WHERE CODIGOEMPRESA = @CODIGOEMPRESA " &
                                        "AND CODIGOOBS = @CODIGOOBS",
                                    "INSERT INTO SPEDFIS0460 (" &
                                        "CODIGOEMPRESA" &
                                        ", CODIGOOBS" &
                                        ", DESCROBS" &
                                        ") VALUES (" &
                                        "@CODIGOEMPRESA" &
                                        ", @CODIGOOBS" &
                                        ", @DESCROBS" &
                                    ")")
                                ' The truncated text, not the raw field, is bound to @DESCROBS, so
                                ' both the insert and the update respect the 300-character cut.
                                Using Cmd = Variaveis.ConexaoBancoDadosFireBird.CriarComando(St_Sql_Linha_Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOOBS", codigoObservacao, Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@DESCROBS", complementoObservacao, Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(Cmd)
                                End Using
                            End Using

                            .MoveNext()

                        End While

                    End If

                End If

                If .State = ADODB.ObjectStateEnum.adStateOpen Then
                    .Close()
                End If

            End With

            ' Reset so that the 1789/1788 gate below reflects only the C197 query of this call.
            CONT = 0

            With Rst_Operacao_Fiscal_Standard
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' The recordset was just created, so it is normally closed here; the check only
                ' prevents Open from failing on an open object.
                If .State = ADODB.ObjectStateEnum.adStateOpen Then
                    .Close()
                End If

                ' Unlike the other views, this one is not grouped and every column is read, so
                ' each C197 row produces its own LCTOFISSAICOMPL write.
                ST_SQL_Filiais = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_C197 WHERE CD_LANCAMENTO = " & Cd_Lancamento

                .Open(ST_SQL_Filiais, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                ' Taken from the client-side RecordCount, so it is the exact row count, 0 when the
                ' entry has no C197 adjustments.
                CONT = .RecordCount

                If CONT > 0 Then

                    While Not .EOF

                        ' Throws when the operation code is not in Firebird's OPERACAOFIS. That
                        ' sends control to the Catch block and ends the method, so later rows and
                        ' the 1789/1788 steps are not written.
                        Dim codigoOperacaoFiscal = ObterVerificarOperacaoFiscalCadastrada(Cd_Lancamento,
                                                                                          .Fields("CD_OPERACAO_FISCAL").Value.ToString().ToLongNew())

                        ' Resolves CODIGOOBS by searching SPEDFIS0460 for a description containing
                        ' this text; it throws when nothing matches, with the same effect as a
                        ' missing operation.
                        Dim codigoObservacao = ObterVerificarObservacaoSpedFiscal(Cd_Lancamento,
                                                                                  Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                                                                  CStr(.Fields("DS_DESCRICAO_COMPLEMENTAR").Value))

                        Dim Campo_CD_Estabelecimento = .Fields("CD_FILIAL_MIVORIO").Value
                        ' The base, rate and value fields are converted to Double here, so a value
                        ' that cannot be converted raises an exception before any write for this
                        ' row.
                        Dim Campo_VL_Base_C197 As Double = CDbl(.Fields("VL_BASE_COMPLEMENTAR").Value)
                        Dim Campo_VL_Aliquota_C197 As Double = CDbl(.Fields("AL_COMPLEMENTAR").Value)
                        Dim Campo_VL_Outros_C197 As Double = CDbl(.Fields("VL_COMPLEMENTAR").Value)
                        Dim Campo_Ds_CFOP As Object = .Fields("DS_CFOP").Value
                        Dim Campo_Ds_Conta_Analitica As Object = .Fields("DS_EXTENSAO_CONTABIL").Value
                        ' The CFOP and the accounting extension are concatenated and passed
                        ' through RemoverPontosTracosParentesesBarra before Integer.Parse. What is
                        ' left must be digits that fit in an Integer. For a CFOP of 5102 and an
                        ' extension of 01, the text 510201 parses to 510201. Non-digit text or a
                        ' value above 2147483647 throws and takes the Catch path.
                        Dim CodigoCfop = Integer.Parse(CStr(Campo_Ds_CFOP & Campo_Ds_Conta_Analitica).RemoverPontosTracosParentesesBarra())

                        ' The material code is translated into the Firebird product code before it
                        ' is bound to CODIGOPRODUTO.
                        Dim codigoProduto As String = Funcoes_Firebird.Get_Codigo_Produto_Firebird(CStr(.Fields("CD_MATERIAL").Value))

                        ' COMPLOBS receives the adjustment code text of the row, while CODIGOOBS
                        ' receives the code resolved from the description above.
                        Dim complementoObservacao = .Fields("DS_CODIGO_AJUSTE_OPERACAO").Value
                        ' SEQ comes from Get_Max_Lcto_Fis_Sai_Compl for this company,
                        ' establishment and key. It is requested again for every row because
                        ' consecutive rows can belong to different establishments.
                        seqMaxLctoFisSaiCompl = Funcoes_Firebird.Get_Max_Lcto_Fis_Sai_Compl(Variaveis.Codigo_Empresa_Mivorio_Tributario, CInt(Campo_CD_Estabelecimento), Chave_Gerada)
                        ' The five columns company, key, establishment, operation and SEQ identify
                        ' the row; whether it already exists decides between UPDATE and INSERT
                        ' below.
                        St_Sql = String.Format("SELECT * FROM LCTOFISSAICOMPL WHERE CODIGOEMPRESA = {0} AND CHAVELCTOFISSAI = {1} AND CODIGOESTAB = {2} AND CODIGOOPERACAOFIS = {3} AND SEQ = {4}",
                                               Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                               Chave_Gerada,
                                               Campo_CD_Estabelecimento,
                                               codigoOperacaoFiscal,
                                               seqMaxLctoFisSaiCompl)


                        Using Da = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(St_Sql)
                            Dataset_Galileo = New DataSet

                            Da.FillSchema(Dataset_Galileo, SchemaType.Source, "LCTOFISSAICOMPL")
                            Da.Fill(Dataset_Galileo, "LCTOFISSAICOMPL")
                            Dim Tabela = Dataset_Galileo.Tables("LCTOFISSAICOMPL")
                            ' On UPDATE the date, amounts, CFOP, product and both observation
                            ' fields are replaced and the five key columns stay as they are. On
                            ' INSERT all thirteen columns are supplied.
                            Dim St_Sql_Linha_Tabela As String = If(Tabela.Rows.Count > 0,
                                "UPDATE LCTOFISSAICOMPL SET " &
                                    "DATALCTOFIS = @DATALCTOFIS" &
                                    ", BASECALCULOCOMPL = @BASECALCULOCOMPL" &
                                    ", ALIQCOMPL = @ALIQCOMPL" &
                                    ", VALORCOMPL = @VALORCOMPL" &
                                    ", CODIGOCFOP = @CODIGOCFOP" &
                                    ", CODIGOPRODUTO = @CODIGOPRODUTO" &
                                    ", CODIGOOBS = @CODIGOOBS" &
                                    ", COMPLOBS = @COMPLOBS" &
                                " WHERE CODIGOEMPRESA = @CODIGOEMPRESA" &
                                    " AND CODIGOESTAB = @CODIGOESTAB" &
                                    " AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI" &
                                    " AND CODIGOOPERACAOFIS = @CODIGOOPERACAOFIS" &
                                    " AND SEQ = @SEQ",
                                "INSERT INTO LCTOFISSAICOMPL (" &
                                    "CODIGOEMPRESA" &
                                    ", CODIGOESTAB" &
                                    ", CODIGOOPERACAOFIS" &
                                    ", CHAVELCTOFISSAI" &
                                    ", DATALCTOFIS" &
                                    ", BASECALCULOCOMPL" &
                                    ", ALIQCOMPL" &
                                    ", VALORCOMPL" &
                                    ", SEQ" &
                                    ", CODIGOCFOP" &
                                    ", CODIGOPRODUTO" &
                                    ", CODIGOOBS" &
                                    ", COMPLOBS" &
                                ") VALUES (" &
                                    "@CODIGOEMPRESA" &
                                    ", @CODIGOESTAB" &
                                    ", @CODIGOOPERACAOFIS" &
                                    ", @CHAVELCTOFISSAI" &
                                    ", @DATALCTOFIS" &
                                    ", @BASECALCULOCOMPL" &
                                    ", @ALIQCOMPL" &
                                    ", @VALORCOMPL" &
                                    ", @SEQ" &
                                    ", @CODIGOCFOP" &
                                    ", @CODIGOPRODUTO" &
                                    ", @CODIGOOBS" &
                                    ", @COMPLOBS" &
                                ")")
                            ' Each of the thirteen placeholders occurs in both the UPDATE and the
                            ' INSERT text, so every binding is added unconditionally.
                            Using Cmd = Variaveis.ConexaoBancoDadosFireBird.CriarComando(St_Sql_Linha_Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOESTAB", Campo_CD_Estabelecimento, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOOPERACAOFIS", codigoOperacaoFiscal, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@SEQ", seqMaxLctoFisSaiCompl, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CHAVELCTOFISSAI", Chave_Gerada, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@DATALCTOFIS", Dt_Lancamento, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@BASECALCULOCOMPL", Campo_VL_Base_C197, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@ALIQCOMPL", Campo_VL_Aliquota_C197, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@VALORCOMPL", Campo_VL_Outros_C197, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOCFOP", CodigoCfop, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOPRODUTO", codigoProduto, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOOBS", codigoObservacao, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@COMPLOBS", complementoObservacao, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(Cmd)
                            End Using
                        End Using

                        .MoveNext()

                    End While

                End If

                If .State = ADODB.ObjectStateEnum.adStateOpen Then
                    .Close()
                End If
            End With

            ' Entries without C197 rows get no 1789 or 1788 row, even when the C110 or C195 views
            ' have messages for them.
            If CONT > 0 Then

                'A informacao da ROTINA 348 deve ser inserida apenas uma vez por filial por mes de referencia, nesse caso armazenada no registro 0450
                With Rst_Sped_Fiscal_Obs_Lancto_Fiscal
                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    'COntrole para controlar a inclusao de apenas uma obs por filial
                    ST_SQL_Filiais = "SELECT CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM " & _
                          "FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_C110 " & _
                          String.Format("WHERE CD_LANCAMENTO = {0} ", Cd_Lancamento) & _
                          "GROUP BY CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM"

                    ' The C110 view is grouped the same way as the 0450 and message views, by
                    ' establishment, code and description.
                    .Open(ST_SQL_Filiais, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                    ' Only the current, first record is used; there is no MoveNext loop, so when
                    ' the view returns several establishments or messages, only the first one is
                    ' written.
                    If .RecordCount > 0 Then
                        Dim valorFilial = .Fields("CD_FILIAL_MIVORIO").Value
                        ' valorFilial is passed as read from the field, without conversion, both
                        ' to the SEQ lookup and to the SELECT text.
                        seqMaxLctoFisSaiCompl = Funcoes_Firebird.Get_Max_Lcto_Fis_Sai_Compl(Variaveis.Codigo_Empresa_Mivorio_Tributario, valorFilial, Chave_Gerada)

                        ' Same key shape as the C197 step, but the operation is the fixed code
                        ' 1789 written directly into the query.
                        St_Sql = String.Format("SELECT * FROM LCTOFISSAICOMPL WHERE CODIGOEMPRESA = {0} AND CHAVELCTOFISSAI = {1} AND CODIGOESTAB = {2} AND CODIGOOPERACAOFIS = 1789 AND SEQ = {3}",
                                               Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                               Chave_Gerada,
                                               valorFilial,
                                               seqMaxLctoFisSaiCompl)

                        Using Da = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(St_Sql)
                            Dataset_Galileo = New DataSet

                            Da.FillSchema(Dataset_Galileo, SchemaType.Source, "LCTOFISSAICOMPL")
                            Da.Fill(Dataset_Galileo, "LCTOFISSAICOMPL")
                            Dim Tabela = Dataset_Galileo.Tables("LCTOFISSAICOMPL")
                            'Controle para verificar se considera atualiza
                            Dim St_Sql_Linha_Tabela_Existe_Observacao_Nota As Boolean = If(Tabela.Rows.Count > 0, True, False)
                            ' The UPDATE changes only CODOBS0450 and COMPLOBS0450, so amounts
                            ' already stored on an existing 1789 row are kept. The INSERT creates
                            ' the row with zero base, rate and value.
                            Dim St_Sql_Linha_Tabela = If(St_Sql_Linha_Tabela_Existe_Observacao_Nota,
                                 "UPDATE LCTOFISSAICOMPL SET " &
                                     "CODOBS0450 = @CODOBS0450" &
                                     ", COMPLOBS0450 = @COMPLOBS0450" &
                                 " WHERE CODIGOEMPRESA = @CODIGOEMPRESA" &
                                     " AND CODIGOESTAB = @CODIGOESTAB" &
                                     " AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI" &
                                     " AND CODIGOOPERACAOFIS = 1789" &
                                     " AND SEQ = @SEQ",
                                 "INSERT INTO LCTOFISSAICOMPL (" &
                                     "CODIGOEMPRESA" &
                                     ", CODIGOESTAB" &
                                     ", CODIGOOPERACAOFIS" &
                                     ", CHAVELCTOFISSAI" &
                                     ", DATALCTOFIS" &
                                     ", CODOBS0450" &
                                     ", COMPLOBS0450" &
                                     ", BASECALCULOCOMPL" &
                                     ", ALIQCOMPL" &
                                     ", VALORCOMPL" &
                                     ", SEQ" &
                                 ") VALUES (" &
                                     "@CODIGOEMPRESA" &
                                     ", @CODIGOESTAB" &
                                     ", @CODIGOOPERACAOFIS" &
                                     ", @CHAVELCTOFISSAI" &
                                     ", @DATALCTOFIS" &
                                     ", @CODOBS0450" &
                                     ", @COMPLOBS0450" &
                                     ", @BASECALCULOCOMPL" &
                                     ", @ALIQCOMPL" &
                                     ", @VALORCOMPL" &
                                     ", @SEQ" &
                                 ")")

                            Using Cmd = Variaveis.ConexaoBancoDadosFireBird.CriarComando(St_Sql_Linha_Tabela)

                                ' The operation, date and zero amounts are bound only on the
                                ' insert path, because the UPDATE text has no placeholders for
                                ' them and carries 1789 as a literal.
                                If Tabela.Rows.Count <= 0 Then
                                    'Inclusao da Nota
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOOPERACAOFIS", 1789, Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@DATALCTOFIS", Dt_Lancamento, Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@BASECALCULOCOMPL", 0, Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@ALIQCOMPL", 0, Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@VALORCOMPL", 0, Tabela)
                                End If

                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@SEQ", seqMaxLctoFisSaiCompl, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, Tabela)
                                ' Read again from the same current record, so it equals
                                ' valorFilial used in the lookup.
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODOBS0450", .Fields("CD_MENSAGEM").Value, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CHAVELCTOFISSAI", Chave_Gerada, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@COMPLOBS0450", .Fields("DS_MENSAGEM").Value, Tabela)

                                Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(Cmd)
                            End Using
                        End Using
                    End If

                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        .Close()
                    End If
                End With

                'A informacao da ROTINA 300 pode serinserida apenas uma vez por filial por mes de referencia, nesse caso armazenada no registro 0400

                With Rst_Sped_Fiscal_Lancamento_Compl
                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' The C195 view feeds a fixed-operation row like the C110 step, here with
                    ' operation 1788 and the message stored in CODIGOOBS/COMPLOBS instead of the
                    ' 0450 columns.
                    ST_SQL_Filiais = "SELECT CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM " & _
                          "FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_C195 " & _
                          String.Format("WHERE CD_LANCAMENTO = {0} ", Cd_Lancamento) & _
                          "GROUP BY CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM"


                    .Open(ST_SQL_Filiais, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                    ' As in the C110 step, only the first record is used and SEQ is taken for that
                    ' record's establishment.
                    If .RecordCount > 0 Then
                        seqMaxLctoFisSaiCompl = Funcoes_Firebird.Get_Max_Lcto_Fis_Sai_Compl(Variaveis.Codigo_Empresa_Mivorio_Tributario, .Fields("CD_FILIAL_MIVORIO").Value, Chave_Gerada)
                        St_Sql = String.Format("SELECT * FROM LCTOFISSAICOMPL WHERE CODIGOEMPRESA = {0} And CODIGOESTAB = {1} And CHAVELCTOFISSAI = {2} And CODIGOOPERACAOFIS = 1788 And SEQ = {3}",
                                               Variaveis.Codigo_Empresa_Mivorio_Tributario,
                                               .Fields("CD_FILIAL_MIVORIO").Value,
                                               Chave_Gerada,
                                               seqMaxLctoFisSaiCompl)

                        Using Da = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(St_Sql)
                            Dataset_Galileo = New DataSet

                            Da.FillSchema(Dataset_Galileo, SchemaType.Source, "LCTOFISSAICOMPL")
                            Da.Fill(Dataset_Galileo, "LCTOFISSAICOMPL")
                            Dim Tabela = Dataset_Galileo.Tables("LCTOFISSAICOMPL")
                            ' The UPDATE also matches CODIGOOBS against the message code, a
                            ' condition the SELECT above does not apply, and it changes only
                            ' COMPLOBS. The INSERT writes zero amounts for a new 1788 row.
                            Dim St_Sql_Linha_Tabela = If(Tabela.Rows.Count > 0,
                                 "UPDATE LCTOFISSAICOMPL SET " &
                                     "COMPLOBS = @COMPLOBS" &
                                 " WHERE CODIGOEMPRESA = @CODIGOEMPRESA" &
                                     " AND CODIGOESTAB = @CODIGOESTAB" &
                                     " AND CHAVELCTOFISSAI = @CHAVELCTOFISSAI" &
                                     " AND CODIGOOPERACAOFIS = 1788" &
                                     " AND CODIGOOBS = @CODIGOOBS" &
                                     " AND SEQ = @SEQ",
                                 "INSERT INTO LCTOFISSAICOMPL (" &
                                     "CODIGOEMPRESA" &
                                     ", CODIGOESTAB" &
                                     ", CODIGOOPERACAOFIS" &
                                     ", CHAVELCTOFISSAI" &
                                     ", DATALCTOFIS" &
                                     ", CODIGOOBS" &
                                     ", COMPLOBS" &
                                     ", BASECALCULOCOMPL" &
                                     ", ALIQCOMPL" &
                                     ", VALORCOMPL" &
                                     ", SEQ" &
                                 ") VALUES (" &
                                     "@CODIGOEMPRESA" &
                                     ", @CODIGOESTAB" &
                                     ", @CODIGOOPERACAOFIS" &
                                     ", @CHAVELCTOFISSAI" &
                                     ", @DATALCTOFIS" &
                                     ", @CODIGOOBS" &
                                     ", @COMPLOBS" &
                                     ", @BASECALCULOCOMPL" &
                                     ", @ALIQCOMPL" &
                                     ", @VALORCOMPL" &
                                     ", @SEQ" &
                                 ")")
                            Using Cmd = Variaveis.ConexaoBancoDadosFireBird.CriarComando(St_Sql_Linha_Tabela)

                                ' Insert-only values are bound only when no row was found, because
                                ' the UPDATE text uses the literal 1788 and does not touch the
                                ' date or the amounts.
                                If Tabela.Rows.Count <= 0 Then
                                    'Inclusao da Nota
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOOPERACAOFIS", 1788, Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@DATALCTOFIS", Dt_Lancamento, Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@BASECALCULOCOMPL", 0, Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@ALIQCOMPL", 0, Tabela)
                                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@VALORCOMPL", 0, Tabela)
                                End If

                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@SEQ", seqMaxLctoFisSaiCompl, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, Tabela)
                                ' @CODIGOOBS is bound on both paths: the INSERT stores it, and the
                                ' UPDATE uses it in its WHERE clause.
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CODIGOOBS", .Fields("CD_MENSAGEM").Value, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@CHAVELCTOFISSAI", Chave_Gerada, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(Cmd, "@COMPLOBS", .Fields("DS_MENSAGEM").Value, Tabela)
                                Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(Cmd)
                            End Using
                        End Using

                    End If

                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        .Close()
                    End If

                End With

            End If

            ' The status text changes only after every step has succeeded; on an exception it
            ' keeps whatever was shown before.
            Variaveis.st_Status.Text = "Pronto."

            ' Lets the form process pending messages so the new status text is painted before
            ' control returns to the caller.
            Application.DoEvents()

        Catch ex As Exception

            ' The inner Try swallows any cleanup error, so the original exception is still the one
            ' reported below.
            Try

                ' The C197 recordset is closed here because an exception inside its loop leaves it
                ' open; the other recordsets are not closed on this path.
                If Rst_Operacao_Fiscal_Standard.State = ADODB.ObjectStateEnum.adStateOpen Then
                    Rst_Operacao_Fiscal_Standard.Close()
                End If

                If Not IsNothing(Grava_XML) Then
                    Grava_XML.Close()
                    Grava_XML = Nothing
                End If

            Catch exc As Exception

            End Try

            ' The flag passed by the caller picks the error channel: the export log tree for batch
            ' export, Trata_Erros for web-service integration.
            If X_Integracao_WebService = False Then

                ' The method name comes from reflection, so the log entry names this method
                ' without a hard-coded string.
                Procedures.Gravar_Log_Exportacao(False, _
                                      Variaveis.Ds_Nome_Arquivo_Log, _
                                      frm_Integracao_Mivorio_Tributario.TreeView, _
                                      ex.Message, _
                                      System.Reflection.MethodBase.GetCurrentMethod().Name, "", _
                                      False)
            Else

                ' The error text combines the exception message, the method name and
                ' Vr_XML_Enviado, one per line, and is attributed to
                ' frm_Integracao_WS_Mivorio_Tributario.
                Procedures.Trata_Erros(ex.Message & vbNewLine & _
                            "Natureza do Evento " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & _
                            "Retorno WebService: " & Vr_XML_Enviado, _
                                  "frm_Integracao_WS_Mivorio_Tributario")

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Retorna a operação fiscal caso esteja cadastrada no Mivorio Tributário.
    ''' </summary>
    ''' <param name="codigoLancamento">Informe o código de lançamento.</param>
    ''' <param name="codigoOperacaoFiscal">Informar o código da operação fiscal.</param>
    ''' <returns>O método retorna o código de operação fiscal caso exista e dispara uma exceção caso não exista.</returns>
    Private Function ObterVerificarOperacaoFiscalCadastrada(ByVal codigoLancamento As Integer, ByVal codigoOperacaoFiscal As Long) As Long
        ' Returns the given code unchanged when OPERACAOFIS has a row for it and throws otherwise.
        ' The entry prefix is added only for a positive codigoLancamento: with 0, the message
        ' starts directly with the operation text.
        If ConsultarDadosFirebird("OPERACAOFIS", String.Format("SELECT * FROM OPERACAOFIS WHERE CODIGOOPERACAOFIS = {0}", codigoOperacaoFiscal)).Rows.Count = 0 Then
            Throw New Exception(If(codigoLancamento > 0, String.Format("Lançamento ""{0}"" não integrado! ", codigoLancamento), "") & String.Format("A operação fiscal ""{0}"" não está cadastrada no Mivorio Tributário.", codigoOperacaoFiscal))
        End If

        Return codigoOperacaoFiscal
    End Function

    ''' <summary>
    ''' Retorna a observação SPED fiscal caso esteja cadastrada no Mivorio Tributário.
    ''' </summary>
    ''' <param name="codigoLancamento">Informe o código de lançamento.</param>
    ''' <param name="codigoEmpresa">Informe o código da empresa.</param>
    ''' <param name="descricaoComplementar">Informe a descrição complementar.</param>
    ''' <returns>O método retorna o código de observação SPED fiscal caso exista e dispara uma exceção caso não exista.</returns>
    Private Function ObterVerificarObservacaoSpedFiscal(ByVal codigoLancamento As Integer, ByVal codigoEmpresa As Long, ByVal descricaoComplementar As String) As String
        ' The description is matched with LIKE '%text%', so any stored DESCROBS that contains the
        ' text counts as a match. Apostrophes are doubled, and Nothing becomes an empty string,
        ' giving the pattern '%%', which matches any non-null description of the company. The %
        ' and _ characters inside the text act as wildcards.
        Dim tabela = ConsultarDadosFirebird("SPEDFIS0460",
                                            String.Format("SELECT CODIGOOBS FROM SPEDFIS0460 WHERE CODIGOEMPRESA = {0} AND DESCROBS LIKE '%{1}%'",
                                                          codigoEmpresa,
                                                          If(descricaoComplementar, "").Replace("'", "''")))

        ' No match means the observation is not registered; the exception message follows the same
        ' prefix rule as the operation check.
        If tabela.Rows.Count = 0 Then
            Throw New Exception(If(codigoLancamento > 0, String.Format("Lançamento ""{0}"" não integrado! ", codigoLancamento), "") & "O complemento informado é inválido ou não está cadastrado no Mivorio Tributário.")
        End If

        ' When several descriptions match, the first returned row wins; the query has no ORDER BY,
        ' so which one that is depends on the database.
        Return tabela.Rows(0)("CODIGOOBS").ToString()
    End Function

End Class

' Copies the messages and complement values of one entry note, chosen by Cd_Lancamento, from
' recordsets read over CnBanco into tables written through the ConexaoBancoDadosFireBird helper.
' The work runs as five blocks in a fixed order. Complementary-information codes go to SPEDFIS0450
' and observation codes to SPEDFIS0460. C197 complement values, then C110 and C195 messages, go to
' LCTOFISENTCOMPL. Each block reads its source rows, looks up the matching target row by key, and
' runs an INSERT when nothing matches or an UPDATE otherwise. The C110 and C195 blocks run only
' when the C197 source returned rows, and in web-service mode no block writes anything.
Imports System.Data.SqlClient
Imports System.IO.File
Imports Microsoft.VisualBasic.FileIO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports jalneMex.Procedures
Imports nMivorio.Utils.Texto.Procedimentos
Imports nMivorio.Utils.TextoCampos
Imports presentadorDeMensagens = nMivorio.Utils.Texto.Procedimentos.Procedures
Imports nMivorio.Tools

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' Cd_Lancamento filters every source query by CD_NOTA, while Chave_Gerada and Dt_Lancamento
    ''' become the note key and date of each LCTOFISENTCOMPL row; X_Integracao_WebService switches
    ''' both the write path and the error-reporting path.
    ''' </summary>
    Public Sub LctoFisEnt_Outras_Notas_Entradas_Observacoes(ByVal Cd_Lancamento As Integer, _
                                                            ByVal Chave_Gerada As String, _
                                                            ByVal Dt_Lancamento As String, _
                                                            ByVal X_Exportacao_Unica As Boolean, _
                                                            ByVal X_Integracao_WebService As Boolean)

        Dim Arquivo_Xml As XmlTextWriter
        Dim Resultado_WebService As String = ""
        Dim Complemento As String = String.Empty

        Libera_Memoria()

        ' Stores this step's start time in the shared t_inicioArquivo field, overwriting whatever
        ' an earlier step left there.
        t_inicioArquivo = Now

        ' Each source block has its own ADODB recordset, opened below with a client-side cursor so
        ' that RecordCount holds the real row count right after Open; every block relies on that
        ' count to decide whether to loop at all.
        Dim adoRegistros As New ADODB.Recordset
        Dim adoRegistros_Obs As New ADODB.Recordset
        Dim adoRegistros_Modelo_E_Recuperacao_De_Icms As New ADODB.Recordset
        Dim adoRegistros_Modelo_E_Recuperacao_IPI As New ADODB.Recordset
        Dim adoRegistros_Modelo_E_Outras As New ADODB.Recordset
        ' Replaced with a fresh DataSet before every lookup, so a table filled for an earlier
        ' source row never lingers into the next lookup.
        Dim Dataset_Registros As New DataSet

        Dim Seq As Integer = 0


        Try
            Arquivo_Xml = Nothing
            Dim Doc_Xml As New XmlDocument
            Dim Sql As String = ""

            With adoRegistros
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' GROUP BY on all three selected columns collapses repeated branch, code and text
                ' combinations for the note, so each distinct message is handled once;
                ' Cd_Lancamento is an Integer and is concatenated as a plain number.
                Sql = "SELECT CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_0450 WHERE (CD_NOTA = " & Cd_Lancamento & ") GROUP BY CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM"
                .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)


                Sql = String.Empty
                ' With zero rows the loop is skipped and control falls through to the close step
                ' below.
                If .RecordCount > 0 Then
                    ' In web-service mode the rows are still read and counted, but the GoTo jumps
                    ' straight to this recordset's close step, so nothing reaches the Firebird
                    ' tables; every later block repeats this pattern.
                    If X_Integracao_WebService = True Then
                        GoTo FechaTabelaRegistro0460
                    End If
                    Do While Not .EOF
                        ' The lookup is built as text: the message code goes inside a quoted
                        ' literal with each single quote doubled so the literal stays intact,
                        ' while the company code is inserted unquoted and must render as a number.
                        Sql = "SELECT * " & "FROM SPEDFIS0450" & " WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND CODIGOINFCOMPL = '" & ("" & .Fields("CD_MENSAGEM").Value).Replace("'", "''") & "'"
                        Dim dbAdapterParaSpedFis0460 = ConexaoBancoDadosFireBird.ObterAdapter(Sql)

                        Dataset_Registros = New DataSet()
                        ' FillSchema runs before Fill so the table carries the source column
                        ' definitions even when no row matches, and that same table is handed to
                        ' every AdicionarParametro call for this command.
                        dbAdapterParaSpedFis0460.FillSchema(Dataset_Registros, SchemaType.Source, "SPEDFIS0450")
                        dbAdapterParaSpedFis0460.Fill(Dataset_Registros, "SPEDFIS0450")
                        Dim dtb_SpedFis0450 As DataTable = Dataset_Registros.Tables("SPEDFIS0450")

                        ' Zero matching rows means the code is new for this company and is
                        ' inserted; otherwise only DESCRINFCOMPL is rewritten, keyed by company
                        ' and code, so a changed DS_MENSAGEM replaces the stored text.
                        If dtb_SpedFis0450.Rows.Count <= 0 Then
                            Sql = "INSERT INTO SPEDFIS0450 ( " &
                                  "CODIGOEMPRESA, " &
                                  "CODIGOINFCOMPL, " &
                                  "DESCRINFCOMPL)" &
                                  "VALUES " & vbTab & vbTab & "    " & vbTab & "   " &
                                  "(@CODIGOEMPRESA,@CODIGOINFCOMPL,@DESCRINFCOMPL)"
                        Else
                            Sql = "UPDATE SPEDFIS0450 " &
                                  "SET DESCRINFCOMPL = @DESCRINFCOMPL " &
                                  "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " &
                                  "CODIGOINFCOMPL = @CODIGOINFCOMPL"
                        End If

                        ' Both statement texts use exactly the same three named parameters, so one
                        ' set of bindings serves either the INSERT or the UPDATE.
                        Dim cmdSqlRegistro0460 = ConexaoBancoDadosFireBird.CriarComando(Sql)

                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistro0460, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, dtb_SpedFis0450)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistro0460, "@CODIGOINFCOMPL", .Fields("CD_MENSAGEM").Value, dtb_SpedFis0450)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistro0460, "@DESCRINFCOMPL", .Fields("DS_MENSAGEM").Value, dtb_SpedFis0450)

                        ConexaoBancoDadosFireBird.ExecutarComando(cmdSqlRegistro0460)

                        ' Moving forward is what lets the EOF test end the loop; without it the
                        ' same row would be written forever.
                        .MoveNext()
                    Loop
                End If
            End With

FechaTabelaRegistro0460:
            ' Reached both after the loop and from the web-service GoTo; State 1 means open, so
            ' the recordset is closed only when it is actually open.
            If adoRegistros.State = 1 Then adoRegistros.Close()

            With adoRegistros_Obs
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' Same flow as the block above, but it takes the note's observation messages and
                ' upserts SPEDFIS0460, keyed by company and CODIGOOBS, with DESCROBS as the only
                ' column an update changes.
                Sql = "SELECT CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_EMITIDAS_MENSAGENS WHERE (CD_NOTA = " & Cd_Lancamento & ") GROUP BY CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM"
                .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)


                Sql = String.Empty
                If .RecordCount > 0 Then
                    If X_Integracao_WebService = True Then
                        GoTo FechaTabelaRegistro0460_Obs
                    End If
                    Do While Not .EOF
                        Sql = "SELECT * " & "FROM SPEDFIS0460" & " WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND CODIGOOBS = '" & ("" & .Fields("CD_MENSAGEM").Value).Replace("'", "''") & "'"

                        Dim dbAdapterParaSpedFis0460 = ConexaoBancoDadosFireBird.ObterAdapter(Sql)

                        Dataset_Registros = New DataSet()
                        dbAdapterParaSpedFis0460.FillSchema(Dataset_Registros, SchemaType.Source, "SPEDFIS0460")
                        dbAdapterParaSpedFis0460.Fill(Dataset_Registros, "SPEDFIS0460")
                        Dim dtb_SpedFis0460 As DataTable = Dataset_Registros.Tables("SPEDFIS0460")

                        If dtb_SpedFis0460.Rows.Count <= 0 Then
                            Sql = "INSERT INTO SPEDFIS0460 ( " &
                                  "CODIGOEMPRESA, " &
                                  "CODIGOOBS, " &
                                  "DESCROBS)" &
                                  "VALUES " & vbTab & vbTab & "    " & vbTab & "   " &
                                  "(@CODIGOEMPRESA,@CODIGOOBS,@DESCROBS)"
                        Else
                            Sql = "UPDATE SPEDFIS0460 " &
                                  "SET DESCROBS = @DESCROBS " &
                                  "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " &
                                  "CODIGOOBS = @CODIGOOBS"
                        End If

                        Dim cmdSqlRegistro0460 = ConexaoBancoDadosFireBird.CriarComando(Sql)

                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistro0460, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, dtb_SpedFis0460)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistro0460, "@CODIGOOBS", .Fields("CD_MENSAGEM").Value, dtb_SpedFis0460)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistro0460, "@DESCROBS", .Fields("DS_MENSAGEM").Value, dtb_SpedFis0460)

                        ConexaoBancoDadosFireBird.ExecutarComando(cmdSqlRegistro0460)

                        .MoveNext()
                    Loop
                End If
            End With

FechaTabelaRegistro0460_Obs:
            If adoRegistros_Obs.State = 1 Then adoRegistros_Obs.Close()


            ' Holds the C197 row count after the next block and gates the C110 and C195 blocks; it
            ' is set before the web-service GoTo, so in that mode those blocks are still queried
            ' but skip their writes.
            Dim Verifica_Registro_C197_C195_C198 As Integer = 0

            With adoRegistros_Modelo_E_Outras
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' Opening an already-open ADODB recordset raises an error, so any open state is
                ' cleared before Open.
                If adoRegistros_Modelo_E_Outras.State = 1 Then adoRegistros_Modelo_E_Outras.Close()

                ' SELECT * must still return CD_OPERACAO_FISCAL, CD_FILIAL_MIVORIO,
                ' VL_BASE_COMPLEMENTAR, AL_COMPLEMENTAR and VL_COMPLEMENTAR, all of which are read
                ' by name below.
                Sql = "SELECT * " & _
                      "FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C197 " & _
                      "WHERE (CD_NOTA = " & Cd_Lancamento & ")"

                .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                ' Example: three C197 rows for the note give 3 here and enable the C110 and C195
                ' blocks later, while zero rows leaves those sources unread even if they hold
                ' data.
                Verifica_Registro_C197_C195_C198 = adoRegistros_Modelo_E_Outras.RecordCount

                If Verifica_Registro_C197_C195_C198 > 0 Then
                    If X_Integracao_WebService = True Then
                        GoTo FechaTabelaRegistroC197
                    End If
                    Do While Not .EOF
                        ' The raw CD_OPERACAO_FISCAL is converted with ToString and ToLongNew,
                        ' then resolved together with the note through
                        ' ObterVerificarOperacaoFiscalCadastrada; that result, not the raw source
                        ' value, is used in the lookup, the key and the stored row.
                        Dim Cd_Operacao_Fiscal As Long = ObterVerificarOperacaoFiscalCadastrada(Cd_Lancamento, .Fields("CD_OPERACAO_FISCAL").Value.ToString.ToLongNew())

                        ' Seq is fetched again for every source row from company, branch and note
                        ' key, and becomes both part of the lookup key and the SEQ written on
                        ' insert.
                        Seq = Get_Max_Lcto_Fis_Ent_Compl(Codigo_Empresa_Mivorio_Tributario, .Fields("CD_FILIAL_MIVORIO").Value, Chave_Gerada)

                        ' Chave_Gerada is concatenated without quotes, so the lookup needs it to
                        ' be numeric text; the branch comes from the current source row.
                        Sql = "SELECT * " &
                              "FROM LCTOFISENTCOMPL " &
                              "WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND CHAVELCTOFISENT = " & Chave_Gerada & " AND CODIGOESTAB = " & .Fields("CD_FILIAL_MIVORIO").Value & " AND CODIGOOPERACAOFIS = " & Cd_Operacao_Fiscal & " AND SEQ = " & Seq

                        Dim dbAdapterParaLCtoFisEntCompl = ConexaoBancoDadosFireBird.ObterAdapter(Sql)

                        Dataset_Registros = New DataSet()
                        dbAdapterParaLCtoFisEntCompl.FillSchema(Dataset_Registros, SchemaType.Source, "LCTOFISENTCOMPL")
                        dbAdapterParaLCtoFisEntCompl.Fill(Dataset_Registros, "LCTOFISENTCOMPL")
                        Dim dtb_LctoFisEntCompl As DataTable = Dataset_Registros.Tables("LCTOFISENTCOMPL")

                        ' No match inserts a full row with date, base, rate and value; a match
                        ' updates those four columns, keyed by company, branch, note key,
                        ' operation and SEQ, the same five values the lookup used.
                        If dtb_LctoFisEntCompl.Rows.Count <= 0 Then
                            Sql = "INSERT INTO LCTOFISENTCOMPL ( " +
                                  "CODIGOEMPRESA, " +
                                  " CODIGOESTAB, " +
                                  " CODIGOOPERACAOFIS, " +
                                  " CHAVELCTOFISENT, " +
                                  " DATALCTOFIS, " +
                                  " BASECALCULOCOMPL, " +
                                  " ALIQCOMPL, " +
                                  " VALORCOMPL, " +
                                  "SEQ)" +
                                  "VALUES " + vbTab + vbTab + "    " + vbTab + "       " +
                                  "(@CODIGOEMPRESA, @CODIGOESTAB, @CODIGOOPERACAOFIS, @CHAVELCTOFISENT, @DATALCTOFIS, @BASECALCULOCOMPL, @ALIQCOMPL, @VALORCOMPL, @SEQ)"
                        Else
                            Sql = "UPDATE LCTOFISENTCOMPL " +
                                  "SET DATALCTOFIS = @DATALCTOFIS, " +
                                  "BASECALCULOCOMPL = @BASECALCULOCOMPL, " +
                                  "ALIQCOMPL = @ALIQCOMPL, " +
                                  "VALORCOMPL = @VALORCOMPL " +
                                  "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOESTAB = @CODIGOESTAB AND " +
                                  "CHAVELCTOFISENT = @CHAVELCTOFISENT AND " +
                                  "CODIGOOPERACAOFIS = @CODIGOOPERACAOFIS AND " +
                                  "SEQ = @SEQ"
                        End If

                        Dim cmdSqlRegistroLctoFisEntCompl = ConexaoBancoDadosFireBird.CriarComando(Sql)

                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@CODIGOOPERACAOFIS", Cd_Operacao_Fiscal, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@CHAVELCTOFISENT", Chave_Gerada, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@DATALCTOFIS", Dt_Lancamento, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@SEQ", Seq, dtb_LctoFisEntCompl)
                        ' CDbl converts each amount; a null source field would make CDbl throw,
                        ' sending control to the Catch and skipping every later block of the
                        ' method.
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@BASECALCULOCOMPL", CDbl(.Fields("VL_BASE_COMPLEMENTAR").Value), dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@ALIQCOMPL", CDbl(.Fields("AL_COMPLEMENTAR").Value), dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@VALORCOMPL", CDbl(.Fields("VL_COMPLEMENTAR").Value), dtb_LctoFisEntCompl)

                        ConexaoBancoDadosFireBird.ExecutarComando(cmdSqlRegistroLctoFisEntCompl)

                        .MoveNext()
                    Loop
                End If
            End With

FechaTabelaRegistroC197:
            If adoRegistros_Modelo_E_Outras.State = 1 Then adoRegistros_Modelo_E_Outras.Close()


            ' C110 and C195 messages are processed only when C197 rows existed for the note;
            ' otherwise control goes straight to the status update.
            If Verifica_Registro_C197_C195_C198 > 0 Then

                With adoRegistros_Modelo_E_Recuperacao_De_Icms
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' Reads the note's C110 messages, grouped by branch, code and text so repeated
                    ' combinations collapse to one row.
                    Sql = "SELECT CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM " & _
                          "FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C110 " & _
                          "WHERE (CD_NOTA = " & Cd_Lancamento & ") " & _
                          "GROUP BY CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM"

                    .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                    Sql = String.Empty
                    ' Every row of the C110 recordset is read, and Seq and the branch come from
                    ' the current row.
                    If .RecordCount > 0 Then
                        If X_Integracao_WebService = True Then
                            GoTo FechaTabelaC194
                        End If
                        Do While Not .EOF
                        Seq = Get_Max_Lcto_Fis_Ent_Compl(Codigo_Empresa_Mivorio_Tributario, .Fields("CD_FILIAL_MIVORIO").Value, Chave_Gerada)
                        ' The lookup uses the fixed operation code 1789 instead of a source value;
                        ' the insert binding below repeats that same number, so both places must
                        ' change together.
                        Sql = "SELECT * " & _
                              "FROM LCTOFISENTCOMPL " & _
                              "WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND CHAVELCTOFISENT = " & Chave_Gerada & " AND CODIGOESTAB = " & .Fields("CD_FILIAL_MIVORIO").Value & " AND CODIGOOPERACAOFIS = " & 1789 & " AND SEQ = " & Seq

                        Dim dbAdapterParaLCtoFisEntCompl = ConexaoBancoDadosFireBird.ObterAdapter(Sql)

                        Dataset_Registros = New DataSet()
                        dbAdapterParaLCtoFisEntCompl.FillSchema(Dataset_Registros, SchemaType.Source, "LCTOFISENTCOMPL")
                        dbAdapterParaLCtoFisEntCompl.Fill(Dataset_Registros, "LCTOFISENTCOMPL")
                        Dim dtb_LctoFisEntCompl As DataTable = Dataset_Registros.Tables("LCTOFISENTCOMPL")

                        If dtb_LctoFisEntCompl.Rows.Count <= 0 Then
                            Sql = "INSERT INTO LCTOFISENTCOMPL ( " +
                                  "CODIGOEMPRESA, " +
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
                                  "(@CODIGOEMPRESA, @CODIGOESTAB, @CODIGOOPERACAOFIS, @CHAVELCTOFISENT, @DATALCTOFIS, @CODOBS0450, @COMPLOBS0450, @BASECALCULOCOMPL, @ALIQCOMPL, @VALORCOMPL, @SEQ)"
                        Else
                            ' An insert stores the message code and text in CODOBS0450 and
                            ' COMPLOBS0450 with zero amounts; the update changes only COMPLOBS0450
                            ' and matches on CODOBS0450 rather than on the operation code used by
                            ' the lookup.
                            Sql = "UPDATE LCTOFISENTCOMPL " +
                                  "SET COMPLOBS0450 = @COMPLOBS0450 " +
                                  "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOESTAB = @CODIGOESTAB AND " +
                                  "CHAVELCTOFISENT = @CHAVELCTOFISENT AND " +
                                  "CODOBS0450 = @CODOBS0450 AND SEQ=@SEQ"
                        End If

                        Dim cmdSqlRegistroLctoFisEntCompl = ConexaoBancoDadosFireBird.CriarComando(Sql)

                        ' Operation, date and the three amounts appear only in the INSERT text, so
                        ' they are bound only when the lookup found nothing. Example: no match
                        ' gives these 5 plus the 6 shared parameters below, 11 in all; a match
                        ' binds just the 6 the UPDATE uses.
                        If Dataset_Registros.Tables("LCTOFISENTCOMPL").Rows.Count <= 0 Then
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@CODIGOOPERACAOFIS", 1789, dtb_LctoFisEntCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@DATALCTOFIS", Dt_Lancamento, dtb_LctoFisEntCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@BASECALCULOCOMPL", 0, dtb_LctoFisEntCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@ALIQCOMPL", 0, dtb_LctoFisEntCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@VALORCOMPL", 0, dtb_LctoFisEntCompl)
                        End If

                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@SEQ", Seq, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@CODOBS0450", .Fields("CD_MENSAGEM").Value, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@CHAVELCTOFISENT", Chave_Gerada, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@COMPLOBS0450", .Fields("DS_MENSAGEM").Value, dtb_LctoFisEntCompl)

                        ConexaoBancoDadosFireBird.ExecutarComando(cmdSqlRegistroLctoFisEntCompl)

                        .MoveNext()
                        Loop
                    End If
                End With

' Reached after the C110 loop or from its web-service GoTo; the C195 block that follows runs under
' the same C197 gate.
FechaTabelaC194:
                If adoRegistros_Modelo_E_Recuperacao_De_Icms.State = 1 Then adoRegistros_Modelo_E_Recuperacao_De_Icms.Close()

                With adoRegistros_Modelo_E_Recuperacao_IPI
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' Reads the note's C195 messages with the same grouping as the C110 source.
                    Sql = "SELECT CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM " & _
                          "FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C195 " & _
                          "WHERE (CD_NOTA = " & Cd_Lancamento & ") " & _
                          "GROUP BY CD_FILIAL_MIVORIO, CD_MENSAGEM, DS_MENSAGEM"

                    .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                    Sql = String.Empty
                    ' Every C195 row is read, as for C110.
                    If .RecordCount > 0 Then
                        If X_Integracao_WebService = True Then
                            GoTo FechaTabelaC198
                        End If

                        Do While Not .EOF
                        Seq = Get_Max_Lcto_Fis_Ent_Compl(Codigo_Empresa_Mivorio_Tributario, .Fields("CD_FILIAL_MIVORIO").Value, Chave_Gerada)
                        ' Same lookup as C110 but with the fixed operation code 1788, which the
                        ' insert binding below repeats; listing the branch before the note key
                        ' does not change what matches.
                        Sql = "SELECT * FROM LCTOFISENTCOMPL WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND CODIGOESTAB = " & .Fields("CD_FILIAL_MIVORIO").Value & " AND CHAVELCTOFISENT = " & Chave_Gerada & " AND CODIGOOPERACAOFIS = " & 1788 & " AND SEQ = " & Seq

                        Dim dbAdapterParaLctoFisEntCompl = ConexaoBancoDadosFireBird.ObterAdapter(Sql)

                        Dataset_Registros = New DataSet()
                        dbAdapterParaLctoFisEntCompl.FillSchema(Dataset_Registros, SchemaType.Source, "LCTOFISENTCOMPL")
                        dbAdapterParaLctoFisEntCompl.Fill(Dataset_Registros, "LCTOFISENTCOMPL")
                        Dim dtb_LctoFisEntCompl As DataTable = Dataset_Registros.Tables("LCTOFISENTCOMPL")

                        If dtb_LctoFisEntCompl.Rows.Count <= 0 Then
                            ' C195 messages go to CODIGOOBS and COMPLOBS instead of the 0450
                            ' columns used for C110, again with zero base, rate and value.
                            Sql = "INSERT INTO LCTOFISENTCOMPL ( " +
                                "CODIGOEMPRESA, " +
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
                                "(@CODIGOEMPRESA, @CODIGOESTAB, @CODIGOOPERACAOFIS, @CHAVELCTOFISENT, @DATALCTOFIS, @CODIGOOBS, @COMPLOBS, @BASECALCULOCOMPL, @ALIQCOMPL, @VALORCOMPL, @SEQ)"
                        Else
                            ' The update matches on company, branch, note key, CODIGOOBS and SEQ,
                            ' and changes only COMPLOBS.
                            Sql = "UPDATE LCTOFISENTCOMPL " +
                                  "SET COMPLOBS = @COMPLOBS " +
                                  "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND CODIGOESTAB = @CODIGOESTAB AND " +
                                  "CHAVELCTOFISENT = @CHAVELCTOFISENT AND " +
                                  "CODIGOOBS = @CODIGOOBS AND SEQ=@SEQ"
                        End If

                        Dim cmdSqlRegistroLctoFisEntCompl = ConexaoBancoDadosFireBird.CriarComando(Sql)

                        ' As for C110, the five insert-only parameters are bound only on the
                        ' insert path, and the update uses the six shared ones, with CODIGOOBS in
                        ' place of CODOBS0450.
                        If Dataset_Registros.Tables("LCTOFISENTCOMPL").Rows.Count <= 0 Then
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@CODIGOOPERACAOFIS", 1788, dtb_LctoFisEntCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@DATALCTOFIS", Dt_Lancamento, dtb_LctoFisEntCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@BASECALCULOCOMPL", 0, dtb_LctoFisEntCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@ALIQCOMPL", 0, dtb_LctoFisEntCompl)
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@VALORCOMPL", 0, dtb_LctoFisEntCompl)
                        End If

                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@SEQ", Seq, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@CODIGOOBS", .Fields("CD_MENSAGEM").Value, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@CHAVELCTOFISENT", Chave_Gerada, dtb_LctoFisEntCompl)
                        ConexaoBancoDadosFireBird.AdicionarParametro(cmdSqlRegistroLctoFisEntCompl, "@COMPLOBS", .Fields("DS_MENSAGEM").Value, dtb_LctoFisEntCompl)

                        ConexaoBancoDadosFireBird.ExecutarComando(cmdSqlRegistroLctoFisEntCompl)

                        .MoveNext()
                        Loop
                    End If
                End With

FechaTabelaC198:
                ' Closed inside the C197 gate because this recordset is opened only there.
                If adoRegistros_Modelo_E_Recuperacao_IPI.State = 1 Then adoRegistros_Modelo_E_Recuperacao_IPI.Close()
            End If

            ' Reached once every block has finished or been skipped; DoEvents lets the status
            ' label repaint before control returns to the caller.
            Variaveis.st_Status.Text = "Pronto."
            Application.DoEvents()
        Catch Ex As Exception
            ' The writer close sits inside its own empty Catch, so any failure there cannot stop
            ' the error report below.
            Try
                Arquivo_Xml.Close()
                Arquivo_Xml = Nothing
            Catch
            End Try
            ' Interactive runs log the exception message and this method's name through
            ' Gravar_Log_Exportacao with the integration form's tree view. Web-service runs pass
            ' the same details plus Resultado_WebService to Trata_Erros, along with the
            ' web-service form's name. In both cases the exception is not rethrown, so the caller
            ' sees a normal return.
            If Not X_Integracao_WebService Then
                Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, Ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name, "", False)
            Else
                Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name + vbNewLine + "Retorno WebService: " + Resultado_WebService, "frm_Integracao_WS_Mivorio_Tributario")
            End If
        End Try

    End Sub


End Class

' Copies one supplier's registration and its monthly card totals from the ADODB source connection
' into the Firebird tables PESSOA and LCTOFISSPED1600. SPED_1600 runs two blocks in a fixed order.
' The first reads the supplier view for Cd_Entidade and inserts or updates the matching PESSOA
' row, keyed by document, sequence and state. The second reads the month's summed credit and debit
' card values, resolves that same person's code, and inserts or updates one LCTOFISSPED1600 row
' per company, branch, month and person. Each block looks for the target row first, and whether a
' row exists decides between INSERT and UPDATE.
Imports System.Text.RegularExpressions
Imports nMivorio.Tools
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Strings
Imports nMivorio_NFe
Imports System.Web.Services
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.BD

Partial Public Class Mivorio_Tributario
    ''' <summary>
    ''' Geração dos registros 1600
    ''' </summary>
    Public Sub SPED_1600(ByVal Cd_Entidade As Integer, ByVal Dt_Lancamento As String, ByVal Cod_Empresa As String,
                         ByVal Cod_Filial As String, ByVal Cod_Filial_Mivorio As String)
        ' One recordset per block; both are closed in the Finally clause only if they were
        ' actually opened.
        Dim Rst_Nota_Entrada As New ADODB.Recordset
        Dim RstRel As New ADODB.RecordsetClass
        Try
            Variaveis.st_Status.Text = "Aguarde... Gerando Pessoas."
            ' Lets the form repaint the status text before the blocking queries below start.
            Application.DoEvents()

            Dim vSigla As String = String.Empty
            Dim Comando As String = String.Empty

            With Rst_Nota_Entrada
                ' The source data comes from CnBanco through ADODB, while every write goes through
                ' ConexaoBancoDadosFireBird; the two connections are never mixed in one statement.
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Comando = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SPED_1600_FORNECEDOR WHERE CD_ENTIDADE = " & Cd_Entidade
                ' A client-side cursor makes RecordCount reliable here; only the current, first
                ' row of the view is read, since nothing calls MoveNext.
                .Open(Comando, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                ' Comando is reused for the Firebird statements, so it is cleared as soon as the
                ' source query has run.
                Comando = String.Empty
                If .RecordCount > 0 Then
                    ' The state abbreviation is worked out once here because the PESSOA lookup,
                    ' the municipality lookup and the @SIGLAESTADO parameter below must all agree
                    ' on it.
                    If .Fields("CD_PAIS_BACEN").Value = 1058 Then
                        If Not IsDBNull(.Fields("DS_UF").Value) Then
                            ' When DS_UF is null, vSigla stays empty and the lookup searches for
                            ' SIGLAESTADO IS NULL, as the partner is stored.
                            vSigla = Left(.Fields("DS_UF").Value, 2)
                        End If
                    Else
                        vSigla = Left(Funcoes_Firebird.Get_Estado_Entidade_Firebird(.Fields("CD_PAIS_BACEN").Value), 2)
                    End If
                    ' The person key is document, sequence and state. Single quotes in the
                    ' document and state are doubled so the literals stay well formed. The null
                    ' branch matches the @SIGLAESTADO DBNull case below, so a partner saved
                    ' without a state is found again on the next run.
                    Comando = String.Format("SELECT * FROM PESSOA WHERE INSCRFEDERAL = '{0}' AND SEQUENCIA = {1} AND {2}", _
                                            Replace(Convert.ToString(Rst_Nota_Entrada.Fields("NR_CPFCNPJ").Value), "'", "''"), Rst_Nota_Entrada.Fields("NR_SEQUENCIAL").Value, If(.Fields("CD_PAIS_BACEN").Value = 1058 AndAlso IsDBNull(.Fields("DS_UF").Value), "SIGLAESTADO IS NULL", "SIGLAESTADO = '" & Replace(vSigla, "'", "''") & "'"))

                    Dim VBD_OLD_DataAdapter As System.Data.Common.DbDataAdapter
                    Dim VBD_OLD_DataSet As System.Data.DataSet
                    Dim VBD_OLD_DataTable As System.Data.DataTable
                    Dim VBD_OLD_Command As System.Data.Common.DbCommand

                    ' The adapter and data set hold only the lookup result; the data table is then
                    ' handed to every AdicionarParametro call for this statement.
                    VBD_OLD_DataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(Comando)
                    VBD_OLD_DataSet = New System.Data.DataSet
                    ' FillSchema loads the PESSOA column definitions before Fill, so the table
                    ' carries the source schema even when the lookup returns no row.
                    VBD_OLD_DataAdapter.FillSchema(VBD_OLD_DataSet, SchemaType.Source, "PESSOA")
                    VBD_OLD_DataAdapter.Fill(VBD_OLD_DataSet, "PESSOA")

                    'Informando manulmente a tabela
                    VBD_OLD_DataTable = VBD_OLD_DataSet.Tables("PESSOA")
                    ' No row under the key means a new person is inserted; otherwise the existing
                    ' row is overwritten with the current source values.
                    If VBD_OLD_DataTable.Rows.Count <= 0 Then
                        Comando = "INSERT INTO PESSOA " & _
                                         "( CODIGOPESSOA, " & _
                                         " NOMEPESSOA, " & _
                                         " INSCRFEDERAL, " & _
                                         " SEQUENCIA, " & _
                                         " CODIGOMUNIC, " & _
                                         " CODIGOATIVFEDERAL, " & _
                                         " FORMADUPLICATAPARCELA, " & _
                                         " CODIGOUSUARIO, " & _
                                         " DATAHORALCTO, " & _
                                         " ENDERECOPESSOA, " & _
                                         " BAIRROENDERPESSOA, " & _
                                         " SIGLAESTADO, " & _
                                         " CEPENDERPESSOA, " & _
                                         " INSCRMUNIC, " & _
                                         " SUFRAMA, " & _
                                         " EMAIL, " & _
                                         " PAGINAINTERNET, " & _
                                         " LOGRADPESSOA, " & _
                                         " COMPLENDERPESSOA, " & _
                                         " NUMENDERPESSOA, " & _
                                         " DDDFONE, " & _
                                         " NUMEROFONE, " & _
                                         " TIPOINSCR, " & _
                                         " PRODUTRURAL, " & _
                                         " INSCRPROD, " & _
                                         " INSCRESTAD)" & _
                                         "VALUES             " & _
                                         "(@CODIGOPESSOA, " & _
                                         "@NOMEPESSOA, " & _
                                         "@INSCRFEDERAL, " & _
                                         "@SEQUENCIA, " & _
                                         "@CODIGOMUNIC, " & _
                                         "@CODIGOATIVFEDERAL, " & _
                                         "@FORMADUPLICATAPARCELA, " & _
                                         "@CODIGOUSUARIO, " & _
                                         "@DATAHORALCTO, " & _
                                         "@ENDERECOPESSOA, " & _
                                         "@BAIRROENDERPESSOA, " & _
                                         "@SIGLAESTADO, " & _
                                         "@CEPENDERPESSOA, " & _
                                         "@INSCRMUNIC, " & _
                                         "@SUFRAMA, " & _
                                         "@EMAIL, " & _
                                         "@PAGINAINTERNET, " & _
                                         "@LOGRADPESSOA, " & _
                                         "@COMPLENDERPESSOA, " & _
                                         "@NUMENDERPESSOA, " & _
                                         "@DDDFONE, " & _
                                         "@NUMEROFONE, " & _
                                         "@TIPOINSCR, " & _
                                         "@PRODUTRURAL, " & _
                                         "@INSCRPROD, " & _
                                         "@INSCRESTAD)"
                    Else
                        ' The WHERE clause repeats the lookup key. IS NOT DISTINCT FROM lets a
                        ' null SIGLAESTADO match a null parameter, which a plain equals would not.
                        ' CODIGOPESSOA is left out, so an existing person keeps its code.
                        Comando = "UPDATE PESSOA " & _
                                  "SET NOMEPESSOA = @NOMEPESSOA, " & _
                                  "INSCRFEDERAL = @INSCRFEDERAL, " & _
                                  "SEQUENCIA = @SEQUENCIA, " & _
                                  "CODIGOMUNIC = @CODIGOMUNIC, " & _
                                  "CODIGOATIVFEDERAL = @CODIGOATIVFEDERAL, " & _
                                  "FORMADUPLICATAPARCELA = @FORMADUPLICATAPARCELA, " & _
                                  "CODIGOUSUARIO = @CODIGOUSUARIO, " & _
                                  "DATAHORALCTO = @DATAHORALCTO, " & _
                                  "ENDERECOPESSOA = @ENDERECOPESSOA, " & _
                                  "BAIRROENDERPESSOA = @BAIRROENDERPESSOA, " & _
                                  "SIGLAESTADO = @SIGLAESTADO, " & _
                                  "CEPENDERPESSOA = @CEPENDERPESSOA, " & _
                                  "INSCRMUNIC = @INSCRMUNIC, " & _
                                  "SUFRAMA = @SUFRAMA, " & _
                                  "EMAIL = @EMAIL, " & _
                                  "PAGINAINTERNET = @PAGINAINTERNET, " & _
                                  "LOGRADPESSOA = @LOGRADPESSOA, " & _
                                  "COMPLENDERPESSOA = @COMPLENDERPESSOA, " & _
                                  "NUMENDERPESSOA = @NUMENDERPESSOA, " & _
                                  "DDDFONE = @DDDFONE, " & _
                                  "NUMEROFONE = @NUMEROFONE, " & _
                                  "TIPOINSCR = @TIPOINSCR, " & _
                                  "PRODUTRURAL = @PRODUTRURAL, " & _
                                  "INSCRPROD = @INSCRPROD, " & _
                                  "INSCRESTAD = @INSCRESTAD " & _
                                  "WHERE INSCRFEDERAL = @INSCRFEDERAL AND SEQUENCIA = @SEQUENCIA AND SIGLAESTADO IS NOT DISTINCT FROM @SIGLAESTADO"
                    End If

                    VBD_OLD_Command = Variaveis.ConexaoBancoDadosFireBird.CriarComando(Comando)
                    ' @CODIGOPESSOA is bound only for the INSERT, because the UPDATE text does not
                    ' reference it; its value is whatever Get_Max_Pessoa_Firebird returns.
                    If VBD_OLD_DataSet.Tables("PESSOA").Rows.Count <= 0 Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@CODIGOPESSOA", Funcoes_Firebird.Get_Max_Pessoa_Firebird(), VBD_OLD_DataTable)
                    End If
                    ' The Left calls cut source text to the lengths used for each PESSOA column,
                    ' here 50 characters for the name.
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@NOMEPESSOA", Left(.Fields("DS_ENTIDADE").Value, 50), VBD_OLD_DataTable)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@INSCRFEDERAL", Rst_Nota_Entrada.Fields("NR_CPFCNPJ").Value, VBD_OLD_DataTable)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@SEQUENCIA", Rst_Nota_Entrada.Fields("NR_SEQUENCIAL").Value, VBD_OLD_DataTable)
                    ' The municipality is resolved from CD_RAIS together with vSigla, the same
                    ' state used for the lookup key.
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@CODIGOMUNIC", Funcoes_Firebird.Get_Municipio_Firebird(.Fields("CD_RAIS").Value, vSigla), VBD_OLD_DataTable)
                    ' These four columns get fixed values: two nulls, user 0 and the server time
                    ' from Variaveis.Dt_Servidor. On the UPDATE path they overwrite whatever the
                    ' row held before.
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@CODIGOATIVFEDERAL", System.DBNull.Value, VBD_OLD_DataTable)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@FORMADUPLICATAPARCELA", System.DBNull.Value, VBD_OLD_DataTable)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@CODIGOUSUARIO", 0, VBD_OLD_DataTable)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@DATAHORALCTO", Variaveis.Dt_Servidor, VBD_OLD_DataTable)
                    ' Each optional text field follows the same rule. A database null becomes
                    ' DBNull, and any other value is truncated to its column width.
                    If Not IsDBNull(.Fields("DS_ENDERECO").Value) Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@ENDERECOPESSOA", Left(.Fields("DS_ENDERECO").Value, 40), VBD_OLD_DataTable)
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@ENDERECOPESSOA", System.DBNull.Value, VBD_OLD_DataTable)
                    End If
                    If Not IsDBNull(.Fields("DS_BAIRRO").Value) Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@BAIRROENDERPESSOA", Left(.Fields("DS_BAIRRO").Value, 30), VBD_OLD_DataTable)
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@BAIRROENDERPESSOA", System.DBNull.Value, VBD_OLD_DataTable)
                    End If
                    If .Fields("CD_PAIS_BACEN").Value = 1058 Then
                        If Not IsDBNull(.Fields("DS_UF").Value) Then
                            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@SIGLAESTADO", Left(.Fields("DS_UF").Value, 2), VBD_OLD_DataTable)
                        Else
                            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@SIGLAESTADO", System.DBNull.Value, VBD_OLD_DataTable)
                        End If
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@SIGLAESTADO", Left(Funcoes_Firebird.Get_Estado_Entidade_Firebird(.Fields("CD_PAIS_BACEN").Value), 2), VBD_OLD_DataTable)
                    End If
                    If Not IsDBNull(.Fields("NR_CEP").Value) Then
                        ' The CEP is formatted by FormatCepTributario and then held to 10
                        ' characters.
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@CEPENDERPESSOA", Left(FormatCepTributario(.Fields("NR_CEP").Value), 10), VBD_OLD_DataTable)
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@CEPENDERPESSOA", System.DBNull.Value, VBD_OLD_DataTable)
                    End If
                    If Not IsDBNull(.Fields("NR_INSCMUNICIPAL").Value) Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@INSCRMUNIC", Left(.Fields("NR_INSCMUNICIPAL").Value, 25), VBD_OLD_DataTable)
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@INSCRMUNIC", System.DBNull.Value, VBD_OLD_DataTable)
                    End If
                    If Not IsDBNull(.Fields("NR_IE_SUFRAMA").Value) Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@SUFRAMA", Left(.Fields("NR_IE_SUFRAMA").Value, 9), VBD_OLD_DataTable)
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@SUFRAMA", System.DBNull.Value, VBD_OLD_DataTable)
                    End If
                    If Not IsDBNull(.Fields("DS_EMAIL").Value) Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@EMAIL", Left(.Fields("DS_EMAIL").Value, 100), VBD_OLD_DataTable)
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@EMAIL", System.DBNull.Value, VBD_OLD_DataTable)
                    End If
                    If Not IsDBNull(.Fields("DS_HOME_PAGE").Value) Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@PAGINAINTERNET", Left(.Fields("DS_HOME_PAGE").Value, 100), VBD_OLD_DataTable)
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@PAGINAINTERNET", System.DBNull.Value, VBD_OLD_DataTable)
                    End If
                    ' DS_COMPLEMENTO feeds two columns: 15 characters go to LOGRADPESSOA here, and
                    ' 20 characters go to COMPLENDERPESSOA just below.
                    If Not IsDBNull(.Fields("DS_COMPLEMENTO").Value) Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@LOGRADPESSOA", Left(.Fields("DS_COMPLEMENTO").Value, 15), VBD_OLD_DataTable)
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@LOGRADPESSOA", System.DBNull.Value, VBD_OLD_DataTable)
                    End If
                    If Not IsDBNull(.Fields("DS_COMPLEMENTO").Value) Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@COMPLENDERPESSOA", Left(.Fields("DS_COMPLEMENTO").Value, 20), VBD_OLD_DataTable)
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@COMPLENDERPESSOA", System.DBNull.Value, VBD_OLD_DataTable)
                    End If
                    ' IsNumeric is False for DBNull and for text such as "S/N", so those cases
                    ' store a null house number instead of failing the insert.
                    If IsNumeric(.Fields("NR_NUMERO").Value) Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@NUMENDERPESSOA", .Fields("NR_NUMERO").Value, VBD_OLD_DataTable)
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@NUMENDERPESSOA", System.DBNull.Value, VBD_OLD_DataTable)
                    End If
                    ' A numeric area code keeps at most its first three characters; anything
                    ' non-numeric, or null, is stored as null.
                    If IsNumeric(.Fields("NR_DDD").Value) Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@DDDFONE", Mid(.Fields("NR_DDD").Value, 1, 3), VBD_OLD_DataTable)
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@DDDFONE", System.DBNull.Value, VBD_OLD_DataTable)
                    End If
                    If Not IsDBNull(.Fields("NR_TELEFONE").Value) Then
                        ' Dashes are removed before the first 8 characters are tested. For
                        ' example, "3333-4444" becomes "33334444" and is stored, while
                        ' "(11)3333-4444" yields "(11)3333", which is not numeric, so the phone is
                        ' stored as null.
                        If IsNumeric(Mid(Replace(.Fields("NR_TELEFONE").Value, "-", ""), 1, 8)) Then
                            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@NUMEROFONE", Mid(Replace(.Fields("NR_TELEFONE").Value, "-", ""), 1, 8), VBD_OLD_DataTable)
                        Else
                            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@NUMEROFONE", System.DBNull.Value, VBD_OLD_DataTable)
                        End If
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@NUMEROFONE", System.DBNull.Value, VBD_OLD_DataTable)
                    End If
                    ' Only a document exactly 18 characters long is marked 2 (Juridica); any other
                    ' length, including unpunctuated digits, is marked 1.
                    If Len(.Fields("NR_CPFCNPJ").Value) = 18 Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@TIPOINSCR", 2, VBD_OLD_DataTable) '2 = Juridica
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@TIPOINSCR", 1, VBD_OLD_DataTable) '1 = Física
                    End If
                    ' X_PRODUTOR_RURAL decides where NR_IE goes. When True, PRODUTRURAL is 1,
                    ' NR_IE goes to INSCRPROD and INSCRESTAD is null. Otherwise PRODUTRURAL is 0,
                    ' INSCRPROD is null and NR_IE goes to INSCRESTAD.
                    If .Fields("X_PRODUTOR_RURAL").Value = True Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@PRODUTRURAL", 1, VBD_OLD_DataTable) 'S
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@PRODUTRURAL", 0, VBD_OLD_DataTable) 'N
                    End If
                    If .Fields("X_PRODUTOR_RURAL").Value = True Then
                        If Not IsDBNull(.Fields("NR_IE").Value) Then
                            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@INSCRPROD", Left(.Fields("NR_IE").Value, 25), VBD_OLD_DataTable)
                        Else
                            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@INSCRPROD", System.DBNull.Value, VBD_OLD_DataTable)
                        End If
                    Else
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@INSCRPROD", System.DBNull.Value, VBD_OLD_DataTable)
                    End If
                    If .Fields("X_PRODUTOR_RURAL").Value = True Then
                        Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@INSCRESTAD", System.DBNull.Value, VBD_OLD_DataTable)
                    Else
                        If Not IsDBNull(.Fields("NR_IE").Value) Then
                            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@INSCRESTAD", Left(.Fields("NR_IE").Value, 25), VBD_OLD_DataTable)
                        Else
                            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@INSCRESTAD", System.DBNull.Value, VBD_OLD_DataTable)
                        End If
                    End If
                    ' The statement runs once for this single supplier row; no transaction spans
                    ' it and the second block.
                    Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(VBD_OLD_Command)
                End If
            End With

            ' The second block depends on the first: the person it resolves must already exist in
            ' PESSOA, so this order of the two blocks must be kept.
            With RstRel
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Dim vCodigoPessoa As String = String.Empty
                ' The view rows are summed per company, branch, document, sequence, country,
                ' state, rural flag and emission month. The filter keeps the entity, company and
                ' branch given by the caller. Dt_Lancamento is parsed with CDate and rewritten as
                ' yyyy-MM-dd so SQL Server can convert it, then formatted as MM/yyyy to match
                ' DT_EMISSAO as text. CLng throws if either code is not numeric.
                Comando = "SELECT CD_EMPRESA_MIVORIO, CD_FILIAL_MIVORIO, NR_CPFCNPJ, NR_SEQUENCIAL,CD_PAIS_BACEN, DS_UF,X_PRODUTOR_RURAL, DT_EMISSAO," & _
                            " SUM(VL_CARTAO_CREDITO) AS VL_CARTAO_CREDITO, SUM(VL_CARTAO_DEBITO) AS VL_CARTAO_DEBITO" & _
                           " FROM DBO.SEL_EXPORTAR_MIVORIO_SPED_1600" & _
                           " WHERE (CD_ENTIDADE = " & Cd_Entidade & ")" & _
                           " AND (DT_EMISSAO = FORMAT( CONVERT(DATETIME, '" & Format(CDate(Dt_Lancamento), "yyyy-MM-dd") & "', 102), 'MM/yyyy'))" & _
                           " AND (CD_EMPRESA = " & CLng(Cod_Empresa) & ")" & _
                           " AND (CD_FILIAL = " & CLng(Cod_Filial) & ")" & _
                           " GROUP BY  CD_EMPRESA_MIVORIO, CD_FILIAL_MIVORIO, NR_CPFCNPJ, NR_SEQUENCIAL,CD_PAIS_BACEN, DS_UF," & _
                           "X_PRODUTOR_RURAL, DT_EMISSAO "
                ' As in the first block, only the first grouped row is used.
                .Open(Comando, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Comando = String.Empty
                If .RecordCount > 0 Then
                    ' The person code is resolved from the same identifying fields the first block
                    ' used when it found or created the PESSOA row.
                    vCodigoPessoa = Funcoes_Firebird.Get_Pessoa_Firebird(.Fields("NR_CPFCNPJ").Value, .Fields("NR_SEQUENCIAL").Value,
                                                                   .Fields("CD_PAIS_BACEN").Value, .Fields("DS_UF").Value, .Fields("X_PRODUTOR_RURAL").Value)
                    ' The month key is the first day of the emission month, in yyyy-MM-01 form.
                    ' vCodigoPessoa and the company code are placed unquoted in the SQL text, so
                    ' they must be numeric text.
                    Comando = "SELECT * FROM LCTOFISSPED1600 " & _
                             "WHERE (CODIGOEMPRESA = " & .Fields("CD_EMPRESA_MIVORIO").Value & ")" & _
                             " AND (CODIGOESTAB = " & CLng(Cod_Filial_Mivorio) & ")" & _
                             " AND (DATALCTOFIS = '" & Format(CDate(.Fields("DT_EMISSAO").Value), "yyyy-MM") & "-01')" & _
                             " AND (CODIGOPESSOA = " & vCodigoPessoa & ")"

                    Dim VBD_OLD_DataAdapter As System.Data.Common.DbDataAdapter
                    Dim VBD_OLD_DataSet As System.Data.DataSet
                    Dim VBD_OLD_DataTable As System.Data.DataTable
                    Dim VBD_OLD_Command As System.Data.Common.DbCommand

                    VBD_OLD_DataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(Comando)
                    VBD_OLD_DataSet = New System.Data.DataSet
                    ' FillSchema then Fill, as in the first block, so the table exists with its
                    ' columns even when no launch row exists yet.
                    VBD_OLD_DataAdapter.FillSchema(VBD_OLD_DataSet, SchemaType.Source, "LCTOFISSPED1600")
                    VBD_OLD_DataAdapter.Fill(VBD_OLD_DataSet, "LCTOFISSPED1600")

                    'Informando manulmente a tabela
                    VBD_OLD_DataTable = VBD_OLD_DataSet.Tables("LCTOFISSPED1600")

                    ' An existing row for this company, branch, month and person is updated in
                    ' place, so running the export again for the same month replaces the totals
                    ' instead of adding a second row.
                    If VBD_OLD_DataTable.Rows.Count <= 0 Then
                        Comando = " INSERT INTO LCTOFISSPED1600 " & _
                                  "( CODIGOEMPRESA, " & _
                                  " CODIGOESTAB, " & _
                                  " DATALCTOFIS, " & _
                                  " CODIGOPESSOA, " & _
                                  " CREDITO, " & _
                                  " DEBITO) " & _
                                  " VALUES                      " & _
                                  "(@CODIGOEMPRESA, " & _
                                  "@CODIGOESTAB, " & _
                                  "@DATALCTOFIS, " & _
                                  "@CODIGOPESSOA, " & _
                                  "@CREDITO, " & _
                                  "@DEBITO) "
                    Else
                        ' Only the two card totals change; the four key columns exist solely in
                        ' the WHERE clause.
                        Comando = " UPDATE LCTOFISSPED1600  " & _
                                  "SET CREDITO = @CREDITO, " & _
                                  " DEBITO = @DEBITO  " & _
                                  " WHERE (CODIGOEMPRESA = @CODIGOEMPRESA) " & _
                                  " AND (CODIGOESTAB = @CODIGOESTAB)" & _
                                  " AND (DATALCTOFIS = @DATALCTOFIS)" & _
                                  " AND (CODIGOPESSOA = @CODIGOPESSOA)"
                    End If

                    VBD_OLD_Command = Variaveis.ConexaoBancoDadosFireBird.CriarComando(Comando)
                    ' All four key parameters are bound on both paths, because the INSERT stores
                    ' them and the UPDATE filters by them. The branch code here comes from the
                    ' view, while the lookup above used Cod_Filial_Mivorio.
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@CODIGOEMPRESA", .Fields("CD_EMPRESA_MIVORIO").Value, VBD_OLD_DataTable)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@CODIGOESTAB", .Fields("CD_FILIAL_MIVORIO").Value, VBD_OLD_DataTable)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@CODIGOPESSOA", vCodigoPessoa, VBD_OLD_DataTable)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@DATALCTOFIS", Format(CDate(.Fields("DT_EMISSAO").Value), "yyyy-MM") & "-01", VBD_OLD_DataTable)
                    ' The sums are rounded to two decimals and any comma separator is replaced by
                    ' a dot. For example, 1234.5 formats as "1234,50" under a comma-decimal
                    ' culture and becomes "1234.50".
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@CREDITO", Replace(Format(CDbl(.Fields("VL_CARTAO_CREDITO").Value), "0.00"), ",", "."), VBD_OLD_DataTable)
                    Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(VBD_OLD_Command, "@DEBITO", Replace(Format(CDbl(.Fields("VL_CARTAO_DEBITO").Value), "0.00"), ",", "."), VBD_OLD_DataTable)
                    Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(VBD_OLD_Command)

                End If
            End With


        Catch ex As Exception
            ' Rethrowing with a bare Throw keeps the original stack trace, and the Finally clause
            ' still runs.
            Throw
        Finally
            ' State is a bit mask, so the test closes a recordset only when it is open. This
            ' matters when an exception happened before or during Open.
            If (Rst_Nota_Entrada.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then Rst_Nota_Entrada.Close()
            If (RstRel.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then RstRel.Close()
        End Try
    End Sub

End Class

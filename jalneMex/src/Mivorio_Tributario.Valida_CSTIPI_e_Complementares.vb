' Computes IPI totals for invoice items and writes ICMS complementary records into the tax
' module's database. The IPI path opens an ADODB recordset on CnBanco, reads the items of one
' entry from one of two item views, and sums item values into "other" or "exempt" outbound totals
' according to the IPI tax situation code. The E111 and E113 routines share one pattern: check
' that the table for the current UF exists, look for a row with the same key, and insert a
' parameterised row only when none is found, so repeating a call adds nothing. The C113 routine
' loads rows through the enterprise repository and passes each one to a per-row insert.
Imports nMivorio.Utils
Imports Mivorio.Empresarial.Dominio.Entidades
Imports Mivorio.Empresarial.Enumeradores
Imports Mivorio.Empresarial.Negocios.Arquivos
Imports Mivorio.Empresarial.Persistencia
Imports Mivorio.Empresarial.DBO
Imports nMivorio.Tools
Partial Public Class Mivorio_Tributario

#Region "Declaração de variáveis"

#End Region


#Region "Métodos"

    ''' <summary>
    ''' Returns the total of only one bucket, as a String. When Nota is "NFV" it reads the
    ''' sales-invoice item view, and for any other value it reads the issued-notes item view. Codes
    ''' 50, 51, 53, 54, 55 and 99 add to the taxed "other" total, code 52 adds to the non-taxed
    ''' total, and any other code is ignored. If Condicao is neither 1 nor 2, or Vl_Isenta_Outras
    ''' matches neither selector, the result stays "0".
    ''' </summary>
    Public Function Valida_CSTIPI(ByVal Cd_Lancamento As String, ByVal Vl_Isenta_Outras As String, ByVal Nota As String, ByVal Condicao As Integer) As String
        ' The accumulators are Strings. The numeric 0 becomes "0", and every addition goes through
        ' CDbl and is stored back as text.
        Dim vl_produtosComIPI As String = 0
        Dim vl_produtosComIsentaIPI As String = 0
        Dim vl_outrasSaidasTributadas As String = 0
        Dim vl_outrasSaidasNaoTributadas As String = 0
        Dim TotalIsentaOutras As String = 0
        Dim Comando_SQL As String = ""

        Dim Rst_Nota As ADODB.Recordset = New ADODB.Recordset

        ' Condicao selects the formula. With 1 the item's full value is added. With 2 the item's
        ' VL_BASE_IPI is taken off first.
        Dim comIPI As Integer = 1
        Dim semIPI As Integer = 2

        If Nota = "NFV" Then
            With Rst_Nota
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' CLng(Val(...)) makes the filter numeric. Text that does not start with digits
                ' gives Val = 0, so the query asks for CD_LANCAMENTO = 0. Items are read in
                ' CD_MATERIAL order, which has no effect on the sums.
                Comando_SQL = "SELECT  VL_PRODUTOS, VL_BASE_IPI, AL_IPI, VL_IPI, CD_SITTRIBUTARIA_IPI_SAIDA , VL_FRETE, X_SERVICO, CD_ID FROM dbo.SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_ITENS WHERE X_CONTABILIDADE = 1 AND CD_LANCAMENTO = " & CLng(Val(Cd_Lancamento)) & " order by CD_MATERIAL"
                Funcoes.Abrir_RecordSet(Rst_Nota, Comando_SQL)
                Comando_SQL = String.Empty

                ' With the client-side cursor set above, RecordCount holds the real row count, so
                ' an entry with no accounting items skips the loop and returns "0".
                If (.RecordCount > 0) Then

                    Do Until (.EOF)


                        ' Service items are left out of both totals. Only this NFV branch filters
                        ' on X_SERVICO; the issued-notes branch below does not.
                        If .Fields("X_SERVICO").Value = False Then

                            ' Gets the freight share for this item, looked up by entry and item
                            ' CD_ID. It is added to VL_PRODUTOS so that each item's contribution
                            ' includes its freight.
                            Dim vlFrete = _integracaoContabilBancoDadosServico.CalcularValorFreteDetalhamentoItemNotaVenda(Cd_Lancamento, .Fields("CD_ID").Value, False)


                            If Condicao = comIPI Then
                                If .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 50 _
                                    Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 51 _
                                    Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 53 _
                                    Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 54 _
                                    Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 55 _
                                    Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 99 Then

                                    ' vl_produtosComIPI holds only the current item's value; the
                                    ' running total is kept on the next line. Example: VL_PRODUTOS
                                    ' 100 plus freight 10 adds 110 to the taxed total.
                                    vl_produtosComIPI = .Fields("VL_PRODUTOS").Value + CDec(vlFrete)

                                    vl_outrasSaidasTributadas = CDbl(vl_outrasSaidasTributadas) + CDbl(vl_produtosComIPI)

                                ElseIf .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 52 Then

                                    ' Same formula as the taxed case, but the value goes into the
                                    ' non-taxed (exempt) accumulator because the code is 52.
                                    vl_produtosComIsentaIPI = .Fields("VL_PRODUTOS").Value + CDec(vlFrete)

                                    vl_outrasSaidasNaoTributadas = CDbl(vl_outrasSaidasNaoTributadas) + CDbl(vl_produtosComIsentaIPI)

                                End If
                            End If
                            If Condicao = semIPI Then
                                If .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 50 _
                                    Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 51 _
                                    Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 53 _
                                    Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 54 _
                                    Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 55 _
                                    Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 99 Then

                                    ' Example: VL_PRODUTOS 100, freight 10 and VL_BASE_IPI 80 give
                                    ' 110 - 80 = 30, which is added to the taxed "other" total.
                                    vl_produtosComIPI = (.Fields("VL_PRODUTOS").Value + CDec(vlFrete)) - .Fields("VL_BASE_IPI").Value

                                    vl_outrasSaidasTributadas = CDbl(vl_outrasSaidasTributadas) + CDbl(vl_produtosComIPI)

                                ElseIf .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 52 Then

                                    ' Same subtraction for code 52. For example, 50 + 0 - 20 adds
                                    ' 20 to the non-taxed total.
                                    vl_produtosComIsentaIPI = (.Fields("VL_PRODUTOS").Value + CDec(vlFrete)) - (.Fields("VL_BASE_IPI").Value)

                                    vl_outrasSaidasNaoTributadas = CDbl(vl_outrasSaidasNaoTributadas) + CDbl(vl_produtosComIsentaIPI)

                                End If
                            End If
                        End If

                        ' Advances the cursor on every row, including skipped service rows.
                        ' Without it, Do Until .EOF would never end.
                        .MoveNext()
                    Loop

                End If

                ' Closes the recordset and drops the reference before the result is chosen. This
                ' is safe because all values are already held in the local accumulators.
                .Close()
                Rst_Nota = Nothing

            End With
        Else
            With Rst_Nota
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' SELECT * is used because this branch needs VL_TOTAL, which the NFV query does
                ' not list. No freight lookup is made here: VL_TOTAL is taken as it is.
                Comando_SQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS WHERE X_CONTABILIDADE = 1 AND CD_LANCAMENTO = " & CLng(Val(Cd_Lancamento)) & " ORDER BY CD_MATERIAL"
                Funcoes.Abrir_RecordSet(Rst_Nota, Comando_SQL)
                Comando_SQL = String.Empty

                If (.RecordCount > 0) Then

                    Do Until (.EOF)

                        If Condicao = comIPI Then
                            If .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 50 _
                                Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 51 _
                                Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 53 _
                                Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 54 _
                                Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 55 _
                                Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 99 Then

                                ' The item's VL_TOTAL replaces the running per-item value, and the
                                ' next line adds it to the taxed total.
                                vl_produtosComIPI = .Fields("VL_TOTAL").Value

                                vl_outrasSaidasTributadas = CDbl(vl_outrasSaidasTributadas) + CDbl(vl_produtosComIPI)

                            ElseIf .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 52 Then

                                vl_produtosComIsentaIPI = .Fields("VL_TOTAL").Value

                                vl_outrasSaidasNaoTributadas = CDbl(vl_outrasSaidasNaoTributadas) + CDbl(vl_produtosComIsentaIPI)

                            End If
                        End If
                        If Condicao = semIPI Then
                            If .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 50 _
                                Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 51 _
                                Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 53 _
                                Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 54 _
                                Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 55 _
                                Or .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 99 Then

                                ' Example: VL_TOTAL 200 and VL_BASE_IPI 150 add 50 to the taxed
                                ' "other" total.
                                vl_produtosComIPI = .Fields("VL_TOTAL").Value - .Fields("VL_BASE_IPI").Value

                                vl_outrasSaidasTributadas = CDbl(vl_outrasSaidasTributadas) + CDbl(vl_produtosComIPI)

                            ElseIf .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value = 52 Then

                                vl_produtosComIsentaIPI = .Fields("VL_TOTAL").Value - .Fields("VL_BASE_IPI").Value

                                vl_outrasSaidasNaoTributadas = CDbl(vl_outrasSaidasNaoTributadas) + CDbl(vl_produtosComIsentaIPI)

                            End If
                        End If

                        ' Advances the cursor on every row so that the EOF loop ends.
                        .MoveNext()
                    Loop

                End If

                .Close()
                Rst_Nota = Nothing

            End With
        End If

        ' The selector is compared as exact, case-sensitive text. "Vl_IsentasIPI" returns the
        ' code-52 total, and "Vl_OutrasIPI" returns the total for the other listed codes.
        If Vl_Isenta_Outras = "Vl_IsentasIPI" Then
            TotalIsentaOutras = vl_outrasSaidasNaoTributadas
        ElseIf Vl_Isenta_Outras = "Vl_OutrasIPI" Then
            TotalIsentaOutras = vl_outrasSaidasTributadas
        End If

        Valida_CSTIPI = TotalIsentaOutras

    End Function

    ''' <summary>
    ''' Inserts one E111 adjustment row (value, plus a rate for MG) into the UF-specific table. It
    ''' fails with a message when that table does not exist for the current UF. It does nothing when
    ''' a row with the same company, branch, operation, date and sequence is already there.
    ''' </summary>
    Public Sub IntegrarComplementaresE111(ByVal codigoEmpresaTributario As Integer, ByVal codigoFilialTributario As Integer, ByVal dataLancamento As String, ByVal codigoOperacao As Integer,
                                         ByVal sequencia As Integer, ByVal valor As Decimal, ByVal aliquota As Decimal)

        Const criterio As String = "- Validar Complementares, Registro E111"

        Try

            ' The table name is built from the UF typed on the main form, in upper case. Every UF
            ' therefore needs its own table, and an unsupported UF is caught by the existence
            ' check below.
            Dim nomeTabela As String = "OUTRAOPERACAOICMS" & frm_Principal.st_UF.Text.ToUpper()
            Dim sql As String = String.Format("SELECT 1 " &
                                              "FROM rdb$relations " &
                                              "WHERE rdb$relation_name = '{0}'", nomeTabela)

            ' Firebird lists tables in rdb$relations. PostgreSQL stores unquoted identifiers in
            ' lower case, so the name is lowered and looked up in information_schema within the
            ' public schema. The lowered name is also used by the later SELECT and INSERT.
            If ConexaoBancoDadosFireBird.ObterTipoBanco = Enumeradoes.TipoBanco.PostgreSQL Then
                nomeTabela = nomeTabela.ToLower()
                sql = String.Format("SELECT 1 " &
                                    "FROM information_schema.tables " &
                                    "WHERE table_name = '{0}' AND table_schema = 'public';", nomeTabela)
            End If

            Dim tabelaVerificador As DataTable = ConsultarDadosFirebird(nomeTabela, sql)


            ' No row from the catalogue query means the table does not exist, so the routine stops
            ' before any insert is attempted.
            If tabelaVerificador.Rows.Count <= 0 Then
                Throw New Exception(String.Format("O módulo contábil não suporta registro de complementares E111 para a UF {0}.",
                                                  frm_Principal.st_UF.Text.ToUpper()))
            End If


            ' Looks for an existing row with the same key. The date goes through DataBrFormatoSql
            ' so that it matches the stored date column.
            sql = String.Format("SELECT * FROM {0} ", nomeTabela) &
                      String.Format("WHERE CODIGOEMPRESA = {0} AND CODIGOESTAB = {1} ", codigoEmpresaTributario, codigoFilialTributario) &
                      String.Format("AND CODIGOOPERACAOFIS = {0} AND DATALCTOFIS = '{1}' AND SEQ = {2} ", codigoOperacao, dataLancamento.DataBrFormatoSql(), sequencia)
            tabelaVerificador = ConsultarDadosFirebird(nomeTabela, sql)
            Dim tabelaRetorno As DataTable = tabelaVerificador


            '------------------------------------------------------
            If tabelaRetorno.Rows.Count <= 0 Then

                ' Called only when a new row is about to be written, with 0 and the operation
                ' code, before the insert is built.
                ObterVerificarOperacaoFiscalCadastrada(0, codigoOperacao)


                ' The extra column names and parameter names are built side by side, each with a
                ' leading comma. Their order must match, and each must get a value added further
                ' down for the same UF.
                Dim comandoSQL As String = ""
                Dim parametrosSQL As String = ""

                ' INCENTIVO A CULTURA MG
                If frm_Principal.st_UF.Text.ToUpper() = "MG" Then
                    ' For MG the ALIQINCENTCULT column is added. It is filled from the aliquota
                    ' argument, which is used only in this case.
                    comandoSQL &= ", ALIQINCENTCULT "
                    parametrosSQL &= ", @ALIQINCENTCULT "
                End If


                If frm_Principal.st_UF.Text.ToUpper() = "PE" Then
                    comandoSQL &= ", ORIGEMPROCESSO "
                    parametrosSQL &= ", @ORIGEMPROCESSO "
                End If


                If frm_Principal.st_UF.Text.ToUpper() = "SC" Then
                    comandoSQL &= ", ORIGEMDADO "
                    parametrosSQL &= ", @ORIGEMDADO "
                End If


                ' Builds the INSERT with the base key and value columns plus any UF-specific
                ' columns collected above. The values are bound as parameters, not written into
                ' the SQL text.
                sql = String.Format(" INSERT INTO {0} ( CODIGOEMPRESA, CODIGOESTAB , CODIGOOPERACAOFIS,  DATALCTOFIS,  SEQ,  VALOROUTRAOPERACAOFIS {1}) ",
                                            nomeTabela, comandoSQL) &
                                    String.Format(" VALUES                   (@CODIGOEMPRESA, @CODIGOESTAB, @CODIGOOPERACAOFIS, @DATALCTOFIS, @SEQ, @VALOROUTRAOPERACAOFIS {0}) ", parametrosSQL)

                Dim IBComando As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(sql)

                ' Each parameter is given the lookup result table. That table has the target
                ' table's columns even when it has no rows.
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@CODIGOEMPRESA", codigoEmpresaTributario, tabelaRetorno)
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@CODIGOESTAB", codigoFilialTributario, tabelaRetorno)
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@CODIGOOPERACAOFIS", codigoOperacao, tabelaRetorno)
                ' The lancamento date is parsed with CDate and passed as dd-MM-yyyy text. A date
                ' string that CDate cannot read raises an error here, before anything is inserted.
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@DATALCTOFIS", Format(CDate(dataLancamento), "dd-MM-yyyy"), tabelaRetorno)
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@SEQ", sequencia, tabelaRetorno)
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@VALOROUTRAOPERACAOFIS", valor, tabelaRetorno)

                ' INCENTIVO A CULTURA MG
                If frm_Principal.st_UF.Text.ToUpper() = "MG" Then ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@ALIQINCENTCULT", aliquota, tabelaRetorno)


                ' PE and SC get fixed constant values for their extra columns. They take no caller
                ' input.
                If frm_Principal.st_UF.Text.ToUpper() = "PE" Then ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@ORIGEMPROCESSO", 1, tabelaRetorno)
                If frm_Principal.st_UF.Text.ToUpper() = "SC" Then ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@ORIGEMDADO", 3, tabelaRetorno)

                ' Runs the insert. Any failure goes to the Catch, which passes the exception on to
                ' the caller.
                ConexaoBancoDadosFireBird.ExecutarComando(IBComando)

            End If


        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' Inserts one E113 row, which links an adjustment to a document, into the UF-specific table.
    ''' It uses the same existence check and lookup-before-insert pattern as E111, and its key also
    ''' includes SEQINFADIC. The person and product codes are resolved in the tax database before
    ''' the row is written.
    ''' </summary>
    Public Sub IntegrarComplementaresE113(ByVal codigoEmpresaTributario As Integer, ByVal codigoFilialTributario As Integer, ByVal dataLancamento As String, ByVal codigoOperacao As Integer,
                                          ByVal sequencia As Integer, ByVal sequenciaAdicional As Integer, ByVal codigoPessoa As Integer, ByVal codigoSintegra As Integer, ByVal serie As String,
                                          ByVal subSerie As String, ByVal numeroDocumento As String, ByVal chaveNFE As String, ByVal dataEmissao As String, ByVal referenciaMaterial As String,
                                          ByVal valor As Decimal, ByVal cpfCnpjPessoa As String, ByVal sequencialPessoa As Integer, ByVal codigoPaisBacenPessoa As Integer, ByVal ufPessoa As String)

        Const criterio As String = "- Validar Complementares, Registro E113"

        Try

            ' The table name again has the main form's UF as a suffix, so a UF without this table
            ' raises the unsupported-E113 message.
            Dim nomeTabela As String = "INFADICAPURACAOICMS" & frm_Principal.st_UF.Text.ToUpper()
            Dim sql As String = String.Format("SELECT 1 " &
                                              "FROM rdb$relations " &
                                              "WHERE rdb$relation_name = '{0}'", nomeTabela)

            If ConexaoBancoDadosFireBird.ObterTipoBanco = Enumeradoes.TipoBanco.PostgreSQL Then
                nomeTabela = nomeTabela.ToLower()
                sql = String.Format("SELECT 1 " &
                                    "FROM information_schema.tables " &
                                    "WHERE table_name = '{0}' AND table_schema = 'public';", nomeTabela)
            End If

            Dim tabelaVerificador As DataTable = ConsultarDadosFirebird(nomeTabela, sql)


            If tabelaVerificador.Rows.Count <= 0 Then
                Throw New Exception(String.Format("O módulo contábil não suporta registro de complementares E113 para a UF {0}.",
                                                  frm_Principal.st_UF.Text.ToUpper()))
            End If


            ' The duplicate check adds sequenciaAdicional. Several additional-information rows can
            ' therefore share one adjustment sequence.
            sql = String.Format("SELECT * FROM {0} ", nomeTabela) &
                      String.Format("WHERE CODIGOEMPRESA = {0} AND CODIGOESTAB = {1} ", codigoEmpresaTributario, codigoFilialTributario) &
                      String.Format("AND CODIGOOPERACAOFIS = {0} AND DATALCTOFIS = '{1}' AND SEQ = {2} AND SEQINFADIC = {3} ", codigoOperacao, dataLancamento.DataBrFormatoSql(), sequencia, sequenciaAdicional)
            tabelaVerificador = ConsultarDadosFirebird(nomeTabela, sql)
            Dim tabelaRetorno As DataTable = tabelaVerificador


            '------------------------------------------------------
            If tabelaRetorno.Rows.Count <= 0 Then

                ObterVerificarOperacaoFiscalCadastrada(0, codigoOperacao)

                sql = String.Format(" INSERT INTO {0} ( CODIGOEMPRESA, CODIGOESTAB , CODIGOOPERACAOFIS,  DATALCTOFIS,  SEQ,  SEQINFADIC,  CODIGOPESSOA,  CODIGOMODELO,  SERIE,  SUBSERIE,  NUMERONF,  DATADOCUMENTO,  CODIGOPRODUTO,  VALORAJUSTE,  CHAVENFE) ",
                                            nomeTabela) &
                                    " VALUES                   (@CODIGOEMPRESA, @CODIGOESTAB, @CODIGOOPERACAOFIS, @DATALCTOFIS, @SEQ, @SEQINFADIC, @CODIGOPESSOA, @CODIGOMODELO, @SERIE, @SUBSERIE, @NUMERONF, @DATADOCUMENTO, @CODIGOPRODUTO, @VALORAJUSTE, @CHAVENFE) "

                Dim IBComando As System.Data.Common.DbCommand = ConexaoBancoDadosFireBird.CriarComando(sql)

                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@CODIGOEMPRESA", codigoEmpresaTributario, tabelaRetorno)
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@CODIGOESTAB", codigoFilialTributario, tabelaRetorno)
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@CODIGOOPERACAOFIS", codigoOperacao, tabelaRetorno)
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@DATALCTOFIS", Format(CDate(dataLancamento), "dd-MM-yyyy"), tabelaRetorno)
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@SEQ", sequencia, tabelaRetorno)
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@SEQINFADIC", sequenciaAdicional, tabelaRetorno)
                ' The person code is resolved from the document, sequence, country and UF with
                ' Get_Pessoa_Firebird. The sequence is passed as a string and the last argument is
                ' False.
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@CODIGOPESSOA", Get_Pessoa_Firebird(cpfCnpjPessoa, CStr(sequencialPessoa), codigoPaisBacenPessoa, ufPessoa, False), tabelaRetorno)
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@CODIGOMODELO", codigoSintegra, tabelaRetorno)
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@SERIE", serie, tabelaRetorno)
                ' An empty subSerie becomes Nothing, so the column receives no value instead of an
                ' empty string. Any other text is passed through as it is.
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@SUBSERIE", If((subSerie <> ""), subSerie, CType(Nothing, String)), tabelaRetorno)
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@NUMERONF", numeroDocumento, tabelaRetorno)
                ' The emission date is parsed with CDate and sent as dd-MM-yyyy text, like
                ' DATALCTOFIS.
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@DATADOCUMENTO", Format(CDate(dataEmissao), "dd-MM-yyyy"), tabelaRetorno)

                ' A product code is looked up only when a material reference is given. Otherwise
                ' @CODIGOPRODUTO is bound to Nothing.
                If referenciaMaterial <> "" Then
                    Dim codigoProduto As String = Get_Codigo_Produto_Firebird(referenciaMaterial)
                    ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@CODIGOPRODUTO", codigoProduto, tabelaRetorno)
                Else
                    ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@CODIGOPRODUTO", Nothing, tabelaRetorno)
                End If

                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@VALORAJUSTE", valor, tabelaRetorno)
                ConexaoBancoDadosFireBird.AdicionarParametro(IBComando, "@CHAVENFE", chaveNFE, tabelaRetorno)

                ' Runs the insert. Errors from the lookups above or from the insert reach the
                ' caller through the Catch.
                ConexaoBancoDadosFireBird.ExecutarComando(IBComando)

            End If


        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' Loads the C113 referenced-document rows for an entry and inserts each one. The rows are
    ''' queried before the transaction check, so on Firebird a failed check throws away the loaded
    ''' list.
    ''' </summary>
    Private Sub InserirNotaReferenciadaOutrasSaidas(ByVal codigoLancamento As String)

        Dim sql = MontarQueryRetornoC113OutrasSaidas(codigoLancamento)

        ' The query text comes from MontarQueryRetornoC113OutrasSaidas and is run through the
        ' enterprise repository. Each row is mapped to ViewExportaSpedFiscalC113.
        Dim listaC113OutrasSaidas = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of ViewExportaSpedFiscalC113)(sql)

        ' The open-transaction check runs only on Firebird. On PostgreSQL it is skipped and the
        ' inserts go ahead.
        If ConexaoBancoDadosFireBird.ObterTipoBanco = Enumeradoes.TipoBanco.Firebird AndAlso
            VerificarTransacoesAbertasMivorioTributario() Then

            ' Warns the user and leaves without inserting any C113 row for this entry. The caller
            ' gets no error.
            MsgBox("Integração do registro C113 - Referência da nota, não integrado, devido à existência de uma transação no banco do tributário.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Exit Sub

        End If


        ' An empty list inserts nothing. Rows are handed over one at a time in the order the
        ' repository returns them.
        If listaC113OutrasSaidas.Count > 0 Then
            For Each linhaC113OutrasSaidas In listaC113OutrasSaidas

                InserirInformacoesNotaReferenciadaOutrasSaidas(codigoLancamento, linhaC113OutrasSaidas)

            Next
        End If


    End Sub


#End Region

End Class
